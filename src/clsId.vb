''' <summary>
''' Stores an unsigned number in a PIF data buffer as pp.ParamSize bytes starting at pp.offset, most
''' significant byte first, and reads it back. The getter turns the bytes into a hex string and sums
''' its digits into a number. The setter builds hex with GetDecHexStr, which relies on modulus and
''' GetHexDigit, pads it to the field width and writes it back byte by byte. For parameter numbers
''' 28 to 50 the setter asks the user before replacing a nonzero value with zero. Each member logs
''' its errors through gErrObj and then exits without raising them further.
''' </summary>
Friend Class ClsID
    Implements NET_PDEZ200._IParamType

    Private Property Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
        Get

            On Error GoTo ErrHandler

            Dim Offset As Integer
            Dim sHex As String
            Dim rValue As Object
            Dim i As Short

            Offset = pp.offset
            sHex = ""

            'Build Hex String (from MSB to LSB) and find out the first non zero byte
            Dim intValue As Short
            Dim NonZeroFound As Short
            intValue = 0
            NonZeroFound = 0
            ' Runs once per byte of the field: i steps by two over 2*ParamSize, while intValue
            ' walks the bytes.
            For i = 0 To pp.ParamSize * 2 - 1 Step 2
                If NonZeroFound = 0 Then
                    'Find out the first non zero
                    If PifData(Offset + intValue) Then
                        NonZeroFound = 1
                        sHex = sHex & Hex(PifData(Offset + intValue))
                    End If
                Else
                    If PifData(Offset + intValue) < 16 Then sHex = sHex & "0"
                    sHex = sHex & Hex(PifData(Offset + intValue))
                End If
                intValue = intValue + 1
            Next i

            'Convert Value from Hex to Decimal
            Dim Multfactor, ctemp, CharValue
            ' The digits are read from the right with weights 1, 16, 256 and so on, so "10A" gives
            ' 10 + 0*16 + 1*256 = 266. An all-zero field leaves sHex empty and yields 0.
            rValue = 0
            Multfactor = 1
            ctemp = Len(sHex)
            For i = 0 To Len(sHex) - 1 Step 1
                CharValue = Val("&H" & Mid(sHex, ctemp, 1))
                rValue = rValue + CharValue * Multfactor
                ctemp = ctemp - 1
                Multfactor = Multfactor * 16
            Next i

            ' If an error jumps past this line, the getter returns Nothing.
            Value = rValue

ExitProc:
            On Error Resume Next
            Exit Property

ErrHandler:
            With gErrObj
                ' The item, subitem and parameter numbers are logged to identify the field. The
                ' error is not raised to the caller.
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsID", "Value[Get]", , , , , gWarningLevel)
                .AddlText = "ISP=" & pp.ItemNo & "," & pp.SubItemNo & "," & pp.ParamNo
                .LogError()
            End With
            Resume ExitProc
            Resume
        End Get
        Set(ByVal Value As Object)
            On Error GoTo ErrHandler

            Dim Offset As Integer
            Dim psize As Short
            Dim cValue
            Dim sHex As String
            Dim nHex As String
            Dim i, n As Short


            Dim p As New clsPegObj

            'DecaFex ONLY
            'Warn user if group is in use (but
            'do not try to propogate to signals.
            psize = pp.ParamSize
            Offset = pp.offset

            'DecaFex Only
            If pp.ParamNo >= 28 And pp.ParamNo <= 50 Then
                cValue = p.GetParameterValue(pp.ItemNo, pp.SubItemNo, pp.ParamNo, PifData, pif)
                If cValue <> 0 And Value = 0 Then
                    If MessageBox.Show(GetMultiString(573), GetMultiString(574), MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                        Value = 0
                    Else
                        Value = cValue
                    End If
                End If
            End If


            'Build Hex String
            cValue = Value
            sHex = GetDecHexStr(cValue)

            'Convert to multiples of paramsize *2 Hex String
            nHex = New String("0", 2 * psize)
            ' Right-aligns the hex inside a string of zeros two digits per byte wide; psize 2 and
            ' "10A" give "010A". A hex string longer than the field puts the Mid start below 1,
            ' which raises an error, so no byte is written.
            Mid(nHex, Len(nHex) - Len(sHex) + 1, Len(sHex)) = sHex

            'From LSB to MSB
            n = 0
            ' Pairs are taken from the left, so "010A" puts 01 at Offset and 0A at Offset+1. This
            ' is the same order the getter reads.
            For i = 0 To Len(nHex) - 1 Step 2
                PifData(Offset + n) = Val("&H" & Mid(nHex, i + 1, 2))
                n = n + 1
            Next i

ExitProc:
            On Error Resume Next
            Exit Property

ErrHandler:
            With gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsID", "Value[Let]", , , , , gWarningLevel)
                .AddlText = "ISP=" & pp.ItemNo & "," & pp.SubItemNo & "," & pp.ParamNo
                .LogError()
            End With
            Resume ExitProc
            Resume
        End Set
    End Property

    'DecaFex
    Function GetDecHexStr(ByVal xDecimal) As Object
        On Error GoTo ErrHandler

        Dim nResult, t, y As Object
        Dim sHex As String


        If xDecimal = 0 Then
            nResult = 0
        Else
            ' Digits come out least significant first and are reversed at the end. For 266:
            ' remainder 10 gives "A", then 0 gives "0", and the last quotient 1 is added after the
            ' loop, so "A01" reverses to "10A".
            t = modulus(xDecimal, 16)
            y = Int(xDecimal / 16)

            While y > 0
                sHex = sHex & (GetHexDigit(t))

                xDecimal = y
                t = modulus(xDecimal, 16)
                y = xDecimal / 16
                y = Int(y)
            End While

            If (t > 0) Then
                sHex = sHex & (GetHexDigit(t))
            End If

            nResult = StrReverse(sHex)

        End If

        GetDecHexStr = nResult

ExitProc:
        On Error Resume Next
        Exit Function

ErrHandler:

        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsID", "GetDecHexStr", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume ExitProc
        Resume
    End Function


    Function GetHexDigit(ByVal iDigit As Short) As String
        On Error GoTo ErrHandler

        Dim nResult As String


        ' Any value outside 0 to 15 matches no case and returns Nothing.
        Select Case iDigit
            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                nResult = CStr(iDigit)
            Case "10"
                nResult = "A"
            Case "11"
                nResult = "B"
            Case "12"
                nResult = "C"
            Case "13"
                nResult = "D"
            Case "14"
                nResult = "E"
            Case "15"
                nResult = "F"
        End Select

        GetHexDigit = nResult

ExitProc:
        On Error Resume Next
        Exit Function

ErrHandler:

        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsID", "GetHexDigit", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume ExitProc
        Resume
    End Function


    Function modulus(ByRef x As Object, ByRef y As Object) As Object
        On Error GoTo ErrHandler

        Dim xresult, t
        Dim nResult
        ' Uses floored division, so the result takes the sign of y; for example, modulus(-1, 16)
        ' gives -1 - (-1*16) = 15.
        t = x / y
        t = Int(t)
        xresult = x - (t * y)
        nResult = xresult

        modulus = nResult

ExitProc:
        On Error Resume Next
        Exit Function

ErrHandler:

        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsID", "modulus", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume ExitProc
        Resume
    End Function

End Class

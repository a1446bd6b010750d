' Provides two _IParamType implementations that turn raw configuration bytes into display values
' and back. clsExternalPowerOutput reads a comms type and a device type through clsPegObj and
' shows an enabled-status text only for comms types 5 and 8. Its setter runs a dialog and writes
' the device type into one or two item 10 slots. clsPhoneIPstring uses a companion mode parameter
' to decide whether a field holds a hex digit string ended by F or a dotted IPv4 address, and
' converts in either direction. Each property accessor logs failures through gErrObj and then
' leaves through its Exit_Function label.
Option Strict Off
Option Explicit On

Friend Class clsExternalPowerOutput
    Implements _IParamType
    ''' <summary>
    ''' Get and Set both locate their data from pp.SubItemNo. The comms type is item 8 parameter
    ''' SubItemNo+27 and the device type is item 10 parameter SubItemNo+32, so SubItemNo 5 reads
    ''' parameters 32 and 37.
    ''' </summary>
    Private Property _IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
        Get
            On Error GoTo Err_Renamed
            Dim PegObj As New clsPegObj
            Dim iOffDevType As Object
            Dim iOffCommsType As Object
            ' Sub-items 3 and below have no stored device type here and are treated as device type
            ' 0.
            If pp.SubItemNo > 3 Then
                iOffDevType = PegObj.GetParameterValue(10, 0, _
               pp.SubItemNo + 32, PifData, pif)
            Else
                iOffDevType = 0
            End If
            iOffCommsType = PegObj.GetParameterValue(8, 0, _
           pp.SubItemNo + 27, PifData, pif)
            ' Only comms types 5 and 8 get a status text. Any other comms type, or a device type
            ' other than 0 or 1, shows the placeholder " - ".
            Select Case iOffCommsType
                Case 5, 8
                    If iOffDevType = 1 Then
                        Return GetPowerMonitorStatus(1)
                    ElseIf iOffDevType = 0 Then
                        Return GetPowerMonitorStatus(0)
                    Else
                        Return " - "
                    End If

                Case Else
                    Return " - "
            End Select
            PegObj = Nothing

' Reached after an error is handled, to release the helper object. Without an error, the Select
' above has already returned.
Exit_Function:
            On Error Resume Next
            PegObj = Nothing
            Exit Property
' Logs at gWarningLevel without a message box and resumes at Exit_Function, so the Get returns
' Nothing.
Err_Renamed:
            With gErrObj
                .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , "clsSC_Item26", "Value[Get]", , , , , gWarningLevel)
                .AddlText = ""
                .LogError()
            End With
            Resume Exit_Function

        End Get
        Set(ByVal value As Object)
            Dim iResult As Integer
            On Error GoTo Err_Renamed

            Dim PegObj As New clsPegObj
            ' The dialog is held as Object, so Display is resolved at run time.
            Dim oExtPowerCfgDialog As Object = New DSCustomDialogs.clsExternalPowerInputEZ200
            Dim iOffCommsType As Short = PegObj.GetParameterValue(8,
                                        0, pp.SubItemNo + 27,
                                        PifData, pif)
            Dim iOffDevType As Object
            If pp.SubItemNo > 3 Then
                iOffDevType = PegObj.GetParameterValue(10, _
               0, pp.SubItemNo + 32, PifData, pif)
            Else
                iOffDevType = 0
            End If
            ' iResult stays 0 when no dialog is shown, so for other comms types the device type is
            ' reset to 0 and still written.
            Select Case iOffCommsType
                Case 5, 8
                    iResult = oExtPowerCfgDialog.Display(iOffCommsType, iOffDevType)
                Case Else
                    iOffDevType = 0
            End Select
            ' A nonzero dialog result is kept in lSetParamError and nothing is written.
            If iResult = 0 Then
                PegObj.SetParameter(10,
                   0, pp.SubItemNo + 32, PifData, pif, iOffDevType)

                ' Item 8 parameter SubItemNo+11 names a second slot. Values 1 to 32 copy the
                ' device type into item 10 parameter iFree+1, so 4 writes parameter 5. A value of
                ' 0 or above 32 skips the copy.
                Dim iFree As Integer = PegObj.GetParameterValue(8,
                                        0, pp.SubItemNo + 11,
                                        PifData, pif)
                If iFree > 0 And iFree < 33 Then
                    PegObj.SetParameter(10,
                       0, iFree + 1, PifData, pif, iOffDevType)
                End If
            Else
                lSetParamError = iResult
            End If

Exit_Function:
            On Error Resume Next
            PegObj = Nothing
            Exit Property
Err_Renamed:
            With gErrObj
                .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , "clsSC_Item26", "Value[Let]", , , , , gWarningLevel)
                .AddlText = ""
                .LogError()
            End With
            Resume Exit_Function
        End Set
    End Property
    ''' <summary>
    ''' Maps device type 0 or 1 to multilingual text 568 or 569. Index 2 passes the bound check but
    ''' returns the unfilled entry, and values above 2 exit with Nothing.
    ''' </summary>
    Private Function GetPowerMonitorStatus(ByRef Index As Object) As String
        Dim sEnabled(0 To 2) As String
        On Error GoTo Err_Renamed
        If Index > UBound(sEnabled) Then Exit Function

        On Error GoTo Err_Renamed
        sEnabled(0) = GetMultiString(568)
        sEnabled(1) = GetMultiString(569)

        GetPowerMonitorStatus = sEnabled(Index)
Exit_Function:
        On Error Resume Next
        Exit Function
Err_Renamed:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , "clsAltCommConfiguration", "GetFunctionType", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume Exit_Function
    End Function

End Class
Public Class clsPhoneIPstring
    Implements _IParamType

    ''' <summary>
    ''' The format depends on a mode parameter in the same item. For ParamNo 38 the mode is at
    ''' ParamNo+24 (62), and mode 0 means hex string. For ParamNo 6 to 9 the mode is at ParamNo+5
    ''' (11 to 14), and any mode but 6 means hex string. Any other ParamNo is read as an IP address.
    ''' </summary>
    Private Property _IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
        Get
            On Error GoTo Err_Renamed

            Dim oParam As New clsPegObj
            Dim sHex As String
            Dim sFullValue As String
            Dim length As Short = pp.ParamSize
            Dim offset As Integer = pp.offset
            Dim iPhoneConfigMode As Integer
            Dim bCustomArbitraryString As Boolean

            Select Case pp.ParamNo
                Case 38
                    iPhoneConfigMode = oParam.GetParameterValue(pp.ItemNo, pp.SubItemNo, _
                                        pp.ParamNo + 24, PifData, pif)
                    If iPhoneConfigMode = 0 Then

                        bCustomArbitraryString = True
                    Else
                        bCustomArbitraryString = False
                    End If
                Case 6, 7, 8, 9
                    Dim kTCPIPmode As Integer

                    kTCPIPmode = oParam.GetParameterValue(pp.ItemNo, pp.SubItemNo,
                                    pp.ParamNo + 5, PifData, pif)

                    If kTCPIPmode <> 6 Then
                        bCustomArbitraryString = True
                    Else
                        bCustomArbitraryString = False
                    End If
            End Select

            Dim x As Short
            ' Each of ParamSize bytes becomes two uppercase hex digits, and the text is cut at the
            ' first F, so bytes 12 34 F0 00 read back as "1234".
            If bCustomArbitraryString Then
                For x = 0 To length - 1
                    sHex = Hex(PifData(offset + x))
                    If Len(sHex) < 2 Then
                        sHex = "0" & sHex
                    End If
                    sFullValue = sFullValue & sHex
                Next x
                Dim y As Short
                y = InStr(sFullValue, "F")
                If y > 0 Then
                    sFullValue = Mid(sFullValue, 1, y - 1)
                End If
            Else
                On Error GoTo Err_Renamed

                ' IP mode reads only the first four bytes and prints them as decimals, so C0 A8 01
                ' 02 shows as 192.168.1.2.
                Dim bIP(3) As Byte

                For x = 0 To 3
                    bIP(x) = PifData(pp.offset + x)
                Next x
                sFullValue = bIP(0) & "." & bIP(1) & "." & bIP(2) & "." & bIP(3)
            End If
            Return sFullValue
Exit_Function:
            On Error Resume Next
            Exit Property

' Unlike the setter, the getter also shows a message box before logging. AddlText records the
' item, sub-item and parameter numbers.
Err_Renamed:
            With gErrObj
                .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , "clsHexStringF", "Value[Get]", , , , , gWarningLevel)
                .AddlText = "ISP=" & pp.ItemNo & "," & pp.SubItemNo & "," & pp.ParamNo
                .MsgBox_Renamed()
                .LogError()
            End With
            Resume Exit_Function
        End Get
        Set(ByVal value As Object)
            On Error GoTo Err_Renamed
            Dim length As Short = pp.ParamSize
            Dim offset As Integer = pp.offset
            Dim sFromEditBox As String
            Dim oParamBase As New clsPegObj
            Dim iPhoneConfigMode As Integer
            Dim bIPinWindows As Boolean
            Dim bCustomArbitraryString As Boolean
            bIPinWindows = False    'ezGR phone IP addresses are entered as arbitrary string of hex characters,
            'but windows displays IP address as numbers separated by decimal
            Select Case pp.ParamNo
                Case 38
                    iPhoneConfigMode = oParamBase.GetParameterValue(pp.ItemNo, pp.SubItemNo, _
                                        pp.ParamNo + 24, PifData, pif)
                    If iPhoneConfigMode = 0 Then

                        bCustomArbitraryString = True
                    Else
                        bCustomArbitraryString = False
                    End If
                Case 6, 7, 8, 9
                    Dim kTCPIPmode As Integer

                    kTCPIPmode = oParamBase.GetParameterValue(pp.ItemNo, pp.SubItemNo,
                                    pp.ParamNo + 5, PifData, pif)

                    If kTCPIPmode <> 6 Then
                        bCustomArbitraryString = True
                    Else
                        bCustomArbitraryString = False
                    End If
            End Select
            ' The buffer holds ParamSize*2 zero digits, which the typed text overwrites. An F then
            ' marks the end of the text when it leaves room for one. For example, "1234" with
            ' ParamSize 4 gives "1234F000", stored as 12 34 F0 00.
            sFromEditBox = New String("0"c, length * 2)
            ' The Mid$ statement replaces no more than the buffer's length, so text longer than
            ' ParamSize*2 characters is cut off.
            Mid$(sFromEditBox, 1, Len(sFromEditBox)) = value
            If Len(value) < Len(sFromEditBox) Then Mid$(sFromEditBox, Len(value) + 1, 1) = "F"
            Dim n As Short
            ' Any dot in the typed text forces the IP path, even when the mode calls for a hex
            ' string.
            For n = 1 To Len(value)
                If Mid(value, n, 1) = "." Then bIPinWindows = True
            Next n
            Dim bIP(3) As Byte
            If bIPinWindows = False And bCustomArbitraryString = True Then
                ' Each pair of characters is parsed as one hex byte, filling exactly ParamSize
                ' bytes from pp.offset.
                For n = 0 To Len(sFromEditBox) - 1 Step 2
                    PifData(offset + (n \ 2)) = Val("&H" & Mid$(sFromEditBox, n + 1, 2))
                Next n
            Else
                ' If ValidateIP fails, it returns Nothing after reporting, so indexing bIP raises
                ' and this handler exits before any byte is written.
                bIP = ValidateIP(value)
                For n = 0 To 3
                    PifData(pp.offset + n) = bIP(n)
                Next n
                ' The address is followed by an F0 marker and zeros through pp.offset+15, which is
                ' sixteen bytes in all, whatever ParamSize is.
                PifData(pp.offset + 4) = &HF0
                For n = 5 To 15
                    PifData(pp.offset + n) = &H0
                Next n
            End If

Exit_Function:
            On Error Resume Next
            Exit Property
Err_Renamed:
            With gErrObj
                .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , "clsHexStringF", "Value[Let]", , , , , gWarningLevel)
                .AddlText = "ISP=" & pp.ItemNo & "," & pp.SubItemNo & "," & pp.ParamNo
                .LogError()
            End With

            Resume Exit_Function
        End Set
    End Property
    Private Function ValidateIP(ByVal vNewValue As Object) As Byte()
        Dim i As Integer
        Dim start As Integer
        Dim end1 As Integer
        Dim sTemp As String
        Dim bTemp(0 To 3) As Byte
        On Error GoTo Err_Renamed

        If vNewValue = "" Then
            vNewValue = "240.0.0.0"
        End If

        If Left(vNewValue, 1) = "." Or Right(vNewValue, 1) = "." Then
            Err.Raise(ERR_INVALID_IP_FORMAT)
        End If
        start = 0
        i = 0
        Do
            end1 = InStr(start + 1, vNewValue, ".")
            If end1 > 0 Then
                sTemp = Mid(vNewValue, start + 1, end1 - start - 1)
                start = end1
            Else
                sTemp = Mid$(vNewValue, start + 1)
            End If
            ' An empty fragment, as from "1..2", is not numeric and raises the error for its
            ' position.
            If Not IsNumeric(sTemp) Then
                Err.Raise(GetErrorNumber(i))
            End If

            If Val(sTemp) < 0 Or Val(sTemp) > 255 Then
                Err.Raise(GetErrorNumber(i))
            End If
            ' Fragments past the fourth are still checked but not stored, and the count test below
            ' then rejects them.
            If i >= 0 And i <= 3 Then
                bTemp(i) = CByte(sTemp)
            End If
            i = i + 1
        Loop Until end1 <= 0

        If i <> 4 Then
            Err.Raise(ERR_INVALID_IP_FORMAT)
        End If
        ValidateIP = bTemp
Exit_Function:
        On Error Resume Next

        Exit Function

' The handler shows and logs the error, then falls through to End Function, so the caller receives
' Nothing.
Err_Renamed:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , "ValidateIP", "Value[Let]", , , , , gWarningLevel)
            .MsgBox_Renamed()
            .LogError()
        End With
    End Function
    ''' <summary>
    ''' Picks the error for fragment 0 to 3. Any other index leaves the result 0.
    ''' </summary>
    Private Function GetErrorNumber(ByVal iFragmentNo As Integer) As Long
        Select Case iFragmentNo
            Case 0
                GetErrorNumber = ERR_INVALID_IP_ADDR1
            Case 1
                GetErrorNumber = ERR_INVALID_IP_ADDR2
            Case 2
                GetErrorNumber = ERR_INVALID_IP_ADDR3
            Case 3
                GetErrorNumber = ERR_INVALID_IP_ADDR4
        End Select
    End Function
End Class

' Converts a parameter between a Unicode string and its raw bytes in the PifData buffer, as one
' implementation of _IParamType.Value. Each character takes two bytes, high byte first, in a field
' that starts at pp.offset and is pp.ParamSize bytes long. The getter decodes the byte pairs into
' characters. The setter encodes the string, fits it to the field size, and merges each byte in
' through the parameter's hex mask.
Option Strict Off
Option Explicit On

Friend Class clsUnicodeString
    Implements _IParamType


    Private Property _IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal Pif As clsPif) As Object Implements _IParamType.Value
        Get
            Dim sSource As String
            On Error GoTo ErrHandler

            Dim lLen As Short
            Dim lOffset As Integer
            Dim iMask As Integer
            Dim iTemp As Short
            Dim s1 As String
            Dim s2 As String
            Dim n As Short

            lLen = pp.ParamSize
            lOffset = pp.offset
            iMask = Val("&H" & pp.Mask)

            ' Each pair is read high byte first: bytes 00 41 give s1 "0" and s2 "41", so "&H041"
            ' is 65 and adds "A". Only the low byte needs padding, because the high byte's digits
            ' lead.
            For n = 0 To lLen - 1 Step 2
                s1 = Hex(PifData(lOffset + n))
                s2 = Hex(PifData(lOffset + n + 1))
                If s2.Length = 1 Then
                    s2 = "0" & s2
                End If
                iTemp = CShort(Val("&H" & s1 & s2))
                sSource = sSource & ChrW(iTemp)
            Next


            _IParamType_Value = sSource
            Exit Property

GetValue_Exit:
            On Error Resume Next
            Exit Property

' The error is logged with the item, subitem and parameter numbers and shown in a message box, and
' the property returns Nothing.
ErrHandler:
            With gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsUnicodeString", "Value[Get]", , , , , gWarningLevel)
                .AddlText = "ISP=" & pp.ItemNo & "," & pp.SubItemNo & "," & pp.ParamNo
                .MsgBox_Renamed()
                .LogError()
            End With
            Resume GetValue_Exit
            Resume
        End Get
        Set(ByVal Value As Object)
            Dim sNewStr As String
            Dim sResult As String
            On Error GoTo ErrHandler

            Dim lLen As Short
            Dim lOffset As Integer
            Dim iMask As Integer
            Dim s1 As String
            Dim b1, b2 As Byte
            Dim lCtr As Short

            lLen = pp.ParamSize
            lOffset = pp.offset
            iMask = Val("&H" & pp.Mask)

            ' Each character becomes four zero-padded hex digits of its UTF-16 code, so "AB" gives
            ' "00410042".
            For lCtr = 0 To Len(Value) - 1
                s1 = Hex(AscW(Mid(Value, lCtr + 1, 1)))
                Select Case Len(s1)
                    Case 1 : s1 = "000" & s1
                    Case 2 : s1 = "00" & s1
                    Case 3 : s1 = "0" & s1
                End Select
                sNewStr = sNewStr & s1
            Next

            For lCtr = 0 To (lLen / 2) - 1
                sResult = sResult & "0020"
            Next

            ' sResult starts as ParamSize/2 spaces (code 0020), and overwriting from the start
            ' keeps its length fixed: a shorter string is padded with spaces and a longer one is
            ' cut off. With ParamSize 6, "AB" yields "004100420020".
            Mid(sResult, 1, lLen * 2) = sNewStr

            For lCtr = 0 To Len(sResult) - 1 Step 2
                ' Bits outside the mask are kept from the existing byte, and then the bits of the
                ' new byte inside the mask are ORed in.
                b1 = CByte(PifData(lOffset + lCtr / 2) And (255 - iMask))
                b2 = CByte(Val("&H" & Mid(sResult, lCtr + 1, 2)) And iMask)
                PifData(lOffset + lCtr / 2) = b1 Or b2
            Next

SetValue_Exit:
            On Error Resume Next
            Exit Property

' Unlike the getter, this handler only logs the error and shows no message box.
ErrHandler:
            With gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsUnicodeString", "Value[Let]", , , , , gWarningLevel)
                .AddlText = "ISP=" & pp.ItemNo & "," & pp.SubItemNo & "," & pp.ParamNo
                .LogError()
            End With
            Resume SetValue_Exit
            Resume
        End Set
    End Property
End Class

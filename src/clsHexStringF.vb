''' <summary>
''' Packs a digit string into a fixed-size byte field as hex nibbles padded with F, and reads it
''' back by hex-encoding the field up to the first F. The descriptor supplies the offset and byte
''' count, both accessors work on the passed buffer, and errors are logged with the item, sub-item
''' and parameter numbers.
''' </summary>
Friend Class clsHexStringF
Implements _IParamType
    Default Public Property Value(ByVal pp As clsPParam, ByVal PifData() As Byte, pif As clsPif) As Object Implements _IParamType.Value
        Get
            On Error GoTo ERROR_PROC
            Dim ParamSize As Short
            Dim offset As Integer
            Dim bytesz As Short
            Dim temp As String
            Dim textval As String
            Dim fChar As Short

            ParamSize = pp.ParamSize
            offset = pp.offset

            ' Each byte gives two zero-padded uppercase hex digits.
            For bytesz = 0 To ParamSize - 1
                textval = Hex(PifData(offset + bytesz))
                If Len(textval) < 2 Then textval = "0" & textval
                temp = temp & textval
            Next bytesz

            ' F ends the value, even in a byte's high nibble: bytes 12 3F FF give "123FFF", which
            ' is cut at position 4 to "123".
            fChar = InStr(temp, "F")
            If fChar > 0 Then
                temp = Mid(temp, 1, fChar - 1)
            End If

            Value = temp

            Exit Property

EXIT_PROC:
            On Error Resume Next
            Exit Property
ERROR_PROC:
            With gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay,, _
                    "clsHexStringF", "Value[Get]", , , , , gWarningLevel)
                .AddlText = "ISP=" & pp.ItemNo & "," & pp.SubItemNo & "," & pp.ParamNo
                .LogError()
            End With
            Resume EXIT_PROC

            Resume
        End Get

        Set(ByVal Value As Object)
            On Error GoTo ERROR_PROC
            Dim ParamSize As Short
            Dim offset As Integer
            Dim bytesz As Short
            Dim temp As String

            ParamSize = pp.ParamSize
            offset = pp.offset

            temp = New String("F", ParamSize * 2)
            ' Unwritten nibbles stay F so they read back as the terminator, and text beyond
            ' ParamSize*2 characters is dropped.
            Mid(temp, 1, Len(temp)) = Value

            ' Each character pair becomes one byte, so ParamSize 3 and value "1234" write 12 34
            ' FF.
            For bytesz = 0 To Len(temp) - 1 Step 2
                PifData(offset + (bytesz \ 2)) = Val("&H" & Mid(temp, bytesz + 1, 2))
            Next bytesz

EXIT_PROC:
            On Error Resume Next
            Exit Property
ERROR_PROC:
            With gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay,, _
                    "clsHexStringF", "Value[Let]", , , , , gWarningLevel)
                .AddlText = "ISP=" & pp.ItemNo & "," & pp.SubItemNo & "," & pp.ParamNo
                .LogError()
            End With
            Resume EXIT_PROC

            Resume
        End Set
    End Property
End Class

''' <summary>
''' Handler created for clsEnum.generalstring by both factory functions.
''' </summary>
Friend Class clsGeneralString
    Implements _IParamType
    Default Public Property Value(ByVal pp As clsPParam, ByVal PifData() As Byte, Pif As clsPif) As Object Implements _IParamType.Value
        Get
            On Error GoTo ERROR_PROC

            Dim ParamSize As Short
            Dim offset As Integer
            Dim mask As Integer
            Dim bytesz As Short
            Dim BITMASK As Byte
            Dim returnstr As String

            ParamSize = pp.ParamSize
            offset = pp.offset
            ' The mask is stored as hex text. Each byte is ANDed with it, so bits outside the mask
            ' never reach the returned text.
            mask = Val("&H" & pp.Mask)

            ' Exactly ParamSize characters come back. Nothing is trimmed, so the space padding
            ' written by the Set is included.
            For bytesz = 0 To ParamSize - 1
                BITMASK = PifData(offset + bytesz) And mask
                returnstr = returnstr & Chr(BITMASK)
            Next bytesz

            Value = returnstr

            Exit Property

EXIT_PROC:
            On Error Resume Next
            Exit Property
' On failure the error is logged with the item, subitem and param numbers, and the Get returns
' Nothing because Value was never assigned.
ERROR_PROC:
            With gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay,, _
                    "clsGeneralString", "Value[Get]", , , , , gWarningLevel)
                .AddlText = "ISP=" & pp.ItemNo & "," & pp.SubItemNo & "," & pp.ParamNo
                .LogError()
            End With
            Resume EXIT_PROC

            Resume

        End Get

        Set(value As Object)
            On Error GoTo ERROR_PROC
            Dim ParamSize As Short
            Dim offset As Integer
            Dim mask As Integer
            Dim bytesz As Short
            Dim temp As String
            Dim textval As String
            Dim returnstr As String

            Dim newcode As Byte
            Dim prevcode As Byte
            Dim mvc As Byte

            ParamSize = pp.ParamSize
            offset = pp.offset
            mask = Val("&H" & pp.Mask)

            ' Each character becomes two hex digits, so "AB" gives "4142".
            For bytesz = 0 To Len(value) - 1
                textval = Hex(Asc(Mid(value, bytesz + 1, 1)))
                If Len(textval) < 2 Then textval = "0" & textval
                temp = temp & textval
            Next bytesz

            ' Initially fill it with the spaces
            ' (right now '20' is the placeholder)
            For bytesz = 0 To ParamSize - 1
                returnstr = returnstr & "20"
            Next bytesz
            ' Mid never grows the string, so text longer than ParamSize is cut off and shorter
            ' text keeps the trailing "20" spaces. With ParamSize 4, "AB" gives "41422020".
            Mid(returnstr, 1, ParamSize * 2) = temp

            ' Read the data from the passed array for the
            ' existing codes - combine the newcode with the
            ' prevcode using the current mask
            ' mvc = prevcode Or newcode
            ' now set the passed array data with this newly
            ' constructed mvc
            For bytesz = 0 To Len(returnstr) - 1 Step 2
                ' Bits outside the mask keep what the buffer already held, and the new text
                ' fills only the bits inside it.
                prevcode = PifData(offset + (bytesz / 2)) And (255 - mask)
                newcode = Val("&H" & Mid(returnstr, bytesz + 1, 2)) And mask
                mvc = prevcode Or newcode
                PifData(offset + (bytesz / 2)) = mvc
            Next bytesz

EXIT_PROC:
            On Error Resume Next
            Exit Property
ERROR_PROC:
            With gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay,, _
                    "clsGeneralString", "Value[Let]", , , , , gWarningLevel)
                .AddlText = "ISP=" & pp.ItemNo & "," & pp.SubItemNo & "," & pp.ParamNo
                .LogError()
            End With
            Resume EXIT_PROC

            Resume
        End Set
    End Property

End Class

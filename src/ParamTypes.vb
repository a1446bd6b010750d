''' <summary>
''' Reads and writes a parameter stored as a run of hexadecimal nibbles in PifData, starting at byte
''' pp.offset and spanning pp.ParamSize bytes, so every nibble slot is read or written.
''' Handler created for clsEnum.nibblestring by both factory functions.
''' </summary>
Class clsNibbleString
    Implements _IParamType


    ''' <summary>
    ''' pp supplies the byte offset and byte size of the field, and PifData is the buffer that is
    ''' read or changed in place.
    ''' </summary>
    Private Property IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
        Get

            'holds the nibble string as it is built
            Dim Value As String
            ' Any runtime error, such as an index past the end of PifData, is logged, and Get then
            ' returns Nothing.
            On Error GoTo TypeError


            ' Each byte holds two nibbles, so ParamSize 3 gives 6 nibbles. A product above the
            ' Short range raises an overflow, which goes to the error handler.
            Dim nbStringLength As Short 'the number of nibbles that comprise the nibble string
            ' Converts the byte offset to a nibble index. For example, offset 3 gives nibble 6,
            ' which is the high half of byte 3.
            Dim iByteOffset As Integer 'the index of the first nibble containing the nibble string
            Dim iByte As Byte 'temp variable used to extract nibbles from PifData array
            Dim iShiftResult As Integer 'result returned by ShiftRight

            'determine the size of the string from the parameter
            ' definition in the PDC file
            'NOTE- nbStringLength is the number of NIBBLES in the string, also known as "Length" in PDMS #
            nbStringLength = (pp.ParamSize * 2) ' PaLen# * 2

            'construct the nibble string one nibble at a time,
            ' adding to its right.  Assume that there is no shift

            'calculate the index of the first nibble to extract
            iByteOffset = pp.offset * 2

            'repeat for all nibbles in the nibble string
            For i As Short = 0 To nbStringLength - 1

                'if an EVEN nibble then shift right,
                'if an ODD nibble then mask the lower 4 bits

                'NOTE: the data in PifData array is stored as high nibble-low nibble
                ' e.g. 0xABCD1234 is stored as AB CD 12 34 in bytes 0-3
                If ((iByteOffset + i) Mod 2) = 0 Then
                    ' An even nibble index is the high half of byte index \ 2, and an odd one is
                    ' the low half.
                    iByte = PifData(((iByteOffset + i) \ 2)) And &HF0
                    iShiftResult = modDataManagement.ShiftRight(5, iByte)
                Else
                    iByte = PifData(((iByteOffset + i) \ 2)) And &HF
                End If

                'add new char to string
                Value = (Value + Hex(iByte))

            Next

            Return Value

ExitHere:
            ' Stops errors during the exit path from re-entering the handler.
            On Error Resume Next
            Exit Property

TypeError:
            With modGeneral.gErrObj
                ' Logged at the shared warning level, and the caller is not told of the failure.
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsNibbleString", "Value[Get]", , , , , modGeneral.gWarningLevel)
                .AddlText = ""
                .LogError()
            End With
            Resume ExitHere
            Resume

        End Get
        Set(ByVal Value As Object)

            On Error GoTo TypeError

            Dim nbStringLength As Short 'the number of nibbles that comprise the string
            Dim iByteOffset As Integer 'the index of the first nibble containing the nibble string
            ' Holds exactly nbStringLength digits. A shorter value is padded with trailing zeros,
            ' and a longer one is cut off, because the Mid statement never changes the string's
            ' length. For example, ParamSize 2 and "AB" give "AB00".
            Dim sVal As String 'temporary used during string manipulation
            Dim iOriginal As Byte 'the prior value of any nibbles overwritten
            Dim iFinal As Byte 'the final value (original and new) of the nibble


            'determine the size of the string from the parameter
            ' definition in the PDC file
            'NOTE- nbStringLength is the number of NIBBLES in the string, also known as "Length" in PDMS #
            nbStringLength = (pp.ParamSize * 2) ' PaLen# * 2

            'initialize a string based on the length of the sting
            sVal = New String("0"c, nbStringLength)

            'set the passed "value" into the string (left-justified)
            Mid(sVal, 1, Len(sVal)) = CStr(Value)

            'calculate the index of the first nibble to extract
            iByteOffset = pp.offset * 2

            'repeat for all nibbles in the nibble string
            For i As Short = 0 To Len(sVal) - 1

                'is the nibble even or odd?
                If ((iByteOffset + i) Mod 2) = 0 Then

                    'nibble is EVEN
                    iFinal = Val("&H" & Mid(sVal, i + 1, 1) & "0")
                    ' Even position: the new digit goes in the high half, and the existing low
                    ' half is kept so the neighbouring nibble survives.
                    iOriginal = PifData((iByteOffset + i) \ 2) And &HF
                Else

                    'nibble is ODD
                    iFinal = PifData((iByteOffset + i) \ 2) And &HF0
                    ' Odd position: the existing high half is kept, and the digit is placed in the
                    ' low half.
                    iOriginal = Val("&H" & Mid(sVal, i + 1, 1))
                End If

                'this is tricky, take the highest bits of each nibble, OR set to
                ' dest byte using a bitwise OR, since PDMS # saves nibbles in
                ' high nibble - low nibble order
                PifData((iByteOffset + i) \ 2) = (iFinal Or iOriginal)
            Next

ExitHere:
            On Error Resume Next
            Exit Property

TypeError:
            With modGeneral.gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsNibbleString", "Value[Let]", , , , , modGeneral.gWarningLevel)
                .AddlText = ""
                .LogError()
            End With
            Resume ExitHere
            Resume

        End Set
    End Property

End Class

''' <summary>
''' Works like clsNibbleString, except that Get ends the string at the first zero nibble. Set still
''' writes every nibble slot, so padding zeros act as the terminator.
''' Handler created for clsEnum.nibblestring0 by both factory functions.
''' </summary>
Friend Class clsNibbleString0
    Implements _IParamType


Private Property IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
        Get

            'holds the nibble string as it is built
            Dim Value As String
            On Error GoTo TypeError


            Dim nbStringLength As Short 'the number of nibbles that comprise the nibble string
            Dim iByteOffset As Integer 'the index of the first nibble containing the nibble string
            Dim iByte As Byte 'temp variable used to extract nibbles from PifData array
            Dim iShiftResult As Integer 'result returned by ShiftRight

            'determine the size of the string from the parameter
            ' definition in the PDC file
            'NOTE- nbStringLength is the number of NIBBLES in the string, also known as "Length" in PDMS #
            nbStringLength = (pp.ParamSize * 2) ' PaLen# * 2

            'construct the nibble string one nibble at a time,
            ' adding to its right.  Assume that there is no shift

            'calculate the index of the first nibble to extract
            iByteOffset = pp.offset * 2

            'repeat for all nibbles in the nibble string
            For i As Short = 0 To nbStringLength - 1

                'if an EVEN nibble then shift right,
                'if an ODD nibble then mask the lower 4 bits

                'NOTE: the data in PifData array is stored as high nibble-low nibble
                ' e.g. 0xABCD1234 is stored as AB CD 12 34 in bytes 0-3
                If ((iByteOffset + i) Mod 2) = 0 Then
                    iByte = PifData(((iByteOffset + i) \ 2)) And &HF0
                    iShiftResult = modDataManagement.ShiftRight(5, iByte)
                Else
                    iByte = PifData(((iByteOffset + i) \ 2)) And &HF
                End If

                ' A zero nibble ends the string. If the first nibble is zero, Nothing is returned
                ' because no digit was ever added.
                If iByte = 0 Then Exit For

                'add new char to string
                Value = (Value + Hex(iByte))

            Next

            Return Value

ExitHere:
            On Error Resume Next
            Exit Property

TypeError:
            With modGeneral.gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsNibbleString0", "Value[Get]", , , , , modGeneral.gWarningLevel)
                .AddlText = ""
                .LogError()
            End With
            Resume ExitHere
            Resume

        End Get
        Set(ByVal Value As Object)

            On Error GoTo TypeError

            Dim nbStringLength As Short 'the number of nibbles that comprise the string
            Dim iByteOffset As Integer 'the index of the first nibble containing the nibble string
            Dim sVal As String 'temporary used during string manipulation
            Dim iOriginal As Byte 'the prior value of any nibbles overwritten
            Dim iFinal As Byte 'the final value (original and new) of the nibble


            'determine the size of the string from the parameter
            ' definition in the PDC file
            'NOTE- nbStringLength is the number of NIBBLES in the string, also known as "Length" in PDMS #
            nbStringLength = (pp.ParamSize * 2) ' PaLen# * 2

            'initialize a string based on the length of the sting
            sVal = New String("0"c, nbStringLength)

            'set the passed "value" into the string (left-justified)
            Mid(sVal, 1, Len(sVal)) = CStr(Value)

            'calculate the index of the first nibble to extract
            iByteOffset = pp.offset * 2

            'repeat for all nibbles in the nibble string
            For i As Short = 0 To Len(sVal) - 1

                'is the nibble even or odd?
                If ((iByteOffset + i) Mod 2) = 0 Then

                    'nibble is EVEN
                    iFinal = Val("&H" & Mid(sVal, i + 1, 1) & "0")
                    ' Even position: the new digit goes in the high half, and the existing low
                    ' half is kept.
                    iOriginal = PifData((iByteOffset + i) \ 2) And &HF
                Else

                    'nibble is ODD
                    iFinal = PifData((iByteOffset + i) \ 2) And &HF0
                    ' Odd position: the existing high half is kept, and the digit is placed in the
                    ' low half.
                    iOriginal = Val("&H" & Mid(sVal, i + 1, 1))
                End If

                'this is tricky, take the highest bits of each nibble, OR set to
                ' dest byte using a bitwise OR, since PDMS # saves nibbles in
                ' high nibble - low nibble order
                PifData((iByteOffset + i) \ 2) = (iFinal Or iOriginal)
            Next

ExitHere:
            On Error Resume Next
            Exit Property

TypeError:
            With modGeneral.gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsNibbleString0", "Value[Let]", , , , , modGeneral.gWarningLevel)
                .AddlText = ""
                .LogError()
            End With
            Resume ExitHere
            Resume

        End Set
    End Property
End Class

''' <summary>
''' The interface of every parameter handler: Value reads (Get) or writes (Set) the parameter that
''' pp defines in PifData.
''' </summary>
Public Interface _IParamType
    Property Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object
End Interface

    ''' <summary>
    ''' A class, not the interface. The factories type their handlers as _IParamType.
    ''' </summary>
    Friend Class IParamType
        Implements _IParamType


        Public Property Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
            Get

            End Get
            Set(ByVal Value As Object)

            End Set


        End Property
    End Class

Option Strict Off
Option Explicit On

Imports ErrorObject

''' <summary>
''' Parameters are Object and Option Strict is Off, so And, Or and ^ bind at run time, and ^ always
''' yields a Double.
''' </summary>
Friend Module modDataManagement
    ''' <summary>
    ''' Module name string. It is held as a constant so it cannot change at run time.
    ''' </summary>
    Private Const mcMODULE_NAME As String = "modDataManagement"

    '**********************************************************************************************/
    '* Note: Recommended practice is to create a class or module-level variable only when
    '*       necessary, and to destroy the object as soon as it is no longer needed. A module-
    '*       level object variable (defined in a BAS module or the General section of a form or
    '*       other class) will remain in scope for the life of the form or class instance, and
    '*       will also retain any value you assign to it. This reduces the amount of memory
    '*       available to other applications, and increases resource contention, as well as the
    '*       possibility that the object will change in some unexpected way. As soon as you no
    '*       longer need any value assigned to an object variable, assign the value Nothing to
    '*       it and allow the resources it references to be cleaned up.
    '*
    '* Note: Use class- and module-level object references only when absolutely required, and
    '*       always know in which module or class your code will insert or remove this reference.
    '*       Code to insert or remove this reference may need to be added to the class_initialize
    '*       or class_terminate event.
    '*
    '**********************************************************************************************/

    '*********************************************************************************
    '*  Name:       HexValue
    '*
    '*  Purpose:    Convert whatever kind of number is passed in and
    '*              return the equivalent value expressed in hex format
    '*
    '*  Inputs:     Value - The value to convert to hex
    '*
    '*  Returns:    Value in hex format
    '*********************************************************************************
    Function HexValue(ByRef Value As Object) As Object

        On Error GoTo HexValue_Error

        ' Val reads the digits as hex even when Value is a number, so 10 gives 16 and "1F" gives
        ' 31. The result is a Double. On error the return value is left as Nothing.
        HexValue = Val("&H" & Value)

HexValue_Exit:
        On Error Resume Next
        Exit Function

HexValue_Error:

        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "HexValue()", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With

        Resume HexValue_Exit
        Resume

    End Function
    '*********************************************************************************
    '*  Name:       GetLSB
    '*
    '*  Purpose:    Returns the LSB (least significant bit)
    '*              position and value
    '*
    '*  Inputs:     [ByRef Value] - Number to check
    '*              [ByRef BitPos] - Returned bit position of first 1
    '*  Returns:    0 - OK
    '*              else Error
    '*********************************************************************************
    Function GetLSB(ByRef Value As Object, ByRef BitPos As Object) As Integer
        Dim bDone As Boolean
        Dim nStart As Short

        On Error GoTo GetLSB_Error

        nStart = 0
        Do
            ' With late binding, And converts both sides to an integer. Any nonzero result becomes
            ' True.
            bDone = Value And 2 ^ nStart
            nStart = nStart + 1
        Loop Until bDone

        ' nStart is incremented after the bit test, so BitPos is 1-based: Value = 12 (binary 1100)
        ' gives BitPos = 3. Value must have a set bit, because the loop only ends on one.
        BitPos = nStart
        GetLSB = 0

GetLSB_Exit:
        On Error Resume Next
        Exit Function

GetLSB_Error:

        ' Returning the error number lets callers tell a failure from the 0 that means OK.
        GetLSB = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "GetLSB()", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With

        Resume GetLSB_Exit
        Resume
    End Function

    '*********************************************************************************
    '*  Name:       GetMSB
    '*
    '*  Purpose:    Returns the bit position in Value of the first 0
    '*              at the least significant end.
    '*
    '*  Inputs:     [ByRef Value] - Number to check
    '*              [ByRef BitPos] - Returned bit position
    '*  Returns:    0 - OK
    '*              else Error
    '*********************************************************************************
    Function GetMSB(ByRef Value As Object, ByRef BitPos As Object) As Integer
        Dim bDone As Boolean
        Dim nStart As Short

        On Error GoTo GetMSB_Error

        nStart = 0
        Do
            bDone = Value And 2 ^ nStart
            nStart = nStart + 1
        Loop Until Not bDone

        ' Subtracting 1 makes this 0-based, unlike GetLSB. It is the position of the lowest clear
        ' bit: Value = 7 (binary 111) gives 3, and an even Value gives 0.
        BitPos = nStart - 1
        GetMSB = 0

GetMSB_Exit:
        On Error Resume Next
        Exit Function

GetMSB_Error:

        GetMSB = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "GetMSB()", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With

        Resume GetMSB_Exit
        Resume
    End Function

    '*********************************************************************************
    '*  Name:       SetBit
    '*
    '*  Purpose:    Logically "OR's" 2 ^ Ndx to the number passed in
    '*              and returns the new value.
    '*
    '*  Inputs:     [ByRef Value] - Number to "OR"
    '*              [ByRef BitPos] - to determine what power of 2 to use
    '*
    '*  Returns:    0 - OK
    '*              else Error 
    '*********************************************************************************
    Private Function SetBit(ByRef Value As Object, ByRef BitPos As Object) As Integer

        On Error GoTo SetBit_Error

        ' BitPos is 0-based here: Value = 5 with BitPos = 1 gives 7.
        Value = Value Or 2 ^ BitPos
        SetBit = 0

SetBit_Exit:
        On Error Resume Next
        Exit Function

SetBit_Error:

        SetBit = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "SetBit()", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With

        Resume SetBit_Exit
        Resume
    End Function

    '*********************************************************************************
    '*  Name:       ShiftRight
    '*
    '*  Purpose:    Shifts Value right by NofBits and assigns the result to Value
    '*
    '*  Inputs:     [ByRef NofBits] - Num of right bits to shift Value
    '*                                to the left
    '*              [ByRef Value] - Number to shift
    '*  Returns:    0 - OK
    '*              else Error
    '*********************************************************************************
    Function ShiftRight(ByRef NofBits As Object, ByRef Value As Object) As Integer

        On Error GoTo ShiftRight_Error

        ' The divisor is 2 ^ (NofBits - 1), so the shift is one bit less than NofBits: NofBits = 3
        ' and Value = 20 gives 20 / 4 = 5, and NofBits = 1 leaves Value unchanged. "/" keeps
        ' fractions, so 21 gives 5.25.
        Value = Value / (2 ^ (NofBits - 1))
        ShiftRight = 0

ShiftRight_Exit:
        On Error Resume Next
        Exit Function

ShiftRight_Error:

        ShiftRight = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "ShiftRight()", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With

        Resume ShiftRight_Exit
        Resume
    End Function

    '*********************************************************************************
    '*  Name:       ShiftLeft
    '*
    '*  Purpose:    Shifts Value left by NofBits and assigns the result to Value
    '*
    '*  Inputs:     [ByRef NofBits] - Num of right bits to shift Value
    '*                                to the left
    '*              [ByRef Value] - Number to shift
    '*  Returns:    0 - OK
    '*              else Error
    '*********************************************************************************
    Function ShiftLeft(ByRef NofBits As Object, ByRef Value As Object) As Integer

        On Error GoTo ShiftLeft_Error

        ' Like ShiftRight, the multiplier is 2 ^ (NofBits - 1): NofBits = 3 and Value = 5 gives 5
        ' * 4 = 20.
        Value = (Value * (2 ^ (NofBits - 1)))
        ShiftLeft = 0

ShiftLeft_Exit:
        On Error Resume Next
        Exit Function

ShiftLeft_Error:

        ShiftLeft = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "ShiftLeft()", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With

        Resume ShiftLeft_Exit
        Resume
    End Function

    '*********************************************************************************
    '*  Name:       fieldx
    '*
    '*  Purpose:    Returns the specified field
    '*
    '*  Inputs:     ts - Multistring
    '*              field_no - field # to return
    '*  Returns:    [string]
    '*********************************************************************************
    Function fieldx(ByVal ts As String, ByRef field_no As Short, ByRef Delimeter As String) As String
        ' InStr results go into a Short, so a match past position 32767 overflows. The handler
        ' then logs it and the result stays Nothing.
        Dim i As Short

        On Error GoTo Fieldx_Error

        If field_no = 1 Then
            i = InStr(ts, Delimeter)
            If i Then
                fieldx = Mid(ts, 1, i - 1)
            Else
                fieldx = ts
            End If
        Else
            Dim cp As Short
            Dim cf As Short
            cp = 1
            cf = 1

            Do
                i = InStr(cp, ts, Delimeter)
                If i Then
                    cf = cf + 1
                    ' Stepping one character past the match assumes a single-character delimiter.
                    ' A longer delimiter would leave its tail at the start of the next field.
                    cp = i + 1
                End If
            Loop Until cf = field_no Or i = 0

            ' Asking for more fields than exist, or for field_no of 0 or less, runs out of
            ' delimiters and returns the text "ERROR". It does not raise an error.
            If i = 0 Then
                fieldx = "ERROR"
                Exit Function
            End If

            i = InStr(cp, ts, Delimeter)

            If i = 0 Then
                ' The requested field is the last one, so it runs to the end of ts. For example,
                ' "a,b,c" with field_no 3 gives "c".
                fieldx = Mid(ts, cp)
            Else
                fieldx = Mid(ts, cp, i - cp)
            End If
        End If

Fieldx_Exit:
        On Error Resume Next
        Exit Function

Fieldx_Error:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "fieldx()", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With

        Resume Fieldx_Exit
        Resume
    End Function

    '*********************************************************************************
    '*  Name:       FieldCount
    '*
    '*  Purpose:    Returns # of fields in a multistring
    '*
    '*  Inputs:     sList - MultiString
    '*
    '*  Returns:    fields in list
    '*********************************************************************************
    Function FieldCount(ByRef sList As String, ByRef Delimeter As String) As Short
        Dim I As Short
        Dim iLast As Integer
        Dim iTemp As Integer

        I = 1

        iTemp = 1

        iTemp = InStr(iTemp, sList, Delimeter)

        Do While iTemp > 0
            iLast = iTemp
            I = I + 1
            iTemp = InStr(iTemp + 1, sList, Delimeter)
        Loop

        ' Don't count last null field
        If iLast = Len(sList) Then
            I = I - 1
        End If

        FieldCount = I

FieldCount_Exit:
        On Error Resume Next
        Exit Function

FieldCount_Error:

        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "FieldCount()", , , , , gWarningLevel)
            .AddlText = ""
            .MsgBox_Renamed()
            .LogError()
        End With

        Resume FieldCount_Exit
        Resume

    End Function

    '*********************************************************************************
    '*  Name:       HiNibble
    '*
    '*  Purpose:    Returns the High nibble of Value.
    '*
    '*  Inputs:     Value
    '*
    '*  Returns:    hi nibble of value in the LSB position
    '*********************************************************************************
    Function HiNibble(ByRef Value As Object) As Object

        On Error GoTo HiNibble_Error

        ' mask Value and shift result to lo nibble
        HiNibble = ShiftLR(Value And 240S, 4)

HiNibble_Exit:
        On Error Resume Next
        Exit Function


HiNibble_Error:

        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "HiNibble()", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With

        Resume HiNibble_Exit
        Resume
    End Function

    '*********************************************************************************
    '*  Name:       LoNibble
    '*
    '*  Purpose:    Returns the Lo nibble of Value.
    '*
    '*  Inputs:     Value
    '*
    '*  Returns:    lo nibble of value
    '*********************************************************************************
    Function LoNibble(ByRef Value As Object) As Object

        On Error GoTo LoNibble_Error

        ' Only bits 0 to 3 survive, so 167 (hex A7) gives 7, and any higher bits of a wider Value
        ' are dropped.
        LoNibble = Value And 15S

LoNibble_Exit:
        On Error Resume Next
        Exit Function


LoNibble_Error:

        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "LoNibble()", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With

        Resume LoNibble_Exit
        Resume
    End Function

End Module

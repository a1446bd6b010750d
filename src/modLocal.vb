Option Strict Off
Option Explicit On
''' <summary>
''' Panel definitions for this model: block sizes, item numbers, parameter-type factories and packet
''' copy routines.
''' </summary>
Module modLocal
    
    Const mcMODULE_NAME As String = "modLocal"
    
    Public Const IMPORT_TYPE As String = "XML"
    
    Public Const FIRST_BLKSIZE As Short = 172 'EEPROM size - device type (32 bits)

    Public Const DEFAULT_BLKSIZE As Short = 195 'EEPROM size - device type (32 bits) - [3 bytes expansion space]

    Public Const LAST_BLKSIZE As Short = 196 'EEPROM size - Reserved space in last block

    Public Const PRS_CHECK_COUNT As Short = 0 'No PRS Check for these data

    Public Const SS_ZERO As Short = 0 'Sub-item 0

    Public Const item_Version_Info As Short = 0
    Public Const item_System As Short = 1
    Public Const item_Communicator As Short = 2
    Public Const item_Report_Routing As Short = 3
    Public Const item_Point_Programming As Short = 4
    Public Const item_Control_Center As Short = 6
    Public Const item_User_Configuration As Short = 7
    Public Const item_Output_Programming As Short = 8
    Public Const item_Miscellaneous As Short = 9
    Public Const item_External_Power_Input As Short = 10
    Public Const item_Point_Description As Short = 40
    Public Const item_Output_Description As Short = 41
    Public Const item_User_Name As Short = 42
    Public Const item_TimeStamp As Short = 43
    Public Const item_Wireless_Device_Types_Input As Short = 46
    Public Const item_WSN_Transceiver_Configuration As Short = 47
    Public Const item_Wireless_Device_Types_Output As Short = 48
    Public Const item_Custom_Radio_Button As Short = 49
    Public Const item_Version As Short = 50
    Public Const item_Country_Code As Short = 55
    Public Const item_Account_Number As Short = 100
    ''' <summary>
    ''' These two share the numbers 1 and 2 with item_System and item_Communicator, so a Select Case
    ''' over item numbers cannot tell them apart.
    ''' </summary>
    Public Const item_Test_Report_HourMinute As Short = 1
    Public Const item_Automatic_Call_HourMinute As Short = 2
    Public Const item_Test_Report_Time As Short = 44
    Public Const item_Automatic_Call_Time As Short = 45

    Public Function Passcode(ByRef aPif As NET_RpsTLB.IPifDef) As String
        On Error GoTo Err_Renamed

        Dim iRet As Integer
        Dim iItemNo As Short
        Dim iSubItemNo As Short
        Dim iParamNo As Short
        Dim vItem As Object

        ' Reads item 1, sub-item 0, parameter 19 through the panel interface.
        iItemNo = 1
        iSubItemNo = 0
        iParamNo = 19
        With aPif
            iRet = .GetParam(iItemNo, iSubItemNo, iParamNo, vItem)
            ' A non-zero return code becomes the raised error number, so the handler logs it and
            ' the function returns Nothing.
            If iRet <> 0 Then
                Err.Raise(iRet)
            End If
        End With
        Passcode = CStr(vItem)

ErrResume:
        On Error Resume Next
        Exit Function

Err_Renamed:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "Passcode()", , , , , gWarningLevel)
            .AddlText = ""
            ' Unlike PifInsert and PifExtract, this handler also shows a message box to the user.
            .MsgBox_Renamed()
            .LogError()
        End With
        Resume ErrResume
        Resume
    End Function

    Public Function PifRegistryName() As String
        PifRegistryName = "EZ300"
    End Function

    Public Function PifFileName() As String
        PifFileName = "EZ300paneldefs"
    End Function

    ''' <summary>
    ''' Always returns Nothing, as does SetParamSpecial; callers get no special-case parameter from
    ''' this module.
    ''' </summary>
    Public Function GetParamSpecial(ByRef iItemNo As Short, ByRef iSubItemNo As Short, ByRef iParamNo As Short, ByRef PifData() As Byte, ByRef pif As clsPif) As clsPParam
        'EZ200 Don't have special case
    End Function

    Public Function SetParamSpecial(ByRef iItemNo As Short, ByRef iSubItemNo As Short, ByRef iParamNo As Short, ByRef PifData() As Byte, ByRef pif As clsPif, ByRef vNewValue As Object) As clsPParam
        'EZ200 Don't have special case
    End Function

    '===============================================================================
    Public Function PifInsert(ByRef ba() As Byte, ByRef PifData() As Byte, ByRef offset As Integer) As Integer
        ' Marshall data from a byte array to a data packet
        ' Inputs:
        '   ba() - the data array
        '   PifData() - the Packet Set
        '   offset - the first byte of data in the Packet Set
        ' Returns:
        '   0
        ' or
        '   non-zero error returns
        '---
        Dim i As Integer
        On Error GoTo Err_Renamed

        ' Move byte array to packet set
        For i = 0 To UBound(ba)
            ' If offset plus the length of ba runs past the end of PifData, an error is raised at
            ' the first byte that does not fit. Bytes before it are already written, and the
            ' handler returns the error number. An empty ba copies nothing and returns 0.
            PifData(offset + i) = ba(i)
        Next i
        PifInsert = 0

ErrResume:
        ' Resume Next here stops anything after the label from re-entering the handler.
        On Error Resume Next
        Exit Function

Err_Renamed:
        ' The error number becomes the return value and is only logged, with no message box, so
        ' callers must check for a non-zero result.
        PifInsert = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "PifInsert()", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume ErrResume
        Resume
    End Function
    ' End of Method PifInsert
    '===============================================================================

    '===============================================================================
    Public Function PifExtract(ByRef ba() As Byte, ByRef PifData() As Byte, ByRef offset As Integer) As Integer
        ' Marshall data from a data packet to a byte array
        ' Inputs:
        '   ba() - the empty data array
        '   PifData() - the Packet Set
        '   offset - the first byte of data in the Packet Set
        ' Returns:
        '   0
        ' or
        '   non-zero error returns
        '---
        Dim i As Integer
        On Error GoTo Err_Renamed

        ' Move packet set to byte array
        For i = 0 To UBound(ba)
            ' The same bounds rule as PifInsert applies. On failure ba is filled up to the failing
            ' index and keeps its old contents beyond it.
            ba(i) = PifData(offset + i)
        Next i
        PifExtract = 0

ErrResume:
        On Error Resume Next
        Exit Function

Err_Renamed:
        PifExtract = Err.Number
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , mcMODULE_NAME, "PifExtract()", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume ErrResume
        Resume
    End Function
    ' End of Method PifExtract
    '===============================================================================

    '===============================================================================
    Public Function PRSCheck(ByRef PifData() As Byte, ByRef pif As clsPif, ByRef CaseNo As Short, ByRef Page As Collection, ByRef Parameter As Collection, ByRef Item As Collection, ByRef Entry As Collection) As Integer
        ' Perform any Peripheral Recongnition System check.
        ' Inputs:
        '   PifData()
        '   pif       - pointer to the containing PanelInterface object
        '   CaseNo    - the case to be checked
        '   Page      - collection of PPage object Pages to be included for evaluation
        '   Parameter - collection of PParam object Parameters to be included for evaluation
        '   Item      - collection of PParam object Items to be included for evaluation
        '   Entry     - collection to receive PParam object Parameters to be included for evaluation
        ' Returns:
        '   0 (no PRS check for this panel)
        '---

    End Function
    '===============================================================================

    '===============================================================================
    Public Function GetCurrParam(ByRef ParamType As Object) As _IParamType
        ' Allocate the correct Parameter type object:
        ' Inputs:
        '   ParamType - the current Parameter type
        ' Returns:
        '   the Parameter type object, or Nothing for an unknown type
        '---
        ' Choose the Parameter type that we are retrieving
        Select Case ParamType
            ' This must list the same numbers and classes as LetCurrParam. Type 14 and any number
            ' outside 1 to 25 return Nothing.
            Case 1
                GetCurrParam = New clsMaskedValue
            Case 2
                GetCurrParam = New clsGeneralString
            Case 3
                GetCurrParam = New clsNibbleString0
            Case 4
                GetCurrParam = New clsNibbleString
            Case 5
                GetCurrParam = New clstime
            Case 6 'HEX
                GetCurrParam = New clsHexStringF
            Case 7
                GetCurrParam = New clsWSNDeviceTypeInput
            Case 8
                GetCurrParam = New clsTimestamp
            Case 9
                GetCurrParam = New clsVersion
            Case 10
                GetCurrParam = New clsRadioButton
            Case 11
                GetCurrParam = New clsAccountNumbers
            Case 12
                GetCurrParam = New clsWSNTranceiverConfiguration
            Case 13
                GetCurrParam = New clsWSNDeviceTypeOutput
            Case 15
                GetCurrParam = New clsUserPasscode
            Case 16
                GetCurrParam = New clsWirelessPointID
            Case 17
                GetCurrParam = New ClsID
            Case 18
                GetCurrParam = New clsCountryCode
            Case 19
                GetCurrParam = New clsUnicodeString
            Case 20
                GetCurrParam = New clsPhoneIPstring
            Case 21
                GetCurrParam = New clsExternalPowerInput
            Case 22
                GetCurrParam = New clsExternalPowerOutput
            Case 23
                GetCurrParam = New clsAlarmInput
            Case 24
                GetCurrParam = New clsCircuitStyle
            Case 25
                GetCurrParam = New clsPointtype
        End Select
    End Function
    '===============================================================================
    '===============================================================================
    Public Function LetCurrParam(ByRef ParamType As Object) As _IParamType
        ' Allocate the correct Parameter type object:
        ' Inputs:
        '   ParamType - the current Parameter type
        ' Returns:
        '   the Parameter type object, or Nothing for an unknown type
        '---
        ' Choose the Parameter type that we are retrieving
        Select Case ParamType
            ' This uses the same mapping as GetCurrParam; change both together.
            Case 1
                LetCurrParam = New clsMaskedValue
            Case 2
                LetCurrParam = New clsGeneralString
            Case 3
                LetCurrParam = New clsNibbleString0
            Case 4
                LetCurrParam = New clsNibbleString
            Case 5
                LetCurrParam = New clstime
            Case 6 'HEX
                LetCurrParam = New clsHexStringF
            Case 7
                LetCurrParam = New clsWSNDeviceTypeInput
            Case 8
                LetCurrParam = New clsTimestamp
            Case 9
                LetCurrParam = New clsVersion
            Case 10
                LetCurrParam = New clsRadioButton
            Case 11
                LetCurrParam = New clsAccountNumbers
            Case 12
                LetCurrParam = New clsWSNTranceiverConfiguration
            Case 13
                LetCurrParam = New clsWSNDeviceTypeOutput
            Case 15
                LetCurrParam = New clsUserPasscode
            Case 16
                LetCurrParam = New clsWirelessPointID
            Case 17
                LetCurrParam = New ClsID
            Case 18
                LetCurrParam = New clsCountryCode
            Case 19
                LetCurrParam = New clsUnicodeString
            Case 20
                LetCurrParam = New clsPhoneIPstring
            Case 21
                LetCurrParam = New clsExternalPowerInput
            Case 22
                LetCurrParam = New clsExternalPowerOutput
            Case 23
                LetCurrParam = New clsAlarmInput
            Case 24
                LetCurrParam = New clsCircuitStyle
            Case 25
                LetCurrParam = New clsPointtype
        End Select
    End Function
    '===============================================================================
End Module
'=====================================================================================================
''' <summary>
''' Handler created for clsEnum.maskedvalue by both factory functions.
''' </summary>
Class clsMaskedValue
    Implements _IParamType

    '=========================================================================
    Private Property _IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal Pif As clsPif) As Object Implements _IParamType.Value
        Get
            ' Returns:
            '   Returns the current value of the masked Parameter
            ' Inputs:
            '   pp - A reference to the current Parameter spec
            '           .ParamSize - the number of bytes in the output number
            '   PifData() - the Packet Set
            '-
            On Error GoTo Err_Renamed

            ' Standard Masked Parameter variables
            Dim Mask As Integer
            Dim shft As Short
            Dim ParamSize As Short
            Dim offset As Integer

            ' For shifting bytes into packets
            Dim n As Integer
            Dim i As Short
            Dim nRetVal As Object

            ' There is a return mask on a masked-parameter
            Dim ReturnValue As Integer

            ' Recover the location of the data; store on the stack
            ParamSize = pp.ParamSize
            offset = pp.offset

            ' Construct the byte array from the data and pack it into an Integer
            With pp
                Mask = HexValue(.Mask)
                GetLSB(Mask, shft)
                ' Retrieve the data from the packet set and shift it into place
                n = 0
                For i = 0 To ParamSize - 1
                    ' The byte at offset gets the largest shift, (ParamSize - 1) * 8 bits, so
                    ' bytes are read most significant first: bytes &H12 &H34 with ParamSize 2 give
                    ' n = &H1234.
                    n = n Or ShiftLL(PifData(offset + i), (ParamSize - 1 - i) * 8)
                Next i
                ' Bits outside the mask are cleared before the field is shifted down.
                ReturnValue = Mask And n
                ' Right shift the value in the field, removing the 0 bits
                ' from the LSB of the mask
                Select Case ParamSize
                    ' A ParamSize outside 1 to 4 leaves nRetVal as Nothing. The conversion happens
                    ' before the shift, so a two-byte field is taken unsigned, as a one-byte field
                    ' is: its masked, unshifted value can reach 65535.
                    Case 1
                        nRetVal = CType(ReturnValue, Byte)
                    Case 2
                        nRetVal = CType(ReturnValue, UShort)
                    Case 3, 4
                        nRetVal = ReturnValue
                End Select
                ShiftRight(shft, nRetVal)
                Return nRetVal
            End With

ErrResume:
            On Error Resume Next
            Exit Property

Err_Renamed:
            With gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsMaskedValue", "Value[Get]", , , , , gWarningLevel)
                ' The item, sub-item and parameter numbers are logged so the failing parameter can
                ' be found.
                .AddlText = "ISP=" & pp.ItemNo & "," & pp.SubItemNo & "," & pp.ParamNo
                .LogError()
            End With
            Resume ErrResume
            Resume
        End Get
        Set(ByVal Value As Object)
            ' Sets:
            '   the current value of the masked Parameter
            ' Inputs:
            '   pp - A reference to the current Parameter spec
            '           .ParamSize - the number of bytes in the output number
            '   PifData() - the Packet Set
            '   Value - the new value for this masked Parameter
            '-
            On Error GoTo Err_Renamed

            ''      Standard Masked Parameter variables
            Dim Mask As Integer
            Dim shft As Short
            Dim ParamSize As Short
            Dim offset As Integer

            'For shifting bytes into packets
            Dim n As Integer
            Dim i As Short
            Dim nTempValue As Object
            Dim sHex As String
            Dim s As String

            'Get the output value as a hex string
            Dim j As Short

            'Recover the location of the data; store on the stack
            ParamSize = pp.ParamSize
            offset = pp.offset

            ' Construct the byte array from the data and pack it into an Integer
            With pp
                Mask = HexValue(.Mask)
                GetLSB(Mask, shft)
                ' Retrieve the data from the packet set and shift it into place
                n = 0
                For i = 0 To ParamSize - 1
                    ' The current bytes are read first so that the bits outside the mask can be
                    ' written back unchanged.
                    n = n Or ShiftLL(PifData(offset + i), (ParamSize - 1 - i) * 8)
                Next i
                nTempValue = Value
                ' The new value is moved up into the mask position before it is merged.
                ShiftLeft(shft, nTempValue)

                ' Not binds tighter than And, and And tighter than Or, so this is (n And Not Mask)
                ' Or the shifted value. For example n = &H1234, Mask = &H0F0 and shifted value
                ' &H050 give &H1254.
                sHex = Hex(n And Not Mask Or nTempValue)
                s = New String("0"c, 2 * ParamSize)
                ' A negative result gives eight hex digits. Only the rightmost ParamSize * 2
                ' digits are kept, so the write never goes past the field.
                If (ParamSize * 2) < Len(sHex) Then
                    sHex = Mid(sHex, Len(sHex) - ParamSize * 2 + 1, ParamSize * 2)
                End If
                ' The digits are right-aligned in a zero-filled string: "254" with ParamSize 2
                ' becomes "0254".
                Mid(s, Len(s) - Len(sHex) + 1, Len(sHex)) = sHex
                j = 0
                For i = 0 To Len(s) - 1 Step 2
                    ' Each pair of digits is one byte, written most significant first to match the
                    ' read order, so "0254" stores &H02 then &H54.
                    PifData(offset + j) = CType(Val("&H" & Mid(s, i + 1, 2)), Byte)
                    j = j + 1
                Next i
            End With

ErrResume:
            On Error Resume Next
            Exit Property

Err_Renamed:
            With gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsMaskedValue", "Value[Let]", , , , , gWarningLevel)
                .AddlText = "ISP=" & pp.ItemNo & "," & pp.SubItemNo & "," & pp.ParamNo
                .LogError()
            End With
            Resume ErrResume
            Resume
        End Set
    End Property
End Class
' EOF clsMaskedValue.Value
'=========================================================================

Option Strict Off
Option Explicit On

''' <summary>
''' Shows and edits the circuit style of one input, stored in group 4 at SubItemNo + 65. The
''' device type in the same group at SubItemNo + 257 decides whether the style applies at all.
''' Handler created for clsEnum.CircuitStyle by both factory functions.
''' </summary>
Friend Class clsCircuitStyle
	Implements _IParamType
	
	' ----------------------------------------------------------------------------------------------
	'       Name:   Value[Get]
	'
	'       Type:   Property Get
	'
	'  Parameters:   pp as clsPParam - PifData() as byte - pif as clsPif
	'
	'    Returns:   The appropriate item text from the multistring.
	'
	'    Purpose:   Gets the string.
	'
	' ----------------------------------------------------------------------------------------------
	Private Property _IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
		Get
			
			' Any error is logged and the property then returns Nothing instead of text.
			On Error GoTo GrabError
			Dim PegObj As clsPegObj
            Dim CircuitStyle As Object
            Dim DeviceType As Object
            Dim subitmno As Short
			Dim DisableFlg As Boolean
			
			subitmno = pp.SubItemNo
			
			PegObj = New clsPegObj
			
			DisableFlg = False
			CircuitStyle = PegObj.GetParameterValue(4, 0, subitmno + 65, PifData, pif)
			DeviceType = PegObj.GetParameterValue(4, 0, subitmno + 257, PifData, pif)
			
            ' Only device type 0 can be hidden by the selected output. Types 8 and 9 always show
            ' the stored style.
            If DeviceType = 0 Then
                'Determines if PDE was disabled based on the selected output.
                DisableFlg = HideDSDialog(pp, PifData, pif)
            End If

            Select Case DeviceType
                Case 0, 8, 9

                    If DisableFlg = False Then
                        ' Stored styles 0 to 2 map to text. Any other stored value shows " - ".
                        Select Case CircuitStyle
                            Case 2
                                Return GetCircuitStyleStatus(2)
                            Case 1
                                Return GetCircuitStyleStatus(1)
                            Case 0
                                Return GetCircuitStyleStatus(0)
                            Case Else
                                Return " - "
                        End Select
                    Else
                        Return " - "
                    End If
                Case Else
                    Return " - "
            End Select
			
			PegObj = Nothing
			
GrabDone: 
			'UPGRADE_WARNING: On Error Resume Next statement does not resume execution on the same line as the statement after an error is trapped. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="C89C82E9-11ED-4737-9FB2-D5BA6FFF4865"'
			On Error Resume Next
			PegObj = Nothing
			Exit Property
			
GrabError: 
			With gErrObj
				.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsSC_Item26", "Value[Get]", , , , , gWarningLevel)
				.AddlText = ""
				.LogError()
			End With
			Resume GrabDone
			Resume
			
		End Get
	
	
	' ----------------------------------------------------------------------------------------------
	'       Name:   Value[Let]
	'
	'       Type:   Property Let
	'
	'  Parameters:   pp as clsPParam - PifData() as byte - pif as clsPif - NewValue as object
	'
	'    Returns:   <none>
	'
	'    Purpose:   Sets the PIF data.
	'
	' ----------------------------------------------------------------------------------------------
        Set(ByVal NewValue As Object)

            On Error GoTo SetError

            Dim PegObj As clsPegObj
            Dim CircuitStyle As Object
            Dim DeviceType As Short
            Dim CircuitStyleEZ200 As Object
            Dim cancel As Integer
            Dim DisableFlg As Boolean

            DisableFlg = False
            PegObj = New clsPegObj
            CircuitStyleEZ200 = New DSCustomDialogs.clsCircuitStyleEZ200
            DeviceType = PegObj.GetParameterValue(4, 0, pp.SubItemNo + 257, PifData, pif)
            CircuitStyle = PegObj.GetParameterValue(4, 0, pp.SubItemNo + 65, PifData, pif)

            If DeviceType = 0 Then
                'Determines if PDE was disabled based on the selected output.
                DisableFlg = HideDSDialog(pp, PifData, pif)
            End If

            ' For device types other than 0, 8 and 9, the style is reset to 0 and written
            ' without asking. When the dialog is hidden, cancel stays 0 and the stored style is
            ' written back unchanged.
            Select Case DeviceType
                Case 0, 8, 9

                    If DisableFlg = False Then
                        cancel = CircuitStyleEZ200.Display(DeviceType, CircuitStyle)
                    End If
                Case Else
                    CircuitStyle = 0 'default
            End Select
            ' A non-zero dialog result writes nothing and is passed on through lSetParamError.
            If cancel = 0 Then
                PegObj.SetParameter(4, 0, pp.SubItemNo + 65, PifData, pif, CircuitStyle)
            Else
                lSetParamError = cancel
            End If

SetDone:
            On Error Resume Next
            PegObj = Nothing
            Exit Property

SetError:
            With gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsSC_Item26", "Value[Let]", , , , , gWarningLevel)
                .AddlText = ""
                .LogError()
            End With
            Resume SetDone
            Resume

        End Set
    End Property
	
	
	''' <summary>
	''' Callers pass only 0 to 2. Index 3 passes the bound check but returns Nothing, because that
	''' slot is never filled. A negative index raises an error, which is logged, and the function
	''' also returns Nothing.
	''' </summary>
	Private Function GetCircuitStyleStatus(ByRef Index As Object) As String
		
		Dim ChoiceText(3) As String
		
		On Error GoTo gcError
		If Index > UBound(ChoiceText) Then
			Exit Function
		End If
		On Error GoTo gcError
		ChoiceText(0) = GetMultiString(546)
		ChoiceText(1) = GetMultiString(547)
		ChoiceText(2) = GetMultiString(548)
		GetCircuitStyleStatus = ChoiceText(Index)
		
gcDone: 
		On Error Resume Next
		Exit Function
		
gcError: 
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsAltCommConfiguration", "GetFunctionType", , , , , gWarningLevel)
			.AddlText = ""
			.LogError()
		End With
		Resume gcDone
		Resume
		
	End Function
	
	''' <summary>
	''' True means the circuit style does not apply, so the Get shows " - " and the Set skips the
	''' dialog. An exception raised here is handled by the calling property.
	''' </summary>
	Public Function HideDSDialog(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Boolean
		
		Dim DevTypeHas8 As Boolean
		Dim DevTypeHasOnboard As Boolean
		Dim iDeviceZone As Short
		Dim lWirelessID As Long
		Dim DeviceTypeInput As New clsWSNDeviceTypeInput
		Dim PegObj As clsPegObj
		Dim IntOutput As Boolean
		
		PegObj = New clsPegObj
		
		iDeviceZone = PegObj.GetParameterValue(4, 0, pp.SubItemNo + 33, PifData, pif)
		lWirelessID = PegObj.GetParameterValue(4, 0, pp.SubItemNo + 353, PifData, pif)
		
		' Inputs below 8 are hidden when CheckAvailableInputStatus reports true or a non-zero
		' value is stored at SubItemNo + 353.
		If pp.SubItemNo < 8 Then
			
			DevTypeHas8 = DeviceTypeInput.CheckAvailableInputStatus(pp, PifData, pif, 0)
			
			If Not lWirelessID = 0 Then
				IntOutput = True
			End If
			HideDSDialog = DevTypeHas8 Or IntOutput
			
		Else
            ' IntOutput is still False on this path, so it only counts if CheckDevicetypeOffBoard
            ' sets it. Otherwise the input is hidden whenever its device type is not off-board.
            DevTypeHasOnboard = Not DeviceTypeInput.CheckDevicetypeOffBoard(pp, PifData, pif, IntOutput, False) 'Refer the function to check if Device Type is in offboard code.
			HideDSDialog = DevTypeHasOnboard Or IntOutput
			
		End If
		
hdDone: 
		On Error Resume Next
		DeviceTypeInput = Nothing
		PegObj = Nothing
		Exit Function
		
hdError: 
		With gErrObj
			.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsAltCommConfiguration", "GetFunctionType", , , , , gWarningLevel)
			.AddlText = ""
			.LogError()
		End With
		Resume hdDone
		Resume
		
	End Function
End Class

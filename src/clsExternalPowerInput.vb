Option Strict Off
Option Explicit On

''' <summary>
''' Shows and edits external power monitoring for one input, stored in group 10 at SubItemNo + 2.
''' The setting only applies when the device type in group 4 at SubItemNo + 257 is 8.
''' Handler created for clsEnum.ExternalPowerInput by both factory functions.
''' </summary>
Friend Class clsExternalPowerInput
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
            Dim PowerMonitor As Object
            Dim DeviceType As Object
            Dim subitmno As Short
			
			subitmno = pp.SubItemNo
			
			PegObj = New clsPegObj
			
            PowerMonitor = PegObj.GetParameterValue(10, 0, subitmno + 2, PifData, pif)
            'UPGRADE_WARNING: Couldn't resolve default property of object DeviceType. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            DeviceType = PegObj.GetParameterValue(4, 0, subitmno + 257, PifData, pif)

            Select Case DeviceType
                Case 8
                    ' Stored values 0 and 1 map to text. Anything else shows " - ".
                    Select Case PowerMonitor
                        Case 1
                            Return GetPowerMonitorStatus(1)
                        Case 0
                            Return GetPowerMonitorStatus(0)
                        Case Else
                            Return " - "
                    End Select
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

            Dim PowerMonitor As Object
            Dim PegObj As clsPegObj
            Dim DeviceType As Short
            Dim ExternalPowerEZ200 As Object
            Dim cancel As Integer

            Dim iOutputNo As Integer

            PegObj = New clsPegObj

            ExternalPowerEZ200 = New DSCustomDialogs.clsExternalPowerInputEZ200
            DeviceType = PegObj.GetParameterValue(4, 0, pp.SubItemNo + 257, PifData, pif)

            PowerMonitor = PegObj.GetParameterValue(10, 0, pp.SubItemNo + 2, PifData, pif)

            ' For any device type but 8, the setting is reset to 0 and written without showing
            ' the dialog.
            Select Case DeviceType
                Case 8
                    cancel = ExternalPowerEZ200.Display(DeviceType, PowerMonitor)
                Case Else
                    PowerMonitor = 0 'default
            End Select

            ' A non-zero dialog result writes nothing and is passed on through lSetParamError.
            If cancel = 0 Then
                PegObj.SetParameter(10, 0, pp.SubItemNo + 2, PifData, pif, PowerMonitor)
                ' Group 40 at item SubItemNo, parameter 2, names the output that uses this input and
                ' decides whether a second location is written. Outputs 5 to 8 also write the
                ' setting to group 10 at that value + 31, so 6 writes parameter 37. Any other value
                ' writes only the first location.
                iOutputNo = PegObj.GetParameterValue(40, pp.SubItemNo, 2, PifData, pif)
                If iOutputNo > 4 And iOutputNo < 9 Then
                    PegObj.SetParameter(10, 0, iOutputNo + 31, PifData, pif, PowerMonitor)
                End If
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
	''' Index 2 passes the bound check but returns Nothing, because only slots 0 and 1 are filled.
	''' </summary>
	Private Function GetPowerMonitorStatus(ByRef Index As Object) As String
		
		Dim ChoiceText(2) As String
		
		On Error GoTo gcError
		If Index > UBound(ChoiceText) Then
			Exit Function
		End If
		On Error GoTo gcError
		ChoiceText(0) = GetMultiString(568)
		ChoiceText(1) = GetMultiString(569)
		GetPowerMonitorStatus = ChoiceText(Index)
		
gcDone: 
		'UPGRADE_WARNING: On Error Resume Next statement does not resume execution on the same line as the statement after an error is trapped. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="C89C82E9-11ED-4737-9FB2-D5BA6FFF4865"'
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
End Class

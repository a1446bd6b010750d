''' <summary>
''' Handler created for clsEnum.passcode by both factory functions.
''' The passcode is a string of digits stored as a hex string ending at F (clsHexStringF), so
''' "1234" in three bytes is 12 34 FF. Set refuses anything but digits (ERR_INVALID_PASSCODE) and
''' a length from 1 to pp.ParamSize * 2 digits (ERR_INVALID_PASSCODE_LENGTH), through lSetParamError.
''' </summary>
Class clsUserPasscode
	Implements _IParamType

	Private Property IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
		Get
			On Error GoTo ErrHandler
			IParamType_Value = New clsHexStringF().Value(pp, PifData, pif)
			Exit Property

ExitProc:
			On Error Resume Next
			Exit Property

ErrHandler:
			With gErrObj
				.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsUserPasscode", "Value[Get]", , , , , gWarningLevel)
				.AddlText = "ISP=" & pp.ItemNo & "," & pp.SubItemNo & "," & pp.ParamNo
				.LogError()
			End With
			Resume ExitProc
			Resume
		End Get
		Set(ByVal Value As Object)
			On Error GoTo ErrHandler
			Dim sPasscode As String = CStr(Value)
			Dim i As Short
			For i = 1 To Len(sPasscode)
				If Not Mid(sPasscode, i, 1) Like "[0-9]" Then Err.Raise(ERR_INVALID_PASSCODE)
			Next i
			If Len(sPasscode) < 1 Or Len(sPasscode) > pp.ParamSize * 2 Then Err.Raise(ERR_INVALID_PASSCODE_LENGTH)
			Dim oHexString As New clsHexStringF
			oHexString.Value(pp, PifData, pif) = sPasscode

ExitProc:
			On Error Resume Next
			Exit Property

ErrHandler:
			lSetParamError = Err.Number
			With gErrObj
				.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsUserPasscode", "Value[Let]", , , , , gWarningLevel)
				.AddlText = "ISP=" & pp.ItemNo & "," & pp.SubItemNo & "," & pp.ParamNo
				.LogError()
			End With
			Resume ExitProc
			Resume
		End Set
	End Property
End Class

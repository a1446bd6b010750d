''' <summary>
''' Handler created for clsEnum.time by both factory functions.
''' A time of day in two bytes: the hour (0-23) at pp.offset and the minute (0-59) after it. Get
''' returns "HH:mm"; Set takes any text CDate reads as a time, so "7:05" is stored as 07 05.
''' </summary>
Class clstime
	Implements _IParamType

	Private Property IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
		Get
			On Error GoTo ErrHandler
			IParamType_Value = Format(TimeSerial(PifData(pp.offset), PifData(pp.offset + 1), 0), "HH:mm")
			Exit Property

ExitProc:
			On Error Resume Next
			Exit Property

ErrHandler:
			With gErrObj
				.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clstime", "Value[Get]", , , , , gWarningLevel)
				.AddlText = "ISP=" & pp.ItemNo & "," & pp.SubItemNo & "," & pp.ParamNo
				.LogError()
			End With
			Resume ExitProc
			Resume
		End Get
		Set(ByVal Value As Object)
			On Error GoTo ErrHandler
			Dim dTime As Date = CDate(Value)
			PifData(pp.offset) = Hour(dTime)
			PifData(pp.offset + 1) = Minute(dTime)

ExitProc:
			On Error Resume Next
			Exit Property

ErrHandler:
			With gErrObj
				.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clstime", "Value[Let]", , , , , gWarningLevel)
				.AddlText = "ISP=" & pp.ItemNo & "," & pp.SubItemNo & "," & pp.ParamNo
				.LogError()
			End With
			Resume ExitProc
			Resume
		End Set
	End Property
End Class

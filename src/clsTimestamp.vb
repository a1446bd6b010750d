''' <summary>
''' Handler created for clsEnum.timestamp by both factory functions.
''' A date and time stored as the number of seconds since 2000-01-01 00:00:00, most significant
''' byte first over pp.ParamSize bytes. Get returns "yyyy-MM-dd HH:mm:ss"; Set takes any text CDate
''' reads, so "2000-01-01 00:01:00" is stored as 00 00 00 3C.
''' </summary>
Class clsTimestamp
	Implements _IParamType

	Private Property IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
		Get
			On Error GoTo ErrHandler
			Dim dSeconds As Double = 0
			Dim i As Short
			For i = 0 To pp.ParamSize - 1
				dSeconds = dSeconds * 256 + PifData(pp.offset + i)
			Next i
			IParamType_Value = Format(DateAdd(DateInterval.Second, dSeconds, #1/1/2000#), "yyyy-MM-dd HH:mm:ss")
			Exit Property

ExitProc:
			On Error Resume Next
			Exit Property

ErrHandler:
			With gErrObj
				.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsTimestamp", "Value[Get]", , , , , gWarningLevel)
				.AddlText = "ISP=" & pp.ItemNo & "," & pp.SubItemNo & "," & pp.ParamNo
				.LogError()
			End With
			Resume ExitProc
			Resume
		End Get
		Set(ByVal Value As Object)
			On Error GoTo ErrHandler
			Dim dSeconds As Double = DateDiff(DateInterval.Second, #1/1/2000#, CDate(Value))
			Dim i As Short
			For i = pp.ParamSize - 1 To 0 Step -1
				PifData(pp.offset + i) = dSeconds Mod 256
				dSeconds = Int(dSeconds / 256)
			Next i

ExitProc:
			On Error Resume Next
			Exit Property

ErrHandler:
			With gErrObj
				.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsTimestamp", "Value[Let]", , , , , gWarningLevel)
				.AddlText = "ISP=" & pp.ItemNo & "," & pp.SubItemNo & "," & pp.ParamNo
				.LogError()
			End With
			Resume ExitProc
			Resume
		End Set
	End Property
End Class

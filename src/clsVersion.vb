''' <summary>
''' Handler created for clsEnum.version. Its Value property is write-only.
''' A version held as one number per byte over pp.ParamSize bytes. Get joins them with dots, so
''' 01 02 00 reads "1.2.0"; Set stores each dotted part in its byte, and missing parts as 0. A part
''' that is no byte, or a part too many, is refused and nothing is written.
''' </summary>
Class clsVersion
	Implements _IParamType

	Private Property IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
		Get
			On Error GoTo ErrHandler
			Dim sVersion As String = CStr(PifData(pp.offset))
			Dim i As Short
			For i = 1 To pp.ParamSize - 1
				sVersion = sVersion & "." & PifData(pp.offset + i)
			Next i
			IParamType_Value = sVersion
			Exit Property

ExitProc:
			On Error Resume Next
			Exit Property

ErrHandler:
			With gErrObj
				.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsVersion", "Value[Get]", , , , , gWarningLevel)
				.AddlText = "ISP=" & pp.ItemNo & "," & pp.SubItemNo & "," & pp.ParamNo
				.LogError()
			End With
			Resume ExitProc
			Resume
		End Get
		Set(ByVal Value As Object)
			On Error GoTo ErrHandler
			Dim sParts() As String = Split(CStr(Value), ".")
			Dim bVersion(pp.ParamSize - 1) As Byte
			Dim i As Short
			For i = 0 To UBound(sParts)
				bVersion(i) = CByte(sParts(i))
			Next i
			bVersion.CopyTo(PifData, pp.offset)

ExitProc:
			On Error Resume Next
			Exit Property

ErrHandler:
			With gErrObj
				.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsVersion", "Value[Let]", , , , , gWarningLevel)
				.AddlText = "ISP=" & pp.ItemNo & "," & pp.SubItemNo & "," & pp.ParamNo
				.LogError()
			End With
			Resume ExitProc
			Resume
		End Set
	End Property
End Class

''' <summary>
''' Handler created for clsEnum.version. Its Value property is write-only.
''' </summary>
Class clsVersion
	Implements _IParamType

	Private WriteOnly Property IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
		Set(ByVal Value As Object)

		End Set
	End Property
End Class

''' <summary>
''' A class, not the interface. The factories type their handlers as _IParamType.
''' </summary>
Class IParamType
	Implements _IParamType


	Public Property Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
		Get


		End Get
		Set(ByVal Value As Object)


		End Set
	End Property
End Class

Option Strict Off
Option Explicit On
''' <summary>
''' Parameter handler implementing _IParamType with a write-only Value property.
''' </summary>
Class clsPhoneNumbers
	Implements _IParamType

	Private WriteOnly Property IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
		Set(ByVal Value As Object)
			
		End Set
	End Property
End Class

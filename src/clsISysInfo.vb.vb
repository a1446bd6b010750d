Option Strict Off
Option Explicit On
''' <summary>
''' Handler created for clsEnum.accountnumbers by GetCurrParam and LetCurrParam.
''' </summary>
Class clsAccountNumbers
	Implements _IParamType

	Private WriteOnly Property IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
		Set(ByVal Value As Object)
			
		End Set
	End Property
End Class

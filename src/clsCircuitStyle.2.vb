''' <summary>
''' Handler created for clsEnum.CircuitStyle by both factory functions.
''' </summary>
Class clsCircuitStyle
	Implements _IParamType
End Class

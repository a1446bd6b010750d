''' <summary>
''' Handler created for clsEnum.ExternalPowerInput by both factory functions.
''' </summary>
Class clsExternalPowerInput
	Implements _IParamType
End Class

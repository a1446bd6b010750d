''' <summary>
''' Handler created for clsEnum.ExternalpowerOutput by both factory functions.
''' </summary>
Class clsExternalPowerOutput
	Implements _IParamType
End Class

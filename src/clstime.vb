''' <summary>
''' Handler created for clsEnum.time by both factory functions.
''' </summary>
Class clstime
	Implements _IParamType
End Class

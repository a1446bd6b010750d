''' <summary>
''' Handler created for clsEnum.Wirelessconfig by both factory functions.
''' </summary>
Class clsWSNTranceiverConfiguration
	Implements _IParamType
End Class

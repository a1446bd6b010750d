''' <summary>
''' Handler created for clsEnum.Wirelessinput by both factory functions.
''' </summary>
Class clsWSNDeviceTypeInput
	Implements _IParamType
End Class

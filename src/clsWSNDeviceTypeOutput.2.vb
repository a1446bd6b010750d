''' <summary>
''' Handler created for clsEnum.Wirelessoutput by both factory functions.
''' </summary>
Class clsWSNDeviceTypeOutput
	Implements _IParamType
End Class

''' <summary>
''' Handler created for clsEnum.passcode by both factory functions.
''' </summary>
Class clsUserPasscode
	Implements _IParamType
End Class

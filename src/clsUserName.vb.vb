Option Strict Off
Option Explicit On
''' <summary>
''' Handler created for clsEnum.ID by both factory functions.
''' </summary>
Class ClsID
	Implements _IParamType

End Class

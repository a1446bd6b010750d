Option Strict Off
Option Explicit On

Imports NET_PDEZ200.clsEnum
Imports Microsoft.Win32
''' <summary>
''' Handler created for clsEnum.generalstring by both factory functions.
''' </summary>
Class clsGeneralString
	Implements _IParamType
End Class

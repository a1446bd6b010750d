Option Strict Off
Option Explicit On
''' <summary>
''' Handler created for clsEnum.hexstringf by both factory functions.
''' </summary>
Class clsHexStringF
	Implements _IParamType
End Class

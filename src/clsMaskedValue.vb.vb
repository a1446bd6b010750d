Option Strict Off
Option Explicit On
Imports NET_PDEZ200.ITEMNO
Imports NET_PDEZ200.PAGENAME
Imports NET_PDEZ200.PARAMNAME
Imports NET_PDEZ200.clsEnum

''' <summary>
''' Handler created for clsEnum.maskedvalue by both factory functions.
''' </summary>
Class clsMaskedValue
	Implements _IParamType
End Class

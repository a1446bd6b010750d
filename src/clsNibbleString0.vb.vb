Option Strict Off
Option Explicit On
Imports NET_PDEZ200.ITEMNO
Imports NET_PDEZ200.PAGENAME
Imports NET_PDEZ200.PARAMNAME
Imports NET_PDEZ200.clsEnum
''' <summary>
''' Handler created for clsEnum.nibblestring0 by both factory functions.
''' </summary>
Class clsNibbleString0
	Implements _IParamType
End Class

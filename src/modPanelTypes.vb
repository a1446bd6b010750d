' Panel type codes as an enum; pnlEZ200 has the value 56.
Option Explicit On 
Module modPanelTypes
	Enum ePanelType
        pnlEZ200 = 56
	End Enum
End Module

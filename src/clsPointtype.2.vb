''' <summary>
''' Handler for clsEnum.Pointtype. The codes below are point type numbers, not in numeric order.
''' </summary>
Class clsPointtype
	Implements _IParamType

	Private Const WIRED_INPUT As Short = 0
	Private Const RELAY_INPUT As Short = 8
	Private Const FIRE_VERIFIED_POINT As Short = 5
End Class

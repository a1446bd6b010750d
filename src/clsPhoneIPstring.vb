Public Class clsPhoneIPstring
	Implements _IParamType

	''' <summary>
	''' Maps IP address fragment 0-3 to its error code. Any other fragment number returns 0.
	''' </summary>
	Private Function GetErrorNumber(ByVal iFragmentNo As Integer) As Long
		Select Case iFragmentNo
			Case 0
				GetErrorNumber = ERR_INVALID_IP_ADDR1
			Case 1
				GetErrorNumber = ERR_INVALID_IP_ADDR2
			Case 2
				GetErrorNumber = ERR_INVALID_IP_ADDR3
			Case 3
				GetErrorNumber = ERR_INVALID_IP_ADDR4
		End Select
	End Function
End Class

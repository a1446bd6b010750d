' Reads an account value and a length setting from the parameter data through a clsPegObj helper,
' fits the account to that length, and returns it as a one-element string array. Any error is
' logged through gErrObj at gWarningLevel before the getter exits.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Friend Class clsAccountNumbers
	Implements _IParamType
	
	Private Property _IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
		Get
			
			Dim objPegObj As clsPegObj
			'UPGRADE_NOTE: strReturn was upgraded to strReturn_Renamed. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
			Dim strReturn_Renamed(0) As String 'Return array
			Dim strAccount As String
			Dim strLen As String
			
			On Error GoTo LocalError
			
			objPegObj = New clsPegObj
			
			strAccount = objPegObj.GetParameterValue(1, 0, 1, PifData, pif)
			strLen = objPegObj.GetParameterValue(1, 0, 42, PifData, pif)
			
			' With Option Strict Off the string is compared as a number. A length of 4 keeps the
			' last four characters, so "123456" becomes "3456".
			If strLen = 4 Then
				strAccount = VB.Right(strAccount, 4)
			ElseIf strLen = 6 And Len(strAccount) = 4 Then
				strAccount = "00" & strAccount
			End If
			
			strReturn_Renamed(0) = strAccount
			
			'UPGRADE_WARNING: Couldn't resolve default property of object _IParamType_Value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			_IParamType_Value = VB6.CopyArray(strReturn_Renamed)
			
			Exit Property
LocalExit: 
			On Error Resume Next
			objPegObj = Nothing
			Exit Property
LocalError: 
            With gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsAccountNumbers", "Value[Get]", , , , , gWarningLevel)
                .AddlText = ""
                .LogError()
            End With
            ' The helper is released and the property exits without assigning a return value.
            Resume LocalExit
            Resume
		End Get
		Set(ByVal value As Object)
			
		End Set
	End Property
End Class

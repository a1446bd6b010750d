' Turns a parameter's type code into the handler object that reads or writes that parameter's
' bytes, and names the item numbers and fixed sizes the panel definitions use. GetCurrParam and
' LetCurrParam map the same type codes to the same handler classes, so reading and writing a
' parameter always go through one encoding. For example, clsEnum.time yields a clstime, which
' stores an hour byte followed by a minute byte. PifRegistryName and PifFileName give the fixed
' names under which the definitions are stored.
Option Strict Off
Option Explicit On

Module modLocal

	Private Const mcMODULE_NAME As String = "modLocal"

	''' <summary>
	''' This holds the same text as modGeneral's XML constant, so the two compare equal.
	''' </summary>
	Public Const IMPORT_TYPE As String = "XML"

	'' IMPORTANT: THE FOLLOWING CONSTANTS MUST NOT BE CHANGED!
	'' Minimum block sizes. These values are an EZ300 specific item.
	Public Const FIRST_BLKSIZE As Short = 172
	Public Const DEFAULT_BLKSIZE As Short = 195
	Public Const LAST_BLKSIZE As Short = 196

	Public Const PRS_CHECK_COUNT As Short = 0

	''' <summary>
	''' The item numbers run 0 to 10 with no 5, then 40 to 50 with gaps, then 55 and 100.
	''' </summary>
	Public Const item_Version_Info As Short = 0 '//0
	Public Const item_System As Short = 1 '//1
	Public Const item_Communicator As Short = 2 '//2
	Public Const item_Report_Routing As Short = 3 '// 3
	Public Const item_Point_Programming As Short = 4 '//4

	Public Const item_Control_Center As Short = 6 '//6
	Public Const item_User_Configuration As Short = 7 '//7
	Public Const item_Output_Programming As Short = 8 '//8
	Public Const item_Miscellaneous As Short = 9 '//9
	Public Const item_External_Power_Input As Short = 10 '//10

	Public Const item_Point_Description As Short = 40 '//40
	Public Const item_Output_Description As Short = 41 '//41
	Public Const item_User_Name As Short = 42 '//42
	Public Const item_TimeStamp As Short = 43 '// 43
	Public Const item_Wireless_Device_Types_Input As Short = 46 '// 46
	Public Const item_WSN_Transceiver_Configuration As Short = 47 '// 47
	Public Const item_Wireless_Device_Types_Output As Short = 48 '// 48
	Public Const item_Custom_Radio_Button As Short = 49
	Public Const item_Version As Short = 50 '// 50
	Public Const item_Country_Code As Short = 55
	Public Const item_Account_Number As Short = 100

	''' <summary>
	''' The values 1 and 2 are also held by item_System and item_Communicator, so a number compared
	''' against both sets cannot tell them apart.
	''' </summary>
	Public Const item_Test_Report_HourMinute As Short = 1
	Public Const item_Automatic_Call_HourMinute As Short = 2
	Public Const item_Test_Report_Time As Short = 44
	Public Const item_Automatic_Call_Time As Short = 45

	'*************************************************************************************
#Region "Public Functions"
	'*************************************************************************************

	Public Function PifRegistryName() As String

		' This is fixed text with no path or extension.
		PifRegistryName = "EZ300"

	End Function

	Public Function PifFileName() As String

		PifFileName = "EZ300paneldefs"

	End Function

	''' <summary>
	''' The body is empty, so the function returns Nothing and leaves its ByRef arguments unchanged.
	''' </summary>
	Public Function GetParamSpecial(ByRef iItemNo As Short, ByRef iSubItemNo As Short, ByRef iParamNo As Short, ByRef PifData() As Byte, ByRef pif As clsPif) As clsPParam


	End Function

	Public Function SetParamSpecial(ByRef iItemNo As Short, ByRef iSubItemNo As Short, ByRef iParamNo As Short, ByRef PifData() As Byte, ByRef pif As clsPif, ByRef vNewValue As Object) As clsPParam

	End Function

	''' <summary>
	''' The body is empty, so the function returns 0, the same value as PRS_CHECK_COUNT.
	''' </summary>
	Public Function PRSCheck(ByRef PifData() As Byte, ByRef pif As clsPif, ByRef CaseNo As Short, ByRef Page As Collection, ByRef Parameter As Collection, ByRef Item As Collection, ByRef Entry As Collection) As Integer

	End Function
	'*************************************************************************************
#End Region


#Region "Protected Functions - So descendants can override their ancestor's behavior as required"
	'*************************************************************************************

	Public Function GetCurrParam(ByRef ParamType As Object) As _IParamType
		' ParamType is an Object, so the match against each clsEnum member is late-bound. An
		' unmatched code leaves the result Nothing, and the caller's first Value access then
		' fails. Each call creates a new handler, so no state carries over between parameters. For
		' example, clsEnum.passcode yields a clsUserPasscode, which reads through clsHexStringF.
		Select Case ParamType
			Case clsEnum.maskedvalue
				GetCurrParam = New clsMaskedValue
			Case clsEnum.generalstring
				GetCurrParam = New clsGeneralString
			Case clsEnum.nibblestring0
				GetCurrParam = New clsNibbleString0
			Case clsEnum.nibblestring
				GetCurrParam = New clsNibbleString
			Case clsEnum.time
				GetCurrParam = New clstime
			Case clsEnum.hexstringf
				GetCurrParam = New clsHexStringF
			Case clsEnum.Wirelessinput
				GetCurrParam = New clsWSNDeviceTypeInput
			Case clsEnum.timestamp
				GetCurrParam = New clsTimestamp
			Case clsEnum.version
				GetCurrParam = New clsVersion
			Case clsEnum.radiobutn
				GetCurrParam = New clsRadioButton
			Case clsEnum.accountnumbers
				GetCurrParam = New clsAccountNumbers
			Case clsEnum.Wirelessconfig
				GetCurrParam = New clsWSNTranceiverConfiguration
			Case clsEnum.Wirelessoutput
				GetCurrParam = New clsWSNDeviceTypeOutput
			Case clsEnum.passcode
				GetCurrParam = New clsUserPasscode
			Case clsEnum.pointid
				GetCurrParam = New clsWirelessPointID
			Case clsEnum.ID
				GetCurrParam = New ClsID
			Case clsEnum.coutrycode
				GetCurrParam = New clsCountryCode
			Case clsEnum.UnicodeString
				GetCurrParam = New clsUnicodeString
			Case clsEnum.phoneipstring
				GetCurrParam = New clsPhoneIPstring
			Case clsEnum.ExternalPowerInput
				GetCurrParam = New clsExternalPowerInput
			Case clsEnum.ExternalpowerOutput
				GetCurrParam = New clsExternalPowerOutput
			Case clsEnum.AlarmInput
				GetCurrParam = New clsAlarmInput
			Case clsEnum.CircuitStyle
				GetCurrParam = New clsCircuitStyle
			Case clsEnum.Pointtype
				GetCurrParam = New clsPointtype
		End Select
	End Function

	''' <summary>
	''' This must stay case-for-case identical to GetCurrParam, or a value written with one encoding
	''' would be read back with another. Like GetCurrParam, it returns Nothing for an unlisted code.
	''' </summary>
	Public Function LetCurrParam(ByRef ParamType As Object) As _IParamType
		Select Case ParamType
			Case clsEnum.maskedvalue
				LetCurrParam = New clsMaskedValue
			Case clsEnum.generalstring
				LetCurrParam = New clsGeneralString
			Case clsEnum.nibblestring0
				LetCurrParam = New clsNibbleString0
			Case clsEnum.nibblestring
				LetCurrParam = New clsNibbleString
			Case clsEnum.time
				LetCurrParam = New clstime
			Case clsEnum.hexstringf
				LetCurrParam = New clsHexStringF
            Case clsEnum.Wirelessinput
                LetCurrParam = New clsWSNDeviceTypeInput
            Case clsEnum.timestamp
				LetCurrParam = New clsTimestamp
			Case clsEnum.version
				LetCurrParam = New clsVersion
			Case clsEnum.radiobutn
				LetCurrParam = New clsRadioButton
			Case clsEnum.accountnumbers
				LetCurrParam = New clsAccountNumbers
			Case clsEnum.Wirelessconfig
				LetCurrParam = New clsWSNTranceiverConfiguration
            Case clsEnum.Wirelessoutput
                LetCurrParam = New clsWSNDeviceTypeOutput
            Case clsEnum.passcode
				' This setter accepts only digits, from 1 to twice ParamSize of them. A 3-byte
				' parameter therefore takes at most 6 digits, and "1234" is written as 12 34 FF.
				LetCurrParam = New clsUserPasscode
			Case clsEnum.pointid
				LetCurrParam = New clsWirelessPointID
			Case clsEnum.ID
				LetCurrParam = New ClsID
			Case clsEnum.coutrycode
				LetCurrParam = New clsCountryCode
			Case clsEnum.UnicodeString
				LetCurrParam = New clsUnicodeString
			Case clsEnum.phoneipstring
				LetCurrParam = New clsPhoneIPstring
			Case clsEnum.ExternalPowerInput
				LetCurrParam = New clsExternalPowerInput
			Case clsEnum.ExternalpowerOutput
				LetCurrParam = New clsExternalPowerOutput
			Case clsEnum.AlarmInput
				LetCurrParam = New clsAlarmInput
			Case clsEnum.CircuitStyle
				LetCurrParam = New clsCircuitStyle
			Case clsEnum.Pointtype
				LetCurrParam = New clsPointtype
		End Select

	End Function

	'******************************************************************************************
#End Region

End Module

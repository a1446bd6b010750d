''' <summary>
''' Handler created for clsEnum.AlarmInput by both factory functions.
''' </summary>
Class clsAlarmInput
	Implements _IParamType
End Class

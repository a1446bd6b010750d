''' <summary>
''' Handler created for clsEnum.timestamp by both factory functions.
''' </summary>
Class clsTimestamp
	Implements _IParamType
End Class

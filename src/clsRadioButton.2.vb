''' <summary>
''' Handler created for clsEnum.radiobutn by both factory functions.
''' </summary>
Class clsRadioButton
	Implements _IParamType
End Class

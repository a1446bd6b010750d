Class clsCountryCode
	Implements _IParamType

	''' <summary>
	''' Returns the country code definition base name, with no extension.
	''' </summary>
	Public Function CountryCodeFileName() As String

		CountryCodeFileName = "EZ200CountryCodedefs"

	End Function
End Class

' Stand-in for Microsoft.VisualBasic.Compatibility.VB6 (the VB6 compatibility library, not to be
' had here): Format and CopyArray only, handed on to the Visual Basic run-time.
Imports Microsoft.VisualBasic

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support
        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            Return Strings.Format(Expression, Style)
        End Function

        ''' <summary>
        ''' Returns a shallow copy of the array, so the caller's changes do not reach the source.
        ''' </summary>
        Public Function CopyArray(ByVal Source As System.Array) As System.Array
            Return CType(Source.Clone(), System.Array)
        End Function
    End Module

End Namespace

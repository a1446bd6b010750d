' Stand-in for NET_MultiString.clsMultiString, the host's table of display strings.
' GetMultiStringPD looks the index up in MultiString.txt beside this assembly: one
' "index=text" line per string, holding only the indexes the plug-in uses.
Imports System.Collections.Generic
Imports System.IO

Namespace NET_MultiString

    Public Class clsMultiString
        Private Shared ReadOnly s_Table As Dictionary(Of Integer, String) = LoadTable()

        Public Function GetMultiStringPD(ByVal Index As Short) As String
            Dim sText As String = Nothing
            If Not s_Table.TryGetValue(Index, sText) Then
                Throw New KeyNotFoundException("No string " & Index & " in MultiString.txt")
            End If
            Return sText
        End Function

        Private Shared Function LoadTable() As Dictionary(Of Integer, String)
            Dim table As New Dictionary(Of Integer, String)
            Dim sFile As String = Path.Combine(Path.GetDirectoryName(GetType(clsMultiString).Assembly.Location), "MultiString.txt")
            For Each sLine As String In File.ReadAllLines(sFile)
                Dim iEq As Integer = sLine.IndexOf("="c)
                If iEq > 0 Then table(CInt(sLine.Substring(0, iEq))) = sLine.Substring(iEq + 1)
            Next
            Return table
        End Function
    End Class

End Namespace

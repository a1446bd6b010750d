' Stand-in for ZonePointNotes.Application, another program that keeps notes beside the data file;
' clsPif creates it with CreateObject and saves it after the data. Here Save only counts.
Namespace ZonePointNotes

    Public Class Application
        Public Shared SaveCount As Integer

        Public Sub Save()
            SaveCount += 1
        End Sub
    End Class

End Namespace

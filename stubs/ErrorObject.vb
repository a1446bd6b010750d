' Stand-in for ErrorObject.clsErrorObject, the host's error log (gErrObj). Add records an error,
' LogError appends it as one line to AppErrorFile, MsgBox_Renamed shows it in a message box.
Imports System.IO
Imports Microsoft.VisualBasic

Namespace ErrorObject

    Public Class clsErrorObject
        Public AppName As String
        Public AppVersion As String
        Public WarningLevel As Short
        Public AppErrorFile As String
        Public FileSection As String
        Public AddlText As String

        Private m_sNumber As String
        Private m_sWhen As String
        Private m_sModule As String
        Private m_sProcedure As String
        Private m_iLevel As Short

        ''' <summary>
        ''' The callers pass the number, date, time, module, procedure and warning level by
        ''' position and leave the other slots empty.
        ''' </summary>
        Public Sub Add(ByVal Number As String, Optional ByVal Description As Object = Nothing, Optional ByVal Source As Object = Nothing, Optional ByVal HelpFile As Object = Nothing, Optional ByVal ErrDate As Object = Nothing, Optional ByVal ErrTime As Object = Nothing, Optional ByVal HelpContext As Object = Nothing, Optional ByVal ModuleName As String = "", Optional ByVal ProcedureName As String = "", Optional ByVal Extra1 As Object = Nothing, Optional ByVal Extra2 As Object = Nothing, Optional ByVal Extra3 As Object = Nothing, Optional ByVal Extra4 As Object = Nothing, Optional ByVal Level As Short = 0)
            m_sNumber = Number
            m_sWhen = Format(ErrDate, "yyyy-MM-dd") & " " & Format(ErrTime, "HH:mm:ss")
            m_sModule = ModuleName
            m_sProcedure = ProcedureName
            m_iLevel = Level
        End Sub

        Public Sub LogError()
            File.AppendAllText(AppErrorFile, Describe() & Environment.NewLine)
        End Sub

        Public Sub MsgBox_Renamed()
            MsgBox(Describe(), MsgBoxStyle.Exclamation, AppName)
        End Sub

        Public Sub Clear()
            m_sNumber = ""
            m_sModule = ""
            m_sProcedure = ""
            AddlText = ""
        End Sub

        Private Function Describe() As String
            Return m_sWhen & " [" & FileSection & "] " & AppName & " " & AppVersion & " " & m_sModule & "." & m_sProcedure & " error " & m_sNumber & " level " & m_iLevel & " " & AddlText
        End Function
    End Class

End Namespace

Imports Microsoft.Win32

''' <summary>
''' What every test starts from: the RPS\Setup registry values pointing at folders the test owns,
''' a data folder of its own, and a timer that answers the dialogs and message boxes the test
''' expects and closes (and reports) any other, so that no test can hang.
''' </summary>
Public MustInherit Class PifTestBase
    Implements IDisposable

    Protected ReadOnly BinDir As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c)
    Protected ReadOnly DataDir As String = Path.Combine(Path.GetTempPath(), "pdez200-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_Timer As New Timer With {.Interval = 50}
    Private ReadOnly m_Answers As New Queue(Of KeyValuePair(Of String, Action(Of Form)))
    Private ReadOnly m_Unexpected As New List(Of String)

    Protected Sub New()
        Directory.CreateDirectory(DataDir)
        SetSetup(BinDir, BinDir)
        AddHandler m_Timer.Tick, AddressOf AnswerForms
        m_Timer.Start()
    End Sub

    ''' <summary>Points RPSPath and PifDataDir at the given folders, as the host's installation does.</summary>
    Protected Shared Sub SetSetup(ByVal sRpsPath As String, ByVal sPifDataDir As String)
        Using key As RegistryKey = Registry.LocalMachine.CreateSubKey("Software\Ixdalin\RPS\Setup")
            key.SetValue("RPSPath", sRpsPath)
            key.SetValue("PifDataDir", sPifDataDir)
            key.SetValue("WarningLevel", "5")
        End Using
    End Sub

    ''' <summary>A new clsPif with a new data file of its own loaded from the template.</summary>
    Protected Function NewLoadedPif(Optional ByVal sName As String = "panel.dat") As clsPif
        Dim pif As New clsPif
        Assert.Equal(0, pif.LoadPIF(Path.Combine(DataDir, sName)))
        Return pif
    End Function

    Protected Shared Function GetValue(ByVal pif As clsPif, ByVal i As Short, ByVal s As Short, ByVal p As Short) As Object
        Dim vValue As Object = Nothing
        Assert.Equal(0, pif.GetParam(i, s, p, vValue))
        Return vValue
    End Function

    Protected Shared Function Offset(ByVal pif As clsPif, ByVal i As Short, ByVal s As Short, ByVal p As Short) As Integer
        Dim vValue As Object = Nothing
        Assert.Equal(0, pif.GetPOffset(i, s, p, vValue))
        Return CInt(vValue)
    End Function

    ''' <summary>The error file's lines that this test's run added.</summary>
    Protected ReadOnly Property ErrorLog() As String
        Get
            Dim sFile As String = Path.GetFullPath("Pif.err")
            If Not File.Exists(sFile) Then Return ""
            Return File.ReadAllText(sFile).Substring(CInt(Math.Min(m_lLogStart, New FileInfo(sFile).Length)))
        End Get
    End Property
    Private ReadOnly m_lLogStart As Long = If(File.Exists("Pif.err"), New FileInfo("Pif.err").Length, 0)

    ''' <summary>
    ''' The next form whose title is sTitle is answered by setting the named NumericUpDown values
    ''' (name, value, name, value ...) and clicking the button sButton ("OK", "Cancel", "Yes", "No").
    ''' </summary>
    Protected Sub Answer(ByVal sTitle As String, ByVal sButton As String, ByVal ParamArray values() As Object)
        m_Answers.Enqueue(New KeyValuePair(Of String, Action(Of Form))(sTitle,
            Sub(form As Form)
                For n As Integer = 0 To values.Length - 1 Step 2
                    CType(form.Controls.Find(CStr(values(n)), True)(0), NumericUpDown).Value = CDec(values(n + 1))
                Next
                Dim button As Button = form.Controls.OfType(Of Button)().First(Function(b) b.Text.Replace("&", "") = sButton)
                button.PerformClick()
            End Sub))
    End Sub

    Private Sub AnswerForms(ByVal sender As Object, ByVal e As EventArgs)
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If Not form.Visible Then Continue For
            If m_Answers.Count > 0 AndAlso m_Answers.Peek().Key = form.Text Then
                m_Answers.Dequeue().Value.Invoke(form)
            Else
                m_Unexpected.Add(form.Text)
                form.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Timer.Stop()
        m_Timer.Dispose()
        Try
            Directory.Delete(DataDir, True)
        Catch ex As IOException
        End Try
        Assert.Empty(m_Unexpected)
        Assert.Empty(m_Answers)
    End Sub

End Class

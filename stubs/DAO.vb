' Stand-in for DAO, the Jet database engine (not to be had here): the members the plug-in calls,
' handed on to SQLite through Mono.Data.Sqlite. The .mdb path is opened as a SQLite file that
' must already exist.
Imports System.Data
Imports System.IO
Imports Mono.Data.Sqlite

Namespace DAO

    Public Class DBEngine
        Public Function OpenDatabase(ByVal Name As String) As Database
            Dim sPath As String = Name.Replace("\"c, "/"c)
            If Not File.Exists(sPath) Then Throw New FileNotFoundException("Database not found", sPath)
            Return New Database(sPath)
        End Function
    End Class

    Public Class Database
        Private ReadOnly m_Connection As SqliteConnection

        Friend Sub New(ByVal sPath As String)
            m_Connection = New SqliteConnection("Data Source=" & sPath & ";FailIfMissing=True")
            m_Connection.Open()
        End Sub

        ''' <summary>
        ''' Runs the query and returns all its rows.
        ''' </summary>
        Public Function OpenRecordset(ByVal Sql As String) As Recordset
            Dim table As New DataTable
            Using command As New SqliteCommand(Sql, m_Connection)
                Using reader As SqliteDataReader = command.ExecuteReader()
                    table.Load(reader)
                End Using
            End Using
            Return New Recordset(table)
        End Function

        Public Sub Close()
            m_Connection.Close()
        End Sub
    End Class

    Public Class Recordset
        Private ReadOnly m_Table As DataTable
        Private m_iRow As Integer

        Friend Sub New(ByVal table As DataTable)
            m_Table = table
        End Sub

        Public ReadOnly Property EOF() As Boolean
            Get
                Return m_iRow >= m_Table.Rows.Count
            End Get
        End Property

        Public ReadOnly Property Fields() As Fields
            Get
                Return New Fields(m_Table.Rows(m_iRow))
            End Get
        End Property

        ''' <summary>
        ''' Past the last row this stub only counts on, where DAO raises a no-current-record error.
        ''' </summary>
        Public Sub MoveNext()
            m_iRow += 1
        End Sub

        ''' <summary>
        ''' Close does nothing in this stub, unlike DAO, where it closes the recordset.
        ''' </summary>
        Public Sub Close()
        End Sub
    End Class

    Public Class Fields
        Private ReadOnly m_Row As DataRow

        Friend Sub New(ByVal row As DataRow)
            m_Row = row
        End Sub

        Default Public ReadOnly Property Item(ByVal Name As String) As Field
            Get
                Return New Field(m_Row(Name))
            End Get
        End Property
    End Class

    Public Class Field
        Public ReadOnly Value As Object

        Friend Sub New(ByVal v As Object)
            Value = v
        End Sub
    End Class

End Namespace

Option Explicit On
Imports System.Runtime.InteropServices

''' <summary>
''' Wraps a VB Collection created in the constructor, so enumeration yields items in insertion
''' order.
''' </summary>
<ProgId("clsPItems_NET.clsPItems")> Public Class clsPItems
    Implements System.Collections.IEnumerable
    Private mCol As Collection


    Public WriteOnly Property Size() As Object
        Set(ByVal nIndex As Object)
        End Set
    End Property

    ''' <summary>
    ''' The collection always exists after construction, so an empty list returns 0 rather than
    ''' failing.
    ''' </summary>
    Public ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count()
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function

    Private Sub Class_Initialize_Renamed()
        'creates the collection when this class is created
        mCol = New Collection
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        'destroys collection when this class is terminated
        mCol = Nothing
    End Sub
End Class

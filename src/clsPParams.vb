Option Explicit On
Imports System.Runtime.InteropServices

''' <summary>
''' Wraps a VB Collection created in the constructor, so Count and enumeration work on an empty
''' list.
''' </summary>
<ProgId("clsPParams_NET.clsPParams")> Public Class clsPParams
    Implements System.Collections.IEnumerable
    Private mCol As Collection

    Public ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count()
        End Get
    End Property

    ''' <summary>
    ''' Enumerates in insertion order, and changing the collection during enumeration is not
    ''' supported by Collection.
    ''' </summary>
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

''' <summary>
''' Describes a layout of items, each made of a block of sub-items, and keeps them in a keyed
''' collection that gives every new item its starting offset. Add copies its arguments into a
''' clsPItem, reads the current Size as the item's offset and then stores it, so items sit back to
''' back in the order they are added. Size sums SISize times NofSubItems over the stored items.
''' Item, Remove, Count and enumeration pass through to the inner Collection, and failures in Add,
''' Size, Item and Remove are logged through gErrObj rather than raised.
''' </summary>
<System.Runtime.InteropServices.ProgId("clsPItem_NET.clsPItem")> _
Public Class clsPItem
    Public Key As String
    Public Name As String
    Public Description As String
    Public SINumber As Integer
    Public NofSubItems As Integer
    Public SISize As Integer
    Public SIPerBlock As Integer
    Public offset As Integer
End Class

<System.Runtime.InteropServices.ProgId("clsPItems_NET.clsPItems")> _
Public Class clsPItems
    Implements System.Collections.IEnumerable
    ''' <summary>
    ''' Holds the clsPItem objects in insertion order and also by key when one is given; created in
    ''' New.
    ''' </summary>
    Private mCol As Collection

    Public Function Add(ByRef Key As String, ByRef SINumber As Short, ByRef Name As String, ByRef NofSubItems As Short, ByRef SISize As Short, ByRef SIPerBlock As Short) As clsPItem
        On Error GoTo ErrorHandler
        Dim CPItem As clsPItem
        Dim NewMember As clsPItem
        NewMember = New clsPItem
        With NewMember
            .Key = Key
            .Name = Name
            .SINumber = SINumber
            .NofSubItems = NofSubItems
            .SIPerBlock = SIPerBlock
            .SISize = SISize
            ' Size is read before the new member is stored, so the offset is the total of the
            ' earlier items: after one item with SISize 4 and NofSubItems 3, the next item gets
            ' offset 12.
            .offset = Size
        End With

        'add to collection by Key
        If Len(Key) = 0 Then
            mCol.Add(NewMember)
        Else
            mCol.Add(NewMember, Key)
        End If

        'Return the object created
        CPItem = NewMember
ExitHere:
        On Error Resume Next
        NewMember = Nothing
        Add = CPItem

        Exit Function
' CPItem is still Nothing when control jumps here, so a failed Add hands back Nothing.
ErrorHandler:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , "clsPItems", "Add", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume ExitHere
        Resume
    End Function

    ''' <summary>
    ''' Derived only from the stored items; the setter ignores its value. If the sum fails, the
    ''' error is logged and Nothing is returned.
    ''' </summary>
    Public Property Size() As Object
        Get
            On Error GoTo ErrorHandler
            Dim CurItem As clsPItem
            Dim CurOffset As Integer
            For Each CurItem In mCol
                CurOffset = CurOffset + CurItem.SISize * CurItem.NofSubItems
            Next
            Size = CurOffset
            Exit Property
ExitHere:
            On Error Resume Next
            CurItem = Nothing
            Exit Property
ErrorHandler:
            With gErrObj
                .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , "clsPItems", "Size", , , , , gWarningLevel)
                .AddlText = ""
                .LogError()
            End With
            Resume ExitHere
            Resume
        End Get
        Set(ByVal Value As Object)

        End Set
    End Property

    ''' <summary>
    ''' A numeric index is a 1-based position in the Collection, any other value is looked up as a
    ''' key; a missing entry is logged and Nothing is returned.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal IndexKey As Object) As clsPItem
        Get
            'used when retrieving an existing item by specifying the key
            On Error GoTo ErrorHandler
            Item = mCol.Item(IndexKey)
ExitHere:
            On Error Resume Next
            Exit Property
ErrorHandler:
            With gErrObj
                .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , "clsPItems", "Item[Get]", , , , , gWarningLevel)
                .AddlText = ""
                .LogError()
            End With
            Resume ExitHere
            Resume
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count
        End Get
    End Property

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function

    ''' <summary>
    ''' A missing key or index is logged instead of raised, so the call returns normally either way.
    ''' </summary>
    Public Sub Remove(ByRef IndexKey As Object)
        'removes an existing object out of the collection
        'syntax: CPItem.remove vntIndexKey
        'where vntIndexKey is the Key used when created
        On Error GoTo ErrorHandler
        mCol.Remove(IndexKey)
ExitHere:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , "clsPItems", "Remove", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume ExitHere
        Resume
    End Sub

    Private Sub Class_Initialize()
        'creates the collection when the class is created
        mCol = New Collection
    End Sub

    ''' <summary>
    ''' The collection has to be created here, since every other member uses mCol directly.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub

    Private Sub Class_Terminate()
        'destroys collection when this class is terminated
        mCol = Nothing
    End Sub

End Class

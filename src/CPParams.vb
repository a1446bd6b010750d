' Holds parameter descriptions in a collection keyed by item number and parameter number. Add
' fills a clsPParam from its arguments and stores it under a key it builds itself, overwriting the
' caller's Key variable because that argument is passed ByRef. Item, Remove, Count and enumeration
' go straight to the inner Collection, and failures in Add, Item and Remove are logged through
' gErrObj rather than raised.
Imports Microsoft.VisualBasic.Compatibility

<System.Runtime.InteropServices.ProgId("clsPParam_NET.clsPParam")> _
Public Class clsPParam
    Public Name As String
    Public ItemNo As Short
    Public SubItemNo As Short
    Public ParamNo As Short
    Public ParamType As Short
    Public Position As Integer
    Public Mask As String
    Public ParamSize As Short
    ''' <summary>
    ''' Add leaves offset and Value unset.
    ''' </summary>
    Public offset As Integer
    Public Key As String
    Public Value As Object
End Class

<System.Runtime.InteropServices.ProgId("clsPParams_NET.clsPParams")> _
Public Class clsPParams
    Implements System.Collections.IEnumerable
    ''' <summary>
    ''' Holds the clsPParam objects by their built key; created in New.
    ''' </summary>
    Private mCol As Collection

    Public Function Add(ByRef Key As String, ByRef ItemNo As Short, ByRef SubItemNo As Short, ByRef ParamNo As Short, ByRef Name As String, ByRef Length As Short, ByRef Mask As String, ByRef ParamType As Short, ByRef Position As Integer) As clsPParam
        On Error GoTo ErrorHandler
        Dim PParam As clsPParam
        Dim NewMember As clsPParam
        NewMember = New clsPParam
        ' Builds the key from ItemNo, a colon and ParamNo, so ItemNo 2 with ParamNo 5 gives "2:5".
        ' SubItemNo is not part of the key, so two parameters differing only in SubItemNo collide.
        Key = VB6.Format(ItemNo, "") & ":" & VB6.Format(ParamNo, "")
        With NewMember
            .ItemNo = ItemNo
            .SubItemNo = SubItemNo
            .ParamNo = ParamNo
            .Name = Name
            .Key = Key
            ' The Length argument is stored as ParamSize.
            .ParamSize = Length
            .Mask = Mask
            .ParamType = ParamType
            .Position = Position
        End With

        'add to collection by Key
        If Len(Key) = 0 Then
            mCol.Add(NewMember)
        Else
            mCol.Add(NewMember, Key)
        End If

        'Return the object created
        PParam = NewMember
ExitHere:
        On Error Resume Next
        NewMember = Nothing
        Add = PParam


        Exit Function
ErrorHandler:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , "clsPParams", "Add", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume ExitHere
        Resume
    End Function

    ''' <summary>
    ''' Look up by the "ItemNo:ParamNo" key or by a 1-based position; a missing entry is logged and
    ''' Nothing is returned.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal IndexKey As Object) As clsPParam
        Get
            'used when retrieving an existing item by specifying the key
            On Error GoTo ErrorHandler
            Item = mCol.Item(IndexKey)
ExitHere:
            On Error Resume Next
            Exit Property
ErrorHandler:
            With gErrObj
                .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , "clsPParams", "Item[Get]", , , , , gWarningLevel)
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

    Public Sub Remove(ByRef IndexKey As Object)
        'removes an existing object out of the collection
        'syntax: CProgramItem.remove vntIndexKey
        'where vntIndexKey is the Key used when created
        On Error GoTo ErrorHandler
        mCol.Remove(IndexKey)
ExitHere:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        With gErrObj
            .Add(Err.Number.ToString(), , , , Today, TimeOfDay, , "clsPParams", "Remove", , , , , gWarningLevel)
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

' Implements the IPifDef members for clsPif by overriding the properties and methods of its base
' class. The Name, Datfile, DefinitionFile and Version getters return private fields that the rest
' of the partial class fills, and their setters discard what they are given. PanelName and
' PanelType are the only properties whose setters store the value passed in. PRSCheck hands its
' work to the base implementation. The constructor runs the base constructor before
' Class_Initialize_Renamed, and Destroy clears the Parent reference held by PegParm.
Option Explicit On
Imports System.Runtime.InteropServices

<ProgId("clsPif_NET.clsPif")> Partial Public Class clsPif
    Inherits NET_RpsTLB.IPifDef

    Public Overrides Property Name() As String
        Get
            Name = m_sName
        End Get
        Set(ByVal Value As String)
            'Set by reading the datfile
        End Set
    End Property

    Public Overrides Property Datfile() As String
        Get
            Datfile = m_sDatFile
        End Get
        Set(ByVal Value As String)
            'set by reading datfile
        End Set
    End Property

    Public Overrides Property DefinitionFile() As String
        Get
            DefinitionFile = m_sDefinitionFile
        End Get
        Set(ByVal Value As String)
            'Set by reading datfile
        End Set
    End Property

    Public Overrides Property Description() As String
        Get
            ' Always returns Nothing, and the setter keeps nothing, so an assigned description
            ' cannot be read back.
            Description = Nothing
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Overrides Property PanelName() As String
        Get
            PanelName = m_sPanelName
        End Get
        Set(ByVal Value As String)
            'The panel name of the parameterdefinition
            m_sPanelName = Value
        End Set
    End Property

    Public Overrides Property PanelType() As Integer
        Get
            PanelType = m_lPanelType
        End Get
        Set(ByVal Value As Integer)
            m_lPanelType = Value
        End Set
    End Property

    Public Overrides WriteOnly Property Passcode() As String
        Set(ByVal Value As String)

            'Not yet inplemented
        End Set
    End Property

    Public Overrides WriteOnly Property PifContents() As Object
        Set(ByVal Value As Object)
            If IsReference(Value) And Not TypeOf Value Is String Then
            End If
        End Set
    End Property

    Public Overrides WriteOnly Property PifEq() As Object
        Set(ByVal Value As Object)

        End Set
    End Property

    Public Overrides Property Version() As String
        Get
            Version = m_sVersion
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Overrides Property PRSCheckCount() As Short
        Get
            ' Reports zero whatever was assigned, because the setter discards its value.
            PRSCheckCount = 0
        End Get
        Set(ByVal Value As Short)
            'No action
        End Set
    End Property

    Public Overrides Function PRSCheck(ByRef CaseNo As Short, ByRef Page As Collection, ByRef Parameter As Collection, ByRef Item As Collection, ByRef Entry As Collection) As Integer
        ' The collections are passed ByRef straight through, so the caller sees any change the
        ' base implementation makes to them.
        PRSCheck = MyBase.PRSCheck(CaseNo, Page, Parameter, Item, Entry)

    End Function
    Public Overrides Sub Destroy()
        ' PegParm must already be set here, since reaching through a Nothing reference would throw
        ' a NullReferenceException.
        PegParm.Parent = Nothing
    End Sub
    Sub New()
        MyBase.New()
        ' Runs only after MyBase.New has finished, so the base class is fully built before this
        ' class does its own setup.
        Class_Initialize_Renamed()
    End Sub
End Class

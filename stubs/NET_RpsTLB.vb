' Stand-in for NET_RpsTLB, the host programming tool's type library. The host hands its real
' types to the plug-in; here they carry only the members NET_PDEZ200 uses.
Imports System.Collections
Imports Microsoft.VisualBasic

Namespace NET_RpsTLB

    ''' <summary>
    ''' The plug-in contract: the host creates a class that inherits this and calls these members.
    ''' </summary>
    Public MustInherit Class IPifDef
        Public MustOverride Property Name() As String
        Public MustOverride Property Datfile() As String
        Public MustOverride Property DefinitionFile() As String
        Public MustOverride Property Description() As String
        Public MustOverride Property PanelName() As String
        Public MustOverride Property PanelType() As Integer
        Public MustOverride Property Passcode() As String
        Public MustOverride Property PifContents() As Object
        Public MustOverride Property PifEq() As Object
        Public MustOverride Property Version() As String
        Public MustOverride Property PRSCheckCount() As Short
        Public MustOverride Function PifInsert(ByRef ba As Array, ByRef Offset As Integer) As Integer
        Public MustOverride Function PifExtract(ByRef ba As Array, ByRef Offset As Integer) As Integer
        Public MustOverride Function LoadPIF(ByRef sDatFile As String) As Integer
        Public MustOverride Function SavePIF(ByRef szFileName As String) As Integer
        Public MustOverride Function GetParam(ByRef i As Short, ByRef s As Short, ByRef p As Short, ByRef vValue As Object) As Integer
        Public MustOverride Function SetParam(ByRef i As Short, ByRef s As Short, ByRef p As Short, ByRef vNewValue As Object) As Integer
        Public MustOverride Function GetPOffset(ByRef i As Short, ByRef s As Short, ByRef p As Short, ByRef vValue As Object) As Integer
        Public MustOverride Function calcOffsetToParameter(ByRef i As Short, ByRef s As Short) As Integer
        Public MustOverride Function PRSCheck(ByRef CaseNo As Short, ByRef Page As Collection, ByRef Parameter As Collection, ByRef Item As Collection, ByRef Entry As Collection) As Integer
        Public MustOverride Sub Destroy()
    End Class

    ''' <summary>
    ''' One property's security levels, as TranslateSecurity fills them.
    ''' </summary>
    Public Class ISecurity
        Public PropertyName As String
        Public ViewLevel As Short
        Public EditLevel As Short
    End Class

    ''' <summary>
    ''' The host's string object; the plug-in only creates one.
    ''' </summary>
    Public Class IString
    End Class

End Namespace

Option Explicit On
Imports System.Runtime.InteropServices

''' <summary>
''' Plain data holder for one programmable item, with no validation or defaults beyond type
''' defaults.
''' </summary>
<ProgId("clsPItem_NET.clsPItem")> Public Class clsPItem
    Public Key As String
    Public Name As String
    Public Description As String
    Public SINumber As Integer
    Public NofSubItems As Integer
    Public SISize As Integer
    Public SIPerBlock As Integer
    Public offset As Integer
End Class

Option Explicit On
Imports System.Runtime.InteropServices

''' <summary>
''' Data holder for one parameter. Value is typed Object so it can hold any parameter type.
''' </summary>
<ProgId("clsPParam_NET.clsPParam")> Public Class clsPParam
    Public Name As String
    Public ItemNo As Short
    Public SubItemNo As Short
    Public ParamNo As Short
    Public ParamType As Short
    Public Position As Integer
    Public Mask As String
    Public ParamSize As Short
    Public offset As Integer
    Public Key As String
    Public Value As Object
End Class

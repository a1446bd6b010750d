Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices

''' <summary>
''' Exposed to COM under this ProgId. Renaming the ProgId changes the name COM clients must create.
''' </summary>
<ProgId("clsPegObj_NET.clsPegObj")> Public Class clsPegObj

    Public Parent As clsPif

    Private m_ItemNo As Short
    Private m_SubItemNo As Short
    Private m_ParamNo As Short
    Private m_Value As Object
    Private m_Offset As Integer
    Private ThisParam As clsPParam

End Class

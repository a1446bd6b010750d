' Reads wireless point identifiers from the PifData buffer by translating this parameter's item
' number and passing the request to clsPegObj.GetParameterValue. It also offers checks for whether
' an identifier is already stored elsewhere. GetItemno maps items 52, 53 and 54 to items 4, 8 and
' 9. The getter then shifts item 4 subitems by 353 and sends item 8 subitem 18 to item 1 parameter
' 56. The setter has no body, so assignments have no effect. Each CheckDup function creates its
' own clsPegObj, reads one fixed set of stored values and reports whether any of them equals the
' candidate; a candidate of zero never counts as a duplicate.
Option Strict Off
Option Explicit On

Friend Class clsWirelessPointID
    Implements _IParamType

    Private Property _IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
        Get
            On Error GoTo ErrHandler

            Dim vRetData As Object
            Dim PegObj As clsPegObj
            Dim iNewItem As Short

            PegObj = New clsPegObj
            iNewItem = GetItemno(pp.ItemNo)

            ' Item 4 stores its identifiers from parameter 353 on, so subitem 0 reads parameter
            ' 353. CheckDupPoints scans the same block.
            If iNewItem = 4 Then
                vRetData = PegObj.GetParameterValue(iNewItem, 0, pp.SubItemNo + 353, PifData, pif)
            ElseIf iNewItem = 8 And pp.SubItemNo = 18 Then
                vRetData = PegObj.GetParameterValue(1, 0, 56, PifData, pif)
            Else
                vRetData = PegObj.GetParameterValue(iNewItem, 0, pp.SubItemNo, PifData, pif)
            End If

            _IParamType_Value = vRetData
            Exit Property

GetValue_Exit:
            On Error Resume Next
            PegObj = Nothing
            Exit Property

ErrHandler:
            With gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsWirelessPointID", "Value[Get]", , , , , gWarningLevel)
                .AddlText = ""
                .LogError()
            End With
            Resume GetValue_Exit
            Resume
        End Get
        Set(ByVal value As Object)

        End Set
    End Property

    ''' <summary>
    ''' An item number other than 52, 53 or 54 leaves the Short default of 0, so the getter then
    ''' asks for item 0. The argument is passed ByRef but is not changed.
    ''' </summary>
    Private Function GetItemno(ByRef iOption As Short) As Short
        On Error GoTo ErrHandler
        Select Case iOption
            Case 52 : GetItemno = 4
            Case 53 : GetItemno = 8
            Case 54 : GetItemno = 9
        End Select

GetItemno_Exit:
        On Error Resume Next
        Exit Function

ErrHandler:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsWirelessPointID", "GetItemno", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume GetItemno_Exit
        Resume
    End Function

    ''' <summary>
    ''' Reads all 32 item 4 slots, parameters 353 through 384, and returns True if any of them
    ''' equals the candidate. The loop does not stop at the first match.
    ''' </summary>
    Public Function CheckDupPoints(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif, ByVal vRetData As Object) As Boolean
        On Error GoTo ErrHandler
        Dim ctr As Integer
        Dim vData As Object
        Dim PegObj As clsPegObj
        Dim CheckData As Boolean

        PegObj = New clsPegObj
        CheckData = False

        For ctr = 0 To 31
            vData = PegObj.GetParameterValue(4, 0, ctr + 353, PifData, pif)
            ' vData is converted through a string to a Double and the candidate through Val, so a
            ' stored "12" matches 12. If a value cannot convert, an error is raised and the
            ' function returns False, even after an earlier match. And does not short-circuit, so
            ' both sides are evaluated.
            If CDbl(CStr(vData)) = Val(vRetData) And vRetData <> 0 Then
                CheckData = True
            End If
        Next

        CheckDupPoints = CheckData

CheckPResult_Exit:
        On Error Resume Next
        PegObj = Nothing
        Exit Function

' The error is logged and the function returns its default False, so a failed read reports no
' duplicate.
ErrHandler:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsWirelessPointID", "GetItemno", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume CheckPResult_Exit
        Resume
    End Function

    Public Function CheckDupOutputs(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif, ByVal vRetData As Object) As Boolean
        On Error GoTo ErrHandler
        Dim ctr As Integer
        Dim vData As Object
        Dim PegObj As clsPegObj
        Dim CheckData As Boolean

        PegObj = New clsPegObj
        CheckData = False

        ' Compares the eight item 8 parameters, 19 through 26.
        For ctr = 19 To 26
            vData = PegObj.GetParameterValue(8, 0, ctr, PifData, pif)
            If CDbl(CStr(vData)) = Val(vRetData) And vRetData <> 0 Then
                CheckData = True
            End If
        Next

        CheckDupOutputs = CheckData

CheckOutput_Exit:
        On Error Resume Next
        PegObj = Nothing
        Exit Function

ErrHandler:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsWirelessPointID", "GetItemno", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume CheckOutput_Exit
        Resume
    End Function

    Public Function CheckDupSystem(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif, ByVal vRetData As Object) As Boolean
        On Error GoTo ErrHandler
        Dim vData As Object
        Dim PegObj As clsPegObj
        Dim CheckData As Boolean

        PegObj = New clsPegObj
        CheckData = False

        ' Compares only one location, item 1 parameter 56.
        vData = PegObj.GetParameterValue(1, 0, 56, PifData, pif)
        If CDbl(CStr(vData)) = Val(vRetData) And vRetData <> 0 Then
            CheckData = True
        End If

        CheckDupSystem = CheckData

CheckSystem_Exit:
        On Error Resume Next
        PegObj = Nothing
        Exit Function

ErrHandler:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsWirelessPointID", "GetItemno", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume CheckSystem_Exit
        Resume
    End Function

    Public Function CheckDupUsers(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif, ByVal vRetData As Object) As Boolean
        On Error GoTo ErrHandler
        Dim ctr As Integer
        Dim vData As Object
        Dim PegObj As clsPegObj
        Dim CheckData As Boolean

        PegObj = New clsPegObj
        CheckData = False

        ' Compares item 9 parameters 1 through 23; parameter 0 is not included.
        For ctr = 1 To 23
            vData = PegObj.GetParameterValue(9, 0, ctr, PifData, pif)
            If CDbl(CStr(vData)) = Val(vRetData) And vRetData <> 0 Then
                CheckData = True
            End If
        Next

        CheckDupUsers = CheckData

CheckSystem_Exit:
        On Error Resume Next
        PegObj = Nothing
        Exit Function

ErrHandler:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsWirelessPointID", "GetItemno", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume CheckSystem_Exit
        Resume
    End Function

End Class

' Turns a stored point-type code into localized display text through the _IParamType Value getter,
' and reports whether any wireless ID is set in the eight-slot offboard group that holds a given
' sub-item. Both members read raw values from PifData through a new clsPegObj on each call and
' keep no state between calls; the setter is empty, so this handler cannot change the value.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
''' <summary>
''' Shows an input point's type as localized text, and tests an offboard group for wireless IDs.
''' Handler for clsEnum.Pointtype. The codes below are point type numbers, not in numeric order.
''' </summary>
Friend Class clsPointtype
	Implements _IParamType
    Private Const WIRED_INPUT As Short = 0
    Private Const RELAY_INPUT As Short = 8
    Private Const FIRE_VERIFIED_POINT As Short = 5
	
	Private Property _IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
        Get

            On Error GoTo ErrTrap

            Dim obj As New clsPegObj
            Dim iSubItemNo As Short

            iSubItemNo = pp.SubItemNo

            ' The point type for sub-item n is read from parameter index n + 33, so sub-item 2
            ' reads index 35. Codes 0 to 9 map to strings 575 to 584 and codes 11 to 14 map to 585
            ' to 588, which keeps the string numbers consecutive across the unused code 10; for
            ' example, code 12 gives 586.
            Select Case obj.GetParameterValue(4, 0, iSubItemNo + 33, PifData, pif)
                Case 0
                    Return GetMultiString(575)
                Case 1
                    Return GetMultiString(576)
                Case 2
                    Return GetMultiString(577)
                Case 3
                    Return GetMultiString(578)
                Case 4
                    Return GetMultiString(579)
                Case 5
                    Return GetMultiString(580)
                Case 6
                    Return GetMultiString(581)
                Case 7
                    Return GetMultiString(582)
                Case 8
                    Return GetMultiString(583)
                Case 9
                    Return GetMultiString(584)
                Case 11
                    Return GetMultiString(585)
                Case 12
                    Return GetMultiString(586)
                Case 13
                    Return GetMultiString(587)
                Case 14
                    Return GetMultiString(588)
            End Select

            ' Reached only when no case matched, such as code 10 or any code above 14; the getter
            ' then falls through to ExitProc and returns Nothing.
            obj = Nothing

ExitProc:
            On Error Resume Next
            obj = Nothing
            Exit Property

ErrTrap:
            With gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsSC_Item26", "Value[Get]", , , , , gWarningLevel)
                .AddlText = ""
                .LogError()
            End With
            Resume ExitProc
            Resume

        End Get
        Set(ByVal value As Object)

        End Set
    End Property

    ''' <summary>
    ''' Returns True if any of the eight wireless ID parameters for the offboard group holding
    ''' iSubItemNo is nonzero. Sub-items 8 to 15, 16 to 23 and 24 to 31 select group starts 8, 16
    ''' and 24; any other sub-item leaves the start at 0, so slots 0 to 7 are scanned.
    ''' </summary>
    Public Function Check_WirelessID_Present_Within_Offboard_Group(ByVal PifData() As Byte, ByVal pif As clsPif, ByVal iSubItemNo As Integer) As Boolean

        Dim bWirelessIDPresentWithinOffboardGroup As Boolean
        bWirelessIDPresentWithinOffboardGroup = False

        Dim obj As New clsPegObj
        Dim lParamValue As Long

        'Set the starting address based on which Array he clicks into
        Dim iOffBoardGroupStartingAddress As Short
        If iSubItemNo > 7 And iSubItemNo < 16 Then
            iOffBoardGroupStartingAddress = 8
        ElseIf iSubItemNo > 15 And iSubItemNo < 24 Then
            iOffBoardGroupStartingAddress = 16
        ElseIf iSubItemNo > 23 And iSubItemNo < 32 Then
            iOffBoardGroupStartingAddress = 24
        End If

        Dim iParamCounter As Short
        For iParamCounter = iOffBoardGroupStartingAddress To iOffBoardGroupStartingAddress + 7
            ' Slot s is read from parameter index s + 353, so sub-item 12 (start 8) reads indexes
            ' 361 through 368. The loop does not stop at the first hit, so all eight values are
            ' read on every call.
            lParamValue = obj.GetParameterValue(4, 0, iParamCounter + 353, PifData, pif)
            If lParamValue <> 0 Then
                bWirelessIDPresentWithinOffboardGroup = True
            End If
        Next iParamCounter

        Check_WirelessID_Present_Within_Offboard_Group = bWirelessIDPresentWithinOffboardGroup

ExitProc:
        On Error Resume Next
        obj = Nothing
        Exit Function

ErrTrap:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsPointType", "Check_WirelessID_Present_Within_Offboard_Group", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume ExitProc
        Resume

    End Function
End Class

Option Strict Off
Option Explicit On

Imports DSCustomDialogs
''' <summary>
''' Handler created for clsEnum.Wirelessoutput by both factory functions.
''' </summary>
Friend Class clsWSNDeviceTypeOutput
    Implements _IParamType
    'CHANGE LOG
    ' 10/23/2014 FSP #762 Add DT Point type.
    ' 02/11/2015 FSP #902 Modify dupl Point ID check to skip blank field name
    ' 04/15/2015 FSP #902 Relocate Case for dupl Point ID check
    '04/11/2017 CR #1172  ID collision check/high bacnet ID SSI EDGE-Wireless Devices
    '08/07/2017 CR #1172  Modified code for Access Denied checkin DSConfig
    '08/22/2017 Fix for defect #1830  Input status not updated on Status page.
    '11/22/2017 Fix for Task # 1888  ES doesn't match PEG NP screen for WAP 5.0 Type Point ID 31

    Private Property _IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
        Get
            On Error GoTo PROC_ERR

            Dim iDeviceType As Short
            Dim sDeviceType As String
            Dim pegobj As New clsPegObj

            ' This is the same item the setter writes once every check has passed, so a read
            ' after a successful Set shows the new type.
            iDeviceType = pegobj.GetParameterValue(8, SS_ZERO, 27 + pp.SubItemNo, PifData, pif)

            ' A code above 30 returns Nothing. A negative code raises out of range, is logged, and
            ' also returns Nothing.
            sDeviceType = GetDeviceType(iDeviceType)

            Return sDeviceType

PROC_EXIT:
            On Error Resume Next
            pegobj = Nothing
            Exit Property

PROC_ERR:
            With gErrObj
                ' After logging, control falls through PROC_EXIT and the getter returns Nothing.
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsZoneFunctions", "Value[Get]", , , , , gWarningLevel)
                .AddlText = ""
                .LogError()
            End With

            Resume PROC_EXIT
        End Get
        Set(ByVal Value As Object)
            Dim ipointtype, ipointnum As Integer
            Dim lSet As Long
            Dim bInputUsed As Boolean
            Dim iDeviceType As Integer
            Dim tmp As Object
            Dim iExistingName As Integer
            Dim vValuesArray(31) As Object
            Dim i, iIndex As Integer
            Dim iValue As Object
            Dim iExistingPtType As Integer
            Dim iTempPoint As Short
            Dim iTempIDFlag As Long
            Dim bDup As Boolean = False
            Dim iOrgPointType, ipidFlag, iOrgDeviceType As Integer
            Dim iTempType As Short

            On Error GoTo PROC_ERR

            Dim pegobj As New clsPegObj
            Dim diaWSNDevType As Object = New DSCustomDialogs.clsWSNDeviceTypeOutput
            Dim colSecurity As New Collection
            Dim objClsPointID As Object

            objClsPointID = New clsWirelessPointID

            'Moved the TranslateSecurity to the beginning of the sub so that the error checking is done before anything is done that would change the value in the PIF data
            'Example; The Device Type value is changed before the Point ID is checked against duplicates.  If the Point ID is a duplicate of another, the DS tries to reset the Device Type to it's original value which is also a
            Call TranslateSecurity(Value, colSecurity)

            '04/19/06 - NOTE: The ordering of the checks within the Reset Condition should be consistency with that of clsWirelessPointID.CheckID method
            iDeviceType = pegobj.GetParameterValue(8, SS_ZERO, 27 + pp.SubItemNo, PifData, pif)
            ' This keeps the value from before the dialog; the device name writes below compare
            ' against it to decide whether stored device names are cleared.
            iOrgDeviceType = iDeviceType
            iExistingName = pegobj.GetParameterValue(8, SS_ZERO, pp.SubItemNo + 11, PifData, pif)

            '2016.07.01 CQ #55420 DSConfig will allow user to configure incorrectly.
            'Check if input has been used (act as output) then not allow to change the device as ONBOARD
            'Ref. Document:  PN053-Input and Output in EBI EZ300.docs
            For Slot As Integer = 0 To 31

                ' Slots 0..7 use the onboard input check and slots 8..31 use the group-of-eight
                ' offboard check.
                iExistingPtType = pegobj.GetParameterValue(4, SS_ZERO, Slot + 257, PifData, pif)

                If iExistingPtType = 0 Then

                    If Slot < 8 Then

                        bInputUsed = Check_AvailableInputStatus_ForOnboard(pp, PifData, pif, iExistingPtType, Slot)

                    Else

                        bInputUsed = Check_AvailableInputStatus_ForOffboard(pp, PifData, pif, Slot)

                    End If

                End If

                ' bInputUsed is refreshed only for slots whose type is 0, and only those slots
                ' read it. The point's own slot is True unless it is free and its input is unused.
                If iExistingPtType = 0 Or Slot = iExistingName - 1 Then
                    If iExistingPtType = 0 And Not bInputUsed Then
                        vValuesArray(Slot) = False
                    Else
                        vValuesArray(Slot) = True
                    End If

                ElseIf iExistingPtType = 8 Then
                    ' This entry is rebuilt after every accepted change, so zero here means no
                    ' output's name points at this slot.
                    ipidFlag = pegobj.GetParameterValue(40, Slot, 2, PifData, pif)

                    If ipidFlag = 0 Then
                        vValuesArray(Slot) = True
                    Else
                        vValuesArray(Slot) = False
                    End If
                Else
                    vValuesArray(Slot) = False
                End If
            Next

            ' The name value decodes as follows: 1..32 is a wireless slot (ipointnum = name - 1,
            ' type 2), and 35..38 is type 1 with ipointnum = name. With device type 8, a name of
            ' 0, 33 or 34 leaves both at their default 0.
            If iDeviceType = 8 Then
                If iExistingName > 0 And iExistingName < 33 Then
                    ipointnum = iExistingName - 1
                    ipointtype = 2
                ElseIf iExistingName > 34 And iExistingName < 39 Then
                    ipointnum = iExistingName
                    ipointtype = 1
                End If
            ElseIf Not iDeviceType = 8 And (iExistingName > 34 And iExistingName < 39) Then
                ipointnum = iExistingName
                ipointtype = 1
            Else
                ipointnum = 0
                ipointtype = 0
            End If

            iOrgPointType = ipointtype

            iTempIDFlag = pegobj.GetParameterValue(4, SS_ZERO, ipointnum + 353, PifData, pif)

            ' Only SubItemNo 4 and up pass this guard, so the output's fields sit at 11+SubItemNo
            ' (name), 19+SubItemNo (ID) and 27+SubItemNo (device type). For example, SubItemNo 4
            ' uses items 15, 23 and 31, which is why the loops over the output IDs and names
            ' below cover 23..26 and 5..8.
            If pp.SubItemNo + 1 > 0 And pp.SubItemNo + 1 < 5 Then 'A, B, C, D
                MsgBox(GetMultiString(527), MsgBoxStyle.OkOnly, GetMultiString(529))
                GoTo PROC_EXIT
            Else
                ' lSet 0 means the dialog was accepted. Any other value is kept in lSetParamError
                ' and nothing is written.
                lSet = diaWSNDevType.Display(iDeviceType, ipointnum, ipointtype, vValuesArray, colSecurity)
            End If

            If lSet = 0 Then
                ' The name is 1-based, so iExistingName + 256 is the same slot as Slot + 257
                ' above. For example, name 5 is slot 4, with its entries at 261 and 357. The old
                ' slot is freed before the new choice is written, so it stays free when a
                ' different slot is picked; a slot that is kept is left as it is. A refused change
                ' below puts back the data as it was here.
                Dim baOld() As Byte = PifData.Clone()
                If iExistingName > 0 And iExistingName < 33 And Not (ipointtype = 2 And iExistingName = ipointnum + 1) Then

                    'set both type and id to 0
                    pegobj.SetParameter(4, SS_ZERO, iExistingName + 256, PifData, pif, 0)
                    pegobj.SetParameter(4, SS_ZERO, iExistingName + 352, PifData, pif, 0)
                    pegobj.SetParameter(4, SS_ZERO, iExistingName + 32, PifData, pif, 0)
                    pegobj.SetParameter(4, SS_ZERO, iExistingName + 320, PifData, pif, 0)

                    'new point will be imported later
                    pegobj.SetParameter(10, SS_ZERO, iExistingName + 1, PifData, pif, 0)

                End If

                If ipointtype = 2 Then
                    ' The ID dialog only opens when a different slot was chosen. Keeping the same
                    ' slot goes straight to the duplicate check of the output's ID below.
                    If Not iExistingName = ipointnum + 1 Then

                        MsgBox(GetMultiString(570), MsgBoxStyle.OkOnly, GetMultiString(251))

                        'open WSN DIO WID Point Type point type 2 screen
                        diaWSNDevType = New DSCustomDialogs.clsWirlessIDPointtypeEZ300

                        '0-based: processor tells page index, point id, and point type
                        iTempPoint = pegobj.GetParameterValue(4, SS_ZERO, ipointnum + 33, PifData, pif)
                        iTempIDFlag = pegobj.GetParameterValue(4, SS_ZERO, ipointnum + 353, PifData, pif)

                        lSet = diaWSNDevType.Display(iTempPoint, iTempIDFlag)

                        If lSet = 0 Then
                            For i = 0 To 31
                                ' The chosen slot is skipped, and a zero ID is never counted as a
                                ' duplicate.
                                If Not i = ipointnum Then
                                    iValue = pegobj.GetParameterValue(4, SS_ZERO, i + 353, PifData, pif)
                                    'To check for duplicates only for the valid pt id. Otherwise will result in dup issues while auto-importing new zones/tstats added in ES EBI.
                                    If iValue = iTempIDFlag And iTempIDFlag <> 0 Then
                                        bDup = True
                                    End If
                                End If
                            Next

                            'Need to check Input status
                            If bDup = False Then
                                For i = 23 To 26
                                    ' This skips the output's own ID field so that re-entering the
                                    ' same ID does not count as a duplicate.
                                    If Not i = pp.SubItemNo + 19 Then
                                        iValue = pegobj.GetParameterValue(8, SS_ZERO, i, PifData, pif)

                                        If iValue = iTempIDFlag And iTempIDFlag <> 0 Then
                                            bDup = True
                                        End If
                                    End If
                                Next
                            End If

                            'Need to check SRC
                            If bDup = False Then
                                '06/16/16 Implement SSI spec 
                                bDup = objClsPointID.CheckDupUsers(pp, PifData, pif, iTempIDFlag)
                            End If

                            If bDup = False Then
                                bDup = objClsPointID.CheckDupSystem(pp, PifData, pif, iTempIDFlag)
                            End If

                            ' Leaving here restores the entries cleared above.
                            If bDup Then
                                MsgBox(GetMultiString(532), MsgBoxStyle.OkOnly, GetMultiString(530))
                                baOld.CopyTo(PifData, 0)
                                GoTo PROC_EXIT
                            End If

                            ' A zero ID from the dialog writes nothing, so the slot keeps the
                            ' zeros written when the old slot was freed.
                            If iTempIDFlag <> 0 Then
                                'enable index bit and set the point id
                                pegobj.SetParameter(4, SS_ZERO, ipointnum + 353, PifData, pif, iTempIDFlag)

                                pegobj.SetParameter(4, SS_ZERO, ipointnum + 33, PifData, pif, iTempPoint)

                                pegobj.SetParameter(8, SS_ZERO, 19 + pp.SubItemNo, PifData, pif, iTempIDFlag)
                            End If
                        Else
                            baOld.CopyTo(PifData, 0)
                            GoTo PROC_EXIT
                        End If
                    End If

                    ' This is the output's ID field, just set above when the dialog returned a
                    ' non-zero ID. It must not match any other slot before it is stored into the
                    ' chosen slot below. A kept slot whose ID lives only in the slot table keeps
                    ' that ID.
                    tmp = pegobj.GetParameterValue(8, SS_ZERO, pp.SubItemNo + 19, PifData, pif)
                    If tmp = 0 And iExistingName = ipointnum + 1 Then tmp = pegobj.GetParameterValue(4, SS_ZERO, 353 + ipointnum, PifData, pif)

                    For i = 0 To 31
                        If Not 353 + ipointnum = i + 353 Then
                            iValue = pegobj.GetParameterValue(4, SS_ZERO, i + 353, PifData, pif)

                            If (CStr(iValue) = tmp) And (tmp <> 0) Then
                                MsgBox(GetMultiString(532), MsgBoxStyle.OkOnly, GetMultiString(531))
                                baOld.CopyTo(PifData, 0)
                                GoTo PROC_EXIT
                            End If
                        End If
                    Next
                    pegobj.SetParameter(4, SS_ZERO, 353 + ipointnum, PifData, pif, tmp)
                End If

                ' The device type is written only after every duplicate check has passed, so an
                ' early exit leaves it unchanged.
                pegobj.SetParameter(8, SS_ZERO, 27 + pp.SubItemNo, PifData, pif, iDeviceType)

                If ipointtype = 2 Then

                    'set it to Wireless Device Address;pid=0 mean no pid
                    pegobj.SetParameter(8, SS_ZERO, 11 + pp.SubItemNo, PifData, pif, ipointnum + 1)
                    pegobj.SetParameter(4, SS_ZERO, ipointnum + 257, PifData, pif, 8)
                    ' For a type 2 point, the ID now lives only in the slot table at 353 +
                    ' ipointnum. The output's own ID field is zeroed.
                    pegobj.SetParameter(8, SS_ZERO, 19 + pp.SubItemNo, PifData, pif, 0)

                    'Device name for DIO
                    If Not iOrgDeviceType = iDeviceType Then
                        pegobj.SetParameter(10, SS_ZERO, ipointnum + 2, PifData, pif, 0)

                    Else
                        ' With the device type unchanged, the output's device name (item 10 at
                        ' SubItemNo+32) carries over to the new slot. A changed type clears it
                        ' instead.
                        iTempType = pegobj.GetParameterValue(10, SS_ZERO, pp.SubItemNo + 32, PifData, pif)
                        pegobj.SetParameter(10, SS_ZERO, ipointnum + 2, PifData, pif, iTempType)

                    End If

                ElseIf ipointtype = 1 Then
                    ' SubItemNo + 31 gives 35..38 for SubItemNo 4..7, which is the range decoded
                    ' as type 1 above.
                    pegobj.SetParameter(8, SS_ZERO, 11 + pp.SubItemNo, PifData, pif, pp.SubItemNo + 31)
                    If iOrgPointType = 2 Then
                        pegobj.SetParameter(8, SS_ZERO, 19 + pp.SubItemNo, PifData, pif, iTempIDFlag)
                    End If
                Else
                    pegobj.SetParameter(8, SS_ZERO, 11 + pp.SubItemNo, PifData, pif, 0)
                    pegobj.SetParameter(4, SS_ZERO, iExistingName + 352, PifData, pif, 0)
                End If

                'if the new zone is not in the 4 onboard/board1 inputs arbitrary number in VB
                For iIndex = 0 To 31
                    ' The per-slot entry in item 40 is rebuilt from scratch on every accepted
                    ' change. All 32 are zeroed, then each output whose name is a slot (1..32)
                    ' writes its output number into slot name-1. For example, item 16 holding 3
                    ' puts 6 into slot 2; names 35..38 are skipped.
                    pegobj.SetParameter(40, iIndex, 2, PifData, pif, 0)
                Next

                For iIndex = 5 To 8
                    tmp = pegobj.GetParameterValue(8, SS_ZERO, 10 + iIndex, PifData, pif)
                    If tmp > 0 And tmp < 33 Then
                        pegobj.SetParameter(40, tmp - 1, 2, PifData, pif, iIndex)
                    End If
                Next

                ' This runs after the device name copy above, which only happens when the type is
                ' unchanged, so a kept name is never cleared here.
                If Not iOrgDeviceType = iDeviceType Then
                    pegobj.SetParameter(10, SS_ZERO, pp.SubItemNo + 32, PifData, pif, 0)
                End If
            Else
                lSetParamError = lSet
            End If

PROC_EXIT:
            On Error Resume Next
            pegobj = Nothing
            diaWSNDevType = Nothing
            colSecurity = Nothing
            objClsPointID = Nothing
            Exit Property

PROC_ERR:
            With gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsZoneFunctions", "Value[Let]", , , , , gWarningLevel)
                .AddlText = ""
                .LogError()
            End With

            Resume PROC_EXIT
        End Set
    End Property

    Public Function Check_AvailableInputStatus_ForOnboard(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif, ByVal iDeviceType As Integer, ByVal iSubItemNo As Integer) As Boolean

        '20161215 fix of task #60718 Status click input didn't follow as expect.
        '(Add Desk Console Missing polling point) the unused input will appear in ES EBI if any configured point using the same

        Dim bret As Boolean = False

        Dim pegobj As New clsPegObj

        Dim iExistingPtType As Short
        Dim iDeviceID As Long
        Dim iIndex As Short

        ' A non-zero ID on the slot itself means the input is in use. Otherwise a non-zero value
        ' at +33 means not in use, and failing that, any non-zero slot ID or any value in items
        ' 19..26 means in use.
        iDeviceID = pegobj.GetParameterValue(4, SS_ZERO, iSubItemNo + 353, PifData, pif)

        If iDeviceID = 0 Then

            iExistingPtType = pegobj.GetParameterValue(4, SS_ZERO, iSubItemNo + 33, PifData, pif)

            If iExistingPtType <> 0 Then

                bret = False

            Else

                For iIndex = 0 To 31
                    iDeviceID = pegobj.GetParameterValue(4, SS_ZERO, iIndex + 353, PifData, pif)

                    If iDeviceID <> 0 Then
                        bret = True
                        Exit For

                    End If

                Next

                If bret = False Then
                    For iIndex = 19 To 26
                        iDeviceID = pegobj.GetParameterValue(8, SS_ZERO, iIndex, PifData, pif)

                        If iDeviceID <> 0 Then
                            bret = True
                            Exit For
                        End If
                    Next

                End If

            End If

        Else
            bret = True

        End If


        Check_AvailableInputStatus_ForOnboard = bret

PROC_EXIT:
        On Error Resume Next
        pegobj = Nothing
        Exit Function

PROC_ERR:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsZoneFunctions", "Value[Get]", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With

        Resume PROC_EXIT
    End Function

    Public Function Check_AvailableInputStatus_ForOffboard(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif, ByVal iSubItemNo As Integer) As Boolean

        '20170130 Fix of Task #71212 EZ300-020=EZ300-021 EZ300-020:Auto resolve pointtype did not work after clear gateway

        Dim bRet As Boolean

        Dim pegobj As New clsPegObj
        Dim iExistingPtType As Short
        Dim iExistingPtID As Long
        Dim iStartIndex, iIndex As Short

        bRet = False

        'find iStartIndex
        If iSubItemNo > 7 And iSubItemNo < 16 Then
            iStartIndex = 8

        ElseIf iSubItemNo > 15 And iSubItemNo < 24 Then
            iStartIndex = 16

        ElseIf iSubItemNo > 23 And iSubItemNo < 32 Then
            iStartIndex = 24

        End If

        ' In use if any slot in the group has a type from 1 to 30.
        For iIndex = iStartIndex To iStartIndex + 7

            iExistingPtType = pegobj.GetParameterValue(4, SS_ZERO, iIndex + 257, PifData, pif)

            If iExistingPtType > 0 And iExistingPtType < 31 Then

                bRet = True
                Exit For

            End If
        Next

        If bRet = False Then

            For iIndex = iStartIndex To iStartIndex + 7

                iExistingPtID = pegobj.GetParameterValue(4, SS_ZERO, iIndex + 353, PifData, pif)

                If iExistingPtID <> 0 Then
                    bRet = True
                    Exit For
                End If

            Next


            If bRet = False Then

                ' When no type or ID is found, the result is True only if all eight +33 values are
                ' zero. The first non-zero value ends the loop with False.
                For iIndex = iStartIndex To iStartIndex + 7

                    iExistingPtType = pegobj.GetParameterValue(4, SS_ZERO, iIndex + 33, PifData, pif)

                    If iExistingPtType <> 0 Then
                        bRet = False
                        Exit For
                    Else
                        bRet = True
                    End If

                Next
            End If
        End If

        Check_AvailableInputStatus_ForOffboard = bRet

PROC_EXIT:
        On Error Resume Next
        pegobj = Nothing
        Exit Function

PROC_ERR:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsZoneFunctions", "Value[Get]", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With

        Resume PROC_EXIT
    End Function

    '---------------------------------------------------------------------------------
    'Routine retrieves the Device Type string
    '---------------------------------------------------------------------------------
    Private Function GetDeviceType(ByRef iDeviceType As Short) As String
        ' The array has 31 entries (0..30). Codes with no text map to an empty string.
        Const PIECES_NUM As Integer = 30
        Dim sDeviceTypeList(PIECES_NUM) As String

        On Error GoTo PROC_ERR

        ' Codes above the table end here, before the list is filled, and return Nothing.
        If iDeviceType > UBound(sDeviceTypeList) Then Exit Function

        sDeviceTypeList(0) = GetMultiString(497)
        sDeviceTypeList(1) = ""
        sDeviceTypeList(2) = ""
        sDeviceTypeList(3) = ""
        sDeviceTypeList(4) = ""
        sDeviceTypeList(5) = GetMultiString(525)
        sDeviceTypeList(6) = ""
        sDeviceTypeList(7) = ""
        sDeviceTypeList(8) = GetMultiString(526)

        sDeviceTypeList(9) = ""
        sDeviceTypeList(10) = ""
        sDeviceTypeList(11) = ""
        sDeviceTypeList(12) = ""
        sDeviceTypeList(13) = ""
        sDeviceTypeList(14) = GetMultiString(508)
        sDeviceTypeList(15) = GetMultiString(509)
        sDeviceTypeList(16) = GetMultiString(510)
        sDeviceTypeList(17) = GetMultiString(511)
        sDeviceTypeList(18) = GetMultiString(512)
        sDeviceTypeList(19) = GetMultiString(513)
        sDeviceTypeList(20) = GetMultiString(514)
        sDeviceTypeList(21) = GetMultiString(515)
        sDeviceTypeList(22) = GetMultiString(516)
        sDeviceTypeList(23) = GetMultiString(517)
        sDeviceTypeList(24) = GetMultiString(518)
        sDeviceTypeList(25) = GetMultiString(519)
        sDeviceTypeList(26) = GetMultiString(520)
        sDeviceTypeList(27) = GetMultiString(521)
        sDeviceTypeList(28) = GetMultiString(522)
        sDeviceTypeList(29) = GetMultiString(523)
        sDeviceTypeList(30) = GetMultiString(524)

        GetDeviceType = sDeviceTypeList(iDeviceType)

PROC_EXIT:
        On Error Resume Next
        Exit Function

PROC_ERR:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsZoneFunctions", "GetDeviceType", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With

        Resume PROC_EXIT
    End Function
End Class

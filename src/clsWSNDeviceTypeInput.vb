''' <summary>
''' Shows and edits a per-point device type kept in parameter 4 of a PIF record, where each point,
''' indexed by pp.SubItemNo from 0 to 31, has its type at SubItemNo + 257, its zone at +33 and a
''' wireless ID at +353. The getter reads these items, clamps the type to 31 and turns it into text
''' through GetDeviceType, showing GetMultiString(545) instead when CheckAvailableInputStatus or
''' CheckDevicetypeOffBoard reports that state. The setter opens a type dialog and then checks the
''' new type against zones, IDs and the relay slots in parameter 8 through the same helpers,
''' CheckWirelessIDPresent and clsWirelessPointID, asking for a zone or ID where needed before it
''' writes the type and related items back. Points 0 to 7 and points 8 to 31 follow separate rules,
''' and the higher points are judged by their board of eight. Each member logs errors through
''' gErrObj and then goes to its cleanup label.
''' </summary>
Friend Class clsWSNDeviceTypeInput
    Implements _IParamType

    ' ****************************************************************************
    ' Get the current value of the Parameter
    '
    ' Parameters:
    '
    '   pp:             ParameterParams object that defines the PIF data and the
    '                   particular Parameter Item to be read
    '
    '   PifData():      The current PIF Record (0 based array)
    '
    '   pif:            PIF object
    '
    ' Return value:     The current value of the Parameter
    ' ****************************************************************************
    Private Property Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
        Get
            On Error GoTo ErrHandler

            Dim pegobj As New clsPegObj
            Dim iDeviceType As Short
            Dim bLoop As Boolean = False
            Dim bIsWireless As Boolean = False
            Dim bIsWirelessPresent As Boolean = False
            Dim strDeviceType As String
            Dim lWirelessID As Long
            Dim iDeviceZone As Short

            ' The three items sit at fixed offsets from SubItemNo in parameter 4, so for point 3
            ' the type, ID and zone are items 260, 356 and 36.
            iDeviceType = pegobj.GetParameterValue(4, 0, pp.SubItemNo + 257, PifData, pif)
            lWirelessID = pegobj.GetParameterValue(4, 0, pp.SubItemNo + 353, PifData, pif)
            iDeviceZone = pegobj.GetParameterValue(4, 0, pp.SubItemNo + 33, PifData, pif)

            ' Every stored value above 30 becomes 31, the last entry GetDeviceType fills, so a
            ' stored 40 displays as entry 31.
            If iDeviceType > 30 Then iDeviceType = 31

            ' A SubItemNo outside 0 to 31 matches neither branch, which leaves strDeviceType
            ' unassigned and the returned Value Nothing.
            If pp.SubItemNo < 8 Then
                bLoop = CheckAvailableInputStatus(pp, PifData, pif, iDeviceType)
                strDeviceType = GetDeviceType(iDeviceType)
                ' The type name is replaced when CheckAvailableInputStatus finds this point at
                ' type 0 with no ID and no zone while an ID exists elsewhere, or when the point is
                ' type 0 but holds its own ID.
                If bLoop Then
                    strDeviceType = GetMultiString(545)
                Else
                    If lWirelessID <> 0 And iDeviceType = 0 Then
                        strDeviceType = GetMultiString(545)
                    End If
                End If
            ElseIf pp.SubItemNo > 7 And pp.SubItemNo < 32 Then
                ' The return value, true only when the board has a nonzero zone but no typed point
                ' and no ID, lands in bIsWireless, while bIsWirelessPresent is set through the
                ' ByRef argument when no board point has a type from 1 to 30 but one has a nonzero
                ' ID.
                bIsWireless = CheckDevicetypeOffBoard(pp, PifData, pif, bIsWirelessPresent)
                ' The re-read is clamped as above, so a stored type of 32 or more shows type 31.
                iDeviceType = pegobj.GetParameterValue(4, 0, pp.SubItemNo + 257, PifData, pif)
                If iDeviceType > 30 Then iDeviceType = 31
                strDeviceType = GetDeviceType(iDeviceType)
                ' So a type-0 point shows the 545 string unless its board has unconfigured zones,
                ' and any point shows it when the board holds an ID but no typed point.
                If (iDeviceType = 0 And Not bIsWireless) Or bIsWirelessPresent Then
                    strDeviceType = GetMultiString(545)
                End If
            End If

            Value = strDeviceType

            ' The normal path leaves here, so the cleanup label below is reached only through the
            ' error handler.
            Exit Property
lbl_exit:
            On Error Resume Next
            pegobj = Nothing
            Exit Property
ErrHandler:
            ' After logging, the getter returns whatever Value already held, which is Nothing if
            ' the error came before the final assignment.
            With gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsZoneFunctions", "Value[Get]", , , , , gWarningLevel)
                .AddlText = ""
                .LogError()
            End With
            Resume lbl_exit
        End Get
        Set(ByVal Value As Object)
            On Error GoTo ErrHandler

            Dim pegobj As New clsPegObj
            ' Declared as Object, so Display is bound at run time; the same variable is later
            ' given the zone and ID dialogs, whose Display calls take other arguments.
            Dim diaWSNDevType As Object = New DSCustomDialogs.clsWSNDeviceTypeInput
            Dim wirelessID As Object = New clsWirelessPointID
            Dim iDeviceType As Integer
            Dim iDeviceZone As Short
            Dim lWirelessID As Long
            Dim lTempWirelessID As Object
            Dim lVal As Integer
            Dim iOldDeviceType As Integer
            Dim iFirstKeypadIndex, numrelays As Integer
            Dim iNumberOfBits As Integer
            Dim varRetVal As Long
            Dim iRelayStatus(3) As Object
            Dim iRelayType, iRelayZone As Integer
            Dim i As Integer
            Dim bLoop As Boolean = False
            Dim iTempZone As Short
            Dim lWirelessIDSystem As Object
            Dim varKeypadZone As Object
            Dim bIsWirelessIDpresent As Boolean = False
            Dim bAreUmodelsPresent As Boolean
            Dim bIsWirelessActive, bIsTranSlotActive As Boolean
            Dim iOldParam2, iOldParam10, iOldParam26 As Short
            Dim lOldParam18 As Long
            Dim iOldParam31 As Short

            Dim colSecurity As New Collection
            ' The incoming Value is used only here, turned into the collection that the type
            ' dialog receives.
            TranslateSecurity(Value, colSecurity)

            iDeviceType = pegobj.GetParameterValue(4, 0, pp.SubItemNo + 257, PifData, pif)
            ' Item 2 of parameter 40 at this point's index holds a keypad index; when it is
            ' nonzero the point's relay slot is that index minus 5, so index 6 gives slot 1.
            iFirstKeypadIndex = pegobj.GetParameterValue(40, pp.SubItemNo, 2, PifData, pif)
            lWirelessID = pegobj.GetParameterValue(4, 0, pp.SubItemNo + 353, PifData, pif)
            iDeviceZone = pegobj.GetParameterValue(4, 0, pp.SubItemNo + 33, PifData, pif)

            ' lVal keeps the unclamped stored type, so a stored 40 that was clamped to 31 still
            ' counts as changed when the dialog returns 31.
            lVal = iDeviceType
            If iDeviceType > 30 Then iDeviceType = 31

            ' Builds the four slot flags passed to the dialog: slot i is marked True when it is
            ' this point's own slot, when its type at item 31 + i of parameter 8 is 0, or when
            ' that type is 8 and its zone at item 15 + i lies from 35 to 38.
            For i = 0 To 3
                iRelayType = pegobj.GetParameterValue(8, 0, 31 + i, PifData, pif)
                If i = (iFirstKeypadIndex - 5) Or iRelayType = 0 Then
                    iRelayStatus(i) = True
                Else
                    If iRelayType = 8 Then
                        iRelayZone = pegobj.GetParameterValue(8, 0, i + 15, PifData, pif)
                        If iRelayZone > 34 And iRelayZone < 39 Then
                            iRelayStatus(i) = True
                        Else
                            iRelayStatus(i) = False
                        End If
                    Else
                        iRelayStatus(i) = False
                    End If

                End If
            Next

            ' Only a type-8 point gets relay data: with a keypad index it gets its slot and 2
            ' bits, without one slot 0 and 1 bit, and every other type 0 bits; the later slot
            ' writes run only for 2 bits.
            If iDeviceType = 8 Then
                If iFirstKeypadIndex Then
                    numrelays = iFirstKeypadIndex - 5
                    iNumberOfBits = 2
                Else
                    numrelays = 0
                    iNumberOfBits = 1
                End If
            Else
                numrelays = 0
                iNumberOfBits = 0
            End If

            ' bLoop is passed to the dialog and steers the checks after it; for points 0 to 7 it
            ' is the availability result, also forced true for a type-0 point holding its own ID.
            If pp.SubItemNo < 8 Then
                bLoop = CheckAvailableInputStatus(pp, PifData, pif, iDeviceType)
                If iDeviceType = 0 And lWirelessID <> 0 Then
                    bLoop = True
                End If
            Else
                ' For points 8 to 31 bLoop is false only when the board has unconfigured zones;
                ' bIsWirelessActive receives the board's ID flag and bIsTranSlotActive its
                ' typed-point flag.
                bLoop = Not CheckDevicetypeOffBoard(pp, PifData, pif, bIsWirelessActive, bIsTranSlotActive)
            End If

            iOldDeviceType = iDeviceType
            ' Current types 1, 2 and 10 first ask for confirmation; Cancel sets varRetVal to 1,
            ' which the Select below stores as an error and writes nothing.
            Select Case iOldDeviceType
                Case 1, 2, 10
                    Select Case MsgBox(GetMultiString(496), MsgBoxStyle.OkCancel, GetMultiString(529))
                        Case MsgBoxResult.Ok
                            ' Everything after this compares iDeviceType with iOldDeviceType, the
                            ' type held before Display ran.
                            varRetVal = diaWSNDevType.Display(iDeviceType, numrelays, iNumberOfBits, iRelayStatus, colSecurity, bLoop)
                        Case Else
                            varRetVal = 1
                    End Select
                Case Else
                    varRetVal = diaWSNDevType.Display(iDeviceType, numrelays, iNumberOfBits, iRelayStatus, colSecurity, bLoop)
            End Select

            ' Zero means the dialog was accepted; any other value goes to lSetParamError and the
            ' record is left unchanged.
            Select Case varRetVal

                Case 0
                    ' For points 8 and up on a board with unconfigured zones, a type-0 point that
                    ' stays 0 is left as is, and any other choice is refused with a message.
                    If pp.SubItemNo > 7 Then
                        If iOldDeviceType = 0 And Not bLoop And iDeviceType = 0 Then
                            GoTo lbl_exit
                        ElseIf iOldDeviceType = 0 And Not bLoop Then
                            MsgBox(GetMultiString(540), MsgBoxStyle.OkOnly, GetMultiString(535))
                            GoTo lbl_exit
                        End If
                    End If
                    ' These five keypad items are saved and then zeroed before any check runs.
                    ' They are written back at lbl_exit while bAreUmodelsPresent is set, that is
                    ' on every exit before the type is stored below.
                    If iFirstKeypadIndex Then
                        iOldParam10 = pegobj.GetParameterValue(8, 0, 10 + iFirstKeypadIndex, PifData, pif)
                        iOldParam26 = pegobj.GetParameterValue(8, 0, 26 + iFirstKeypadIndex, PifData, pif)
                        lOldParam18 = pegobj.GetParameterValue(8, 0, 18 + iFirstKeypadIndex, PifData, pif)
                        iOldParam2 = pegobj.GetParameterValue(8, 0, iFirstKeypadIndex + 2, PifData, pif)
                        iOldParam31 = pegobj.GetParameterValue(10, 0, iFirstKeypadIndex + 31, PifData, pif)
                        ' The flag is set before any check can jump to lbl_exit, so every early
                        ' exit from here on restores the five items.
                        bAreUmodelsPresent = True
                        Call pegobj.SetParameter(8, 0, 10 + iFirstKeypadIndex, PifData, pif, 0)
                        Call pegobj.SetParameter(8, 0, 26 + iFirstKeypadIndex, PifData, pif, 0)
                        Call pegobj.SetParameter(8, 0, 18 + iFirstKeypadIndex, PifData, pif, 0)
                        Call pegobj.SetParameter(8, 0, iFirstKeypadIndex + 2, PifData, pif, 0)
                        Call pegobj.SetParameter(10, 0, iFirstKeypadIndex + 31, PifData, pif, 0)
                    End If

                    ' For a keypad-tied type-8 point, its own ID is compared as text with items 19
                    ' to 26 of parameter 8 except its own slot 23 + numrelays, so for slot 1 item
                    ' 24 is skipped; any nonzero match stops with the duplicate message.
                    If iNumberOfBits = 2 Then
                        lWirelessIDSystem = pegobj.GetParameterValue(4, 0, 353 + pp.SubItemNo, PifData, pif)
                        For i = 19 To 26
                            If i <> (23 + numrelays) Then
                                lTempWirelessID = pegobj.GetParameterValue(8, 0, i, PifData, pif)
                                If CStr(lTempWirelessID) = lWirelessIDSystem And lWirelessIDSystem <> 0 Then
                                    MsgBox(GetMultiString(532), MsgBoxStyle.OkOnly, GetMultiString(530))
                                    GoTo lbl_exit
                                End If
                            End If
                        Next

                        ' The point's own slot entry is cleared once no duplicate is found; the
                        ' later ID write clears it again for type 8.
                        Call pegobj.SetParameter(8, 0, 23 + numrelays, PifData, pif, 0)
                    End If

                    If iDeviceType <> iOldDeviceType Then
                        '*******************************************************************************
                        'This is done to disable the parameters from its wireless argument 
                        '(OG which differentiate the continuos and pulse system outputs 
                        ' that are applicable only for wireless devices)
                        '*******************************************************************************
                        Call pegobj.SetParameter(4, 0, pp.SubItemNo + 289, PifData, pif, 224)
                    End If

                    If pp.SubItemNo < 8 Then

                        ' A point from 0 to 7 that ends at type 0 with bLoop set goes to the zone
                        ' dialog when it has no zone or holds its own ID; on acceptance the zone
                        ' is stored and the ID cleared, and the type is never written on this
                        ' path.
                        If bLoop And iDeviceType = 0 Then
                            If iDeviceZone = 0 Or lWirelessID <> 0 Then
                                MsgBox(GetMultiString(593), MsgBoxStyle.OkOnly, GetMultiString(251))
                                diaWSNDevType = New DSCustomDialogs.clsPointtypeEZ300
                                varRetVal = diaWSNDevType.Display(iDeviceZone)
                                If varRetVal = 0 Then
                                    Call pegobj.SetParameter(4, 0, pp.SubItemNo + 33, PifData, pif, iDeviceZone)
                                    Call pegobj.SetParameter(4, 0, pp.SubItemNo + 353, PifData, pif, 0)
                                End If
                                GoTo lbl_exit
                            End If
                        End If

                    Else

                        ' A point from 8 to 31 staying at type 0 with bLoop set is refused when
                        ' its board holds an ID or typed point; otherwise only its zone can be
                        ' edited and the type is not written.
                        If bLoop And iDeviceType = 0 And iOldDeviceType = 0 Then

                            If bIsWirelessActive = True Or bIsTranSlotActive = True Then
                                MsgBox(GetMultiString(540), MsgBoxStyle.OkOnly, GetMultiString(251))
                                GoTo lbl_exit
                            Else
                                MsgBox(GetMultiString(592), MsgBoxStyle.OkOnly, GetMultiString(251))
                                diaWSNDevType = New DSCustomDialogs.clsPointtypeEZ300
                                varRetVal = diaWSNDevType.Display(iDeviceZone)
                                If varRetVal = 0 Then
                                    Call pegobj.SetParameter(4, 0, pp.SubItemNo + 33, PifData, pif, iDeviceZone)
                                End If
                                GoTo lbl_exit
                            End If
                        End If
                    End If

                    ' Types 1 to 30 need both a zone and an ID, so the zone is reread from the
                    ' record before the checks.
                    If iDeviceType > 0 And iDeviceType < 31 Then
                        iDeviceZone = pegobj.GetParameterValue(4, 0, pp.SubItemNo + 33, PifData, pif)
                        ' Leaving type 0 while a zone is set and bLoop is false needs
                        ' confirmation; Yes clears the local zone, which forces the ID dialog
                        ' below.
                        If Not bLoop And iOldDeviceType = 0 And iDeviceZone <> 0 Then
                            If MsgBox(GetMultiString(537), MsgBoxStyle.YesNo, GetMultiString(187)) = MsgBoxResult.No Then
                                GoTo lbl_exit
                            Else
                                iDeviceZone = 0
                            End If
                        End If
                        If iDeviceZone = 5 Then
                            MsgBox(GetMultiString(534), MsgBoxStyle.OkOnly, GetMultiString(535)) 'In EZM, input point type is only applicable to Transmitters
                            GoTo lbl_exit
                        End If

                        ' The ID dialog opens when either the zone or the stored ID is 0; a point
                        ' that already has both skips every duplicate check and keeps them.
                        If iDeviceZone = 0 Or lWirelessID = 0 Then
                            MsgBox(GetMultiString(536), MsgBoxStyle.OkOnly, GetMultiString(535))
                            diaWSNDevType = New DSCustomDialogs.clsWirlessIDPointtypeEZ300
                            varRetVal = diaWSNDevType.Display(iDeviceZone, lWirelessID)

                            If varRetVal <> 0 Then
                                GoTo lbl_exit
                            Else

                                ' The new ID is checked against every other point's ID first, then
                                ' either slots 23 to 26 without the own slot (2 bits) or the
                                ' output check, then the user and system checks; each later check
                                ' runs only while no duplicate has been found.
                                For i = 0 To 31
                                    If i <> pp.SubItemNo Then
                                        lTempWirelessID = pegobj.GetParameterValue(4, 0, i + 353, PifData, pif)
                                        If lTempWirelessID = lWirelessID And lWirelessID <> 0 Then
                                            bIsWirelessIDpresent = True
                                        End If
                                    End If
                                Next

                                If iNumberOfBits = 2 Then

                                    If Not bIsWirelessIDpresent Then

                                        For i = 23 To 26

                                            If i <> numrelays + 23 Then
                                                lTempWirelessID = pegobj.GetParameterValue(8, 0, i, PifData, pif)
                                                If lTempWirelessID = lWirelessID And lWirelessID <> 0 Then
                                                    bIsWirelessIDpresent = True
                                                End If
                                            End If
                                        Next

                                    End If

                                Else

                                    If Not bIsWirelessIDpresent Then
                                        bIsWirelessIDpresent = wirelessID.CheckDupOutputs(pp, PifData, pif, lWirelessID)
                                    End If

                                End If

                                If Not bIsWirelessIDpresent Then
                                    bIsWirelessIDpresent = wirelessID.CheckDupUsers(pp, PifData, pif, lWirelessID)
                                End If

                                If Not bIsWirelessIDpresent Then

                                    'UMODELS START HERE

                                    bIsWirelessIDpresent = wirelessID.CheckDupSystem(pp, PifData, pif, lWirelessID)

                                    ' ****** UMODELS MODIFICATION - END HERE
                                End If

                                If bIsWirelessIDpresent Then
                                    MsgBox(GetMultiString(532), MsgBoxStyle.OkOnly, GetMultiString(530))
                                    GoTo lbl_exit
                                Else

                                    ' An ID of 0 passes the duplicate checks, since each one needs
                                    ' a nonzero ID, but it is not stored and the call ends without
                                    ' writing the type.
                                    If lWirelessID = 0 Then
                                        GoTo lbl_exit
                                    Else

                                        Call pegobj.SetParameter(4, 0, pp.SubItemNo + 353, PifData, pif, lWirelessID)
                                        Call pegobj.SetParameter(4, 0, pp.SubItemNo + 33, PifData, pif, iDeviceZone)
                                        ' This slot write repeats the clearing done before the
                                        ' checks, so a keypad-tied type-8 point keeps its slot
                                        ' entry at 0 after a new ID is stored.
                                        If iDeviceType = 8 And iNumberOfBits = 2 Then
                                            Call pegobj.SetParameter(8, 0, 23 + numrelays, PifData, pif, 0)
                                        End If

                                    End If

                                End If
                            End If
                        End If
                    End If

                    ' Points 0 to 7 moving from type 0 to 31 with bLoop false must confirm a set
                    ' zone and need an ID on some other point or slot; without one a message is
                    ' shown and nothing is stored, otherwise the zone is cleared.
                    If pp.SubItemNo < 8 Then

                        If iOldDeviceType = 0 And (Not bLoop And iDeviceType = 31) Then

                            iDeviceZone = pegobj.GetParameterValue(4, 0, pp.SubItemNo + 33, PifData, pif)
                            If iDeviceZone Then
                                If MsgBox(GetMultiString(537), MsgBoxStyle.YesNo, GetMultiString(187)) = MsgBoxResult.No Then
                                    GoTo lbl_exit
                                End If
                            End If

                            bIsWirelessIDpresent = CheckWirelessIDPresent(pp, PifData, pif)
                            If Not bIsWirelessIDpresent Then
                                MsgBox(GetMultiString(539), MsgBoxStyle.OkOnly, GetMultiString(535))
                                If iFirstKeypadIndex Then
                                    bAreUmodelsPresent = True
                                End If
                                GoTo lbl_exit
                            Else
                                Call pegobj.SetParameter(4, 0, pp.SubItemNo + 33, PifData, pif, 0)
                            End If

                        End If
                    End If

                    If pp.SubItemNo < 8 Then

                        ' Points 0 to 7 leaving a type from 1 to 30 for 0 or 31 must confirm; for
                        ' 31 the ID and zone are cleared only if another ID exists, and for 0 the
                        ' zone dialog runs and the ID is cleared whether or not the dialog was
                        ' accepted.
                        If iOldDeviceType > 0 And iOldDeviceType < 31 And (iDeviceType = 0 Or iDeviceType = 31) Then

                            If MsgBox(GetMultiString(538), MsgBoxStyle.YesNo, GetMultiString(187)) = MsgBoxResult.Yes Then
                                If iDeviceType = 31 Then
                                    bIsWirelessIDpresent = CheckWirelessIDPresent(pp, PifData, pif)
                                    If Not bIsWirelessIDpresent Then
                                        MsgBox(GetMultiString(539), MsgBoxStyle.OkOnly, GetMultiString(187))
                                        If iFirstKeypadIndex Then
                                            bAreUmodelsPresent = True
                                        End If
                                        GoTo lbl_exit
                                    Else
                                        Call pegobj.SetParameter(4, 0, pp.SubItemNo + 353, PifData, pif, 0)
                                        Call pegobj.SetParameter(4, 0, pp.SubItemNo + 33, PifData, pif, 0)
                                    End If
                                ElseIf iDeviceType = 0 Then
                                    diaWSNDevType = New DSCustomDialogs.clsPointtypeEZ300
                                    varRetVal = diaWSNDevType.Display(iDeviceZone)
                                    If varRetVal = 0 Then
                                        Call pegobj.SetParameter(4, 0, pp.SubItemNo + 33, PifData, pif, iDeviceZone)
                                    End If
                                    Call pegobj.SetParameter(4, 0, pp.SubItemNo + 353, PifData, pif, 0)
                                End If
                            Else
                                If iFirstKeypadIndex Then
                                    bAreUmodelsPresent = True
                                End If
                                GoTo lbl_exit
                            End If
                        End If

                    Else

                        ' Points 8 to 31 may drop from a type of 1 to 30 to 31 after confirmation,
                        ' which clears ID and zone and writes type 0 at once; dropping to 0 is
                        ' always refused.
                        If iOldDeviceType > 0 And iOldDeviceType < 31 And (iDeviceType = 0 Or iDeviceType = 31) Then
                            If iDeviceType = 31 Then  'Module Type is removed in all the Widely Tunable Transmitter In Tran Slot
                                If MsgBox(GetMultiString(538), MsgBoxStyle.YesNo, GetMultiString(187)) = MsgBoxResult.Yes Then
                                    Call pegobj.SetParameter(4, 0, pp.SubItemNo + 353, PifData, pif, 0)
                                    Call pegobj.SetParameter(4, 0, pp.SubItemNo + 257, PifData, pif, iDeviceType - 31)
                                    Call pegobj.SetParameter(4, 0, pp.SubItemNo + 33, PifData, pif, 0) 'reset zone no
                                Else
                                    If iFirstKeypadIndex Then
                                        bAreUmodelsPresent = True
                                    End If
                                    GoTo lbl_exit
                                End If
                            Else
                                If iDeviceType = 0 Then
                                    MsgBox(GetMultiString(540), MsgBoxStyle.OkOnly, GetMultiString(535))
                                    If iFirstKeypadIndex Then
                                        bAreUmodelsPresent = True
                                    End If
                                    GoTo lbl_exit
                                End If

                            End If

                        End If

                    End If

                    ' Type 31 is never stored. It is written as 31 - 31 = 0, so only the selection
                    ' within this call tells it apart from 0. The change is accepted here, so the
                    ' zeroed keypad items stay zeroed.
                    bAreUmodelsPresent = False
                    If iDeviceType <> 31 Then

                        Call pegobj.SetParameter(4, 0, pp.SubItemNo + 257, PifData, pif, iDeviceType)
                    Else

                        Call pegobj.SetParameter(4, 0, pp.SubItemNo + 257, PifData, pif, iDeviceType - 31)

                    End If

                    ' A keypad-tied type-8 point claims its slot: item 15 + numrelays gets the
                    ' 1-based point number and item 31 + numrelays gets type 8, so point 4 on slot
                    ' 2 writes 5 to item 17 and 8 to item 33.
                    If iNumberOfBits = 2 Then
                        Call pegobj.SetParameter(8, 0, 15 + numrelays, PifData, pif, pp.SubItemNo + 1)
                        Call pegobj.SetParameter(8, 0, 31 + numrelays, PifData, pif, 8)

                        ' The slot's item 36 + numrelays in parameter 10 is zeroed on a type
                        ' change and otherwise copied from the point's own item SubItemNo + 2 in
                        ' parameter 10.
                        If lVal <> iDeviceType Then
                            Call pegobj.SetParameter(10, 0, numrelays + 36, PifData, pif, 0)
                        Else
                            iTempZone = pegobj.GetParameterValue(10, 0, pp.SubItemNo + 2, PifData, pif)
                            Call pegobj.SetParameter(10, 0, numrelays + 36, PifData, pif, iTempZone)
                        End If

                    Else
                        ' Without 2 bits the point's keypad index is cleared, though the next loop
                        ' clears every index anyway.
                        Call pegobj.SetParameter(40, pp.SubItemNo, 2, PifData, pif, 0)
                    End If
                    ' All 32 indexes are cleared and rebuilt from items 15 to 18 of parameter 8:
                    ' keypad i with a zone z from 1 to 32 writes i to point z - 1, so zone 3 at
                    ' item 16 gives point 2 index 6, which links back to the number written above.
                    For i = 0 To 31
                        Call pegobj.SetParameter(40, i, 2, PifData, pif, 0)
                    Next

                    For i = 5 To 8
                        varKeypadZone = pegobj.GetParameterValue(8, 0, 10 + i, PifData, pif)
                        If varKeypadZone > 0 And varKeypadZone < 33 Then
                            Call pegobj.SetParameter(40, varKeypadZone - 1, 2, PifData, pif, i)
                        End If

                    Next

                    ' Item SubItemNo + 321 gets 8 for types 1, 2, 7, 11, 14, 19 and 21 to 23, 16
                    ' for type 10 and 0 otherwise; only that last case also writes 2 to item
                    ' SubItemNo + 65, and a type 31, stored as 0, falls into it by its local
                    ' value.
                    Select Case iDeviceType
                        Case 1, 2, 7, 11, 14, 19, 21 To 23
                            Call pegobj.SetParameter(4, 0, pp.SubItemNo + 321, PifData, pif, 8)
                        Case 10
                            Call pegobj.SetParameter(4, 0, pp.SubItemNo + 321, PifData, pif, 16)
                        Case Else
                            Call pegobj.SetParameter(4, 0, pp.SubItemNo + 321, PifData, pif, 0)
                            Call pegobj.SetParameter(4, 0, pp.SubItemNo + 65, PifData, pif, 2)
                    End Select

                    ' On a change the point's item in parameter 10 is cleared, after the unchanged
                    ' case above has already copied it to the slot.
                    If lVal <> iDeviceType Then
                        Call pegobj.SetParameter(10, 0, pp.SubItemNo + 2, PifData, pif, 0)
                    End If

                Case Else
                    lSetParamError = varRetVal
            End Select

' Every early exit of the accepted path and the error handler come through here, so the keypad
' restore runs on each of them while the flag is set.
lbl_exit:

            'must be done if a umodels are present in tran slot
            If bAreUmodelsPresent Then
                Call pegobj.SetParameter(8, 0, 10 + iFirstKeypadIndex, PifData, pif, iOldParam10)
                Call pegobj.SetParameter(8, 0, 26 + iFirstKeypadIndex, PifData, pif, iOldParam26)
                Call pegobj.SetParameter(8, 0, 18 + iFirstKeypadIndex, PifData, pif, lOldParam18)
                Call pegobj.SetParameter(8, 0, 2 + iFirstKeypadIndex, PifData, pif, iOldParam2)
                Call pegobj.SetParameter(10, 0, iFirstKeypadIndex + 31, PifData, pif, iOldParam31)
            End If

            On Error Resume Next
            pegobj = Nothing
            diaWSNDevType = Nothing
            colSecurity = Nothing
            wirelessID = Nothing

            Exit Property
ErrHandler:
            With gErrObj
                ' Because the handler resumes at lbl_exit, an error after the keypad items were
                ' zeroed still restores them, as the flag stays set until just before the type is
                ' stored.
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsZoneFunctions", "Value[Let]", , , , , gWarningLevel)
                .AddlText = ""
                .LogError()
            End With
            Resume lbl_exit
        End Set

    End Property

    ''' <summary>
    ''' Maps a type to its display text through a 33-entry table built on every call; entries 4 to 6
    ''' and 12 hold empty strings and entry 32 is never filled. A type above 32 returns Nothing
    ''' before the table is built, and a negative type raises an index error that is logged and also
    ''' returns Nothing.
    ''' </summary>
    Private Function GetDeviceType(ByRef iDeviceType As Short) As String

        Dim strDeviceInfo(32) As String

        On Error GoTo ErrHandler

        If iDeviceType > UBound(strDeviceInfo) Then
            Exit Function
        End If

        strDeviceInfo(0) = GetMultiString(551)
        strDeviceInfo(1) = GetMultiString(498)
        strDeviceInfo(2) = GetMultiString(499)
        strDeviceInfo(3) = GetMultiString(775)
        strDeviceInfo(4) = ""
        strDeviceInfo(5) = ""
        strDeviceInfo(6) = ""
        strDeviceInfo(7) = GetMultiString(502)
        strDeviceInfo(8) = GetMultiString(503)
        strDeviceInfo(9) = GetMultiString(504)
        strDeviceInfo(10) = GetMultiString(505)
        strDeviceInfo(11) = GetMultiString(506)
        strDeviceInfo(12) = ""
        strDeviceInfo(13) = GetMultiString(507)
        strDeviceInfo(14) = GetMultiString(508)
        strDeviceInfo(15) = GetMultiString(509)
        strDeviceInfo(16) = GetMultiString(510)
        strDeviceInfo(17) = GetMultiString(511)
        strDeviceInfo(18) = GetMultiString(512)
        strDeviceInfo(19) = GetMultiString(513)
        strDeviceInfo(20) = GetMultiString(514)
        strDeviceInfo(21) = GetMultiString(515)
        strDeviceInfo(22) = GetMultiString(516)
        strDeviceInfo(23) = GetMultiString(517)
        strDeviceInfo(24) = GetMultiString(518)
        strDeviceInfo(25) = GetMultiString(519)
        strDeviceInfo(26) = GetMultiString(520)
        strDeviceInfo(27) = GetMultiString(521)
        strDeviceInfo(28) = GetMultiString(522)
        strDeviceInfo(29) = GetMultiString(523)
        strDeviceInfo(30) = GetMultiString(524)
        strDeviceInfo(31) = GetMultiString(544)

        GetDeviceType = strDeviceInfo(iDeviceType)

lbl_exit:
        On Error Resume Next
        Exit Function
ErrHandler:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsZoneFunctions", "GetDeviceType", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume lbl_exit
    End Function

    ''' <summary>
    ''' Returns true only for a point from 0 to 7 whose given type is 0 and whose own ID and zone
    ''' are both 0, when any of the 32 points has a nonzero ID or any item 19 to 26 of parameter 8
    ''' is nonzero. Every other case returns false, and the 32-point loop includes the point itself,
    ''' whose ID is already known to be 0.
    ''' </summary>
    Public Function CheckAvailableInputStatus(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif, ByVal iDeviceType As Integer) As Boolean
        Dim lIDType As Long
        Dim iTempID, i As Short
        'check status of first 32 points only

        CheckAvailableInputStatus = False
        Dim pegobj As New clsPegObj
        If pp.SubItemNo >= 0 And pp.SubItemNo < 8 Then
            If iDeviceType = 0 Then
                lIDType = pegobj.GetParameterValue(4, 0, pp.SubItemNo + 353, PifData, pif)
                If lIDType = 0 Then
                    iTempID = pegobj.GetParameterValue(4, 0, pp.SubItemNo + 33, PifData, pif)
                    If iTempID <> 0 Then
                        CheckAvailableInputStatus = False
                    Else
                        For i = 0 To 31
                            lIDType = pegobj.GetParameterValue(4, 0, i + 353, PifData, pif)
                            If lIDType <> 0 Then
                                CheckAvailableInputStatus = True
                            End If
                        Next
                        If CheckAvailableInputStatus = False Then
                            For i = 19 To 26
                                lIDType = pegobj.GetParameterValue(8, 0, i, PifData, pif)
                                If lIDType <> 0 Then
                                    CheckAvailableInputStatus = True
                                End If
                            Next
                        End If
                    End If
                End If
            End If
        End If

lbl_exit:
        On Error Resume Next
        pegobj = Nothing
        Exit Function
ErrHandler:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsZoneFunctions", "Value[Get]", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume lbl_exit

    End Function

    ''' <summary>
    ''' Returns true for a point from 0 to 7 when any other point has a nonzero ID or any item 19 to
    ''' 26 of parameter 8 is nonzero; points 8 and up always get false. Unlike
    ''' CheckAvailableInputStatus it skips the point's own ID and ignores its type and zone.
    ''' </summary>
    Private Function CheckWirelessIDPresent(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Boolean
        Dim lTempWirelessID As Long
        Dim i As Short
        Dim bIsWirelessIDpresent As Boolean

        CheckWirelessIDPresent = False
        Dim pegobj As New clsPegObj

        If pp.SubItemNo < 8 Then

            'Wireless ID is not given in module type inputs
            For i = 0 To 31
                If i <> pp.SubItemNo Then
                    lTempWirelessID = pegobj.GetParameterValue(4, 0, i + 353, PifData, pif)
                    If lTempWirelessID <> 0 Then
                        bIsWirelessIDpresent = True
                    End If
                End If
            Next

            If Not bIsWirelessIDpresent Then
                For i = 19 To 26
                    lTempWirelessID = pegobj.GetParameterValue(8, 0, i, PifData, pif)
                    If lTempWirelessID <> 0 Then
                        bIsWirelessIDpresent = True
                    End If
                Next
            End If

        End If

        CheckWirelessIDPresent = bIsWirelessIDpresent

lbl_exit:
        On Error Resume Next
        pegobj = Nothing
        Exit Function
ErrHandler:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsZoneFunctions", "Value[Get]", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume lbl_exit

    End Function

    'UMODELS START HERE

    Public Function CheckDevicetypeOffBoard(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif, ByRef bIsWirelessIDpresent As Boolean, Optional ByRef bIsWireless As Boolean = False) As Boolean
        Dim i, iOtherDeviceType, iStartOtherKeypadsOtherBoardIndex As Short
        Dim iDeviceTypeOtherBoard As Short
        Dim iDeviceZoneOtherBoard As Short
        Dim bAreUmodelsPresent As Boolean
        Dim pegobj As New clsPegObj
        Dim lWirelessIDSystem As Long
        bIsWireless = False

        '****************************
        'Umodels module in the Tran Slot of Other boards
        '****************************

        If pp.SubItemNo > 7 And pp.SubItemNo < 16 Then
            ' Point 12, for example, falls in the board starting at 8, so its types at items 265
            ' to 272 are scanned.
            iStartOtherKeypadsOtherBoardIndex = 8
        ElseIf pp.SubItemNo > 15 And pp.SubItemNo < 24 Then
            iStartOtherKeypadsOtherBoardIndex = 16
        ElseIf pp.SubItemNo > 23 And pp.SubItemNo < 32 Then
            iStartOtherKeypadsOtherBoardIndex = 24
        End If

        ' For a SubItemNo outside 8 to 31 the start stays 0, so the scan covers points 0 to 7.
        For i = iStartOtherKeypadsOtherBoardIndex To iStartOtherKeypadsOtherBoardIndex + 7

            iDeviceTypeOtherBoard = pegobj.GetParameterValue(4, 0, i + 257, PifData, pif)
            If iDeviceTypeOtherBoard > 0 And iDeviceTypeOtherBoard < 31 Then
                bIsWireless = True
                iOtherDeviceType = iDeviceTypeOtherBoard
            End If

        Next

        ' The ID and zone scans run only when no typed point was found, which keeps the return
        ' false whenever bIsWireless is true.
        If Not bIsWireless Then
            For i = iStartOtherKeypadsOtherBoardIndex To iStartOtherKeypadsOtherBoardIndex + 7
                lWirelessIDSystem = pegobj.GetParameterValue(4, 0, i + 353, PifData, pif)
                If lWirelessIDSystem <> 0 Then
                    bIsWirelessIDpresent = True
                End If
            Next

            ' Zones are checked only when no ID is present, so a board with any ID never returns
            ' true.
            If Not bIsWirelessIDpresent Then
                For i = iStartOtherKeypadsOtherBoardIndex To iStartOtherKeypadsOtherBoardIndex + 7
                    iDeviceZoneOtherBoard = pegobj.GetParameterValue(4, 0, i + 33, PifData, pif)
                    If iDeviceZoneOtherBoard Then
                        bAreUmodelsPresent = True
                    End If
                Next

            End If
        End If

        CheckDevicetypeOffBoard = bAreUmodelsPresent

lbl_exit:
        On Error Resume Next
        pegobj = Nothing
        Exit Function
ErrHandler:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsZoneFunctions", "Value[Get]", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume lbl_exit

    End Function

    'UMODELS END HERE

End Class

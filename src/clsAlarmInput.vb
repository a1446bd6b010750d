' Shows and edits the set switch of one alarm input, which is stored in the PIF data at SubItemNo
' + 321 and read and written through clsPegObj with the fixed arguments 4 and 0. A display
' attribute at SubItemNo + 257 decides how the switch is handled. The getter turns the switch into
' display text using that attribute. The setter turns the stored switch into a dialog index, shows
' the dialog through clsAlarmInputEZ200.Display, turns the result back into a switch value and
' writes it. In both accessors, an attribute of 0 lets clsCircuitStyle.HideDSDialog suppress the
' parameter, and any runtime error is logged through gErrObj.
Option Strict Off
Option Explicit On

Imports NET_RpsTLB
Imports DSCustomDialogs
Imports NET_MultiString

''' <summary>
''' Parameter type for one alarm input. The getter turns the set switch into text according to the
''' display attribute. The setter converts the switch to a dialog choice, shows the edit dialog,
''' converts the result back and stores it.
''' Handler created for clsEnum.AlarmInput by both factory functions.
''' </summary>
Friend Class clsAlarmInput
    Implements _IParamType

    ''' <summary>
    ''' Both accessors read the same two PIF values afresh on every call and keep no state between
    ''' calls. The setter's decode and encode tables for each display mode must stay inverse to each
    ''' other, or a value that is saved and saved again will drift.
    ''' </summary>
    Private Property Value(ByVal pp As clsPParam, ByVal PifData() As Byte,
                      ByVal pif As clsPif) As Object Implements _IParamType.Value
        Get
            ' HideDialog starts as False, so a parameter can only be hidden when the display
            ' attribute is 0.
            Dim HideDialog As Boolean
            On Error GoTo PROC_ERR
            Dim PegObj As New clsPegObj
            Dim SubItemNo As Short
            Dim SetSw As Object
            Dim AttrSw As Object
            ' CS is declared As Object, so HideDSDialog is late bound; this works because Option
            ' Strict is Off.
            Dim CS As Object = New clsCircuitStyle

            SubItemNo = pp.SubItemNo

            'Get the Set/Not Set switch from the PIF file
            SetSw = PegObj.GetParameterValue(4, 0, SubItemNo + 321, PifData, pif)
            'Get the display attribute switch from the PIF file
            AttrSw = PegObj.GetParameterValue(4, 0, SubItemNo + 257, PifData, pif)

            ' HideDialog is the negation of what HideDSDialog returns, so the parameter is hidden
            ' when that call returns False.
            If AttrSw = 0 Then
                'Don't display this parameter
                HideDialog = Not (CS.HideDSDialog(pp, PifData, pif))
            End If

            If Not HideDialog Then
                'Display the parameter
                Select Case AttrSw
                    Case 1, 2
                        If SetSw = 8 Then
                            Return GetMultiString(549)
                        Else
                            Return " - "
                        End If
                    Case 7
                        If SetSw = 8 Then
                            Return GetMultiString(550)
                        Else
                            Return " - "
                        End If

                    Case 8
                        ' A switch from 0 to 7 is looked up in GetRelaySensorSetting: 0 and 7 give
                        ' text, and 3 gives " - ". A negative switch, or one of 8 or more, gives "
                        ' - " here.
                        If SetSw < 8 And SetSw >= 0 Then
                            Return GetRelaySensorSetting(SetSw)
                        Else
                            Return " - "
                        End If

                    Case 9
                        Select Case SetSw
                            Case 0
                                Return GetMultiString(356)
                            Case 7
                                Return GetMultiString(551)
                            Case 8
                                Return GetMultiString(552)
                            Case 15
                                Return GetMultiString(553)
                            Case Else
                                Return " - "
                        End Select
                    Case 10 ' 9-Function
                        ' The range check lets 8 to 24 through, but only 8, 16 and 24 have text.
                        ' For example, 12 passes the check and still gets " - ".
                        If SetSw < 25 And SetSw > 7 Then
                            ' Special function
                            If SetSw = 8 Then
                                Return GetMultiString(552)
                            ElseIf SetSw = 16 Then
                                Return GetMultiString(554)
                            ElseIf SetSw = 24 Then
                                Return GetMultiString(555)
                            Else
                                Return " - "
                            End If
                        Else
                            Return " - "
                        End If

                    Case 11
                        If SetSw = 8 Then
                            Return GetMultiString(556)
                        Else
                            Return " - "
                        End If
                    Case 14
                        If SetSw = 8 Then
                            Return GetMultiString(552)
                        Else
                            Return " - "
                        End If
                    Case 19
                        If SetSw = 8 Then
                            Return GetMultiString(557)
                        Else
                            Return " - "
                        End If
                    Case 21
                        If SetSw = 8 Then
                            Return GetMultiString(558)
                        Else
                            Return " - "
                        End If
                    Case 22
                        ' 6-Function system
                        If SetSw < 25 And SetSw > 7 Then
                            ' Special function
                            If SetSw = 8 Then
                                Return GetMultiString(559)
                            ElseIf SetSw = 16 Then
                                Return GetMultiString(560)
                            ElseIf SetSw = 24 Then
                                Return GetMultiString(561)
                            Else
                                Return " - "
                            End If
                        Else
                            Return " - "
                        End If


                    Case 23
                        If SetSw = 8 Then
                            Return GetMultiString(562)
                        Else
                            Return " - "
                        End If

                    ' This branch handles attribute 0 when it is not hidden, as well as any
                    ' attribute not listed above, such as 3.
                    Case Else
                        Select Case SetSw
                            Case 0
                                Return GetMultiString(356)
                            Case 7
                                Return GetMultiString(551)
                            Case 8
                                Return GetMultiString(552)
                            Case 15
                                Return GetMultiString(563)
                            Case 16
                                Return GetMultiString(564)
                            Case 23
                                Return GetMultiString(565)
                            Case 24
                                Return GetMultiString(566)
                            Case 31
                                Return GetMultiString(567)
                            Case Else
                                Return " - "
                        End Select
                End Select
            Else
                ' Reading a hidden parameter has a side effect: it clears the set switch to 0 in
                ' PifData before returning " - ".
                PegObj.SetParameter(4, 0, pp.SubItemNo + 321, PifData, pif, 0)
                Return " - "
            End If

' Every branch above returns, so this point is reached only through the error handler, and the
' property then returns Nothing.
PROC_EXIT:
            On Error Resume Next
            PegObj = Nothing
            CS = Nothing
            Exit Property

PROC_ERR:
            With gErrObj
                ' The error number is logged at gWarningLevel, and control then leaves through
                ' PROC_EXIT.
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsSC_Item26", "Value[Get]", , , , , gWarningLevel)
                .AddlText = ""
                .LogError()
            End With
            Resume PROC_EXIT
            Resume
        End Get
        Set(ByVal value As Object)
            On Error GoTo PROC_ERR
            Dim PegObj As New clsPegObj
            Dim ErrPoint As Integer
            Dim lDispCode As Short
            Dim lValue As Object
            Dim CS As Object = New clsCircuitStyle
            ' oAlarmInput is also late bound; its Display method shows the edit dialog and returns
            ' a nonzero code on failure.
            Dim oAlarmInput As Object = New clsAlarmInputEZ200
            Dim HideDialog As Boolean
            ' These are the same offsets the getter uses: the display attribute at +257 and the
            ' stored switch at +321.
            lDispCode = PegObj.GetParameterValue(4, 0, pp.SubItemNo + 257, PifData, pif)
            lValue = PegObj.GetParameterValue(4, 0, pp.SubItemNo + 321, PifData, pif)
            If (lDispCode = 0) Then
                'Don't display this parameter
                HideDialog = Not (CS.HideDSDialog(pp, PifData, pif))
            End If
            'CQ10605 Use the Display Mode value to translate PDEZ Values to CS404.
            Select Case lDispCode
                ' These modes offer a single choice. A stored 8 becomes index 0, and any other
                ' value also becomes 0.
                Case 1, 2, 7, 11, 14, 19, 21, 23
                    If lValue = 8 Then
                        lValue = lValue - 8
                    Else
                        lValue = 0
                    End If
                ' A stored 7 becomes index 1, and any other value becomes 0.
                Case 8
                    If lValue = 7 Then
                        lValue = lValue - 6
                    Else
                        lValue = 0
                    End If
                ' The mapping is 8 to 0, 16 to 1 and 24 to 2. Any other stored value also becomes
                ' 0, the same as 8, so it is written back as 8.
                Case 10, 22 '6 Function
                    If lValue = 8 Then
                        lValue = lValue - 8
                    ElseIf lValue = 16 Then
                        lValue = lValue - 15
                    ElseIf lValue = 24 Then
                        lValue = lValue - 22
                    Else
                        lValue = 0
                    End If
                ' The mapping is 7 to 1, 8 to 2 and 15 to 3, and anything else becomes 0.
                Case 9
                    If lValue = 7 Then
                        lValue = lValue - 6
                    ElseIf lValue = 8 Then
                        lValue = lValue - 6
                    ElseIf lValue = 15 Then
                        lValue = lValue - 12
                    Else
                        lValue = 0
                    End If
                ' Values are paired: 7 and 8 become 1 and 2, 15 and 16 become 3 and 4, 23 and 24
                ' become 5 and 6, and 31 becomes 7. Any other value becomes 0.
                Case Else
                    If lValue = 7 Or lValue = 8 Then
                        lValue = lValue - 6
                    ElseIf lValue = 15 Or lValue = 16 Then
                        lValue = lValue - 12
                    ElseIf lValue = 23 Or lValue = 24 Then
                        lValue = lValue - 18
                    ElseIf lValue = 31 Then
                        lValue = lValue - 24
                    Else
                        lValue = 0
                    End If
            End Select
            ' When the parameter is hidden, Display is skipped and ErrPoint stays 0, so the
            ' decoded value is re-encoded and written anyway. For example, a stored 12 in the
            ' default mode decodes to 0 and is written back as 0, while a stored 31 survives
            ' unchanged.
            If (HideDialog = False) Then
                ' Call object's Display method and get parameter values back.
                ErrPoint = oAlarmInput.Display(lDispCode, lValue)
            End If
            'CQ10605 translate values from Display Dialog back to PDEZ values
            Select Case lDispCode
                ' Adding 8 unconditionally turns index 0 into 8, whatever the dialog left in
                ' lValue.
                Case 1, 2, 7, 11, 14, 19, 21, 23

                    lValue = lValue + 8
                Case 8
                    ' Index 1 becomes 7, and index 0 stays 0.
                    If lValue > 0 Then
                        lValue = lValue + 6
                    End If
                Case 10, 22 '6 Function
                    ' An index above 2 is not matched, so it is written to the PIF data unchanged.
                    If lValue = 0 Then
                        lValue = lValue + 8
                    ElseIf lValue = 1 Then
                        lValue = lValue + 15
                    ElseIf lValue = 2 Then
                        lValue = lValue + 22
                    End If
                Case 9
                    ' Index 1 becomes 7, 2 becomes 8 and 3 becomes 15, while 0 stays 0.
                    If lValue = 1 Then
                        lValue = lValue + 6
                    ElseIf lValue = 2 Then
                        lValue = lValue + 6
                    ElseIf lValue = 3 Then
                        lValue = lValue + 12
                    End If

                Case Else
                    ' This is the inverse of the decode table for the default mode. For example,
                    ' index 4 becomes 16 and index 7 becomes 31.
                    If lValue = 1 Or lValue = 2 Then
                        lValue = lValue + 6
                    ElseIf lValue = 3 Or lValue = 4 Then
                        lValue = lValue + 12
                    ElseIf lValue = 5 Or lValue = 6 Then
                        lValue = lValue + 18
                    ElseIf lValue = 7 Then
                        lValue = lValue + 24
                    End If
            End Select
            'Set the parameter.
            If ErrPoint = 0 Then
                ' The switch is written only when Display returned 0. Otherwise PifData is left as
                ' it was and the code is stored in lSetParamError.
                PegObj.SetParameter(4, 0, pp.SubItemNo + 321, PifData, pif, lValue)
            Else
                lSetParamError = ErrPoint
            End If

PROC_EXIT:
            On Error Resume Next
            PegObj = Nothing
            CS = Nothing
            Exit Property

PROC_ERR:
            With gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsSC_Item26", "Value[Let]", , , , , gWarningLevel)
                .AddlText = ""
                .LogError()
            End With
            Resume PROC_EXIT
            Resume
        End Set
    End Property

    ''' <summary>
    ''' Maps a switch value from 0 to 7 to display text for attribute 8: slot 0 and slot 7 hold
    ''' text, and slots 1 to 6 hold " - ".
    ''' </summary>
    Private Function GetRelaySensorSetting(ByRef Index As Object) As String
        Dim lStandardSetting(8) As String
        On Error GoTo PROC_ERR
        ' The array holds indices 0 to 8. An Index above 8 exits early, so the function returns
        ' Nothing. Index 8 passes this check but reads a slot that is never filled, which also
        ' gives Nothing.
        If Index > UBound(lStandardSetting) Then Exit Function
        lStandardSetting(0) = GetMultiString(356)
        lStandardSetting(1) = " - "
        lStandardSetting(2) = " - "
        lStandardSetting(3) = " - "
        lStandardSetting(4) = " - "
        lStandardSetting(5) = " - "
        lStandardSetting(6) = " - "
        lStandardSetting(7) = GetMultiString(551)
        ' A negative Index raises an out-of-range error, which PROC_ERR logs before returning
        ' Nothing.
        GetRelaySensorSetting = lStandardSetting(Index)
PROC_EXIT:
        On Error Resume Next
        Exit Function
PROC_ERR:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsAltCommConfiguration", "GetFunctionType", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume PROC_EXIT
        Resume
    End Function


End Class

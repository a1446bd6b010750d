' Displays and edits a report-routing code held in PifData through the _IParamType Value property.
' The getter reads the code for the clicked sub-item and turns it into localized text with
' GetOutputOption. The setter builds a security collection from the incoming value, shows a
' report-routing dialog that opens on the current code, and on success writes the code back; for
' sub-items 1, 2 and 3 it also copies the code to a fixed group of other parameters. A failing
' dialog result is kept in lSetParamError, and nothing is written.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
''' <summary>
''' Shows a report-routing option as text and lets the user change it in a dialog.
''' Handler created for clsEnum.radiobutn by both factory functions.
''' </summary>
Friend Class clsRadioButton
	Implements _IParamType
    Private Property _IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
        Get

            ' Any runtime error is logged through gErrObj and resumes at ExitProc, so the getter
            ' then returns Nothing.
            On Error GoTo ErrTrap

            Dim obj As New clsPegObj
            Dim iOption As Short
            Dim strOption As Object

            ' The code is read from the parameter index equal to SubItemNo, with no offset. Codes
            ' outside 0 to 3 get Nothing from GetOutputOption, and the getter returns that
            ' unchanged.
            iOption = obj.GetParameterValue(3, 0, pp.SubItemNo, PifData, pif)
            strOption = GetOutputOption(iOption)
            Return strOption

ExitProc:
            On Error Resume Next
            obj = Nothing
            Exit Property

ErrTrap:
            With gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsRadioButton", "Value[Get]", , , , , gWarningLevel)
                .AddlText = ""
                .LogError()
            End With
            Resume ExitProc
            Resume

        End Get
        Set(ByVal Value As Object)

            On Error GoTo ErrTrap

            Dim obj As New clsPegObj
            ' Declared As Object, so the Display call is resolved at run time, which Option Strict
            ' Off allows.
            Dim objReportRouting As Object = New DSCustomDialogs.clsReportroutingez
            Dim colSecurity As New Collection
            Dim iHandle As Integer
            Dim iOption As Short
            Dim iNewValue As Short

            ' colSecurity goes to TranslateSecurity and then to Display, so both use the same
            ' collection.
            TranslateSecurity(Value, colSecurity)

            ' The dialog opens on the value currently stored for this sub-item.
            iOption = obj.GetParameterValue(3, 0, pp.SubItemNo, PifData, pif)

            'Call the reportrouting ez dialog on the new class by LATER binding with the DSR object
            iHandle = objReportRouting.Display(iOption, colSecurity)

            ' Display returning 0 means the dialog succeeded; only then is anything written to
            ' PifData.
            If iHandle = 0 Then
                Call obj.SetParameter(3, 0, pp.SubItemNo, PifData, pif, iOption)
                ' Sub-item 1 also writes the same code to indexes 7 to 13, 15 to 18, 23 to 29, 33
                ' to 36, 60, 61, 71, 88, 93, 97, 99, 100, 111 and 112, so editing sub-item 1 sets
                ' all of them to its value. The groups for sub-items 1, 2 and 3 share no index, so
                ' the order of these blocks does not change the result.
                If (pp.SubItemNo = 1) Then
                    For iNewValue = 7 To 13
                        Call obj.SetParameter(3, 0, iNewValue, PifData, pif, iOption)
                    Next
                    For iNewValue = 15 To 18
                        Call obj.SetParameter(3, 0, iNewValue, PifData, pif, iOption)
                    Next
                    For iNewValue = 23 To 29
                        Call obj.SetParameter(3, 0, iNewValue, PifData, pif, iOption)
                    Next
                    Call obj.SetParameter(3, 0, 33, PifData, pif, iOption)
                    Call obj.SetParameter(3, 0, 34, PifData, pif, iOption)
                    Call obj.SetParameter(3, 0, 60, PifData, pif, iOption)
                    Call obj.SetParameter(3, 0, 61, PifData, pif, iOption)
                    Call obj.SetParameter(3, 0, 88, PifData, pif, iOption)
                    Call obj.SetParameter(3, 0, 93, PifData, pif, iOption)
                    Call obj.SetParameter(3, 0, 97, PifData, pif, iOption)
                    For iNewValue = 99 To 100
                        Call obj.SetParameter(3, 0, iNewValue, PifData, pif, iOption)
                    Next
                    Call obj.SetParameter(3, 0, 111, PifData, pif, iOption)
                    Call obj.SetParameter(3, 0, 112, PifData, pif, iOption)
                    Call obj.SetParameter(3, 0, 35, PifData, pif, iOption)
                    Call obj.SetParameter(3, 0, 36, PifData, pif, iOption)
                    Call obj.SetParameter(3, 0, 71, PifData, pif, iOption)
                End If
                If (pp.SubItemNo = 2) Then
                    For iNewValue = 37 To 44
                        Call obj.SetParameter(3, 0, iNewValue, PifData, pif, iOption)
                    Next
                    Call obj.SetParameter(3, 0, 14, PifData, pif, iOption)
                    Call obj.SetParameter(3, 0, 30, PifData, pif, iOption)
                    Call obj.SetParameter(3, 0, 103, PifData, pif, iOption)
                    Call obj.SetParameter(3, 0, 113, PifData, pif, iOption)
                End If
                If (pp.SubItemNo = 3) Then
                    For iNewValue = 19 To 22
                        Call obj.SetParameter(3, 0, iNewValue, PifData, pif, iOption)
                    Next
                    For iNewValue = 45 To 59
                        Call obj.SetParameter(3, 0, iNewValue, PifData, pif, iOption)
                    Next
                    For iNewValue = 62 To 70
                        Call obj.SetParameter(3, 0, iNewValue, PifData, pif, iOption)
                    Next
                    For iNewValue = 73 To 84
                        Call obj.SetParameter(3, 0, iNewValue, PifData, pif, iOption)
                    Next
                    Call obj.SetParameter(3, 0, 114, PifData, pif, iOption)
                    Call obj.SetParameter(3, 0, 115, PifData, pif, iOption)
                    Call obj.SetParameter(3, 0, 110, PifData, pif, iOption)
                    Call obj.SetParameter(3, 0, 118, PifData, pif, iOption)
                    Call obj.SetParameter(3, 0, 119, PifData, pif, iOption)
                    Call obj.SetParameter(3, 0, 121, PifData, pif, iOption)
                    Call obj.SetParameter(3, 0, 122, PifData, pif, iOption)
                End If
            Else    'If an error occured then set the return value to that error
                ' On failure, the nonzero dialog result is kept in lSetParamError and PifData is
                ' left untouched.
                lSetParamError = iHandle
            End If

ExitProc:
            ' Cleanup runs on both the normal path and after an error, releasing the helper, the
            ' dialog object and the security collection.
            On Error Resume Next
            obj = Nothing
            objReportRouting = Nothing
            colSecurity = Nothing
            Exit Property

ErrTrap:
            With gErrObj
                .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsRadioButton", "Value[Let]", , , , , gWarningLevel)
                .AddlText = ""
                .LogError()
            End With
            Resume ExitProc
            Resume

        End Set
    End Property

    ''' <summary>
    ''' Maps routing codes 0 to 3 to strings 481, 478, 479 and 480, so code 0 takes the last string
    ''' of the four. Any other code leaves sOption unassigned, and the function returns Nothing.
    ''' </summary>
    Private Function GetOutputOption(ByRef iOption As Short) As String

        Dim sOption As String

        On Error GoTo ErrTrap

        Select Case iOption
            Case 0 : sOption = GetMultiString(481)
            Case 1 : sOption = GetMultiString(478)
            Case 2 : sOption = GetMultiString(479)
            Case 3 : sOption = GetMultiString(480)
        End Select

        GetOutputOption = sOption

ExitProc:
        On Error Resume Next
        Exit Function

ErrTrap:
        With gErrObj
            .Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsRadioButton", "GetOutputOption", , , , , gWarningLevel)
            .AddlText = ""
            .LogError()
        End With
        Resume ExitProc
        Resume

    End Function
End Class

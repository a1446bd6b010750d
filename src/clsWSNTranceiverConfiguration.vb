' Shows and edits one wireless sensor slot's sensor setting in item 4, subitem 0. The slot's
' function type is at parameter pp.SubItemNo + 257 and its setting at pp.SubItemNo + 289. Reading
' uses the function type to choose a label list and the setting minus 224 to choose the label.
' Writing ignores the incoming value and opens a clsWSNSensorSensitivity dialog with the current
' setting. If the dialog returns 0, the setting is written back with 224 added. Errors are logged
' without a message box.
Option Strict Off
Option Explicit On

Imports DSCustomDialogs

Friend Class clsWSNTranceiverConfiguration
    Implements _IParamType

    Private Property IParamType_Value(ByVal pp As clsPParam, ByVal PifData() As Byte, ByVal pif As clsPif) As Object Implements _IParamType.Value
        Get

            On Error GoTo LocalError

            Dim ListIndex As Object
            Dim PegObject As clsPegObj
            PegObject = New clsPegObj
            Dim vFunctionType As Object
            Dim vInertiaSensor As Object
            Dim SubIndex As Short

            SubIndex = pp.SubItemNo

            vInertiaSensor = PegObject.GetParameterValue(4, 0, SubIndex + 289, PifData, pif)
            vFunctionType = PegObject.GetParameterValue(4, 0, SubIndex + 257, PifData, pif)

            ' Function types 1 and 2 accept only settings 224 and 228, which map to motion labels
            ' 0 and 1; any other setting shows " - ".
            Select Case vFunctionType
                Case 1, 2
                    If vInertiaSensor = 224 Then
                        ListIndex = 0
                        Return GetMotionSensorSetting(ListIndex)
                    ElseIf vInertiaSensor = 228 Then
                        ListIndex = 1
                        Return GetMotionSensorSetting(ListIndex)
                    Else
                        Return " - "
                    End If
                Case 10
                    ' Type 10 accepts 224 to 239. For example, 232 gives index 8, the first tilt
                    ' label, while 228 to 231 give indexes 4 to 7, which show a plain "-".
                    If vInertiaSensor < 240 And vInertiaSensor > 223 Then
                        ListIndex = (vInertiaSensor - 224)
                        Return GetInertiaSensorSetting(ListIndex)
                    Else
                        Return " - "
                    End If
                Case Else
                    Return " - "
            End Select

            PegObject = Nothing
LocalExit:
            On Error Resume Next
            PegObject = Nothing
            Exit Property
' The getter never assigns its result on this path, so an error makes the property return Nothing.
LocalError:
            gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsSC_Item26", "Value[Get]", , , , , gWarningLevel)
            With gErrObj
                .AddlText = ""
                .LogError()
            End With
            Resume LocalExit
            Resume

        End Get
        Set(ByVal vValue As Object)

            On Error GoTo LocalError

            Dim lReturn As Integer
            Dim PegObject As clsPegObj
            Dim CustomDialog As Object
            PegObject = New clsPegObj
            CustomDialog = New clsWSNSensorSensitivity
            Dim vFunctionType As Short
            Dim vInertiaSensor As Object

            vFunctionType = PegObject.GetParameterValue(4, 0, pp.SubItemNo + 257, PifData, pif)
            vInertiaSensor = PegObject.GetParameterValue(4, 0, pp.SubItemNo + 289, PifData, pif)

            ' The dialog works with the offset from 224, the same index the getter uses.
            vInertiaSensor = vInertiaSensor - 224

            Select Case vFunctionType
                Case 1, 2, 10
                    lReturn = CustomDialog.Display(vFunctionType, vInertiaSensor)
                    vValue = vInertiaSensor + 224
                Case Else
                    ' lReturn is still 0 on this path, so for any other function type the code
                    ' below writes 0 into the setting.
                    vValue = 0
            End Select

            If lReturn = 0 Then
                Call PegObject.SetParameter(4, 0, pp.SubItemNo + 289, PifData, pif, vValue)
            Else
                ' A nonzero dialog result leaves the stored setting unchanged and is kept in
                ' lSetParamError.
                lSetParamError = lReturn
            End If

LocalExit:
            On Error Resume Next
            PegObject = Nothing

            Exit Property
LocalError:
            gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsSC_Item26", "Value[Let]", , , , , gWarningLevel)

            With gErrObj
                .AddlText = ""
                .LogError()
            End With
            Resume LocalExit
            Resume

        End Set
    End Property

    Private Function GetMotionSensorSetting(ByRef Index As Object) As String
        ' The bounds give three slots, but only 0 and 1 are filled. Index 2 returns Nothing, and
        ' any index above 2 exits early, also returning Nothing.
        Dim MotionSensorSetting(2) As String
        On Error GoTo GetString_Error

        If Index > UBound(MotionSensorSetting) Then
            Exit Function
        End If
        On Error GoTo GetString_Error
        MotionSensorSetting(0) = GetMultiString(482)    'SEL_ENABLE_DISABLE_MOTION_SENSOR_0
        MotionSensorSetting(1) = GetMultiString(483)    'SEL_ENABLE_DISABLE_MOTION_SENSOR_1

        GetMotionSensorSetting = MotionSensorSetting(Index)
GetString_Exit:
        On Error Resume Next
        Exit Function
GetString_Error:
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsAltCommConfiguration", "GetFunctionType", , , , , gWarningLevel)

        With gErrObj
            .AddlText = ""
            .LogError()
        End With
        Resume GetString_Exit
        Resume

    End Function
    Private Function GetInertiaSensorSetting(ByRef Index As Object) As String
        ' Slots 0 to 15 match the getter's offsets 0 to 15; slot 16 is never filled.
        Dim InertiaSensorSetting(16) As String
        On Error GoTo GetString_Error

        If Index > UBound(InertiaSensorSetting) Then
            Exit Function
        End If

        InertiaSensorSetting(0) = GetMultiString(484)    'SEL_ENABLE_DISABLE_ACCELERATION_ONLY_SENSOR__0
        InertiaSensorSetting(1) = GetMultiString(485)    'SEL_ENABLE_DISABLE_ACCELERATION_ONLY_SENSOR__1
        InertiaSensorSetting(2) = GetMultiString(486)    'SEL_ENABLE_DISABLE_ACCELERATION_3D_SENSOR_0
        InertiaSensorSetting(3) = GetMultiString(487)    'SEL_ENABLE_DISABLE_ACCELERATION_3D_SENSOR_1
        ' These four entries show only a dash and are not taken from GetMultiString.
        InertiaSensorSetting(4) = "-"                    'SEL_ENABLE_DISABLE_SHOCK_SENSOR__0
        InertiaSensorSetting(5) = "-"                    'SEL_ENABLE_DISABLE_SHOCK_SENSOR__1
        InertiaSensorSetting(6) = "-"                    'SEL_ENABLE_DISABLE_SHOCK_SENSOR__2
        InertiaSensorSetting(7) = "-"                    'SEL_ENABLE_DISABLE_SHOCK_SENSOR__3
        InertiaSensorSetting(8) = GetMultiString(488)    'SEL_ENABLE_DISABLE_TILT_SENSOR_0
        InertiaSensorSetting(9) = GetMultiString(489)    'SEL_ENABLE_DISABLE_TILT_SENSOR_1
        InertiaSensorSetting(10) = GetMultiString(490)   'SEL_ENABLE_DISABLE_TILT_SENSOR_2
        InertiaSensorSetting(11) = GetMultiString(491)   'SEL_ENABLE_DISABLE_TILT_SENSOR_3
        InertiaSensorSetting(12) = GetMultiString(492)   'SEL_ENABLE_DISABLE_GYRO_SENSOR_0
        InertiaSensorSetting(13) = GetMultiString(493)   'SEL_ENABLE_DISABLE_GYRO_SENSOR_1
        InertiaSensorSetting(14) = GetMultiString(494)   'SEL_ENABLE_DISABLE_GYRO_SENSOR_2
        InertiaSensorSetting(15) = GetMultiString(495)   'SEL_ENABLE_DISABLE_GYRO_SENSOR_3

        GetInertiaSensorSetting = InertiaSensorSetting(Index)
GetString_Exit:
        On Error Resume Next
        Exit Function
GetString_Error:
        gErrObj.Add(Err.Number.ToString, , , , Today, TimeOfDay, , "clsAltCommConfiguration", "GetFunctionType", , , , , gWarningLevel)

        With gErrObj
            .AddlText = ""
            .LogError()
        End With
        Resume GetString_Exit
        Resume

    End Function

End Class

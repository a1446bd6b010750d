' Stand-in for DSCustomDialogs, the host's custom dialogs. Each Display shows a modal form with
' one NumericUpDown, named after the argument, for each value the caller reads back, and OK and
' Cancel buttons. OK writes the values back and returns 0; Cancel returns 1 and changes nothing.
Imports System.Drawing

Namespace DSCustomDialogs

    Friend Module ValueDialog
        Public Const CANCELLED As Integer = 1

        Public Function Show(ByVal Title As String, ByVal Names() As String, ByVal Values() As Object) As Integer
            Using form As New Form
                form.Text = Title
                form.AutoSize = True
                Dim boxes(Names.Length - 1) As NumericUpDown
                For i As Integer = 0 To Names.Length - 1
                    boxes(i) = New NumericUpDown With {.Name = Names(i), .Minimum = -4294967295D, .Maximum = 4294967295D, .Location = New Point(10, 10 + 30 * i)}
                    boxes(i).Value = CDec(Values(i))
                    form.Controls.Add(boxes(i))
                Next
                Dim ok As New Button With {.Name = "OK", .Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(10, 10 + 30 * Names.Length)}
                Dim cancel As New Button With {.Name = "Cancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(100, 10 + 30 * Names.Length)}
                form.Controls.Add(ok)
                form.Controls.Add(cancel)
                form.AcceptButton = ok
                form.CancelButton = cancel
                If form.ShowDialog() <> DialogResult.OK Then Return CANCELLED
                For i As Integer = 0 To Names.Length - 1
                    ' Mono's NumericUpDown leaves typed text out of Value, so the text is read.
                    Values(i) = If(IsNumeric(boxes(i).Text), CDec(boxes(i).Text), boxes(i).Value)
                Next
                Return 0
            End Using
        End Function

        ''' <summary>Shows the dialog for one value and writes it back on OK.</summary>
        Public Function ShowOne(ByVal Title As String, ByVal Name As String, ByRef Value As Object) As Integer
            Dim values() As Object = {Value}
            ShowOne = Show(Title, {Name}, values)
            If ShowOne = 0 Then Value = values(0)
        End Function
    End Module

    ''' <summary>External power monitoring of an input or output.</summary>
    Public Class clsExternalPowerInputEZ200
        Public Function Display(ByRef Mode As Object, ByRef Setting As Object) As Integer
            Return ValueDialog.ShowOne("clsExternalPowerInputEZ200", "Setting", Setting)
        End Function
    End Class

    ''' <summary>Report routing option of one report group.</summary>
    Public Class clsReportroutingez
        Public Function Display(ByRef RoutingOption As Object, ByRef Security As Object) As Integer
            Return ValueDialog.ShowOne("clsReportroutingez", "RoutingOption", RoutingOption)
        End Function
    End Class

    ''' <summary>Circuit style of one input.</summary>
    Public Class clsCircuitStyleEZ200
        Public Function Display(ByRef Mode As Object, ByRef Style As Object) As Integer
            Return ValueDialog.ShowOne("clsCircuitStyleEZ200", "Style", Style)
        End Function
    End Class

    ''' <summary>Sensor sensitivity of a wireless transceiver, zero-based.</summary>
    Public Class clsWSNSensorSensitivity
        Public Function Display(ByRef FunctionType As Object, ByRef Sensitivity As Object) As Integer
            Return ValueDialog.ShowOne("clsWSNSensorSensitivity", "Sensitivity", Sensitivity)
        End Function
    End Class

    ''' <summary>Alarm input choice, zero-based per display mode.</summary>
    Public Class clsAlarmInputEZ200
        Public Function Display(ByRef Mode As Object, ByRef Choice As Object) As Integer
            Return ValueDialog.ShowOne("clsAlarmInputEZ200", "Choice", Choice)
        End Function
    End Class

    ''' <summary>Device type of an input point, with its relay number and relay bits.</summary>
    Public Class clsWSNDeviceTypeInput
        Public Function Display(ByRef DeviceType As Object, ByRef RelayNumber As Object, ByRef NumberOfBits As Object, ByRef RelayStatus As Object, ByRef Security As Object, ByRef InputInUse As Object) As Integer
            Dim values() As Object = {DeviceType, RelayNumber, NumberOfBits}
            Display = ValueDialog.Show("clsWSNDeviceTypeInput", {"DeviceType", "RelayNumber", "NumberOfBits"}, values)
            If Display = 0 Then
                DeviceType = values(0)
                RelayNumber = values(1)
                NumberOfBits = values(2)
            End If
        End Function
    End Class

    ''' <summary>Zone of a point.</summary>
    Public Class clsPointtypeEZ300
        Public Function Display(ByRef Zone As Object) As Integer
            Return ValueDialog.ShowOne("clsPointtypeEZ300", "Zone", Zone)
        End Function
    End Class

    ''' <summary>Zone and wireless ID of a point.</summary>
    Public Class clsWirlessIDPointtypeEZ300
        Public Function Display(ByRef Zone As Object, ByRef WirelessID As Object) As Integer
            Dim values() As Object = {Zone, WirelessID}
            Display = ValueDialog.Show("clsWirlessIDPointtypeEZ300", {"Zone", "WirelessID"}, values)
            If Display = 0 Then
                Zone = values(0)
                WirelessID = values(1)
            End If
        End Function
    End Class

    ''' <summary>Device type of an output, with the point it uses and that point's type.</summary>
    Public Class clsWSNDeviceTypeOutput
        Public Function Display(ByRef DeviceType As Object, ByRef PointNumber As Object, ByRef PointType As Object, ByRef PointsFree As Object, ByRef Security As Object) As Integer
            Dim values() As Object = {DeviceType, PointNumber, PointType}
            Display = ValueDialog.Show("clsWSNDeviceTypeOutput", {"DeviceType", "PointNumber", "PointType"}, values)
            If Display = 0 Then
                DeviceType = values(0)
                PointNumber = values(1)
                PointType = values(2)
            End If
        End Function
    End Class

End Namespace

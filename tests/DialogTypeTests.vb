''' <summary>
''' The dialog-driven parameter types through clsPif: each shows its text on GetParam, writes what
''' its handler writes when its dialog is answered OK, and returns the dialog's code on Cancel.
''' </summary>
Public Class DialogTypeTests
    Inherits PifTestBase

    ''' <summary>
    ''' This is the code the custom dialogs return on Cancel, and SetParam hands it back unchanged.
    ''' </summary>
    Private Const CANCELLED As Integer = 1
    Private ReadOnly m_Pif As clsPif = NewLoadedPif()

    Private Sub SetP(ByVal i As Short, ByVal s As Short, ByVal p As Short, ByVal vValue As Object)
        Assert.Equal(0, m_Pif.SetParam(i, s, p, vValue))
    End Sub

    ''' <summary>
    ''' Passing Nothing makes SetParam show the parameter's dialog instead of storing a value; the
    ''' result is 0 or the dialog's Cancel code.
    ''' </summary>
    Private Function Pick(ByVal i As Short, ByVal s As Short, ByVal p As Short) As Integer
        Return m_Pif.SetParam(i, s, p, Nothing)
    End Function

    Private Function Value(ByVal i As Short, ByVal s As Short, ByVal p As Short) As Integer
        Return CInt(GetValue(m_Pif, i, s, p))
    End Function

    <Fact>
    Public Sub CircuitStyleIsChosenInItsDialog()
        ' Item 46 reads item 4 per point: for point 3 the device type sits at 257 + 3 and the
        ' circuit style at 65 + 3, so style 2 is stored at parameter 68.
        Assert.Equal("Circuit style 0", GetValue(m_Pif, 46, 3, 4))
        SetP(4, 0, 257 + 3, 8)
        Answer("clsCircuitStyleEZ200", "OK", "Style", 2)
        Assert.Equal(0, Pick(46, 3, 4))
        Assert.Equal(2, Value(4, 0, 65 + 3))
        Assert.Equal("Circuit style 2", GetValue(m_Pif, 46, 3, 4))

        Answer("clsCircuitStyleEZ200", "Cancel", "Style", 1)
        Assert.Equal(CANCELLED, Pick(46, 3, 4))
        Assert.Equal(2, Value(4, 0, 65 + 3))

        ' For device type 5 the style shows as a dash, and Pick stores 0 and returns 0 with no
        ' dialog answered.
        SetP(4, 0, 257 + 3, 5)
        Assert.Equal(" - ", GetValue(m_Pif, 46, 3, 4))
        Assert.Equal(0, Pick(46, 3, 4))
        Assert.Equal(0, Value(4, 0, 65 + 3))
    End Sub

    <Fact>
    Public Sub ExternalPowerOfAnInputIsWrittenWithItsMirror()
        ' Point 1 shows a dash until it has device type 8 and keypad index 6; the accepted setting
        ' 1 is then written to item 10 at parameter 3 and at 31 + 6 = 37.
        Assert.Equal(" - ", GetValue(m_Pif, 46, 1, 2))
        SetP(4, 0, 257 + 1, 8)
        SetP(40, 1, 2, 6)
        Assert.Equal("Power not monitored", GetValue(m_Pif, 46, 1, 2))
        Answer("clsExternalPowerInputEZ200", "OK", "Setting", 1)
        Assert.Equal(0, Pick(46, 1, 2))
        Assert.Equal(1, Value(10, 0, 1 + 2))
        Assert.Equal(1, Value(10, 0, 6 + 31))
        Assert.Equal("Power monitored", GetValue(m_Pif, 46, 1, 2))

        Answer("clsExternalPowerInputEZ200", "Cancel")
        Assert.Equal(CANCELLED, Pick(46, 1, 2))
        Assert.Equal(1, Value(10, 0, 1 + 2))
    End Sub

    <Fact>
    Public Sub ExternalPowerOfAnOutputIsWrittenWithItsMirror()
        ' Output 4 is given type 8 at 27 + 4 and point number 5 at 11 + 4; the setting goes to
        ' item 10 at 32 + 4 = 36 and at 5 + 1 = 6, while output 5, with no device, shows a dash.
        SetP(8, 0, 27 + 4, 8)
        SetP(8, 0, 11 + 4, 5)
        Answer("clsExternalPowerInputEZ200", "OK", "Setting", 1)
        Assert.Equal(0, Pick(48, 4, 2))
        Assert.Equal(1, Value(10, 0, 4 + 32))
        Assert.Equal(1, Value(10, 0, 5 + 1))
        Assert.Equal("Power monitored", GetValue(m_Pif, 48, 4, 2))
        Assert.Equal(" - ", GetValue(m_Pif, 48, 5, 2))

        Answer("clsExternalPowerInputEZ200", "Cancel", "Setting", 0)
        Assert.Equal(CANCELLED, Pick(48, 4, 2))
        Assert.Equal(1, Value(10, 0, 4 + 32))
    End Sub

    <Fact>
    Public Sub AlarmInputCodesAreTranslatedToTheDialogAndBack()
        ' Codes depend on the device type: with type 9, stored code 8 reads as Function 1 and
        ' choice 3 stores 15; with type 10, choice 1 stores 16.
        SetP(4, 0, 257 + 2, 9)
        SetP(4, 0, 321 + 2, 8)
        Assert.Equal("Function 1", GetValue(m_Pif, 46, 2, 3))
        Answer("clsAlarmInputEZ200", "OK", "Choice", 3)
        Assert.Equal(0, Pick(46, 2, 3))
        Assert.Equal(15, Value(4, 0, 321 + 2))
        Assert.Equal("Function 15", GetValue(m_Pif, 46, 2, 3))

        SetP(4, 0, 257 + 2, 10)
        Answer("clsAlarmInputEZ200", "OK", "Choice", 1)
        Assert.Equal(0, Pick(46, 2, 3))
        Assert.Equal(16, Value(4, 0, 321 + 2))

        Answer("clsAlarmInputEZ200", "Cancel")
        Assert.Equal(CANCELLED, Pick(46, 2, 3))
        Assert.Equal(16, Value(4, 0, 321 + 2))
    End Sub

    <Fact>
    Public Sub PointTypeShowsTheTextOfItsCode()
        ' Code 12 has a text, while code 10 reads back as Nothing rather than a dash.
        SetP(4, 0, 33 + 7, 12)
        Assert.Equal("Point type 12", GetValue(m_Pif, 46, 7, 5))
        SetP(4, 0, 33 + 7, 10)
        Assert.Null(GetValue(m_Pif, 46, 7, 5))
    End Sub

    <Fact>
    Public Sub TransceiverSensitivityIsStoredFrom224()
        ' Sensitivity is stored as 224 plus the zero-based choice, so choice 9 stores 233; the
        ' text follows the device type, as 228 on a type-1 point reads Motion sensor on.
        Assert.Equal(" - ", GetValue(m_Pif, 47, 6, 1))
        SetP(4, 0, 257 + 6, 10)
        Answer("clsWSNSensorSensitivity", "OK", "Sensitivity", 9)
        Assert.Equal(0, Pick(47, 6, 1))
        Assert.Equal(233, Value(4, 0, 289 + 6))
        Assert.Equal("Tilt sensor 2", GetValue(m_Pif, 47, 6, 1))

        SetP(4, 0, 257 + 6, 1)
        Answer("clsWSNSensorSensitivity", "Cancel")
        Assert.Equal(CANCELLED, Pick(47, 6, 1))
        Assert.Equal(233, Value(4, 0, 289 + 6))
        SetP(4, 0, 289 + 6, 228)
        Assert.Equal("Motion sensor on", GetValue(m_Pif, 47, 6, 1))
    End Sub

    <Theory>
    <InlineData(1, New Short() {1, 7, 13, 15, 18, 23, 29, 33, 34, 35, 36, 60, 61, 71, 88, 93, 97, 99, 100, 111, 112}, 14)>
    <InlineData(2, New Short() {2, 14, 30, 37, 44, 103, 113}, 45)>
    <InlineData(3, New Short() {3, 19, 22, 45, 59, 62, 70, 73, 84, 110, 114, 115, 118, 119, 121, 122}, 13)>
    Public Sub ReportRoutingCopiesTheOptionToItsRelatedParameters(ByVal s As Short, ByVal related() As Short, ByVal other As Short)
        ' An accepted option 2 is written to every item-3 parameter listed for report group s,
        ' while the other parameter stays 0.
        Assert.Equal("Not routed", GetValue(m_Pif, 49, s, 1))
        Answer("clsReportroutingez", "OK", "RoutingOption", 2)
        Assert.Equal(0, Pick(49, s, 1))
        For Each p As Short In related
            Assert.Equal(2, Value(3, 0, p))
        Next
        Assert.Equal(0, Value(3, 0, other))
        Assert.Equal("Route to receiver 2", GetValue(m_Pif, 49, s, 1))

        ' Parameter s of item 3, the first in its group's list, still holds 2 after Cancel.
        Answer("clsReportroutingez", "Cancel", "RoutingOption", 3)
        Assert.Equal(CANCELLED, Pick(49, s, 1))
        Assert.Equal(2, Value(3, 0, s))
    End Sub

    <Fact>
    Public Sub AnInputPointGetsItsDeviceTypeZoneAndWirelessId()
        ' Type 2 brings a Point type message and then the zone-and-ID dialog, and the point also
        ' receives sensitivity 224 and alarm code 8, neither of which the test set.
        Answer("clsWSNDeviceTypeInput", "OK", "DeviceType", 2)
        Answer("Point type", "OK")
        Answer("clsWirlessIDPointtypeEZ300", "OK", "Zone", 3, "WirelessID", 5000)
        Assert.Equal(0, Pick(46, 2, 1))
        Assert.Equal(2, Value(4, 0, 257 + 2))
        Assert.Equal(3, Value(4, 0, 33 + 2))
        Assert.Equal(5000, Value(4, 0, 353 + 2))
        Assert.Equal(224, Value(4, 0, 289 + 2))
        Assert.Equal(8, Value(4, 0, 321 + 2))
        Assert.Equal("Input device 2", GetValue(m_Pif, 46, 2, 1))

        Answer("clsWSNDeviceTypeInput", "OK", "DeviceType", 2)
        Answer("Point type", "OK")
        Answer("clsWirlessIDPointtypeEZ300", "OK", "Zone", 4, "WirelessID", 6000)
        Assert.Equal(0, Pick(46, 10, 1))
        Assert.Equal(2, Value(4, 0, 257 + 10))
        Assert.Equal(6000, Value(4, 0, 353 + 10))
        Assert.Equal("Input device 2", GetValue(m_Pif, 46, 10, 1))

        Answer("clsWSNDeviceTypeInput", "Cancel")
        Assert.Equal(CANCELLED, Pick(46, 5, 1))
        Assert.Equal(0, Value(4, 0, 257 + 5))
    End Sub

    <Fact>
    Public Sub AnInputPointKeepingTypeZeroAsksOnlyForItsZone()
        ' Keeping type 0 shows an Information message and then a zone-only dialog, so no wireless
        ' ID is asked for.
        SetP(4, 0, 353 + 9, 1234)
        Answer("clsWSNDeviceTypeInput", "OK", "DeviceType", 0)
        Answer("Information", "OK")
        Answer("clsPointtypeEZ300", "OK", "Zone", 5)
        Assert.Equal(0, Pick(46, 1, 1))
        Assert.Equal(5, Value(4, 0, 33 + 1))
        Assert.Equal(0, Value(4, 0, 257 + 1))
    End Sub

    <Fact>
    Public Sub AWirelessIdHeldElsewhereIsRefused()
        ' An ID is refused whether another point holds it (5000 at 353 + 5) or item 9 holds it
        ' (7000 at parameter 4); each try returns 0 and writes nothing.
        SetP(4, 0, 353 + 5, 5000)
        SetP(9, 0, 4, 7000)
        For Each id As Integer In {5000, 7000}
            Answer("clsWSNDeviceTypeInput", "OK", "DeviceType", 2)
            Answer("Point type", "OK")
            Answer("clsWirlessIDPointtypeEZ300", "OK", "Zone", 3, "WirelessID", id)
            Answer("Duplicate ID", "OK")
            Assert.Equal(0, Pick(46, 2, 1))
            Assert.Equal(0, Value(4, 0, 257 + 2))
            Assert.Equal(0, Value(4, 0, 353 + 2))
        Next
    End Sub

    <Fact>
    Public Sub ARefusedDeviceTypeChangeKeepsTheKeypadItemsOfThePoint()
        ' Point 2 is type 8 on keypad index 5 (relay slot 0), point 3 type 0 on index 6 (slot 1).
        SetP(4, 0, 257 + 2, 8)
        ' The point's own ID 5000 also sits in item 8 parameter 19, so the unchanged answer is
        ' refused as a duplicate.
        SetP(40, 2, 2, 5)
        SetP(8, 0, 15, 3)
        SetP(8, 0, 31, 8)
        SetP(10, 0, 36, 6)
        SetP(4, 0, 353 + 2, 5000)
        SetP(8, 0, 19, 5000)
        Answer("clsWSNDeviceTypeInput", "OK")
        Answer("Duplicate ID", "OK")
        Assert.Equal(0, Pick(46, 2, 1))

        ' With both IDs cleared, cancelling the zone-and-ID dialog still returns 0, not the Cancel
        ' code, and the entries tied to the point stay put.
        SetP(8, 0, 19, 0)
        SetP(4, 0, 353 + 2, 0)
        Answer("clsWSNDeviceTypeInput", "OK")
        Answer("Point type", "OK")
        Answer("clsWirlessIDPointtypeEZ300", "Cancel")
        Assert.Equal(0, Pick(46, 2, 1))
        Assert.Equal({3, 8, 6}, {Value(8, 0, 15), Value(8, 0, 31), Value(10, 0, 36)})

        ' Point 3 becomes output 5's point with zone 2; choosing type 31 asks Confirm, and No
        ' keeps both.
        SetP(40, 3, 2, 6)
        SetP(8, 0, 16, 4)
        SetP(4, 0, 33 + 3, 2)
        Answer("clsWSNDeviceTypeInput", "OK", "DeviceType", 31)
        Answer("Confirm", "No")
        Assert.Equal(0, Pick(46, 3, 1))
        Assert.Equal(4, Value(8, 0, 16))
        Assert.Equal(2, Value(4, 0, 33 + 3))
    End Sub

    <Fact>
    Public Sub AnOutputGetsItsDeviceTypeAndWirelessPoint()
        ' An accepted type 8 on point 6 stores the point number as 7 at 11 + 4, gives point 6 the
        ' output's type, zone and ID, and writes 5 to its item-40 entry.
        Assert.Equal("No output device", GetValue(m_Pif, 48, 4, 1))
        Answer("clsWSNDeviceTypeOutput", "OK", "DeviceType", 8, "PointNumber", 6, "PointType", 2)
        Answer("Information", "OK")
        Answer("clsWirlessIDPointtypeEZ300", "OK", "Zone", 9, "WirelessID", 7000)
        Assert.Equal(0, Pick(48, 4, 1))
        Assert.Equal(8, Value(8, 0, 27 + 4))
        Assert.Equal(7, Value(8, 0, 11 + 4))
        Assert.Equal(8, Value(4, 0, 257 + 6))
        Assert.Equal(9, Value(4, 0, 33 + 6))
        Assert.Equal(7000, Value(4, 0, 353 + 6))
        Assert.Equal(0, Value(8, 0, 19 + 4))
        Assert.Equal(5, Value(40, 6, 2))
        Assert.Equal("Output device 8", GetValue(m_Pif, 48, 4, 1))

        Answer("clsWSNDeviceTypeOutput", "Cancel")
        Assert.Equal(CANCELLED, Pick(48, 5, 1))
    End Sub

    <Fact>
    Public Sub AnOutputFreesItsPointOnAnAcceptedMoveAndKeepsAPointItStaysOn()
        ' Output 4 is on wireless point 2 (name 3); item 10 holds each point's name at point + 2.
        SetP(8, 0, 27 + 4, 8)
        SetP(8, 0, 11 + 4, 3)
        SetP(4, 0, 257 + 2, 8)
        SetP(4, 0, 353 + 2, 5000)
        SetP(4, 0, 33 + 2, 4)
        SetP(10, 0, 2 + 2, 7)
        SetP(10, 0, 3 + 2, 9)
        ' Cancelling the ID dialog during a move to point 6 keeps point 2 whole, including its
        ' item-10 value 7.
        Answer("clsWSNDeviceTypeOutput", "OK", "PointNumber", 6)
        Answer("Information", "OK")
        Answer("clsWirlessIDPointtypeEZ300", "Cancel")
        Assert.Equal(0, Pick(48, 4, 1))
        Assert.Equal({8, 5000, 4, 7}, {Value(4, 0, 257 + 2), Value(4, 0, 353 + 2), Value(4, 0, 33 + 2), Value(10, 0, 2 + 2)})

        ' An accepted move clears point 2's type, ID and item-10 value, leaves point 3's 9 alone,
        ' and gives the output point number 7.
        Answer("clsWSNDeviceTypeOutput", "OK", "PointNumber", 6)
        Answer("Information", "OK")
        Answer("clsWirlessIDPointtypeEZ300", "OK", "Zone", 9, "WirelessID", 7000)
        Assert.Equal(0, Pick(48, 4, 1))
        Assert.Equal({0, 0, 0, 9}, {Value(4, 0, 257 + 2), Value(4, 0, 353 + 2), Value(10, 0, 2 + 2), Value(10, 0, 3 + 2)})
        Assert.Equal(7, Value(8, 0, 11 + 4))

        ' Answering OK unchanged on the output's current point keeps point 6's type, ID and zone.
        Answer("clsWSNDeviceTypeOutput", "OK")
        Assert.Equal(0, Pick(48, 4, 1))
        Assert.Equal({8, 7000, 9}, {Value(4, 0, 257 + 6), Value(4, 0, 353 + 6), Value(4, 0, 33 + 6)})
    End Sub

    <Fact>
    Public Sub OutputsAToDAndDuplicateIdsAreRefused()
        ' Output 2 gets only a Device type message, not the output dialog, and its type stays 0.
        Answer("Device type", "OK")
        Assert.Equal(0, Pick(48, 2, 1))
        Assert.Equal(0, Value(8, 0, 27 + 2))

        ' 7000 held in item 9 parameter 4 refuses the output's ID, so neither its type nor point
        ' 6's ID is written.
        SetP(9, 0, 4, 7000)
        Answer("clsWSNDeviceTypeOutput", "OK", "DeviceType", 8, "PointNumber", 6, "PointType", 2)
        Answer("Information", "OK")
        Answer("clsWirlessIDPointtypeEZ300", "OK", "Zone", 9, "WirelessID", 7000)
        Answer("Duplicate ID", "OK")
        Assert.Equal(0, Pick(48, 4, 1))
        Assert.Equal(0, Value(8, 0, 27 + 4))
        Assert.Equal(0, Value(4, 0, 353 + 6))
    End Sub

    <Fact>
    Public Sub ClearingAnIdInUseAsksFirst()
        ' Setting an item-9 ID of 55 to 0 asks Clear ID first; No keeps 55 and Yes clears it.
        SetP(9, 0, 28, 55)
        Answer("Clear ID", "No")
        SetP(9, 0, 28, 0)
        Assert.Equal(55, Value(9, 0, 28))
        Answer("Clear ID", "Yes")
        SetP(9, 0, 28, 0)
        Assert.Equal(0, Value(9, 0, 28))
    End Sub

End Class

''' <summary>
''' Each plain parameter type, set and read back through clsPif, with the bytes its handler stores.
''' </summary>
Public Class PlainTypeTests
    Inherits PifTestBase

    Private Const ERR_INVALID_IP_ADDR3 As Integer = -2147212402
    Private Const ERR_INVALID_IP_FORMAT As Integer = -2147212400
    Private Const ERR_INVALID_PASSCODE As Integer = -2147212396
    Private Const ERR_INVALID_PASSCODE_LENGTH As Integer = -2147212395

    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test gets its own clsPif loaded from
    ''' the template into its own DataDir.
    ''' </summary>
    Private ReadOnly m_Pif As clsPif = NewLoadedPif()

    ''' <summary>
    ''' Reads iCount raw bytes of the loaded image, starting at the offset GetPOffset reports, so a
    ''' test can check the encoding a handler wrote and not only the value it reads back.
    ''' </summary>
    Private Function Stored(ByVal i As Short, ByVal s As Short, ByVal p As Short, ByVal iCount As Integer) As Byte()
        Return CType(m_Pif.PifContents, Byte()).Skip(Offset(m_Pif, i, s, p)).Take(iCount).ToArray()
    End Function

    ''' <summary>
    ''' Asserts that SetParam returns 0, then returns what GetParam reads back, which exposes the
    ''' handler's read formatting.
    ''' </summary>
    Private Function SetAndGet(ByVal i As Short, ByVal s As Short, ByVal p As Short, ByVal vValue As Object) As Object
        Assert.Equal(0, m_Pif.SetParam(i, s, p, vValue))
        Return GetValue(m_Pif, i, s, p)
    End Function

    <Fact>
    Public Sub MaskedValuesKeepTheBitsOutsideTheirMask()
        Assert.Equal(3, CInt(SetAndGet(1, 0, 5, 3)))
        ' Parameters 5 and 6 share one byte: 3 sits in the low nibble and 10 (&HA) in the high,
        ' giving &HA3, and setting 6 leaves 5 at 3.
        Assert.Equal(10, CInt(SetAndGet(1, 0, 6, 10)))
        Assert.Equal(3, CInt(GetValue(m_Pif, 1, 0, 5)))
        Assert.Equal(New Byte() {&HA3}, Stored(1, 0, 5, 1))
    End Sub

    <Fact>
    Public Sub StringsAreStoredAsTheirHandlersDefine()
        Assert.Equal("EZ      ", SetAndGet(0, 0, 1, "EZ"))
        Assert.Equal(New Byte() {&H45, &H5A, &H20}, Stored(0, 0, 1, 3))
        Assert.Equal("1234", SetAndGet(2, 0, 1, "1234"))
        ' Digits are packed two per byte. The fill after them is 0 for this field but &HFF for
        ' item 1's field below.
        Assert.Equal(New Byte() {&H12, &H34, 0}, Stored(2, 0, 1, 3))
        Assert.Equal("AB120000", SetAndGet(2, 0, 2, "AB12"))
        Assert.Equal("1234", SetAndGet(1, 0, 1, "1234"))
        Assert.Equal(New Byte() {&H12, &H34, &HFF}, Stored(1, 0, 1, 3))
        Assert.Equal("Hall".PadRight(64), SetAndGet(40, 5, 1, "Hall"))
        ' Each character takes two bytes with a zero high byte first, and the value reads back
        ' padded to 64.
        Assert.Equal(New Byte() {0, &H48, 0, &H61, 0, &H6C, 0, &H6C, 0, &H20}, Stored(40, 5, 1, 10))
    End Sub

    <Fact>
    Public Sub TimesTimestampsAndVersionsReadBackAsTheyWereSet()
        Assert.Equal("07:05", SetAndGet(44, 0, 1, "7:05"))
        Assert.Equal(New Byte() {7, 5}, Stored(44, 0, 1, 2))
        Assert.Equal("2000-01-01 00:01:00", SetAndGet(43, 0, 1, "2000-01-01 00:01:00"))
        ' The timestamp is stored as 4 big-endian bytes counting seconds after 2000-01-01
        ' 00:00:00, so one minute gives 0,0,0,60.
        Assert.Equal(New Byte() {0, 0, 0, 60}, Stored(43, 0, 1, 4))
        Assert.Equal("2024-03-01 12:30:15", SetAndGet(43, 0, 1, "2024-03-01 12:30:15"))
        Assert.Equal("1.2.0", SetAndGet(50, 0, 1, "1.2"))
        Assert.Equal(New Byte() {1, 2, 0}, Stored(50, 0, 1, 3))
    End Sub

    <Fact>
    Public Sub AnInvalidTimeTimestampOrVersionIsRefusedAndNothingIsWritten()
        ' SetParam's result is not checked here. Each refused value leaves the field at its
        ' template value and writes a log line under the handler's name.
        m_Pif.SetParam(45, 0, 2, "25:00")
        Assert.Equal("00:00", GetValue(m_Pif, 45, 0, 2))
        Assert.Contains("clstime.Value[Let]", ErrorLog)
        m_Pif.SetParam(43, 0, 1, "2024-13-01")
        Assert.Equal("2000-01-01 00:00:00", GetValue(m_Pif, 43, 0, 1))
        Assert.Contains("clsTimestamp.Value[Let]", ErrorLog)
        m_Pif.SetParam(50, 0, 1, "4.300")
        m_Pif.SetParam(50, 0, 1, "4.3.2.1")
        Assert.Equal("0.0.0", GetValue(m_Pif, 50, 0, 1))
        Assert.Contains("clsVersion.Value[Let]", ErrorLog)
    End Sub

    <Fact>
    Public Sub TheAccountNumberIsCutOrPaddedByItsLength()
        SetAndGet(1, 0, 1, "123456")
        ' Parameter 42 sets the length of the account number. Parameter 2 then returns a
        ' one-string array that keeps the last 4 digits, or is zero-padded on the left to 6.
        SetAndGet(1, 0, 42, 4)
        Assert.Equal({"3456"}, GetValue(m_Pif, 1, 0, 2))
        SetAndGet(1, 0, 1, "1234")
        SetAndGet(1, 0, 42, 6)
        Assert.Equal({"001234"}, GetValue(m_Pif, 1, 0, 2))
    End Sub

    <Fact>
    Public Sub IdsAreDecimalValuesReadThroughTheirWirelessPointIds()
        Assert.Equal(300, CInt(SetAndGet(4, 0, 355, 300)))
        ' 300 is stored as 0,0,1,&H2C (256 + 44). Items 52 to 54 read the same values through
        ' other item and sub-item indexes.
        Assert.Equal(New Byte() {0, 0, 1, &H2C}, Stored(4, 0, 355, 4))
        Assert.Equal(300, CInt(GetValue(m_Pif, 52, 2, 1)))
        SetAndGet(8, 0, 20, 77)
        Assert.Equal(77, CInt(GetValue(m_Pif, 53, 20, 1)))
        SetAndGet(1, 0, 56, 4660)
        Assert.Equal(4660, CInt(GetValue(m_Pif, 53, 18, 1)))
        SetAndGet(9, 0, 3, 12)
        Assert.Equal(12, CInt(GetValue(m_Pif, 54, 3, 1)))
    End Sub

    <Fact>
    Public Sub PasscodesAreDigitsThatFitTheirField()
        Assert.Equal("1234", SetAndGet(1, 0, 19, "1234"))
        Assert.Equal(New Byte() {&H12, &H34, &HFF}, Stored(1, 0, 19, 3))
        Assert.Equal("1234", m_Pif.Passcode)
        ' Each refusal returns its error code and leaves Passcode as it was.
        Assert.Equal(ERR_INVALID_PASSCODE, m_Pif.SetParam(1, 0, 19, "12a4"))
        Assert.Equal(ERR_INVALID_PASSCODE_LENGTH, m_Pif.SetParam(1, 0, 19, "1234567"))
        Assert.Equal("1234", m_Pif.Passcode)
        Assert.Contains("clsUserPasscode.Value[Let] error " & ERR_INVALID_PASSCODE, ErrorLog)
    End Sub

    <Fact>
    Public Sub PhoneStringsAreHexDigitsOrAddressesByTheirMode()
        Assert.Equal("5551234", SetAndGet(2, 0, 6, "5551234"))
        ' The digits are packed like BCD with F in the unused last nibble. Setting parameter 11 to
        ' 6 makes the field take four address octets followed by &HF0.
        Assert.Equal(New Byte() {&H55, &H51, &H23, &H4F}, Stored(2, 0, 6, 4))
        SetAndGet(2, 0, 11, 6)
        Assert.Equal("10.0.1.2", SetAndGet(2, 0, 6, "10.0.1.2"))
        Assert.Equal(New Byte() {10, 0, 1, 2, &HF0}, Stored(2, 0, 6, 5))
        SetAndGet(2, 0, 62, 1)
        Assert.Equal("192.168.0.9", SetAndGet(2, 0, 38, "192.168.0.9"))
    End Sub

    <Fact>
    Public Sub FieldsOfOtherSizesAndMasksThanTheShippedOnesKeepToThem()
        Dim sDefs As String = File.ReadAllText(Path.Combine(BinDir, "EZ300paneldefs.xml"))
        ' Four definition entries are rewritten with other sizes and masks. RPSPath then points at
        ' DataDir so the edited copy is read. With mask 0F, 'E' (&H45) and 'Z' (&H5A) keep only 5
        ' and &HA. 'H' and 'a' keep 8 and 1 in their low bytes. The two-byte FFFF field holds
        ' 40000, and the phone field holds 16 digits.
        sDefs = sDefs.Replace("0:1,0,1,2,0,8,FF", "0:1,0,1,2,0,8,0F").Replace("1:42,1,42,1,8,1,FF", "1:42,1,42,1,8,2,FFFF").Replace("2:6,2,6,20,C,16,FF", "2:6,2,6,20,C,8,FF").Replace("40:1,40,1,19,0,128,FF", "40:1,40,1,19,0,128,0F")
        File.WriteAllText(Path.Combine(DataDir, "EZ300paneldefs.xml"), sDefs)
        SetSetup(DataDir, BinDir)
        Dim pif As clsPif = NewLoadedPif("other.dat")
        Assert.Equal(0, pif.SetParam(0, 0, 1, "EZ"))
        Assert.Equal(New Byte() {5, &HA, 0}, CType(pif.PifContents, Byte()).Take(3).ToArray())
        Assert.Equal(0, pif.SetParam(40, 0, 1, "Ha"))
        Assert.Equal(New Byte() {0, 8, 0, 1}, CType(pif.PifContents, Byte()).Skip(4096).Take(4).ToArray())
        Assert.Equal(0, pif.SetParam(1, 0, 42, 40000))
        Assert.Equal(40000, CInt(GetValue(pif, 1, 0, 42)))
        Assert.Equal(0, pif.SetParam(2, 0, 6, "1234567812345678"))
        Assert.Equal("1234567812345678", GetValue(pif, 2, 0, 6))
    End Sub

    <Fact>
    Public Sub AnInvalidAddressIsRefusedWithItsFragmentError()
        SetAndGet(2, 0, 11, 6)
        SetAndGet(2, 0, 6, "10.0.1.2")
        ' Each refusal shows one message box, and the two queued answers click OK on them. Any
        ' other dialog would be closed and would fail Dispose. A third octet of 300 gives ADDR3,
        ' while three parts give FORMAT.
        Answer("NET_PDEZ200", "OK")
        Answer("NET_PDEZ200", "OK")
        m_Pif.SetParam(2, 0, 6, "10.0.300.1")
        m_Pif.SetParam(2, 0, 6, "10.0.1")
        Assert.Equal("10.0.1.2", GetValue(m_Pif, 2, 0, 6))
        Assert.Contains("ValidateIP.Value[Let] error " & ERR_INVALID_IP_ADDR3, ErrorLog)
        Assert.Contains("ValidateIP.Value[Let] error " & ERR_INVALID_IP_FORMAT, ErrorLog)
    End Sub

End Class

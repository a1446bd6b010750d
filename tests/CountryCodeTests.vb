''' <summary>
''' The country code is stored in item 1 and, for codes 1 to 60, applies that country's column of
''' the shipped country table.
''' </summary>
Public Class CountryCodeTests
    Inherits PifTestBase

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from its own freshly loaded
    ''' pif.
    ''' </summary>
    Private ReadOnly m_Pif As clsPif = NewLoadedPif()

    Private Function Targets() As Integer()
        Return {CInt(GetValue(m_Pif, 1, 0, 5)), CInt(GetValue(m_Pif, 1, 0, 6)), CInt(GetValue(m_Pif, 2, 0, 11)), CInt(GetValue(m_Pif, 10, 0, 2))}
    End Function

    <Fact>
    Public Sub ACountryAppliesItsColumnOfTheTable()
        ' Code 7 is stored in item 55 and copied to item 1 parameter 3; its table column sets the
        ' four targets to 7, 1, 0, 1, and code 12's column sets them to 12, 3, 5, 0.
        Assert.Equal(0, m_Pif.SetParam(55, 0, 1, 7))
        Assert.Equal(7, CInt(GetValue(m_Pif, 55, 0, 1)))
        Assert.Equal(7, CInt(GetValue(m_Pif, 1, 0, 3)))
        Assert.Equal({7, 1, 0, 1}, Targets())
        Assert.Equal(0, m_Pif.SetParam(55, 0, 1, 12))
        Assert.Equal(12, CInt(GetValue(m_Pif, 55, 0, 1)))
        Assert.Equal({12, 3, 5, 0}, Targets())
    End Sub

    <Fact>
    Public Sub CodesOutsideOneToSixtyAreOnlyStored()
        ' The 9 is planted first to show that codes 0 and 61, just outside the range, touch no
        ' target.
        m_Pif.SetParam(1, 0, 5, 9)
        For Each code As Integer In {0, 61}
            Assert.Equal(0, m_Pif.SetParam(55, 0, 1, code))
            Assert.Equal(code, CInt(GetValue(m_Pif, 55, 0, 1)))
            Assert.Equal({9, 0, 0, 0}, Targets())
        Next
    End Sub

    <Fact>
    Public Sub AMissingTableIsShownAndLoggedAndOnlyTheCodeIsStored()
        SetSetup(DataDir, BinDir)
        Answer("NET_PDEZ200", "OK")
        Assert.Equal(0, m_Pif.SetParam(55, 0, 1, 7))
        Assert.Equal(7, CInt(GetValue(m_Pif, 55, 0, 1)))
        Assert.Equal({0, 0, 0, 0}, Targets())
        Assert.Contains("clsPif.LoadPifParams error 53", ErrorLog)
    End Sub

End Class

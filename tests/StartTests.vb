''' <summary>
''' The plug-in starts from the shipped definitions, creates a new data file from the template,
''' and keeps what is set in it across a save and a new start.
''' </summary>
Public Class StartTests
    Inherits PifTestBase

    <Fact>
    Public Sub StartsFromTheShippedDefinitions()
        Dim pif As New clsPif
        Assert.Equal("NET_PDEZ200", pif.Name)
        Assert.Equal(BinDir & "\EZ300paneldefs", pif.DefinitionFile)
        Dim items As clsPItems = pif.PifEq
        Assert.Equal(57, items.Count)
        Assert.Equal(12462, CInt(items.Size))
        Assert.Equal(4096, items.Item("40").offset)
        Dim pifLoaded As clsPif = NewLoadedPif()
        ' Item 40 starts at 4096 with sub-items of 129 bytes; parameter 2 sits at byte 128 of each.
        Assert.Equal(4096 + 3 * 129 + 128, Offset(pifLoaded, 40, 3, 2))
        Assert.Equal(12192, Offset(pifLoaded, 43, 0, 1))
    End Sub

    <Fact>
    Public Sub WithNoInstallPathTheDefaultDefinitionFileIsUsedAndSaved()
        Using key As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Ixdalin\RPS\Setup", True)
            key.DeleteValue("RPSPath")
        End Using
        Answer("NET_PDEZ200", "OK")
        Answer("NET_PDEZ200", "OK")
        Dim pif As New clsPif
        Assert.Equal("C:\RPS\EZ300paneldefs", pif.DefinitionFile)
        Using key As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Ixdalin\RPS\Setup")
            Assert.Equal("C:\RPS\EZ300paneldefs", key.GetValue("EZ300"))
        End Using
    End Sub

    <Fact>
    Public Sub LoadingAMissingFileCreatesItFromTheTemplate()
        Dim sFile As String = Path.Combine(DataDir, "new.dat")
        Dim pif As New clsPif
        Assert.Equal(0, pif.LoadPIF(sFile))
        Assert.Equal(File.ReadAllBytes(Path.Combine(BinDir, "EZ200DEF.dat")), File.ReadAllBytes(sFile))
        Assert.Equal(sFile, pif.Datfile)
    End Sub

    <Fact>
    Public Sub AMaskedValueSetIsReadBackAfterSavingAndStartingAgain()
        Dim pif As clsPif = NewLoadedPif()
        Assert.Equal(0, pif.SetParam(1, 0, 42, 6))
        Assert.Equal(6, CInt(GetValue(pif, 1, 0, 42)))
        Assert.Equal(0, pif.SavePIF(Path.Combine(DataDir, "panel.dat")))

        Dim pifAgain As clsPif = NewLoadedPif()
        Assert.Equal(6, CInt(GetValue(pifAgain, 1, 0, 42)))
    End Sub

End Class

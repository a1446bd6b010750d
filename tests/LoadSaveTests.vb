''' <summary>
''' Loading (with the old layout converted in place), saving with the peg parameters, the byte and
''' offset members, and the error path of GetParam.
''' </summary>
Public Class LoadSaveTests
    Inherits PifTestBase

    <Fact>
    Public Sub AnOldFormatFileIsConvertedInPlaceAndLoaded()
        ' The 8431-byte old file keeps bytes 0 to 4095; its 32 blocks of 65 bytes widen to 129,
        ' each of 64 characters becoming a zero byte and then the character; the 1984 bytes from
        ' 6176 widen from 8224 on; and the last 271 bytes move to 12192, giving 12463.
        Dim old(8430) As Byte
        For k As Integer = 0 To 8430
            old(k) = CByte((k * 7 + 3) Mod 256)
        Next
        Text.Encoding.ASCII.GetBytes("Front door".PadRight(64)).CopyTo(old, 4096)
        Dim sFile As String = Path.Combine(DataDir, "old.dat")
        File.WriteAllBytes(sFile, old)

        Dim pif As New clsPif
        Assert.Equal(0, pif.LoadPIF(sFile))

        Dim conv() As Byte = File.ReadAllBytes(sFile)
        Assert.Equal(12463, conv.Length)
        For k As Integer = 0 To 4095
            Assert.Equal(old(k), conv(k))
        Next
        For p As Integer = 0 To 31
            For c As Integer = 0 To 63
                Assert.Equal(0, conv(4096 + 129 * p + 2 * c))
                Assert.Equal(old(4096 + 65 * p + c), conv(4096 + 129 * p + 2 * c + 1))
            Next
            Assert.Equal(old(4096 + 65 * p + 64), conv(4096 + 129 * p + 128))
        Next
        For k As Integer = 0 To 1983
            Assert.Equal(0, conv(8224 + 2 * k))
            Assert.Equal(old(6176 + k), conv(8225 + 2 * k))
        Next
        For k As Integer = 0 To 270
            Assert.Equal(old(8160 + k), conv(12192 + k))
        Next

        ' The name reads back padded to 64 characters, point 3's 65th byte becomes item 40 point 3
        ' parameter 2, and item 1 parameter 42 reads old byte 31.
        Assert.Equal("Front door".PadRight(64), GetValue(pif, 40, 0, 1))
        Assert.Equal(CInt(old(4096 + 65 * 3 + 64)), CInt(GetValue(pif, 40, 3, 2)))
        Assert.Equal(CInt(old(23 + 8)), CInt(GetValue(pif, 1, 0, 42)))
    End Sub

    <Fact>
    Public Sub SavingMirrorsThePegParametersFlagsChangedSectionsAndSavesTheNotes()
        Dim pif As clsPif = NewLoadedPif()
        Assert.Equal(0, pif.SetParam(8, 0, 12, 5))
        Assert.Equal(0, pif.SetParam(8, 0, 11, 33))
        Assert.Equal(0, pif.PifInsert(New Byte() {1}, 195))
        ' SaveCount is shared by every test, so only the step from the count before saving is
        ' checked.
        Dim iSaves As Integer = ZonePointNotes.Application.SaveCount
        Assert.Equal(0, pif.SavePIF(Path.Combine(DataDir, "panel.dat")))
        Assert.Equal(iSaves + 1, ZonePointNotes.Application.SaveCount)

        Dim pifAgain As clsPif = NewLoadedPif()
        ' After reloading, the values set in item 8 show as 2 in item 40 point 4 parameter 2,
        ' while point 31 stays 0.
        Assert.Equal(2, CInt(GetValue(pifAgain, 40, 4, 2)))
        Assert.Equal(0, CInt(GetValue(pifAgain, 40, 31, 2)))
        ' Item 8 lies in the eighth 195-byte section (bytes 1365 to 1559), byte 195 opens the
        ' second.
        Assert.Equal(1, CInt(GetValue(pifAgain, 51, 7, 1)))
        Assert.Equal(1, CInt(GetValue(pifAgain, 51, 1, 1)))
        Assert.Equal(0, CInt(GetValue(pifAgain, 51, 0, 1)))
    End Sub

    <Fact>
    Public Sub BytesGoInAndOutAndAnInsertPastTheEndFails()
        Dim pif As clsPif = NewLoadedPif()
        Dim ba As Array = New Byte() {1, 2, 3}
        Assert.Equal(0, pif.PifInsert(ba, 100))
        Dim back As Array = New Byte(2) {}
        Assert.Equal(0, pif.PifExtract(back, 100))
        Assert.Equal(New Byte() {1, 2, 3}, back)

        ' PifContents hands out a copy, so writing 9 into it leaves the held byte 100 at 1.
        Dim copy() As Byte = pif.PifContents
        copy(100) = 9
        Assert.Equal(1, CType(pif.PifContents, Byte())(100))

        ' 12462 is the last byte of the 12463-byte file, so two bytes run one past the end and
        ' both calls fail.
        Dim tooLong As Array = New Byte() {1, 2}
        Assert.NotEqual(0, pif.PifInsert(tooLong, 12462))
        Assert.NotEqual(0, pif.PifExtract(tooLong, 12462))
        Assert.Contains("modLocal.PifInsert()", ErrorLog)
    End Sub

    <Fact>
    Public Sub OffsetsOfItemsAgreeWithTheParameterOffsets()
        Dim pif As clsPif = NewLoadedPif()
        ' An item's offset is its parameter's offset less the parameter's distance into the item:
        ' 128 bytes for item 40 point 3 parameter 2 and 5 for item 8 parameter 12; item 0 starts
        ' at 0.
        Assert.Equal(Offset(pif, 40, 3, 2) - 128, pif.calcOffsetToParameter(40, 3))
        Assert.Equal(Offset(pif, 8, 0, 12) - 5, pif.calcOffsetToParameter(8, 0))
        Assert.Equal(0, pif.calcOffsetToParameter(0, 0))
    End Sub

    <Fact>
    Public Sub PifEqEnumeratesTheItemsInOrder()
        Dim pif As New clsPif
        Dim keys As New List(Of String)
        For Each item As clsPItem In pif.PifEq
            keys.Add(item.Key)
        Next
        ' PifEq yields 57 items keyed 0 to 56 in order, even on a pif that has loaded nothing.
        Assert.Equal(Enumerable.Range(0, 57).Select(Function(n) CStr(n)), keys)
    End Sub

    <Fact>
    Public Sub PRSCheckReturnsZeroAndDestroyLetsGoOfThePif()
        Dim pif As clsPif = NewLoadedPif()
        Assert.Equal(0, pif.PRSCheck(1, New Collection, New Collection, New Collection, New Collection))
        pif.Destroy()
        Assert.Null(pif.PegParm.Parent)
    End Sub

    <Fact>
    Public Sub AParameterTheDefinitionsLackIsAnErrorAndLogged()
        Dim pif As clsPif = NewLoadedPif()
        Dim vValue As Object = Nothing
        ' Item 1 has no parameter 99, so GetParam returns nonzero and logs the error.
        Assert.NotEqual(0, pif.GetParam(1, 0, 99, vValue))
        Assert.Contains("clsPif.GetParam", ErrorLog)
    End Sub

End Class

''' <summary>
''' Checks the shared helpers by their results: BCD both ways, eight-bit binary text, a path's name
''' and folder, zero padding, and texts read from Recbuf.
''' </summary>
Public Class Module1Tests

    <Fact>
    Sub BcdBothWays()
        Assert.Equal(59, HexToDec(&H59))
        Assert.Equal(7, HexToDec(7))
        ' &H2A has a low digit of 10, which is not BCD, and HexToDec is expected to give 0 for it.
        Assert.Equal(0, HexToDec(&H2A))
        Assert.Equal(&H59, DecToHex(59))
        Assert.Equal(7, DecToHex(7))
        Assert.Equal(200, DecToHex(200))
    End Sub

    <Fact>
    Sub DecToBinGivesEightBits()
        Assert.Equal("00000101", DecToBin(5))
        Assert.Equal("11111111", DecToBin(255))
    End Sub

    <Fact>
    Sub NameAndFolderOfAPath()
        Assert.Equal("a", NamefromPath("C:\x\a.b.txt", False))
        Assert.Equal("a.b.txt", NamefromPath("C:\x\a.b.txt", True))
        Assert.Equal(".cfg", NamefromPath("C:\x\.cfg", False))
        Assert.Equal("C:\x\", PathfromPath("C:\x\y.txt"))
        Assert.Equal("", PathfromPath("y.txt"))
    End Sub

    <Fact>
    Sub LeadingZeros()
        Assert.Equal("07", PadToTwoDigits("7"))
        Assert.Equal("", PadToTwoDigits(""))
        Assert.Equal("123", PadToTwoDigits("123"))
        Assert.Equal("007", PadToDigits("7", 3))
        Assert.Equal("1234", PadToDigits("1234", 3))
    End Sub

    <Fact>
    Sub TextsFromTheReceiveBuffer()
        Recbuf = New Byte(8191) {}
        Text.Encoding.ASCII.GetBytes("12.03.24ts42v10 ").CopyTo(Recbuf, 0)
        Assert.Equal("ts42v10 ", StringUitRecBuf(8, 8))
        Assert.Equal("12.03.2024", SoftwareVersieDatumUitRecBuf())
        ' A zero byte inside the read range makes both readers give their unknown texts, while a
        ' range that starts past it still reads.
        Recbuf(3) = 0
        Assert.Equal("onbekend", StringUitRecBuf(0, 8))
        Assert.Equal("24ts", StringUitRecBuf(6, 4))
        Assert.Equal("unknown", SoftwareVersieDatumUitRecBuf())
    End Sub

End Class

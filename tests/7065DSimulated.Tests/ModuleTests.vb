''' <summary>
''' The rules under the module's protocol: baud codes, click areas, packages and checksums, bytes.
''' </summary>
Public Class ModuleTests

    ''' <summary>
    ''' Codes are two-character strings. An unknown code or a one-character code maps to 0, and a
    ''' rate without a code maps to "".
    ''' </summary>
    <Fact>
    Public Sub BaudRateCodes_MapBothWays_UnknownGivesZeroOrEmpty()
        Assert.Equal(9600, GetBaudRateFromCode("06"))
        Assert.Equal(115200, GetBaudRateFromCode("0A"))
        Assert.Equal(0, GetBaudRateFromCode("0B"))
        Assert.Equal(0, GetBaudRateFromCode("6"))
        Assert.Equal("03", GetCodeFromBaudRate(1200))
        Assert.Equal("", GetCodeFromBaudRate(300))
        Assert.Equal("", GetCodeFromBaudRate(0))
    End Sub

    ''' <summary>
    ''' InitValidRect must fill the areas before CheckValidRect is used. The edges are excluded, so
    ''' (19,34) misses where (20,34) hits, and area 0 misses whenever the switch is hidden.
    ''' </summary>
    <Fact>
    Public Sub CheckValidRect_StrictBounds_SwitchOnlyWhileShown()
        InitValidRect()
        Assert.Equal(0, CheckValidRect(New Point(20, 34), True))
        Assert.Equal(-1, CheckValidRect(New Point(20, 34), False))
        Assert.Equal(-1, CheckValidRect(New Point(19, 34), True))
        Assert.Equal(1, CheckValidRect(New Point(111, 442), False))
        Assert.Equal(2, CheckValidRect(New Point(99, 455), False))
        Assert.Equal(-1, CheckValidRect(New Point(100, 448), False))
        Assert.Equal(3, CheckValidRect(New Point(67, 442), False))
    End Sub

    ''' <summary>
    ''' In character mode "$012" gets checksum "B7" before the CR. A lower-case checksum or a
    ''' missing CR makes PickPurePackage return "", and Chk_None keeps "B7" as part of the data.
    ''' </summary>
    <Fact>
    Public Sub TextPackage_AddChecksum_IsAppendedAndCheckedCaseSensitively()
        Dim strFrame As String = GetEntirePackage("$012", CommonParity.CheckMode.Chk_Add, CommonParity.EndMark.Add_CR, CommonParity.DisplayMode.CharMode)
        Assert.Equal("$012B7" & vbCr, strFrame)
        Assert.Equal("$012", PickPurePackage(strFrame, CommonParity.CheckMode.Chk_Add, CommonParity.EndMark.Add_CR, CommonParity.DisplayMode.CharMode))
        Assert.Equal("", PickPurePackage("$012b7" & vbCr, CommonParity.CheckMode.Chk_Add, CommonParity.EndMark.Add_CR, CommonParity.DisplayMode.CharMode))
        Assert.Equal("", PickPurePackage("$012B7", CommonParity.CheckMode.Chk_Add, CommonParity.EndMark.Add_CR, CommonParity.DisplayMode.CharMode))
        Assert.Equal("$012B7", PickPurePackage("$012B7" & vbCr, CommonParity.CheckMode.Chk_None, CommonParity.EndMark.Add_CR, CommonParity.DisplayMode.CharMode))
    End Sub

    ''' <summary>
    ''' In hex mode the spaces are dropped, so the payload comes back as "12345678". BCS needs whole
    ''' 16-bit words, so "FFFF02" gives "". Changing the first byte from 12 to 13 must fail the
    ''' check in each of the four modes.
    ''' </summary>
    <Fact>
    Public Sub HexPackages_EachChecksumRoundTrips_AndCatchesACorruptByte()
        Assert.Equal("840A", crcStrValue("01 03 00 00 00 01"))
        Assert.Equal("FDFF", addStrBCSValue("FFFF0200"))
        Assert.Equal("", addStrBCSValue("FFFF02"))
        For Each nMode As CommonParity.CheckMode In {CommonParity.CheckMode.Chk_Xor, CommonParity.CheckMode.Chk_Add,
                                                      CommonParity.CheckMode.Chk_CRC, CommonParity.CheckMode.Chk_BCS}
            Dim strFrame As String = GetEntirePackage("1234 5678", nMode, CommonParity.EndMark.Add_CRLF)
            Assert.True(CheckEntirePackage(strFrame, nMode, CommonParity.EndMark.Add_CRLF), nMode.ToString)
            Assert.Equal("12345678", PickPurePackage(strFrame, nMode, CommonParity.EndMark.Add_CRLF))
            Assert.False(CheckEntirePackage("13" & strFrame.Substring(2), nMode, CommonParity.EndMark.Add_CRLF), nMode.ToString)
        Next
    End Sub

    ''' <summary>
    ''' Invalid hex gives 0 and lower-case hex is accepted. A bit index of 8 lies outside the byte,
    ''' so ResetByteBit leaves the value unchanged and CheckByteBit returns False.
    ''' </summary>
    <Fact>
    Public Sub Bytes_HexTextAndBitRules()
        Assert.Equal("$012" & vbCr, HexCharsToString(StringToHexChars("$012" & vbCr)))
        Assert.Equal(CByte(0), TwoHexCharsToByte("G1"))
        Assert.Equal(CByte(&H1A), TwoHexCharsToByte("1a"))
        Assert.Equal(&HFFFF, FourHexCharsToInteger("ffff"))
        Assert.Equal(0, FourHexCharsToInteger("12G4"))
        Assert.Equal(CByte(&H81), SetByteBit(1, 7))
        Assert.Equal(CByte(&HB), ResetByteBit(&HF, 2))
        Assert.Equal(CByte(&HF), ResetByteBit(&HF, 8))
        Assert.True(CheckByteBit(8, 3))
        Assert.False(CheckByteBit(&HFF, 8))
        Assert.Equal("FF", GetID(255))
    End Sub

    ''' <summary>
    ''' The patterns reject lower-case addresses and baud code "0B", which has no rate.
    ''' </summary>
    <Fact>
    Public Sub Patterns_AcceptOnlyUpperCaseHexInRange()
        Assert.False(_regPollPara.IsMatch("$0a2"))
        Assert.True(_regSetPara.IsMatch("%0102400A40"))
        Assert.False(_regSetPara.IsMatch("%0102400B40"))
    End Sub

    ''' <summary>
    ''' At 9600 baud, 20 characters take 26 ms. A null port or a name that cannot be opened gives
    ''' -1, and a closed port's status ends in "Close".
    ''' </summary>
    <Fact>
    Public Sub Ports_DelayStatusAndDefaultsRejectWhatCannotOpen()
        Assert.Equal(26, GetPortDelayMS(20, 9600))
        Assert.Equal(-1, SetPort_Default(Nothing, "COM1"))
        Using comPort As New IO.Ports.SerialPort()
            Assert.Equal(-1, SetPort_Default(comPort, "/dev/ttyNONE"))
            Assert.EndsWith("; DTR=Disable; RTS=Disable; Close", GetComStatus(comPort))
        End Using
    End Sub

End Class

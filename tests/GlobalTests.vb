
''' <summary>
''' Unit tests of the shared input checks and of the helpers that build commands in Command and read
''' replies from Response.
''' </summary>
Public Class GlobalTests

    <Fact>
    Public Sub Check_ProxyPort_AcceptsOnlyWholeNumbersInRange()
        ' Accepted ports are whole numbers from 0 to 65535; any rejected text, including empty
        ' text, returns -1.
        Assert.Equal(8080, Check_ProxyPort("8080"))
        Assert.Equal(0, Check_ProxyPort("0"))
        Assert.Equal(-1, Check_ProxyPort("65536"))
        Assert.Equal(-1, Check_ProxyPort("-1"))
        Assert.Equal(-1, Check_ProxyPort("80.5"))
        Assert.Equal(-1, Check_ProxyPort(""))
    End Sub

    <Fact>
    Public Sub Check_ProxyAddress_RejectsBadCharactersAndSymbolPlacement()
        Assert.True(Check_ProxyAddress("proxy-1.local"))
        Assert.True(Check_ProxyAddress("192.168.0.1"))
        Assert.False(Check_ProxyAddress(""))
        ' 254 characters is too long.
        Assert.False(Check_ProxyAddress(New String("a"c, 254)))
        Assert.False(Check_ProxyAddress("proxy_1"))
        Assert.False(Check_ProxyAddress("-host"))
        Assert.False(Check_ProxyAddress("host."))
        Assert.False(Check_ProxyAddress("a..b"))
        Assert.False(Check_ProxyAddress("a-.b"))
    End Sub

    <Fact>
    Public Sub Check_StringValue_AcceptsOneToSixteenAllowedCharacters()
        Assert.True(Check_StringValue("Unit-01 A.b"))
        Assert.False(Check_StringValue(""))
        Assert.False(Check_StringValue(New String("a"c, 17)))
        Assert.False(Check_StringValue("ab_c"))
    End Sub

    <Fact>
    Public Sub CommSet_AppendsTextSeparatorAndBigEndianNumbers()
        ' The CommSet helpers append at Command.Length, so it starts at 0. SA is 53 41, the
        ' separator is 2C, 1.0F is 3F 80 00 00, and 1.0 is 3F F0 followed by six zeros: 15 bytes,
        ' most significant first.
        Command.Data = New Byte(64) {}
        Command.Length = 0
        CommSet_String("SA")
        CommSet_Separator()
        CommSet_Single2Binary(1.0F)
        CommSet_Double2Binary(1.0)
        Assert.Equal(15, Command.Length)
        Assert.Equal(New Byte() {&H53, &H41, &H2C, &H3F, &H80, 0, 0, &H3F, &HF0, 0, 0, 0, 0, 0, 0},
                     Command.Data.Take(15).ToArray())
    End Sub

    <Fact>
    Public Sub Change_Binary2_ReadsResponseBytes()
        Response.Data = New Byte(4160) {}
        ' Offset 3 holds 00 00 01 2C, which is 300; offset 7 holds C0 49 0F DB, read as the Single
        ' -3.1415927; offset 11 holds the eight-byte Double 3.141592653589793.
        Dim Received As Byte() = {&H41, &H0, &H42, &H0, &H0, &H1, &H2C, &HC0, &H49, &HF, &HDB, &H40, &H9, &H21, &HFB, &H54, &H44, &H2D, &H18}
        Received.CopyTo(Response.Data, 0)
        ' The 00 byte is kept as vbNullChar.
        Assert.Equal("A" & vbNullChar & "B", Change_Binary2String(0, 3))
        Assert.Equal("", Change_Binary2String(0, 0))
        Assert.Equal(300, Change_Binary2Interger(3))
        Assert.Equal(&HC0490FDB, Change_Binary2Interger(7))
        Assert.Equal(-3.1415927F, Change_Binary2Single(7))
        Assert.Equal(3.141592653589793, Change_Binary2Double(11))
    End Sub

End Class

''' <summary>The rules the form's work rests on: checksums, padding, octal addresses and file reading.</summary>
Public Class RuleTests
    Inherits FormTest

    <Test>
    Public Sub FrameChecksumSumsBytesOneToNInTwoHexDigits()
        ' Bytes 1 to 3 sum to 0x30+0x31+0x03 = 0x64, so byte 0 is left out.
        Assert.That(F.fcscheck({&H2, &H30, &H31, &H3}, 3), [Is].EqualTo("64"))
        ' 0xFF+0x35 = 0x134, and only the low byte "34" is kept.
        Assert.That(F.fcscheck({&H2, &HFF, &H35}, 2), [Is].EqualTo("34"))
    End Sub

    <Test>
    Public Sub DatalenPadsAndCutsToTheLength()
        Assert.That(F.DATALEN("5", 2), [Is].EqualTo("05"))
        Assert.That(F.DATALEN("AB", 2), [Is].EqualTo("AB"))
        ' Too-long text keeps its rightmost characters.
        Assert.That(F.DATALEN("1A3", 2), [Is].EqualTo("A3"))
    End Sub

    <Test>
    Public Sub DecToOctGivesOctalDigits()
        Assert.That(frmClient.DEC_to_OCT(0), [Is].EqualTo("0"))
        Assert.That(frmClient.DEC_to_OCT(8), [Is].EqualTo("10"))
        ' 255 = 3·64 + 7·8 + 7.
        Assert.That(frmClient.DEC_to_OCT(255), [Is].EqualTo("377"))
    End Sub

    <Test>
    Public Sub ReadingAMissingFileRestoresDefaults()
        Pick(0, "E4AD")
        F.Button3.PerformClick()
        ' A missing file clears the picked module: slot 0's node reads unset again and its AD
        ' filter entry is empty.
        Invoke(F, "提取文件", False, Path.Combine(Temp, "missing.Mexprj"))
        Assert.That(F.TreeView1.Nodes(1).Nodes(0).Text, [Is].EqualTo("#0 未设置模块"))
        Assert.That(CType(Member(F, "扩展参数_AD滤波"), String(,))(0, 0), [Is].EqualTo(""))
    End Sub

    <Test>
    Public Sub Crc32IsTheStandardOneUpToTheLastIndex()
        Dim data = Text.Encoding.ASCII.GetBytes("123456789XYZ")
        ' Index 8 is inclusive, so "123456789" is hashed and gives the standard check value, while
        ' "XYZ" is ignored.
        Assert.That(CRC32.GetCRC32(data, 8), [Is].EqualTo(&HCBF43926))
    End Sub
End Class

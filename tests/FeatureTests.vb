''' <summary>One test for each thing frmClient does, driven through its controls and menus.</summary>
Public Class FeatureTests
    Inherits FormTest

    <Test>
    Public Sub PickingAModuleRenamesTheSlotAndFillsItsRows()
        Pick(0, "E4AD")
        Assert.That(F.TreeView1.Nodes(1).Nodes(0).Text, [Is].EqualTo("#0 E4AD"))
        ' Grid(0), Grid(1) and Grid(2) are checked as the name, default and range columns of the
        ' six E4AD rows.
        Assert.That(Grid(0), [Is].EqualTo({"AD1-AD2滤波系数", "AD3-AD4滤波系数", "AD1-AD2死区范围", "AD3-AD4死区范围", "数据寄存器D", "通讯超时判断（ms)"}))
        Assert.That(Grid(1), [Is].EqualTo({"22", "22", "0", "0", "0", "10"}))
        Assert.That(Grid(2), [Is].EqualTo({"0~128", "0~128", "0~30", "0~30", "0~7992", "2~255"}))

        ' Slot #2 was never picked in this test, so the type combo is expected disabled and Label3
        ' to read 禁止.
        F.TreeView1.SelectedNode = F.TreeView1.Nodes(1).Nodes(2)
        Assert.That(F.ComboBox1.Enabled, [Is].False)
        Assert.That(F.Label3.Text, [Is].EqualTo("禁止"))
    End Sub

    <Test>
    Public Sub StoringTheGridKeepsTheEditedValue()
        Pick(0, "E4AD")
        F.DataGridView1.Rows(0).Cells(1).Value = "30"
        F.Button3.PerformClick()
        Assert.That(F.Label2.Text, [Is].EqualTo("已保存该参数"))
        ' Moving to slot 1 and back makes the grid refill from what Button3 stored, so a 30 here
        ' proves the edit was kept and not just left in the cell.
        F.TreeView1.SelectedNode = F.TreeView1.Nodes(1).Nodes(1)
        F.TreeView1.SelectedNode = F.TreeView1.Nodes(1).Nodes(0)
        Assert.That(Grid(1)(0), [Is].EqualTo("30"))
    End Sub

    <Test>
    Public Sub SavingWritesEveryLineAndNamesTheFileInSetup()
        Pick(0, "E4AD")
        F.ComboBox3.Text = "2"
        Dim file = Path.Combine(Temp, "a.Mexprj")
        Dim seen = SaveAs(file)
        Assert.That(seen(1), [Does].Contain("设置参数文件已保存"))
        Dim lines = IO.File.ReadAllLines(file).Where(Function(l) l <> "").ToList()
        ' With ComboBox3 at 2, only two A lines are expected, and the untouched slot is written as
        ' 未设置模块, while B, E and F each keep 16 × 32 = 512 lines regardless.
        Assert.That(lines.Where(Function(l) l.StartsWith("A")), [Is].EqualTo({"A0000:E4AD", "A0001:未设置模块"}))
        For Each kind In {"B", "E", "F"}
            Assert.That(lines.Where(Function(l) l.StartsWith(kind)).Count(), [Is].EqualTo(16 * 32), kind)
        Next
        Assert.That(lines.Where(Function(l) l.StartsWith("C")).Count(), [Is].EqualTo(16))
        Assert.That(lines.Where(Function(l) l.StartsWith("G")).Count(), [Is].EqualTo(32))
        ' D0000 carries the ComboBox3 count and D0001 the ComboBox2 rate, which this test never
        ' sets.
        Assert.That(lines, [Has].Member("D0000:2").And.Member("D0001:250Kbs").And.Member("C0000:10"))
        Assert.That(IO.File.ReadAllLines(SetupIni), [Has].Member("路径：" & file))
    End Sub

    <Test>
    Public Sub OpeningBringsASavedFileBack()
        Pick(0, "E4AD")
        F.DataGridView1.Rows(2).Cells(1).Value = "7"
        F.Button3.PerformClick()
        Pick(1, "E16X")
        F.ComboBox3.Text = "3"
        F.ComboBox2.Text = "500Kbs"
        Dim file = Path.Combine(Temp, "b.Mexprj")
        SaveAs(file)
        ' Resetting with Yes before reopening means every restored value below has to come from
        ' the file.
        Answer(Sub() F.参数复位ToolStripMenuItem.PerformClick(), DialogResult.Yes)

        Dim seen = OpenFile(file)
        Assert.That(seen(1), [Does].Contain("已提取设置参数文件"))
        Assert.That(Slots(), [Is].EqualTo({"#0 E4AD", "#1 E16X", "#2 未设置模块"}))
        Assert.That(F.ComboBox3.Text, [Is].EqualTo("3"))
        Assert.That(F.ComboBox2.Text, [Is].EqualTo("500Kbs"))
        ' Row 2 of the E4AD grid is AD1-AD2死区范围, so the 7 typed there must land in 扩展参数_AD死区 at
        ' slot 0.
        Assert.That(CType(Member(F, "扩展参数_AD死区"), String(,))(0, 0), [Is].EqualTo("7"))
        ' The title keeps only the text after the last backslash; with no backslash, LastIndexOf
        ' gives -1 and Substring(0) yields the whole path.
        Assert.That(F.Text, [Is].EqualTo("TelnoTec Plc主机扩展参数配置 File Name:" & file.Substring(file.LastIndexOf("\") + 1)))
    End Sub

    <Test>
    Public Sub SummaryListsAddressesAndClashes()
        Pick(0, "E16X")
        Pick(1, "E08X08Y")
        F.ComboBox3.Text = "2"
        F.TreeView1.SelectedNode = F.TreeView1.Nodes(0).Nodes(1)
        Dim extension = F.TreeView2.Nodes(0).Nodes(1)
        Assert.That(extension.IsVisible, "the summary is laid out and shown")
        ' Addresses count in octal: 16 E16X inputs take X100-X117 and the 8 from E08X08Y take
        ' X120-X127, 24 points in all.
        Assert.That(extension.Nodes(0).Nodes(0).Text, [Is].EqualTo("扩展输入X：24点,X100-X127"))
        Assert.That(extension.Nodes(7).Nodes(0).Nodes(0).Text, [Is].EqualTo("地址范围：X100-X117"))
        Assert.That(extension.Nodes(7).Nodes(1).Nodes(0).Text, [Is].EqualTo("地址范围：X120-X127"))
        Assert.That(extension.Nodes(8).Text, [Is].EqualTo("检测错误：0"))

        Pick(0, "E4AD")
        Pick(1, "E4AD")
        ' Two E4AD modules clash, so selecting the summary raises exactly one message box,
        ' answered OK.
        Dim seen = Answer(Sub() F.TreeView1.SelectedNode = F.TreeView1.Nodes(0).Nodes(1), DialogResult.OK)
        Assert.That(seen, [Has].Count.EqualTo(1))
        extension = F.TreeView2.Nodes(0).Nodes(1)
        ' The error line reads 0 with no suffix when clean but gets 个 once errors exist, so both
        ' forms are checked.
        Assert.That(extension.Nodes(8).Text, [Is].EqualTo("检测错误：1个"))
        Assert.That(extension.Nodes(8).Nodes(0).Text, [Does].Contain("1号模块数据寄存器D与其它模块重复"))

        F.ComboBox3.Text = "5"
        For Each slot In {0, 1, 2, 4}
            Pick(slot, "E16X")
        Next
        Pick(3, "E08X")
        F.TreeView1.SelectedNode = F.TreeView1.Nodes(0).Nodes(1)
        ' Slots 0 to 2 take 48 points and slot 3 takes 8, so slot 4 starts 56 decimal (70 octal)
        ' after X100 at X170 and spans 16 points to X207.
        Assert.That(F.TreeView2.Nodes(0).Nodes(1).Nodes(7).Nodes(4).Nodes(0).Text, [Is].EqualTo("地址范围：X170-X207"))
    End Sub

    <Test>
    Public Sub ResetClearsSlotsOnlyWhenConfirmed()
        Pick(0, "E4AD")
        F.Button3.PerformClick()
        Answer(Sub() F.参数复位ToolStripMenuItem.PerformClick(), DialogResult.No)
        Assert.That(F.TreeView1.Nodes(1).Nodes(0).Text, [Is].EqualTo("#0 E4AD"))
        ' Answering No must leave both the tree and the stored parameter arrays untouched.
        Assert.That(CType(Member(F, "扩展参数_AD滤波"), String(,))(0, 0), [Is].EqualTo("22"))

        Answer(Sub() F.参数复位ToolStripMenuItem.PerformClick(), DialogResult.Yes)
        Assert.That(Slots(), [Is].EqualTo(AllUnset))
        Assert.That(CType(Member(F, "扩展参数_AD滤波"), String(,))(0, 0), [Is].EqualTo(""))
    End Sub

    <Test>
    Public Sub CommunicationSettingsReachStatusBarSetupAndTheNextStart()
        Pick(0, "E4AD")
        Dim file = Path.Combine(Temp, "c.Mexprj")
        SaveAs(file)
        Answer(Sub() F.通讯配置ToolStripMenuItem.PerformClick(),
               Sub(w)
                   Dim dialog = CType(w, 通讯配置)
                   dialog.NumericUpDown1.Value = 3
                   dialog.ComboBox2.Text = "19200"
                   dialog.OK_Button.PerformClick()
               End Sub)
        Assert.That(F.ToolStripStatusLabel5.Text, [Is].EqualTo("COM3"))
        Assert.That(F.ToolStripStatusLabel7.Text, [Is].EqualTo("19200"))
        ' The setup file gets the COM and Baud lines while keeping the path from SaveAs, and the
        ' restart below checks all three are read back.
        Assert.That(IO.File.ReadAllLines(SetupIni), [Has].Member("COM：3").And.Member("Baud：19200").And.Member("路径：" & file))

        F.Dispose()
        F = Start()
        Assert.That(F.ToolStripStatusLabel5.Text, [Is].EqualTo("COM3"))
        Assert.That(F.ToolStripStatusLabel7.Text, [Is].EqualTo("19200"))
        Assert.That(F.TreeView1.Nodes(1).Nodes(0).Text, [Is].EqualTo("#0 E4AD"))
    End Sub

    <Test>
    Public Sub ParameterWriteBuildsTheDownloadImage()
        Pick(0, "E16X")
        Pick(1, "E4AD")
        F.ComboBox3.Text = "2"
        Answer(Sub()
                   Try
                       F.参数写入ToolStripMenuItem.PerformClick()
                   Catch ex As NotImplementedException
                       ' Mono's SerialPort: the step into the port lies beyond the test.
                   End Try
               End Sub, DialogResult.Yes)
        ' zeros(n) gives n zero bytes as 2n hex characters.
        Dim zeros = Function(n As Integer) String.Concat(Enumerable.Repeat("00", n))
        ' Each of the three literal groups adds up to 32 bytes and zeros(14 * 32) adds fourteen
        ' all-zero 32-byte blocks, so the image is 16 blocks of 32 bytes.
        Dim image = "02190200" & zeros(28) &
            "060000000000" & "0A" & zeros(9) & "0200" & "0A0A0A0A" & zeros(10) &
            "040100000000" & "0A" & zeros(5) & "0000" & zeros(2) & "0800" & "1616" & zeros(12) &
            zeros(14 * 32)
        Assert.That(Member(F, "下载数据"), [Is].EqualTo("009A" & "0220" & image))
        Assert.That(Member(F, "参数下载状态"), [Is].False)

        ' Clearing slot 1 makes the next write stop at the configure-modules message, and this
        ' time 参数下载状态 is expected True.
        Pick(1, "")
        Dim seen = Answer(Sub() F.参数写入ToolStripMenuItem.PerformClick(), DialogResult.Yes, DialogResult.OK)
        Assert.That(seen(1), [Does].Contain("请配置好各模块参数再查看"))
        Assert.That(Member(F, "参数下载状态"), [Is].True)
    End Sub

    <Test>
    Public Sub ClosingAnsweredNoKeepsTheWindow()
        Answer(Sub() F.退出ToolStripMenuItem.PerformClick(), DialogResult.No)
        ' Both the exit menu item and a direct Close ask first, and No must leave the window open
        ' and undisposed.
        Answer(Sub() F.Close(), DialogResult.No)
        Assert.That(F.IsDisposed, [Is].False)
        Assert.That(F.Visible)
    End Sub

    <Test>
    Public Sub AboutShowsTheProductAndClosesWithOk()
        Dim product = ""
        Answer(Sub() F.关于ToolStripMenuItem.PerformClick(),
               Sub(w)
                   Dim about = CType(w, AboutBox1)
                   product = about.LabelProductName.Text
                   about.OKButton.PerformClick()
               End Sub)
        ' The product label must match the assembly's AssemblyProductAttribute, and OK must leave
        ' no visible AboutBox1.
        Assert.That(product, [Is].EqualTo(GetType(frmClient).Assembly.GetCustomAttribute(Of AssemblyProductAttribute)().Product))
        Assert.That(Application.OpenForms.OfType(Of AboutBox1)().Any(Function(w) w.Visible), [Is].False)
    End Sub
End Class

''' <summary>The host parameters: the module count (ComboBox3) and the CAN bus speed (ComboBox2).</summary>
Public Class HostParameterTests
    Inherits FormTest

    ''' <summary>
    ''' At 4 the slot branch holds four nodes; at 16 every slot reads unset again, so the branch is
    ''' rebuilt to the count and no slot is carried over.
    ''' </summary>
    <Test>
    Public Sub ModuleCountSetsTheSlotNodes()
        F.ComboBox3.Text = "4"
        Assert.That(F.TreeView1.Nodes(1).Nodes.Count, [Is].EqualTo(4))
        F.ComboBox3.Text = "16"
        Assert.That(Slots(), [Is].EqualTo(AllUnset))
    End Sub

    <Test>
    Public Sub PickedBusSpeedGivesEverySlotItsTimeout()
        F.ComboBox2.Text = "20Kbs"
        ' At 20Kbs every slot's timeout becomes 28, whatever its module.
        Assert.That(Member(F, "通讯超时时间"), [Is].All.EqualTo(28))
        Pick(0, "E4AD")
        ' The picked module's last grid row shows that timeout.
        Assert.That(Grid(1).Last(), [Is].EqualTo("28"))
    End Sub

    <Test>
    Public Sub OpenedFileKeepsItsTimeoutsAndSpeed()
        F.ComboBox2.Text = "100Kbs"
        Pick(0, "E4AD")
        F.DataGridView1.Rows(F.DataGridView1.RowCount - 1).Cells(1).Value = "40"
        ' Button3 writes the edited value 40 into slot 0's timeout.
        F.Button3.PerformClick()
        Dim file = Path.Combine(Temp, "speed.Mexprj")
        SaveAs(file)
        ' Speed is changed after saving, so the check below proves the opened file restored
        ' 100Kbs.
        F.ComboBox2.Text = "250Kbs"

        OpenFile(file)
        Assert.That(F.ComboBox2.Text, [Is].EqualTo("100Kbs"))
        Dim timeouts = CType(Member(F, "通讯超时时间"), Byte())
        Assert.That(timeouts(0), [Is].EqualTo(40))
        ' Slot 1 was never edited, so it keeps 15, the timeout saved at 100Kbs.
        Assert.That(timeouts(1), [Is].EqualTo(15))
    End Sub
End Class

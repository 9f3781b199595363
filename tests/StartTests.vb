''' <summary>
''' Checks the started form: it is shown, ComboBox1 has 25 entries starting blank, ComboBox2 seven
''' speeds, ComboBox3 bytes 1 to 16, sixteen slot nodes exist, and the stored value 5690 equals
''' GetCRC32PASWW.
''' </summary>
Public Class StartTests
    Inherits FormTest

    <Test>
    Public Sub MainFormLoadsWithItsListsAndTheLicenceCheck()
        Assert.That(F.Visible)
        Assert.That(F.ComboBox1.Items.Count, [Is].EqualTo(25))
        Assert.That(F.ComboBox1.Items(0), [Is].EqualTo(""))
        Assert.That(F.ComboBox2.Items.Count, [Is].EqualTo(7))
        Assert.That(F.ComboBox3.Items.Cast(Of Byte)(), [Is].EqualTo(Enumerable.Range(1, 16)))
        Assert.That(F.TreeView1.Nodes(1).Nodes.Count, [Is].EqualTo(16))
        Assert.That(Member(F, "TKYCWHNT"), [Is].EqualTo("5690"))
        Assert.That(F.GetCRC32PASWW(), [Is].EqualTo(5690))
    End Sub
End Class

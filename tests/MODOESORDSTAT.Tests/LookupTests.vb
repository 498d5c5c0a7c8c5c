''' <summary>
''' These tests drive HelpShow through F2 and the lookup buttons, and check the project list of the
''' summary form. Each HelpDialog is handled by a WhenShown callback that is armed before the step
''' that opens it.
''' </summary>
<Collection("program")>
Public Class LookupTests
    Private ReadOnly march1 As Date = #3/1/2026#, march31 As Date = #3/31/2026#

    <Fact>
    Public Sub ItemCodeLookupTakesTheChosenCodeAndEscKeepsTheTypedOne()
        Using frm As OESordStat = Shown(Of OESordStat)(march1, march31)
            WhenShown(Of HelpDialog)(Sub(d)
                                         Assert.Equal({"1|I01|Widget", "2|I02|Gadget"}, Rows(d.DataGridView1))
                                         ' Making row 1 current picks I02, since HelpShow returns
                                         ' cell 1 of the current row.
                                         d.DataGridView1.CurrentCell = d.DataGridView1.Rows(1).Cells(1)
                                         Press(d, Keys.Enter)
                                     End Sub)
            Raise(frm.itemcode, "OnKeyDown", New KeyEventArgs(Keys.F2))
            Assert.Equal("I02", frm.itemcode.Text)

            ' I9 isn't in the list. Esc gives Cancel, so HelpShow hands back the typed value.
            frm.itemcode.Text = "I9"
            WhenShown(Of HelpDialog)(Sub(d) Press(d, Keys.Escape))
            frm.h_itemcode.PerformClick()
            Assert.Equal("I9", frm.itemcode.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PartyLookupListsCustomersOnBothForms()
        Using frm As OESordStat = Shown(Of OESordStat)(march1, march31)
            WhenShown(Of HelpDialog)(Sub(d)
                                         Assert.Equal({"1|C001|Alpha Traders", "2|C002|Beta Stores", "3|C003|Gamma Mart"}, Rows(d.DataGridView1))
                                         ' A double-click's first click makes the row current.
                                         d.DataGridView1.CurrentCell = d.DataGridView1.Rows(2).Cells(1)
                                         ' RowIndex 2 is a data row, so the double-click sets OK
                                         ' and C003 is taken.
                                         Raise(d.DataGridView1, "OnCellDoubleClick", New DataGridViewCellEventArgs(1, 2))
                                     End Sub)
            frm.h_acctcode.PerformClick()
            Assert.Equal("C003", frm.acctcode.Text)
        End Using
        Using detail As OESordStatDetl = Shown(Of OESordStatDetl)(march1, march31)
            WhenShown(Of HelpDialog)(Sub(d)
                                         d.DataGridView1.CurrentCell = d.DataGridView1.Rows(1).Cells(1)
                                         Press(d, Keys.Enter)
                                     End Sub)
            Raise(detail.acctcode, "OnKeyDown", New KeyEventArgs(Keys.F2))
            Assert.Equal("C002", detail.acctcode.Text)
            ' Closing a modal dialog without a result gives Cancel, so C002 stays.
            WhenShown(Of HelpDialog)(Sub(d) d.Close())
            detail.h_acctcode.PerformClick()
            Assert.Equal("C002", detail.acctcode.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ProjectListStartsEmptyAndAChosenProjectNarrowsShow()
        Using frm As OESordStat = Shown(Of OESordStat)(march1, march31)
            ' The names come from GetProjects, sorted by projdesc, with none selected at first.
            Assert.Equal({"North Project", "South Project"}, frm.projdesc.Items.Cast(Of Object).Select(Function(p) frm.projdesc.GetItemText(p)))
            Assert.Equal(-1, frm.projdesc.SelectedIndex)
            Assert.Equal("", frm.projdesc.Text)
            ' S002 is South's; S001, which V001 fulfils, is North's.
            frm.projdesc.SelectedIndex = 1
            frm.cmdShowReport.PerformClick()
            ' Only S002 remains: one order, none invoiced, a quantity of 2 and a value of 20.5.
            Assert.Equal({"1|C001|Alpha Traders|1|0|2|20.5"}, Rows(frm.DataGridView1))
        End Using
    End Sub
End Class

''' <summary>
''' These tests follow the drill-down from the summary grid to the detail form, and from a document
''' number in the detail grid to the window that ShowSourceDoc opens. Each check reads grids through
''' Rows, so every expected row starts with its rowid.
''' </summary>
<Collection("program")>
Public Class DrillDownTests
    Private ReadOnly march1 As Date = #3/1/2026#, march31 As Date = #3/31/2026#
    ''' <summary>
    ''' S002 has no invoice, so its two invoice cells are empty strings.
    ''' </summary>
    Private Const s001 As String = "C001|Alpha Traders|S001|03/02/2026 00:00:00|V001|03/12/2026 00:00:00|15|350"
    Private Const s002 As String = "C001|Alpha Traders|S002|03/10/2026 10:30:00|||2|20.5"
    Private Const s003 As String = "C002|Beta Stores|S003|03/15/2026 00:00:00|V002|04/02/2026 00:00:00|4|200"

    <Fact>
    Public Sub DoubleClickOnACustomerOpensItsOrders()
        Using frm As OESordStat = Shown(Of OESordStat)(march1, march31)
            frm.cmdShowReport.PerformClick()
            Dim seen As Object() = Nothing
            ' This is armed before the double-click so that its timer is already polling when the
            ' detail form appears. seen stays Nothing if no detail form shows.
            WhenShown(Of OESordStatDetl)(Sub(d)
                                             seen = {d.datefm.Value, d.dateto.Value, d.acctcode.Text, Rows(d.DataGridView1), d.torders.Text, d.tsuccessorders.Text, d.tordqty.Text, d.tordvalue.Text}
                                             d.Close()
                                         End Sub)
            Raise(frm.DataGridView1, "OnCellDoubleClick", New DataGridViewCellEventArgs(2, 0))
            ' Column 2 of row 0 is C001's row. Its orders S001 and S002 give 2 orders, 1 with an
            ' invoice, a quantity of 15 + 2 = 17 and a value of 350 + 20.5 = 370.5.
            Assert.Equal(New Object() {march1, march31, "C001", New String() {"1|" & s001, "2|" & s002}, "2", "1", "17", "370.5"}, seen)
        End Using
    End Sub

    <Fact>
    Public Sub DetailShowTakesNewDatesAndParty()
        Using frm As OESordStatDetl = Shown(Of OESordStatDetl)(march1, march31)
            ' S001 has two invoices, V001 and V003, and one row with the first.
            Assert.Equal({"1|" & s001, "2|" & s002, "3|" & s003}, Rows(frm.DataGridView1))
            frm.datefm.Value = #3/10/2026#
            frm.acctcode.Text = "C002"
            frm.cmdShowReport.PerformClick()
            ' From 10 March, S001 (2 March) drops out, and party C002 leaves only S003, now
            ' numbered 1.
            Assert.Equal({"1|" & s003}, Rows(frm.DataGridView1))
        End Using
    End Sub

    ''' <summary>The source document that a double-click on the cell opens, as its caption, header
    ''' and lines; Nothing where none opens.</summary>
    Private Function SourceDocOf(ByVal frm As OESordStatDetl, ByVal column As String, ByVal row As Integer) As String
        ' The column is found by name, so a change in column order doesn't break the test.
        Raise(frm.DataGridView1, "OnCellDoubleClick", New DataGridViewCellEventArgs(frm.DataGridView1.Columns(column).Index, row))
        Dim doc As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Name = "SourceDoc")
        If doc Is Nothing Then Return Nothing
        ' The window is disposed, so the next call's search by the name SourceDoc can't find this
        ' one again.
        Using doc
            Return doc.Text & " / " & doc.Controls("header").Text & " / " & String.Join(" ", Rows(CType(doc.Controls("DataGridView1"), DataGridView)))
        End Using
    End Function

    <Fact>
    Public Sub DoubleClickOnADocumentNumberOpensIt()
        Using frm As OESordStatDetl = Shown(Of OESordStatDetl)(march1, march31)
            ' S001's lines, 10 + 5 units and 100 + 250, match its 15 and 350 in the detail row.
            Assert.Equal("SOR S001 (HO) / Date : 02/Mar/2026    Party : C001 Alpha Traders / 1|I01|10|100 2|I02|5|250", SourceDocOf(frm, "SONumber", 0))
            Assert.Equal("SLS V001 (HO) / Date : 12/Mar/2026    Party : C001 Alpha Traders / 1|I01|10|100", SourceDocOf(frm, "INVNumber", 0))
            ' Row 1 is S002, which has no invoice number, so nothing opens.
            Assert.Null(SourceDocOf(frm, "INVNumber", 1))
        End Using
    End Sub
End Class

''' <summary>
''' Checks the sales order status summary form: the start-up caption and the date range read back
''' from files, the per-customer rows and totals after Show report, the inclusive day range with its
''' item and customer filters, and Enter handling and closing. Each test opens the form over a
''' range, clicks its buttons and compares the grid through Rows as pipe-joined strings. The
''' datefm.txt and dateto.txt files under the parameters folder are shared state: Show report writes
''' them and start-up reads them.
''' </summary>
<Collection("program")>
Public Class SummaryTests
    Private ReadOnly march1 As Date = #3/1/2026#, march31 As Date = #3/31/2026#

    <Fact>
    Public Sub StartShowsCaptionAndSavedDates()
        Dim parameters As String = Path.Combine(sStartupPath, "parameters")
        ' Without the saved files the form falls back to today; File.Delete does not throw when a
        ' file is already missing.
        File.Delete(Path.Combine(parameters, "datefm.txt"))
        File.Delete(Path.Combine(parameters, "dateto.txt"))
        Dim caption As String = Nothing, dates As Date() = Nothing
        WhenShown(Of OESordStat)(Sub(f)
                                     caption = f.Text
                                     dates = {f.datefm.Value, f.dateto.Value}
                                     f.Close()
                                 End Sub)
        ' The handler closes the form so that Main can return and the captured values can be
        ' checked.
        modMain.Main()
        ' The caption ends with a trailing space, which must match exactly.
        Assert.Equal("Sales Orders Status @ Demo Trading Co. (admin) ", caption)
        Assert.Equal({Today, Today}, dates)

        ' The files hold yyyy-MM-dd text, the same format that Show report writes.
        File.WriteAllText(Path.Combine(parameters, "datefm.txt"), "2026-02-01")
        File.WriteAllText(Path.Combine(parameters, "dateto.txt"), "2026-02-28")
        WhenShown(Of OESordStat)(Sub(f)
                                     dates = {f.datefm.Value, f.dateto.Value}
                                     f.Close()
                                 End Sub)
        modMain.Main()
        Assert.Equal({#2/1/2026#, #2/28/2026#}, dates)
    End Sub

    <Fact>
    Public Sub ShowSummarisesPerCustomerAndSavesTheRange()
        Using frm As OESordStat = Shown(Of OESordStat)(march1, march31)
            frm.cmdShowReport.PerformClick()
            Assert.Equal("S.No.", frm.DataGridView1.Columns(0).HeaderText)
            ' S004 is cancelled; V002, dated April, fulfils S003 of March; S001, with two invoices,
            ' counts once.
            Assert.Equal({"1|C001|Alpha Traders|2|1|17|370.5", "2|C002|Beta Stores|1|1|4|200"}, Rows(frm.DataGridView1))
            ' The totals are 3 = 2+1 orders, 2 = 1+1 successful, 21 = 17+4 qty and 570.5 =
            ' 370.5+200 value.
            Assert.Equal({"3", "2", "21", "570.5"}, {frm.torders.Text, frm.tsuccessorders.Text, frm.tordqty.Text, frm.tordvalue.Text})
            Assert.True(frm.cmdPrvw.Enabled)
            ' Show report saves the chosen range in the form that start-up reads back.
            Assert.Equal("2026-03-01", File.ReadAllText(Path.Combine(sStartupPath, "parameters", "datefm.txt")))
            Assert.Equal("2026-03-31", File.ReadAllText(Path.Combine(sStartupPath, "parameters", "dateto.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub ShowKeepsTheRangeInclusiveAndTheFilters()
        ' A single-day range shows whether the end date includes orders placed later that day.
        Using frm As OESordStat = Shown(Of OESordStat)(#3/10/2026#, #3/10/2026#)
            ' S002 is dated 10 March at 10:30: the last day counts whole.
            frm.cmdShowReport.PerformClick()
            ' Only S002 matches: 1 order, 0 successful, qty 2 and value 20.5.
            Assert.Equal({"1|C001|Alpha Traders|1|0|2|20.5"}, Rows(frm.DataGridView1))

            frm.datefm.Value = march1
            frm.dateto.Value = march31
            ' With item I02 only, C001 drops to one order with qty 5 and value 250.
            frm.itemcode.Text = "I02"
            frm.cmdShowReport.PerformClick()
            Assert.Equal({"1|C001|Alpha Traders|1|1|5|250", "2|C002|Beta Stores|1|1|4|200"}, Rows(frm.DataGridView1))

            ' Clearing the item leaves only the customer filter in force.
            frm.itemcode.Text = ""
            frm.acctcode.Text = "C002"
            frm.cmdShowReport.PerformClick()
            Assert.Equal({"1|C002|Beta Stores|1|1|4|200"}, Rows(frm.DataGridView1))

            frm.acctcode.Text = "C003"
            ' C003 has no orders, so the message is shown and the grid is left empty.
            Assert.Equal("No record could be extracted, please check criteria!", MessageOf(AddressOf frm.cmdShowReport.PerformClick))
            Assert.Empty(Rows(frm.DataGridView1))
        End Using
    End Sub

    <Fact>
    Public Sub EnterBecomesTabInEntryFieldsAndCloseCloses()
        Using frm As OESordStat = Shown(Of OESordStat)(march1, march31)
            ' Xvfb runs no window manager, so the Tab that SendKeys sends reaches no window here:
            ' what is seen is that Enter is taken from the entry fields and left to the grid.
            For Each field As Control In {frm.itemcode, frm.projdesc, frm.datefm, frm.DataGridView1}
                frm.ActiveControl = field
                ' Press returns True where Enter was consumed, so the three entry fields give True
                ' and the grid gives False.
                Assert.Equal(field IsNot frm.DataGridView1, Press(frm, Keys.Enter))
            Next
            ' The Exit button closes the form, and IsDisposed confirms it.
            frm.cmdExt.PerformClick()
            Assert.True(frm.IsDisposed)
        End Using
    End Sub
End Class

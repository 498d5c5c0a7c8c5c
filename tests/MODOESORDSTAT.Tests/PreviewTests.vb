Imports System.Text.RegularExpressions

''' <summary>
''' The shared xUnit collection keeps these tests from running in parallel with the other tests in
''' the "program" collection.
''' </summary>
<Collection("program")>
Public Class PreviewTests
    ''' <summary>
    ''' Both dates span the whole of March 2026, which the summary preview prints as "01/Mar/2026 -
    ''' 31/Mar/2026".
    ''' </summary>
    Private ReadOnly march1 As Date = #3/1/2026#, march31 As Date = #3/31/2026#

    ''' <summary>Previews the form's report: the dialog must open; its HTML, which Mono's browser
    ''' can't give back, is built again by the form, with the cells' attributes left out.</summary>
    Private Function Preview(ByVal frm As Form, ByVal cmdPrvw As ToolStripButton) As String
        Dim opened As Boolean
        ' The handler is registered before the click because the dialog appears during
        ' PerformClick, and closing it there lets the click return.
        WhenShown(Of ShowHTMLRpt)(Sub(f)
                                      opened = True
                                      f.Close()
                                  End Sub)
        cmdPrvw.PerformClick()
        ' If the dialog never appeared, the test fails here, before any HTML is compared.
        Assert.True(opened)
        ' Stripping attributes lets the tests match cells directly; for example "<td
        ' align='right'>" becomes "<td>", while bare "<td>" and the <tr> attributes stay
        ' untouched.
        Return Regex.Replace(CStr(Raise(frm, "ConvertToHtmlFile")), "<td [^>]*>", "<td>")
    End Function

    <Fact>
    Public Sub SummaryPreviewHasHeaderRowsAndTotals()
        Using frm As OESordStat = Shown(Of OESordStat)(march1, march31)
            ' Before Show report fills the grid, Preview reports that there is no data; the report
            ' is shown afterwards.
            Assert.Equal("Data not exist for selected criteria", MessageOf(AddressOf frm.cmdPrvw.PerformClick))
            frm.cmdShowReport.PerformClick()
            Dim html As String = Preview(frm, frm.cmdPrvw)
            Assert.Contains("<h1>Demo Trading Co.</center></h1>", html)
            Assert.Contains("For the Period : 01/Mar/2026 - 31/Mar/2026", html)
            Assert.Contains("<tr align='center' valign='top'><td>S.No.</td><td>Customer Id</td><td>Customer Name</td><td># of Orders</td><td># of Successfull Orders</td><td>Order Quantity</td><td>Order Value</td></tr>", html)
            ' Serial numbers are padded to two digits and counts and amounts to two decimals, so 2
            ' orders print as 02.00.
            Assert.Contains("<tr align='left' valign='top'><td>01</td><td>C001</td><td>Alpha Traders</td><td>02.00</td><td>01.00</td><td>17.00</td><td>370.50</td></tr>", html)
            Assert.Contains("<tr align='left' valign='top'><td>02</td><td>C002</td><td>Beta Stores</td><td>01.00</td><td>01.00</td><td>04.00</td><td>200.00</td></tr>", html)
            ' The totals are sums of both rows: 3 = 2+1 orders, 2 = 1+1 successful, 21 = 17+4 qty
            ' and 570.5 = 370.50+200.00.
            Assert.Contains("<td># of Orders : 3</td><td></td><td># of Successful Orders : 2</td><td>Order Qty : </td><td>21</td><td>Order Value : </td><td>570.5</td>", html)
        End Using
    End Sub

    <Fact>
    Public Sub DetailPreviewShowsDatesAndEmptyInvoiceCells()
        Using frm As OESordStatDetl = Shown(Of OESordStatDetl)(march1, march31)
            Dim html As String = Preview(frm, frm.cmdPrvw)
            ' Detail rows print order and invoice dates as dd-MM-yyyy.
            Assert.Contains("<tr align='left' valign='top'><td>01</td><td>C001</td><td>Alpha Traders</td><td>S001</td><td>02-03-2026</td><td>V001</td><td>12-03-2026</td><td>15.00</td><td>350.00</td></tr>", html)
            ' S002 has no invoice, so its voucher and date cells hold "&nbsp" exactly as emitted,
            ' without a semicolon.
            Assert.Contains("<td>02</td><td>C001</td><td>Alpha Traders</td><td>S002</td><td>10-03-2026</td><td>&nbsp</td><td>&nbsp</td><td>02.00</td><td>20.50</td>", html)
            Assert.Contains("<td># of Orders : 3</td><td></td><td># of Successful Orders : 2</td>", html)
        End Using
    End Sub
End Class

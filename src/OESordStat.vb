' Shows a per-customer sales order status report for a chosen date range, optionally narrowed by
' item, customer and project. Load restores the last used dates from text files and fills the
' project list. cmdShowReport builds and runs one SQL query, binds the result to DataGridView1 and
' fills the total boxes. The preview button then turns that grid and those totals into HTML for
' ShowHTMLRpt. Double-clicking a row opens OESordStatDetl for that customer with the same dates.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared

Imports MySql.Data.MySqlClient

Imports System.IO
Imports System.Text.RegularExpressions

Imports System.Data.DataTable
Imports System.Data.SqlClient

Public Class OESordStat
    ''' <summary>
    ''' Set to 1 on the first Load so that a repeated Load event returns early and does not redo its
    ''' setup.
    ''' </summary>
    Dim ActiInit As Integer = 0
    ''' <summary>
    ''' Cleared just before each check of it, so the "&gt; 0" tests that follow see zero.
    ''' </summary>
    Dim misErrors As VariantType
    Dim mQuery As String
    Dim mErrMessage As String
    ''' <summary>
    ''' Set at Load from the first four characters of sAccess, each "1" granting one right.
    ''' </summary>
    Dim AlowAdd As Boolean
    Dim AlowEdt As Boolean
    Dim AlowDel As Boolean
    Dim AlowPrnt As Boolean
    ''' <summary>
    ''' Result of the last report query; the grid view, the totals and the HTML preview all read
    ''' from it.
    ''' </summary>
    Dim dtTable As DataTable

    ''' <summary>
    ''' Turns Enter into Tab inside text boxes, combo boxes and date pickers, so Enter moves focus
    ''' to the next control. All other keys and controls go to the base handling.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As System.Windows.Forms.Message, ByVal keyData As System.Windows.Forms.Keys) As Boolean

        Dim nkeyCde As Keys = msg.WParam.ToInt32
        Select Case nkeyCde

            Case Keys.Enter
                ' The control's type name is compared exactly, so a derived control class with
                ' another name is not matched and keeps the normal Enter behaviour.
                Select Case Me.ActiveControl.GetType.Name.ToUpper
                    Case "TextBox".ToUpper
                        Windows.Forms.SendKeys.Send("{tab}")
                        Return True
                    Case "ComboBox".ToUpper
                        Windows.Forms.SendKeys.Send("{tab}")
                        Return True
                    Case "DateTimePicker".ToUpper
                        Windows.Forms.SendKeys.Send("{tab}")
                        Return True
                    Case Else
                        Return MyBase.ProcessCmdKey(msg, keyData)
                End Select

            Case Else
                Return MyBase.ProcessCmdKey(msg, keyData)

        End Select
    End Function

    ''' <summary>
    ''' Re-centres the form in the working area of its screen after each resize. Example: a working
    ''' area 1040 high starting at 0 and a form 600 high give Top = 520 - 300 = 220.
    ''' </summary>
    Private Sub OESordStat_Resize(ByVal sender As Object, _
                           ByVal e As System.EventArgs) Handles Me.Resize

        Dim screenBounds As Rectangle = Screen.FromControl(Me).WorkingArea
        Top = screenBounds.Top + CInt((screenBounds.Height / 2) - (Me.Height / 2))
        Left = screenBounds.Left + CInt((screenBounds.Width / 2) - (Me.Width / 2))

    End Sub

    Private Sub OESordStat_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If ActiInit > 0 Then Exit Sub
        ActiInit = 1

        Me.Text = sMenudesc & " @ " & sCompName & " (" & sUserId & ") "
        ' Mid is 1-based, so "1101" allows add, edit and print but not delete; a shorter sAccess
        ' gives an empty string for the missing positions, which counts as not allowed.
        AlowAdd = Mid(sAccess, 1, 1) = "1"
        AlowEdt = Mid(sAccess, 2, 1) = "1"
        AlowDel = Mid(sAccess, 3, 1) = "1"
        AlowPrnt = Mid(sAccess, 4, 1) = "1"

        ' A missing file or text that CDate cannot read is skipped, and mdatefm or mdateto keeps
        ' whatever value it already held.
        On Error Resume Next
        If (System.IO.File.Exists(sStartupPath & "\parameters\datefm.txt") = True) Then
            mdatefm = CDate(System.IO.File.ReadAllText(sStartupPath & "\parameters\datefm.txt"))
        End If


        If (System.IO.File.Exists(sStartupPath & "\parameters\dateto.txt") = True) Then
            mdateto = CDate(System.IO.File.ReadAllText(sStartupPath & "\parameters\dateto.txt"))
        End If

        On Error GoTo 0

        ' The date goes out through sDtFormatMMM and back through CDate, so the picker shows only
        ' the parts of the date that format keeps.
        datefm.Value = CDate(Format(mdatefm, sDtFormatMMM))
        dateto.Value = CDate(Format(mdateto, sDtFormatMMM))

        bindprojects()
    End Sub

    ''' <summary>
    ''' Binds the project combo to GetProjects, showing projdesc and returning projcode. It then
    ''' clears the selection and text so that no project filter applies until the user picks one.
    ''' </summary>
    Private Sub bindprojects()
        Dim projtable As DataTable
        projtable = GetProjects()
        projdesc.DisplayMember = "projdesc"
        projdesc.ValueMember = "projcode"
        projdesc.DataSource = projtable.DefaultView
        projdesc.SelectedIndex = -1
        projdesc.Text = ""

    End Sub

    Private Sub h_itemcode_Click(sender As System.Object, e As System.EventArgs) Handles h_itemcode.Click

        ' The box takes whatever HelpShow returns, with the current text passed in as well.
        itemcode.Text = HelpShow("itemcode", Me.Name, itemcode.Text, "itemcode")
        itemcode.Focus()
    End Sub

    Private Sub h_acctcode_Click(sender As System.Object, e As System.EventArgs) Handles h_acctcode.Click

        acctcode.Text = HelpShow("OECUSTCODE", Me.Name, acctcode.Text, "acctcode")
        acctcode.Focus()
    End Sub

    ''' <summary>
    ''' F2 does the same lookup as clicking h_itemcode.
    ''' </summary>
    Private Sub itemcode_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles itemcode.KeyDown

        Select Case e.KeyCode
            Case Keys.F2
                itemcode.Text = HelpShow("itemcode", Me.Name, itemcode.Text, "itemcode")
                itemcode.Focus()
        End Select

    End Sub


    ''' <summary>
    ''' F2 does the same customer lookup as clicking h_acctcode.
    ''' </summary>
    Private Sub acctcode_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles acctcode.KeyDown

        Select Case e.KeyCode

            Case Keys.F2
                acctcode.Text = HelpShow("OECUSTCODE", Me.Name, acctcode.Text, "acctcode")
                acctcode.Focus()

        End Select

    End Sub

    Private Sub cmdShowReport_Click(sender As System.Object, e As System.EventArgs) Handles cmdShowReport.Click


        ' Reads the range back from the pickers, so edits made since Load are what the query and
        ' the saved files use.
        mdatefm = CDate(Format(datefm.Value, sDtFormatMMM))
        mdateto = CDate(Format(dateto.Value, sDtFormatMMM))

        On Error Resume Next
        ' Saves the range in sDtQuery format for the next Load to restore; failed writes are
        ' ignored.
        System.IO.File.WriteAllText(sStartupPath & "\parameters\datefm.txt", Format(mdatefm, sDtQuery))
        System.IO.File.WriteAllText(sStartupPath & "\parameters\dateto.txt", Format(mdateto, sDtQuery))
        On Error GoTo 0

        misErrors = Nothing

        If misErrors > 0 Then Exit Sub
        Me.Cursor = Cursors.Arrow

        ' The outer query totals, per customer, the rows of two unioned sets. The first set gives
        ' each sales order voucher one order with its quantity and net amount. The second set
        ' gives each invoiced sales order one fulfilled order, however many invoices it has, and
        ' adds nothing to quantity or value.
        mQuery = "select dt.acctcode,y.acctdesc,"
        mQuery = mQuery & "sum(isnull(dt.nooford,0)) as nooford,sum(isnull(dt.noofordexe,0)) as noofordexe,"
        mQuery = mQuery & "sum(isnull(dt.ordqty,0)) as ordqty,"
        mQuery = mQuery & "sum(isnull(dt.ordamnt,0)) as ordamnt "
        mQuery = mQuery & "from ("
        mQuery = mQuery & "select b.corrcode as acctcode,a.vochno,1 as nooford,0 as noofordexe,"
        mQuery = mQuery & "sum(isnull(a.qty,0)) as ordqty,sum(isnull(a.netamnt,0)) as ordamnt "
        mQuery = mQuery & "from (ictran a "
        mQuery = mQuery & "left join glmast b on b.vochtype=a.vochtype and b.vochno=a.vochno) "
        mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and a.vochtype='SOR' "
        ' Style 112 renders a date as yyyymmdd text, so "between" compares strings and is right
        ' only when both bounds use the same digit form.
        mQuery = mQuery & "and convert(varchar(8),a.vochdate,112) between '" & Format(mdatefm, sdtqueryiso) & "' and '" & Format(mdateto, sdtqueryiso) & "' "
        If Len(Trim(itemcode.Text)) <> 0 Then
            ' Apostrophes are doubled so the typed code stays inside its quoted SQL literal.
            mQuery = mQuery & "and a.itemcode='" & Replace(itemcode.Text, "'", "''") & "' "
        End If
        If Len(Trim(acctcode.Text)) <> 0 Then
            mQuery = mQuery & "and b.corrcode='" & Replace(acctcode.Text, "'", "''") & "' "
        End If
        If Len(Trim(projdesc.Text)) <> 0 Then
            ' Val of the selected projcode; the filter is added only when the combo text is not
            ' blank.
            mQuery = mQuery & "and b.projcode=" & Val(projdesc.SelectedValue) & " "
        End If
        ' Grouping by voucher makes each order one row, with its lines' quantities and net amounts
        ' summed.
        mQuery = mQuery & "group by b.corrcode,a.vochtype,a.vochno "
        mQuery = mQuery & "union all "
        mQuery = mQuery & "select b.corrcode as acctcode,b.sordno,0 as nooford,1 as noofordexe,0,0 "
        mQuery = mQuery & "from (((ictran a "
        mQuery = mQuery & "left join glmast b on b.vochtype=a.vochtype and b.vochno=a.vochno) "
        mQuery = mQuery & "left join glaccts c on c.acctcode=b.corrcode) "
        ' Links each invoice line to its sales order voucher through b.sordno, so the second set
        ' can test the order's own date and project.
        mQuery = mQuery & "left join glmast e on (e.iscancel is null or e.iscancel<=0) and e.vochtype='SOR' and e.vochno=b.sordno) "
        ' Only lines of type SLS, STX or SRB that carry a non-blank order number count towards
        ' fulfilment.
        mQuery = mQuery & "where (a.iscancel is null or a.iscancel<=0) and a.vochtype in('SLS','STX','SRB') and len(ltrim(rtrim(isnull(b.sordno,''))))>0 "
        ' The range is tested on the order date from e, not the invoice date, so an order placed
        ' in range and invoiced later still counts as fulfilled. Example: orders 101 and 102 in
        ' range, with 101 invoiced twice, give this customer nooford 2 and noofordexe 1.
        mQuery = mQuery & "and convert(varchar(8),e.vochdate,112) between '" & Format(mdatefm, sdtqueryiso) & "' and '" & Format(mdateto, sdtqueryiso) & "' "
        If Len(Trim(itemcode.Text)) <> 0 Then
            mQuery = mQuery & "and a.itemcode='" & Replace(itemcode.Text, "'", "''") & "' "
        End If
        If Len(Trim(acctcode.Text)) <> 0 Then
            mQuery = mQuery & "and b.corrcode='" & Replace(acctcode.Text, "'", "''") & "' "
        End If
        If Len(Trim(projdesc.Text)) <> 0 Then
            mQuery = mQuery & "and e.projcode=" & Val(projdesc.SelectedValue) & " "
        End If
        ' Grouping by customer and order number collapses several invoice lines or invoices of one
        ' order into a single row.
        mQuery = mQuery & "group by b.corrcode,b.sordno "
        mQuery = mQuery & ") dt "
        mQuery = mQuery & "left join glaccts y on y.acctcode=dt.acctcode "
        mQuery = mQuery & "group by dt.acctcode,y.acctdesc "

        dtTable = getdataseq(dsnCompType, dsnCompStr, mQuery)
        ' Errors while totalling are skipped so the grid is still bound. A sum over no rows is a
        ' database null, which leaves its box empty.
        On Error Resume Next
        ' An empty filter string makes Compute add up every row of dtTable.
        torders.Text = dtTable.Compute("sum(nooford)", "").ToString
        tsuccessorders.Text = dtTable.Compute("sum(noofordexe)", "").ToString
        tordqty.Text = dtTable.Compute("sum(ordqty)", "").ToString
        tordvalue.Text = dtTable.Compute("sum(ordamnt)", "").ToString
        On Error GoTo 0
        ' The grid shows the table's default view, so the headers and widths below apply to its
        ' columns by position.
        DataGridView1.DataSource = dtTable.DefaultView
        DataGridView1.SelectionMode = DataGridViewSelectionMode.CellSelect
        DataGridView1.ReadOnly = True

        With DataGridView1
            .Columns(0).HeaderText = "S.No."
            .Columns(0).Width = 50
            .Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            .Columns(1).HeaderText = "Customer Id"
            .Columns(1).Width = 80

            .Columns(2).HeaderText = "Customer Name"
            .Columns(2).Width = 200

            .Columns(3).HeaderText = "# of Orders"
            .Columns(3).Width = 90
            .Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

            .Columns(4).HeaderText = "# of Successfull Orders"
            .Columns(4).Width = 90
            .Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(5).HeaderText = "Order Quantity"
            .Columns(5).Width = 90
            .Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            .Columns(6).HeaderText = "Order Value"
            .Columns(6).Width = 90
            .Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        End With
        Me.Cursor = Cursors.Default
        ' With no rows the method stops here, so the preview button keeps whatever state it had
        ' before.
        If DataGridView1.RowCount <= 0 Then

            MsgBox("No record could be extracted, please check criteria!")
            Exit Sub
        End If

        ' Reached only when the grid has rows.
        If DataGridView1.RowCount > 0 Then
            cmdPrvw.Enabled = True
        Else
            cmdPrvw.Enabled = False
        End If

    End Sub

    Private Sub cmdPrvw_Click(sender As System.Object, e As System.EventArgs)
        RefrPrnt(1)
    End Sub

    Private Sub cmdPrnt_Click(sender As System.Object, e As System.EventArgs) Handles cmdPrvw.Click
        RefrPrnt(2)
    End Sub

    ''' <summary>
    ''' destout 1 and 2 both build the HTML report and show it in a modal ShowHTMLRpt, which is
    ''' disposed once it closes. An empty grid only shows a message.
    ''' </summary>
    Private Sub RefrPrnt(ByVal destout As Integer)
        misErrors = Nothing

        If misErrors > 0 Then Exit Sub
        If DataGridView1.Rows.Count <= 0 Then
            Me.Cursor = Cursors.Default
            MsgBox("Data not exist for selected criteria")
            Exit Sub
        End If

        If destout = 1 Or destout = 2 Then
            Me.Cursor = Cursors.Default

            Dim retstr As String = ConvertToHtmlFile()

            Me.Cursor = Cursors.Default

            Dim ShowHTMLRpt = New ShowHTMLRpt

            With ShowHTMLRpt
                .WebBrowser1.DocumentText = retstr
                .ShowDialog()
                .Dispose()
            End With

        End If

    End Sub

    ''' <summary>
    ''' Writes a header block with the company name and the picker dates, then one table row per
    ''' grid row, then a totals row. Only columns whose upper-cased names are in strColHd are
    ''' included.
    ''' </summary>
    Private Function ConvertToHtmlFile() As String
        Dim htmlstr As New Text.StringBuilder
        htmlstr.Append("<html xmlns='http://www.w3.org/1999/xhtml'>")
        htmlstr.Append("<head>")
        htmlstr.Append("<title>")
        htmlstr.Append("</title>")
        htmlstr.Append("<style>")
        htmlstr.Append("p.ex1 {")
        htmlstr.Append("padding-bottom: 25px;")
        htmlstr.Append("}")
        htmlstr.Append("</style>")
        htmlstr.Append("</head>")
        htmlstr.Append("<body>")
        htmlstr.Append("<br />")
        htmlstr.Append("<center><h1>" & sCompName & "</center></h1>")
        htmlstr.Append("<center><h3>Sales Orders Status</center></h3>")
        htmlstr.Append("<center><h3>For the Period : " & Format(datefm.Value, sDtFormatMMM) & " - " & Format(dateto.Value, sDtFormatMMM) & "</center></h3>")
        htmlstr.Append("<br />")
        ' Contains does a substring test on these comma lists, so a column is chosen when its
        ' upper-cased name appears anywhere in the string.
        Dim strColHd As String = "ROWID,ACCTCODE,ACCTDESC,NOOFORD,NOOFORDEXE,ORDQTY,ORDAMNT"
        Dim strColAmt As String = "ROWID,NOOFORD,NOOFORDEXE,ORDQTY,ORDAMNT"
        htmlstr.Append("<p class='ex1'>")
        htmlstr.Append("<table width='100%' align='center' border='1px' cellpadding='5' cellspacing='0' ")
        htmlstr.Append("style='border: solid 1px blue; font-size: x-small;'>")
        htmlstr.Append("<tr align='center' valign='top'>")
        For Each dgvc As DataGridViewColumn In DataGridView1.Columns
            ' Header cells use the same column test as the data cells, which keeps headings
            ' aligned with the values under them.
            If strColHd.Contains(dgvc.Name.ToUpper) Then
                htmlstr.Append("<td align='center' valign='top' style='border: solid 1px blue;'>")
                htmlstr.Append(dgvc.HeaderText)
                htmlstr.Append("</td>")
            End If
        Next
        htmlstr.Append("</tr>")
        For rowCount As Integer = 0 To (DataGridView1.Rows.Count - 1)
            htmlstr.Append("<tr align='left' valign='top'>")
            For colCount As Integer = 0 To (DataGridView1.Columns.Count - 1)
                If strColHd.Contains(DataGridView1.Columns(colCount).Name.ToUpper) Then
                    If strColAmt.Contains(DataGridView1.Columns(colCount).Name.ToUpper) Then
                        htmlstr.Append("<td align='right' valign='top' style='border: solid 1px blue;'>")
                        ' Null or blank cells become non-breaking spaces so the bordered cell
                        ' still renders.
                        If IsDBNull(DataGridView1.Rows(rowCount).Cells(colCount).Value) Then
                            htmlstr.Append("&nbsp")
                        Else
                            If Len(Trim(DataGridView1.Rows(rowCount).Cells(colCount).Value)) <= 0 Then
                                htmlstr.Append("&nbsp")
                            Else
                                If DataGridView1.Columns(colCount).Name.ToUpper = "ROWID" Then
                                    ' ROWID is shown with at least two digits: 7 becomes "07".
                                    htmlstr.Append(Format(Val(DataGridView1.Rows(rowCount).Cells(colCount).Value), "#00"))
                                Else
                                    ' Other numeric columns get thousands separators, two decimals
                                    ' and at least two integer digits: 1234.5 becomes "1,234.50"
                                    ' and 5 becomes "05.00".
                                    htmlstr.Append(Format(Val(DataGridView1.Rows(rowCount).Cells(colCount).Value), "#,#00.00"))
                                End If
                            End If
                        End If
                        htmlstr.Append("</td>")
                    Else
                        htmlstr.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
                        If IsDBNull(DataGridView1.Rows(rowCount).Cells(colCount).Value) Then
                            htmlstr.Append("&nbsp")
                        Else
                            If Len(Trim(DataGridView1.Rows(rowCount).Cells(colCount).Value)) <= 0 Then
                                htmlstr.Append("&nbsp")
                            Else
                                htmlstr.Append(DataGridView1.Rows(rowCount).Cells(colCount).Value)
                            End If
                        End If
                        htmlstr.Append("</td>")
                    End If
                End If
            Next
            htmlstr.Append("</tr>")
        Next
        ' The totals come from the text boxes that cmdShowReport filled, so they match the grid
        ' from the last run.
        htmlstr.Append("<tr align='center' valign='top'>")
        htmlstr.Append("<td align='right' valign='top' style='border: solid 1px blue;'>")
        htmlstr.Append("# of Orders : ")
        htmlstr.Append(torders.Text)
        htmlstr.Append("</td>")
        htmlstr.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        htmlstr.Append("</td>")
        htmlstr.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        htmlstr.Append("# of Successful Orders : ")
        htmlstr.Append(tsuccessorders.Text)
        htmlstr.Append("</td>")
        htmlstr.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        htmlstr.Append("Order Qty : ")
        htmlstr.Append("</td>")
        htmlstr.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        htmlstr.Append(tordqty.Text)
        htmlstr.Append("</td>")
        htmlstr.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        htmlstr.Append("Order Value : ")
        htmlstr.Append("</td>")
        htmlstr.Append("<td align='center' valign='top' style='border: solid 1px black;'>")
        htmlstr.Append(tordvalue.Text)
        htmlstr.Append("</td>")
        htmlstr.Append("</tr>")
        htmlstr.Append("</table>")
        htmlstr.Append("</p>")
        htmlstr.Append("</body>")
        htmlstr.Append("</html>")
        Return htmlstr.ToString

    End Function

    ''' <summary>
    ''' Restores the default cursor when the form is disposed.
    ''' </summary>
    Private Sub OESordStat_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub cmdClose_Click(sender As System.Object, e As System.EventArgs) Handles cmdExt.Click
        Me.Close()

    End Sub

    Private Sub DataGridView1_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' RowIndex is -1 for the header row, so only data rows open the detail. The detail form gets
    ''' this form's date range and the row's acctcode and is shown modally.
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        Dim acctcode As String
        If DataGridView1.RowCount > 0 And e.RowIndex >= 0 Then
            acctcode = DataGridView1.Rows(e.RowIndex).Cells("acctcode").Value
            Dim OESordStatDetl As New OESordStatDetl
            With OESordStatDetl
                .datefm.Value = datefm.Value
                .dateto.Value = dateto.Value
                .acctcode.Text = acctcode
                .ShowDialog()
            End With
        End If
    End Sub
End Class

' Lists the sales orders dated within the chosen range, optionally for one customer, each with the
' first invoice raised against it, and shows counts and sums under a read-only grid. ShowReport
' runs the query into dtTable, fills the four total boxes from it and binds the grid to its view.
' It runs once on Load and again on each Show click. Preview reads the grid and the total boxes
' rather than the database, so it always reflects the last ShowReport. Double-clicking an order or
' invoice number opens that document through ADLink.
#Region " Imports "
Imports System.IO
Imports System.Data
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Text
Imports System.Windows.Forms
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports MySql.Data.MySqlClient
#End Region

Public Class OESordStatDetl

#Region " Variables Declaration "
    ''' <summary>
    ''' Starts at 0 and is set to 1 by the first Load, so the Load body, and the report it runs,
    ''' happens only once per form instance.
    ''' </summary>
    Dim ActiInit As Integer = 0
    Dim misErrors As VariantType
    Dim mQuery As String
    Dim mErrMessage As String
    Dim AlowAdd As Boolean
    Dim AlowEdt As Boolean
    Dim AlowDel As Boolean
    Dim AlowPrnt As Boolean
    ''' <summary>
    ''' Holds the last query result; the grid is bound to its DefaultView and the totals are
    ''' computed from it, so each ShowReport replaces all three together.
    ''' </summary>
    Dim dtTable As DataTable
#End Region

#Region " Process CMD Key "
    ''' <summary>
    ''' Enter pressed in a TextBox, ComboBox or DateTimePicker is sent on as Tab, moving focus to
    ''' the next control, and returning True stops the form from handling Enter itself. Matching is
    ''' on the exact type name, uppercased, so a control of any other type, derived ones included,
    ''' gets normal Enter handling.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef msg As Message,
                      ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Dim KeyCode As Keys = CType(msg.WParam.ToInt32(), Keys)
        Select Case KeyCode
            Case Keys.Enter
                Select Case Me.ActiveControl.GetType.Name.ToUpper
                    Case "TextBox".ToUpper
                        SendKeys.Send("{tab}")
                        Return True
                    Case "ComboBox".ToUpper
                        SendKeys.Send("{tab}")
                        Return True
                    Case "DateTimePicker".ToUpper
                        SendKeys.Send("{tab}")
                        Return True
                    Case Else
                        Return MyBase.ProcessCmdKey(msg, keyData)
                End Select

            Case Else
                Return MyBase.ProcessCmdKey(msg, keyData)

        End Select

    End Function

    ''' <summary>
    ''' Re-centres the form in the working area of the screen it is on whenever its size changes.
    ''' For example, with a working area 1000 high starting at 0 and a form 400 high, Top becomes 0
    ''' + (500 − 200) = 300.
    ''' </summary>
    Private Sub OESordStatDetl_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Dim rec As Rectangle = Screen.FromControl(Me).WorkingArea
        Me.Top = rec.Top + CInt((rec.Height / 2) - (Me.Height / 2))
        Me.Left = rec.Left + CInt((rec.Width / 2) - (Me.Width / 2))
    End Sub

#End Region

#Region " Form Load Activity "
    Private Sub OESordStatDetl_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If ActiInit > 0 Then
            Exit Sub
        End If

        ActiInit = 1
        Text = sMenudesc + " @ " + sCompName + " (" + sUserId + ") "
        ShowReport()
    End Sub
#End Region

#Region " Search Help "
    ''' <summary>
    ''' The help button and F2 in the code box both call HelpShow with the same arguments, and
    ''' whatever it returns replaces the typed code.
    ''' </summary>
    Private Sub h_acctcode_Click(sender As Object, e As EventArgs) Handles h_acctcode.Click
        acctcode.Text = HelpShow("OECUSTCODE", Me.Name, acctcode.Text, "acctcode")
        acctcode.Focus()
    End Sub
    Private Sub acctcode_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles acctcode.KeyDown
        If e.KeyCode = Keys.F2 Then
            acctcode.Text = HelpShow("OECUSTCODE", Me.Name, acctcode.Text, "acctcode")
            acctcode.Focus()
        End If
    End Sub

#End Region

#Region " generate report "
    Private Sub cmdShowReport_Click(sender As Object, e As EventArgs) Handles cmdShowReport.Click
        ShowReport()
    End Sub

    ''' <summary>
    ''' Builds the query from the two dates and the optional customer code, then fetches, totals and
    ''' binds the result. It is called from Load and from the Show button.
    ''' </summary>
    Private Sub ShowReport()

        ' The picker values are formatted into the shared mdatefm and mdateto first, and are then
        ' reformatted for the parameter files and the query.
        mdatefm = Format(datefm.Value, sDtFormatMMM)
        mdateto = Format(dateto.Value, sDtFormatMMM)

        ' Any error writing the two parameter files, for example a missing parameters folder, is
        ' skipped so the report still runs.
        On Error Resume Next
        File.WriteAllText(sStartupPath + "\parameters\datefm.txt", Format(mdatefm, sDtQuery))
        File.WriteAllText(sStartupPath + "\parameters\dateto.txt", Format(mdateto, sDtQuery))
        On Error GoTo 0

        misErrors = Nothing

        If misErrors > 0 Then
            Exit Sub
        End If

        Cursor = Cursors.Arrow

        ' Order lines from ictran are grouped to one row per order, with quantity and net amount
        ' summed and nulls counted as zero. glmast b supplies the customer code and glaccts c its
        ' name.
        mQuery = "select b.corrcode as CustomerCode,c.acctdesc as CustomerName,a.vochno as SONumber,a.vochdate as SODate,"
        mQuery &= "x.vochno as INVNumber,x.vochdate as INVDate,x.vochtype as INVType,"
        mQuery &= "sum(isnull(a.qty,0)) as OrderQty,sum(isnull(a.netamnt,0)) as OrderAmount "
        mQuery &= "from (((ictran a "
        mQuery &= "left join glmast b on b.vochtype=a.vochtype and b.vochno=a.vochno) "
        mQuery &= "left join glaccts c on c.acctcode=b.corrcode) "
        ' Only the order's lowest-numbered invoice of type SLS, STX or SRB is joined, so an order
        ' invoiced more than once keeps one row. An order with none keeps its row with a null
        ' INVNumber and INVDate. This is what separates it from a successful order in the totals.
        mQuery &= "left join glmast x on x.vochtype in('SLS','STX','SRB') and x.sordno=b.vochno "
        mQuery &= "and x.vochno=(select min(y.vochno) from glmast y where y.vochtype in('SLS','STX','SRB') and y.sordno=b.vochno)) "
        ' Only SOR lines whose iscancel is null, zero or negative are kept. Dates are compared as
        ' yyyymmdd text (style 112), so the time of day is ignored and both end days are included:
        ' an order timed late on the end day still falls inside.
        mQuery &= "where isnull(a.iscancel,0)<=0 and a.vochtype='SOR' "
        mQuery &= "and convert(varchar(8),a.vochdate,112) between '" & Format(mdatefm, sdtqueryiso) & "' and '" & Format(mdateto, sdtqueryiso) & "' "

        ' Single quotes in the code are doubled so the whole code stays inside the SQL string
        ' literal. The code is trimmed only for the emptiness check, not in the comparison.
        If Len(Trim(acctcode.Text)) <> 0 Then
            mQuery &= "and b.corrcode='" & acctcode.Text.Replace("'", "''") & "' "
        End If

        ' The invoice columns are grouped too, since they must appear in the select. Ordering is
        ' by customer code, then name, order number and order date.
        mQuery &= "group by b.corrcode,c.acctdesc,a.vochno,a.vochdate,x.vochno,x.vochdate,x.vochtype "
        mQuery &= "order by 1,2,3,4 "

        dtTable = getdataseq(dsnCompType, dsnCompStr, mQuery)

        ' Errors while totalling are skipped. A sum over no rows is a database null, which leaves
        ' its box empty.
        On Error Resume Next
        ' count over a column skips nulls, so an order with no matched invoice counts in torders
        ' but not in tsuccessorders. For example, 5 rows with 2 null invoice numbers give 5 and 3.
        torders.Text = dtTable.Compute("count(SONumber)", "")
        tsuccessorders.Text = dtTable.Compute("count(INVNumber)", "")
        tordqty.Text = dtTable.Compute("sum(OrderQty)", "").ToString
        tordvalue.Text = dtTable.Compute("sum(OrderAmount)", "").ToString
        On Error GoTo 0

        ' INVType stays in the data but is hidden, because the double-click handler reads it to
        ' open an invoice with its own type.
        DataGridView1.DataSource = dtTable.DefaultView
        DataGridView1.SelectionMode = DataGridViewSelectionMode.CellSelect
        DataGridView1.ReadOnly = True
        DataGridView1.Columns("INVType").Visible = False

        Cursor = Cursors.Default

        ' With no rows, the method returns after the message without changing the preview button.
        ' With rows, the button is enabled.
        If DataGridView1.RowCount <= 0 Then
            MsgBox("No record could be extracted, please check criteria!")
            Exit Sub

        ElseIf DataGridView1.RowCount > 0 Then
            cmdPrvw.Enabled = True
        Else
            cmdPrvw.Enabled = False
        End If

    End Sub

#End Region

#Region " activate print "
    Private Sub cmdPrvw_Click(sender As Object, e As EventArgs)
        RefrPrnt(1)
    End Sub

    ''' <summary>
    ''' The preview button's Click is wired here through the Handles clause. RefrPrnt treats 1 and 2
    ''' alike.
    ''' </summary>
    Private Sub cmdPrnt_Click(sender As Object, e As EventArgs) Handles cmdPrvw.Click
        RefrPrnt(2)
    End Sub

    ''' <summary>
    ''' Refuses when the grid is empty. For 1 or 2 it renders the grid to HTML and shows it in a
    ''' modal ShowHTMLRpt, which is disposed once closed. Any other value does nothing after the row
    ''' check.
    ''' </summary>
    Private Sub RefrPrnt(destout As Integer)

        misErrors = Nothing

        If misErrors > 0 Then
            Exit Sub
        End If

        If DataGridView1.Rows.Count <= 0 Then
            Cursor = Cursors.Default
            MsgBox("Data not exist for selected criteria")
            Exit Sub
        End If

        If destout = 1 Or destout = 2 Then
            Cursor = Cursors.Default
            Dim HtmlStr As String = ConvertToHtmlFile()

            Cursor = Cursors.Default
            Dim frm As New ShowHTMLRpt()
            With frm
                .WebBrowser1.DocumentText = HtmlStr
                .ShowDialog()
                .Dispose()
            End With
        End If

    End Sub

#Region "Convert to HTML file"
    ''' <summary>
    ''' Renders what the grid currently shows, in its current order, not dtTable directly, followed
    ''' by a totals row taken from the total boxes. The result is an HTML string for the report
    ''' window and is not written to disk.
    ''' </summary>
    Private Function ConvertToHtmlFile() As String
        Dim builder As New StringBuilder()
        builder.Append("<html xmlns='http://www.w3.org/1999/xhtml'>")
        builder.Append("<head>")
        builder.Append("<title>")
        builder.Append("</title>")
        builder.Append("<style>")
        builder.Append("p.ex1 {")
        builder.Append("padding-bottom: 25px;")
        builder.Append("}")
        builder.Append("</style>")
        builder.Append("</head>")
        builder.Append("<body>")
        builder.Append("<br />")
        builder.Append("<center><h1>" & sCompName & "</center></h1>")
        builder.Append("<center><h3>Sales Orders Status</center></h3>")
        builder.Append("<center><h3>For the Period : " & Format(datefm.Value, sDtFormatMMM) & " - " & Format(dateto.Value, sDtFormatMMM) & "</center></h3>")

        builder.Append("<br />")
        ' The column test is a substring check against this comma list, so any column whose
        ' uppercased name appears anywhere in it is printed. INVTYPE is not listed, so the hidden
        ' column stays out of the page.
        Dim strColHd As String = "ROWID,CUSTOMERCODE,CUSTOMERNAME,SONUMBER,SODATE,INVNUMBER,INVDATE,ORDERQTY,ORDERAMOUNT"
        Dim strColAmt As String = "ROWID,ORDERQTY,ORDERAMOUNT"

        builder.Append("<p class='ex1'>")
        builder.Append("<table width='100%' align='center' border='1px' cellpadding='5' cellspacing='0' ")
        builder.Append("style='border: solid 1px blue; font-size: x-small;'>")

        'header of the table
        builder.Append("<tr align='center' valign='top'>")
        For i As Integer = 0 To DataGridView1.Columns.Count - 1
            'Display Column heading
            If strColHd.Contains(DataGridView1.Columns(i).Name.ToUpper) Then
                builder.Append("<td align='center' valign='top' style='border: solid 1px blue;'>")
                builder.Append(DataGridView1.Columns(i).HeaderText)
                builder.Append("</td>")
            End If
        Next
        builder.Append("</tr>")

        For j As Integer = 0 To DataGridView1.Rows.Count - 1
            builder.Append("<tr align='left' valign='top'>")
            For i As Integer = 0 To DataGridView1.Columns.Count - 1
                'Display row for those fields only for display
                If strColHd.Contains(DataGridView1.Columns(i).Name.ToUpper) Then
                    'Check if column is date type
                    If DataGridView1.Columns(i).Name.ToUpper.Contains("DATE") Then
                        builder.Append("<td align='center' valign='top' style='border: solid 1px blue;'>")
                        If IsDBNull(DataGridView1.Rows(j).Cells(i).Value) Then
                            builder.Append("&nbsp")
                        Else
                            If Len(Trim(DataGridView1.Rows(j).Cells(i).Value)) <= 0 Then
                                builder.Append("&nbsp")
                            Else
                                builder.Append(Format(DataGridView1.Rows(j).Cells(i).Value, "dd-MM-yyyy"))
                            End If
                        End If
                        builder.Append("</td>")
                    Else
                        'else/if column is number type
                        If strColAmt.Contains(DataGridView1.Columns(i).Name.ToUpper) Then
                            builder.Append("<td align='right' valign='top' style='border: solid 1px blue;'>")
                            If IsDBNull(DataGridView1.Rows(j).Cells(i).Value) Then
                                builder.Append("&nbsp")
                            Else
                                If Len(Trim(DataGridView1.Rows(j).Cells(i).Value)) <= 0 Then
                                    builder.Append("&nbsp")
                                Else
                                    If DataGridView1.Columns(i).Name.ToUpper = "ROWID" Then
                                        builder.Append(Format(Val(DataGridView1.Rows(j).Cells(i).Value), "#00"))
                                    Else
                                        builder.Append(Format(Val(DataGridView1.Rows(j).Cells(i).Value), "#,#00.00"))
                                    End If
                                End If

                            End If
                            builder.Append("</td>")
                        Else
                            ' Every other listed column is printed left-aligned as its cell value,
                            ' with null or blank shown as a non-breaking space.
                            builder.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")

                            If IsDBNull(DataGridView1.Rows(j).Cells(i).Value) Then
                                builder.Append("&nbsp")
                            Else
                                If Len(Trim(DataGridView1.Rows(j).Cells(i).Value)) <= 0 Then
                                    builder.Append("&nbsp")
                                Else
                                    builder.Append(DataGridView1.Rows(j).Cells(i).Value)
                                End If
                            End If
                            builder.Append("</td>")

                        End If
                    End If
                End If
            Next
            builder.Append("</tr>")
        Next

        ' The totals row copies the four total boxes as they stand, so it shows the figures from
        ' the last ShowReport, in label and value cells.
        builder.Append("<tr align='center' valign='top'>")
        builder.Append("<td align='right' valign='top' style='border: solid 1px blue;'>")
        builder.Append("# of Orders : ")
        builder.Append(torders.Text)
        builder.Append("</td>")
        builder.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        builder.Append("</td>")
        builder.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        builder.Append("# of Successful Orders : ")
        builder.Append(tsuccessorders.Text)
        builder.Append("</td>")
        builder.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        builder.Append("Order Qty : ")
        builder.Append("</td>")
        builder.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        builder.Append(tordqty.Text)
        builder.Append("</td>")
        builder.Append("<td align='left' valign='top' style='border: solid 1px blue;'>")
        builder.Append("Order Value : ")
        builder.Append("</td>")
        builder.Append("<td align='center' valign='top' style='border: solid 1px black;'>")
        builder.Append(tordvalue.Text)
        builder.Append("</td>")
        builder.Append("</tr>")

        builder.Append("</table>")
        builder.Append("</p>")
        builder.Append("</body>")
        builder.Append("</html>")
        Return builder.ToString()
    End Function

#End Region

#End Region

#Region " form properties "
    ''' <summary>
    ''' Puts the cursor back to the default when the form is disposed.
    ''' </summary>
    Private Sub OESordStatDetl_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        Cursor = Cursors.Default
    End Sub
    Private Sub cmdClose_Click(sender As Object, e As EventArgs) Handles cmdExt.Click
        Me.Close()
    End Sub

#End Region

#Region " data grid "
    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    ''' <summary>
    ''' Double-click opens a source document through ADLink with the branch code. A click on an
    ''' order number opens it as type SOR, and any column other than SONumber or InvNumber does
    ''' nothing.
    ''' </summary>
    Private Sub DataGridView1_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
        Dim vochno As String
        Dim vochtype As String

        ' A row index of -1 is the header row and a column index of -1 the row header; both are
        ' ignored.
        If DataGridView1.RowCount > 0 And e.RowIndex >= 0 And e.ColumnIndex >= 0 Then

            ' From here any runtime error, such as a cell value that cannot be read as a string,
            ' skips to the next statement instead of raising.
            On Error Resume Next

            With DataGridView1

                If .Columns(e.ColumnIndex).Name.ToUpper = "SONUMBER" Then
                    ' A null number exits at once; a blank one, after trimming, opens nothing.
                    If IsDBNull(.Rows(e.RowIndex).Cells("sonumber").Value) Then
                        Exit Sub
                    End If
                    If Len(Trim(.Rows(e.RowIndex).Cells("sonumber").Value)) > 0 Then
                        vochtype = "SOR"
                        vochno = .Rows(e.RowIndex).Cells("sonumber").Value
                        ADLink.ShowSourceDoc(sBranCode, vochtype, vochno)
                    End If

                ' An invoice number is opened as the type of the invoice that matched it in the
                ' query.
                ElseIf .Columns(e.ColumnIndex).Name.ToUpper = "INVNUMBER" Then
                    If IsDBNull(.Rows(e.RowIndex).Cells("invnumber").Value) Then
                        Exit Sub
                    End If
                    If Len(Trim(.Rows(e.RowIndex).Cells("invnumber").Value)) > 0 Then
                        vochtype = .Rows(e.RowIndex).Cells("invtype").Value
                        vochno = .Rows(e.RowIndex).Cells("invnumber").Value
                        ADLink.ShowSourceDoc(sBranCode, vochtype, vochno)
                    End If

                End If

            End With

        End If

    End Sub

#End Region

End Class

Imports System.Data.SqlClient

''' <summary>
''' The link from a report line to its source document.
''' </summary>
Public Module ADLink

    ''' <summary>
    ''' Opens a read-only window with the voucher of that type and number: its date and party from
    ''' glmast and its item lines from ictran.
    ''' </summary>
    Public Sub ShowSourceDoc(ByVal branch As String, ByVal vochtype As String, ByVal vochno As String)
        Dim head As DataTable = getdataseq(dsnCompType, dsnCompStr, "select b.vochdate,b.corrcode,c.acctdesc from glmast b left join glaccts c on c.acctcode=b.corrcode where b.vochtype=@vochtype and b.vochno=@vochno", New SqlParameter("@vochtype", vochtype), New SqlParameter("@vochno", vochno))
        Dim lines As DataTable = getdataseq(dsnCompType, dsnCompStr, "select itemcode,qty,netamnt from ictran where vochtype=@vochtype and vochno=@vochno", New SqlParameter("@vochtype", vochtype), New SqlParameter("@vochno", vochno))

        Dim doc As New Form With {.Name = "SourceDoc", .Text = vochtype & " " & vochno & " (" & branch & ")", .Size = New Size(520, 360), .StartPosition = FormStartPosition.CenterScreen}
        Dim header As New Label With {.Name = "header", .Dock = DockStyle.Top, .Height = 40}
        If head.Rows.Count > 0 Then
            header.Text = "Date : " & Format(head.Rows(0)("vochdate"), sDtFormatMMM) & "    Party : " & head.Rows(0)("corrcode").ToString & " " & head.Rows(0)("acctdesc").ToString
        End If
        Dim grid As New DataGridView With {.Name = "DataGridView1", .Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .DataSource = lines}
        doc.Controls.Add(grid)
        doc.Controls.Add(header)
        doc.Show()
    End Sub
End Module

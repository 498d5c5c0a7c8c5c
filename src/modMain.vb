Imports System.Configuration
Imports System.Data.SqlClient
Imports System.IO

''' <summary>
''' The shared state that both report forms read, the start of the program and its data access.
''' </summary>
Public Module modMain
    Public sMenudesc As String
    Public sCompName As String
    Public sUserId As String
    ' One flag per position: add, edit, delete, print; "1" grants the right.
    Public sAccess As String
    Public sBranCode As String
    Public sStartupPath As String
    Public dsnCompType As String
    Public dsnCompStr As String
    Public mdatefm As Date
    Public mdateto As Date
    ' The date pickers' format.
    Public sDtFormatMMM As String = "dd/MMM/yyyy"
    ' The form of the dates saved in parameters\datefm.txt and dateto.txt, read back with CDate.
    Public sDtQuery As String = "yyyy-MM-dd"
    ' The eight-digit form that the queries compare with convert(varchar(8),date,112).
    Public sdtqueryiso As String = "yyyyMMdd"

    Sub Main()
        Dim settings As Specialized.NameValueCollection = ConfigurationManager.AppSettings
        sCompName = settings("CompanyName")
        sUserId = settings("UserId")
        sBranCode = settings("BranchCode")
        sAccess = settings("Access")
        sMenudesc = settings("MenuDesc")
        dsnCompType = settings("dsnCompType")
        dsnCompStr = settings("dsnCompStr")
        sStartupPath = AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar)
        ' The pickers refuse the zero date, so the range starts as today until a saved one is read.
        mdatefm = Today
        mdateto = Today
        Directory.CreateDirectory(Path.Combine(sStartupPath, "parameters"))
        Application.EnableVisualStyles()
        Application.Run(New OESordStat)
    End Sub

    ''' <summary>
    ''' Runs a T-SQL query on SQL Server and returns its rows, numbered from 1 in a first column
    ''' rowid, before the query's own columns. Values, where given, go as parameters.
    ''' </summary>
    Public Function getdataseq(ByVal dsnType As String, ByVal dsnStr As String, ByVal query As String, ByVal ParamArray values() As SqlParameter) As DataTable
        Dim dtTable As New DataTable
        With dtTable.Columns.Add("rowid", GetType(Integer))
            .AutoIncrement = True
            .AutoIncrementSeed = 1
        End With
        Using conn As New SqlConnection(dsnStr), cmd As New SqlCommand(query, conn), adapter As New SqlDataAdapter(cmd)
            cmd.Parameters.AddRange(values)
            adapter.Fill(dtTable)
        End Using
        ' The rows are a report's: a grid bound to them shows no blank row for adding one.
        dtTable.DefaultView.AllowNew = False
        Return dtTable
    End Function

    ''' <summary>The projects for the Project A/c list: projcode and projdesc.</summary>
    Public Function GetProjects() As DataTable
        Return getdataseq(dsnCompType, dsnCompStr, "select projcode,projdesc from glproj order by projdesc")
    End Function

    ''' <summary>
    ''' The lookup that F2 and the ">" buttons open: a list of the codes and descriptions that helpId
    ''' names. The chosen code comes back; Esc or closing the list gives currentValue back.
    ''' </summary>
    Public Function HelpShow(ByVal helpId As String, ByVal formName As String, ByVal currentValue As String, ByVal fieldName As String) As String
        Dim query As String
        Select Case helpId.ToUpper
            Case "ITEMCODE" : query = "select itemcode,itemdesc from icitem order by itemcode"
            Case "OECUSTCODE" : query = "select acctcode,acctdesc from glaccts order by acctcode"
            Case Else : Return currentValue
        End Select
        Using frm As New HelpDialog
            frm.Text = fieldName
            frm.DataGridView1.DataSource = getdataseq(dsnCompType, dsnCompStr, query)
            ' Column 0 is rowid; the code is the query's first column.
            If frm.ShowDialog() = DialogResult.OK AndAlso frm.DataGridView1.CurrentRow IsNot Nothing Then
                Return frm.DataGridView1.CurrentRow.Cells(1).Value.ToString
            End If
        End Using
        Return currentValue
    End Function
End Module

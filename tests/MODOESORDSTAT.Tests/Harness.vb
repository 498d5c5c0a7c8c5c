Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the SQL Server stand-in on the port of the program's own settings, loaded with schema.sql
''' and data.sql, then the program itself, whose window is closed at once: the shared state is then
''' as Sub Main leaves it.
''' </summary>
Public Class ProgramFixture
    Public Sub New()
        CultureInfo.DefaultThreadCurrentCulture = CultureInfo.InvariantCulture
        Threading.Thread.CurrentThread.CurrentCulture = CultureInfo.InvariantCulture
        Dim server As String = New SqlConnectionStringBuilder(ConfigurationManager.AppSettings("dsnCompStr")).DataSource
        Dim folder As String = AppDomain.CurrentDomain.BaseDirectory
        Dim db As String = Path.Combine(Path.GetTempPath(), "oesordstat-tests.db")
        File.Delete(db)
        SqlServerStandIn.SqlServerStandIn.Start(CInt(server.Split(","c)(1)), db, {Path.Combine(folder, "schema.sql"), Path.Combine(folder, "data.sql")})
        WhenShown(Of OESordStat)(Sub(f) f.Close())
        modMain.Main()
    End Sub
End Class

<CollectionDefinition("program")>
Public Class ProgramCollection
    Implements ICollectionFixture(Of ProgramFixture)
End Class

Public Module Ui
    ''' <summary>Once the next step shows a form of type T (named typeName, where given), act gets it.</summary>
    Public Sub WhenShown(Of T As Form)(ByVal act As Action(Of T), Optional ByVal typeName As String = Nothing)
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim shown As T = Application.OpenForms.OfType(Of T).LastOrDefault(Function(f) f.Visible AndAlso (typeName Is Nothing OrElse f.GetType().Name = typeName))
                                   If shown IsNot Nothing Then
                                       timer.Dispose()
                                       act(shown)
                                   End If
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>The text of the message box that the step shows, which is then closed.</summary>
    Public Function MessageOf(ByVal [step] As Action) As String
        Dim text As String = Nothing
        WhenShown(Of Form)(Sub(box)
                               text = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                               box.Close()
                           End Sub, "MessageBoxForm")
        [step]()
        Return text
    End Function

    ''' <summary>Calls a member that the form keeps to itself, as Windows Forms would.</summary>
    Public Function Raise(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(target, args)
    End Function

    ''' <summary>The grid's rows as text, visible cells joined by "|".</summary>
    Public Function Rows(ByVal grid As DataGridView) As String()
        Return grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) String.Join("|", r.Cells.Cast(Of DataGridViewCell).Where(Function(c) c.Visible).Select(Function(c) Convert.ToString(c.Value, CultureInfo.InvariantCulture)))).ToArray()
    End Function

    ''' <summary>A new form of type T, shown, with its pickers set before its Load and after.</summary>
    Public Function Shown(Of T As {Form, New})(ByVal datefm As Date, ByVal dateto As Date) As T
        Dim frm As New T
        Dim setDates As Action = Sub()
                                     CType(frm.Controls.Find("datefm", True)(0), DateTimePicker).Value = datefm
                                     CType(frm.Controls.Find("dateto", True)(0), DateTimePicker).Value = dateto
                                 End Sub
        ' The detail form reports in its Load with the dates it has then; the summary's Load reads the saved ones.
        setDates()
        frm.Show()
        setDates()
        Return frm
    End Function

    ''' <summary>Presses a key on the form as Windows Forms would, before the focused control sees it.</summary>
    Public Function Press(ByVal frm As Form, ByVal key As Keys) As Boolean
        Return CBool(Raise(frm, "ProcessCmdKey", Message.Create(frm.Handle, &H100, New IntPtr(key), IntPtr.Zero), key))
    End Function
End Module

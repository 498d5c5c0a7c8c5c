<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OESordStat
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(OESordStat))
        Me.ToolStrip = New System.Windows.Forms.ToolStrip()
        Me.cmdShowReport = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdPrvw = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.cmdExt = New System.Windows.Forms.ToolStripButton()
        Me.PanelAcct = New System.Windows.Forms.Panel()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.projdesc = New System.Windows.Forms.ComboBox()
        Me.h_acctcode = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.acctcode = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dateto = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.datefm = New System.Windows.Forms.DateTimePicker()
        Me.h_itemcode = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.itemcode = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.torders = New System.Windows.Forms.TextBox()
        Me.tsuccessorders = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.tordvalue = New System.Windows.Forms.TextBox()
        Me.tordqty = New System.Windows.Forms.TextBox()
        Me.ToolStrip.SuspendLayout()
        Me.PanelAcct.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ToolStrip
        '
        Me.ToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmdShowReport, Me.ToolStripSeparator1, Me.cmdPrvw, Me.ToolStripSeparator10, Me.cmdExt})
        Me.ToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip.Name = "ToolStrip"
        Me.ToolStrip.Size = New System.Drawing.Size(938, 38)
        Me.ToolStrip.TabIndex = 198
        Me.ToolStrip.TabStop = True
        Me.ToolStrip.Text = "ToolStrip"
        '
        'cmdShowReport
        '
        Me.cmdShowReport.Image = CType(resources.GetObject("cmdShowReport.Image"), System.Drawing.Image)
        Me.cmdShowReport.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdShowReport.Name = "cmdShowReport"
        Me.cmdShowReport.Size = New System.Drawing.Size(40, 35)
        Me.cmdShowReport.Text = "&Show"
        Me.cmdShowReport.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 38)
        '
        'cmdPrvw
        '
        Me.cmdPrvw.Image = CType(resources.GetObject("cmdPrvw.Image"), System.Drawing.Image)
        Me.cmdPrvw.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.cmdPrvw.Name = "cmdPrvw"
        Me.cmdPrvw.Size = New System.Drawing.Size(52, 35)
        Me.cmdPrvw.Text = "&Preview"
        Me.cmdPrvw.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(6, 38)
        '
        'cmdExt
        '
        Me.cmdExt.AutoSize = False
        Me.cmdExt.Image = CType(resources.GetObject("cmdExt.Image"), System.Drawing.Image)
        Me.cmdExt.ImageTransparentColor = System.Drawing.Color.Black
        Me.cmdExt.Name = "cmdExt"
        Me.cmdExt.Size = New System.Drawing.Size(40, 33)
        Me.cmdExt.Tag = "F01-03"
        Me.cmdExt.Text = "&Close"
        Me.cmdExt.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'PanelAcct
        '
        Me.PanelAcct.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.PanelAcct.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PanelAcct.Controls.Add(Me.Label6)
        Me.PanelAcct.Controls.Add(Me.projdesc)
        Me.PanelAcct.Controls.Add(Me.h_acctcode)
        Me.PanelAcct.Controls.Add(Me.Label3)
        Me.PanelAcct.Controls.Add(Me.acctcode)
        Me.PanelAcct.Controls.Add(Me.Label2)
        Me.PanelAcct.Controls.Add(Me.dateto)
        Me.PanelAcct.Controls.Add(Me.Label1)
        Me.PanelAcct.Controls.Add(Me.datefm)
        Me.PanelAcct.Controls.Add(Me.h_itemcode)
        Me.PanelAcct.Controls.Add(Me.Label5)
        Me.PanelAcct.Controls.Add(Me.itemcode)
        Me.PanelAcct.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelAcct.Location = New System.Drawing.Point(0, 38)
        Me.PanelAcct.Name = "PanelAcct"
        Me.PanelAcct.Size = New System.Drawing.Size(938, 74)
        Me.PanelAcct.TabIndex = 199
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(475, 40)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(67, 13)
        Me.Label6.TabIndex = 362
        Me.Label6.Text = "Project A/c :"
        '
        'projdesc
        '
        Me.projdesc.FormattingEnabled = True
        Me.projdesc.Location = New System.Drawing.Point(548, 36)
        Me.projdesc.Name = "projdesc"
        Me.projdesc.Size = New System.Drawing.Size(204, 21)
        Me.projdesc.TabIndex = 361
        '
        'h_acctcode
        '
        Me.h_acctcode.BackColor = System.Drawing.Color.DarkGray
        Me.h_acctcode.Location = New System.Drawing.Point(214, 35)
        Me.h_acctcode.Name = "h_acctcode"
        Me.h_acctcode.Size = New System.Drawing.Size(21, 23)
        Me.h_acctcode.TabIndex = 359
        Me.h_acctcode.TabStop = False
        Me.h_acctcode.Text = ">"
        Me.h_acctcode.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(53, 40)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(43, 13)
        Me.Label3.TabIndex = 360
        Me.Label3.Text = "Party Id"
        '
        'acctcode
        '
        Me.acctcode.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.acctcode.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.acctcode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.acctcode.Location = New System.Drawing.Point(108, 35)
        Me.acctcode.MaxLength = 15
        Me.acctcode.Name = "acctcode"
        Me.acctcode.Size = New System.Drawing.Size(111, 22)
        Me.acctcode.TabIndex = 358
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(228, 12)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(26, 13)
        Me.Label2.TabIndex = 197
        Me.Label2.Text = "To :"
        '
        'dateto
        '
        Me.dateto.CustomFormat = "dd/MMM/yyyy"
        Me.dateto.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dateto.Location = New System.Drawing.Point(260, 8)
        Me.dateto.Name = "dateto"
        Me.dateto.Size = New System.Drawing.Size(111, 20)
        Me.dateto.TabIndex = 195
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(94, 13)
        Me.Label1.TabIndex = 196
        Me.Label1.Text = "Date Range, From"
        '
        'datefm
        '
        Me.datefm.CustomFormat = "dd/MMM/yyyy"
        Me.datefm.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.datefm.Location = New System.Drawing.Point(108, 8)
        Me.datefm.Name = "datefm"
        Me.datefm.Size = New System.Drawing.Size(111, 20)
        Me.datefm.TabIndex = 194
        '
        'h_itemcode
        '
        Me.h_itemcode.BackColor = System.Drawing.Color.DarkGray
        Me.h_itemcode.Location = New System.Drawing.Point(422, 35)
        Me.h_itemcode.Name = "h_itemcode"
        Me.h_itemcode.Size = New System.Drawing.Size(21, 23)
        Me.h_itemcode.TabIndex = 10
        Me.h_itemcode.TabStop = False
        Me.h_itemcode.Text = ">"
        Me.h_itemcode.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(252, 40)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(55, 13)
        Me.Label5.TabIndex = 191
        Me.Label5.Text = "Item Code"
        '
        'itemcode
        '
        Me.itemcode.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.itemcode.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.itemcode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.itemcode.Location = New System.Drawing.Point(313, 35)
        Me.itemcode.MaxLength = 0
        Me.itemcode.Name = "itemcode"
        Me.itemcode.Size = New System.Drawing.Size(111, 22)
        Me.itemcode.TabIndex = 9
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.Label9)
        Me.Panel1.Controls.Add(Me.tordvalue)
        Me.Panel1.Controls.Add(Me.tordqty)
        Me.Panel1.Controls.Add(Me.Label7)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.tsuccessorders)
        Me.Panel1.Controls.Add(Me.torders)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 505)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(938, 42)
        Me.Panel1.TabIndex = 307
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.DataGridView1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 112)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(938, 393)
        Me.Panel2.TabIndex = 308
        '
        'DataGridView1
        '
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.Size = New System.Drawing.Size(934, 389)
        Me.DataGridView1.TabIndex = 289
        '
        'torders
        '
        Me.torders.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.torders.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.torders.BackColor = System.Drawing.Color.WhiteSmoke
        Me.torders.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.torders.Location = New System.Drawing.Point(108, 8)
        Me.torders.MaxLength = 15
        Me.torders.Name = "torders"
        Me.torders.ReadOnly = True
        Me.torders.Size = New System.Drawing.Size(111, 22)
        Me.torders.TabIndex = 359
        Me.torders.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tsuccessorders
        '
        Me.tsuccessorders.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.tsuccessorders.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.tsuccessorders.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tsuccessorders.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsuccessorders.Location = New System.Drawing.Point(350, 8)
        Me.tsuccessorders.MaxLength = 15
        Me.tsuccessorders.Name = "tsuccessorders"
        Me.tsuccessorders.ReadOnly = True
        Me.tsuccessorders.Size = New System.Drawing.Size(111, 22)
        Me.tsuccessorders.TabIndex = 360
        Me.tsuccessorders.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 13)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(87, 13)
        Me.Label4.TabIndex = 361
        Me.Label4.Text = "Total # of Orders"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(229, 13)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(115, 13)
        Me.Label7.TabIndex = 362
        Me.Label7.Text = "# of Successful Orders"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(692, 13)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(90, 13)
        Me.Label8.TabIndex = 370
        Me.Label8.Text = "Total Order Value"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(482, 13)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(79, 13)
        Me.Label9.TabIndex = 369
        Me.Label9.Text = "Total Order Qty"
        '
        'tordvalue
        '
        Me.tordvalue.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.tordvalue.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.tordvalue.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tordvalue.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tordvalue.Location = New System.Drawing.Point(813, 8)
        Me.tordvalue.MaxLength = 15
        Me.tordvalue.Name = "tordvalue"
        Me.tordvalue.ReadOnly = True
        Me.tordvalue.Size = New System.Drawing.Size(111, 22)
        Me.tordvalue.TabIndex = 368
        Me.tordvalue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tordqty
        '
        Me.tordqty.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.tordqty.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.tordqty.BackColor = System.Drawing.Color.WhiteSmoke
        Me.tordqty.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tordqty.Location = New System.Drawing.Point(575, 8)
        Me.tordqty.MaxLength = 15
        Me.tordqty.Name = "tordqty"
        Me.tordqty.ReadOnly = True
        Me.tordqty.Size = New System.Drawing.Size(111, 22)
        Me.tordqty.TabIndex = 367
        Me.tordqty.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OESordStat
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(938, 547)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PanelAcct)
        Me.Controls.Add(Me.ToolStrip)
        Me.HelpButton = True
        Me.KeyPreview = True
        Me.Name = "OESordStat"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ToolStrip.ResumeLayout(False)
        Me.ToolStrip.PerformLayout()
        Me.PanelAcct.ResumeLayout(False)
        Me.PanelAcct.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents cmdShowReport As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdExt As System.Windows.Forms.ToolStripButton
    Friend WithEvents PanelAcct As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dateto As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents datefm As System.Windows.Forms.DateTimePicker
    Friend WithEvents h_itemcode As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents itemcode As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdPrvw As System.Windows.Forms.ToolStripButton
    Friend WithEvents h_acctcode As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents acctcode As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents projdesc As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tsuccessorders As System.Windows.Forms.TextBox
    Friend WithEvents torders As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents tordvalue As System.Windows.Forms.TextBox
    Friend WithEvents tordqty As System.Windows.Forms.TextBox
End Class

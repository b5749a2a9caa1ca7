<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.lstPools = New System.Windows.Forms.ListView()
        Me.ClmMachine = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.clmDomain = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ClmUsers = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.clmstatus = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnConnectCS = New System.Windows.Forms.Button()
        Me.txtconnserver = New System.Windows.Forms.TextBox()
        Me.lblhznserver = New System.Windows.Forms.Label()
        Me.btnentitle = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbpools = New System.Windows.Forms.ComboBox()
        Me.prog = New System.Windows.Forms.ProgressBar()
        Me.btnPool = New System.Windows.Forms.Button()
        Me.btnRegistered = New System.Windows.Forms.Button()
        Me.btnCreatePool = New System.Windows.Forms.Button()
        Me.btnRefreshPools = New System.Windows.Forms.Button()
        Me.lblVersion = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ExportReultsToCSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.cmenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstPools
        '
        Me.lstPools.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ClmMachine, Me.clmDomain, Me.ClmUsers, Me.clmstatus})
        Me.lstPools.ContextMenuStrip = Me.cmenu
        Me.lstPools.GridLines = True
        Me.lstPools.HideSelection = False
        Me.lstPools.Location = New System.Drawing.Point(13, 63)
        Me.lstPools.Name = "lstPools"
        Me.lstPools.Size = New System.Drawing.Size(714, 290)
        Me.lstPools.TabIndex = 0
        Me.lstPools.UseCompatibleStateImageBehavior = False
        Me.lstPools.View = System.Windows.Forms.View.Details
        '
        'ClmMachine
        '
        Me.ClmMachine.Text = "Physical Machine Name"
        Me.ClmMachine.Width = 150
        '
        'clmDomain
        '
        Me.clmDomain.Text = "Domain"
        Me.clmDomain.Width = 90
        '
        'ClmUsers
        '
        Me.ClmUsers.Text = "User to Entitle"
        Me.ClmUsers.Width = 90
        '
        'clmstatus
        '
        Me.clmstatus.Text = "Status"
        Me.clmstatus.Width = 375
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "Select the CSV to Import"
        Me.OpenFileDialog1.Filter = "CSV|*.csv"
        '
        'btnImport
        '
        Me.btnImport.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnImport.Location = New System.Drawing.Point(12, 375)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(182, 28)
        Me.btnImport.TabIndex = 1
        Me.btnImport.Text = "Import Mappings from .CSV"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnConnectCS
        '
        Me.btnConnectCS.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnConnectCS.Location = New System.Drawing.Point(326, 20)
        Me.btnConnectCS.Name = "btnConnectCS"
        Me.btnConnectCS.Size = New System.Drawing.Size(75, 25)
        Me.btnConnectCS.TabIndex = 5
        Me.btnConnectCS.Text = "Connect"
        Me.btnConnectCS.UseVisualStyleBackColor = True
        '
        'txtconnserver
        '
        Me.txtconnserver.Location = New System.Drawing.Point(114, 22)
        Me.txtconnserver.Name = "txtconnserver"
        Me.txtconnserver.Size = New System.Drawing.Size(206, 21)
        Me.txtconnserver.TabIndex = 4
        '
        'lblhznserver
        '
        Me.lblhznserver.AutoSize = True
        Me.lblhznserver.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblhznserver.Location = New System.Drawing.Point(15, 24)
        Me.lblhznserver.Name = "lblhznserver"
        Me.lblhznserver.Size = New System.Drawing.Size(94, 13)
        Me.lblhznserver.TabIndex = 3
        Me.lblhznserver.Text = "Horizon Server:"
        '
        'btnentitle
        '
        Me.btnentitle.Enabled = False
        Me.btnentitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnentitle.Location = New System.Drawing.Point(544, 375)
        Me.btnentitle.Name = "btnentitle"
        Me.btnentitle.Size = New System.Drawing.Size(182, 28)
        Me.btnentitle.TabIndex = 6
        Me.btnentitle.Text = "Add Machines and Entitle"
        Me.btnentitle.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(407, 26)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Pool Name:"
        '
        'cmbpools
        '
        Me.cmbpools.FormattingEnabled = True
        Me.cmbpools.Location = New System.Drawing.Point(482, 23)
        Me.cmbpools.Name = "cmbpools"
        Me.cmbpools.Size = New System.Drawing.Size(181, 21)
        Me.cmbpools.TabIndex = 8
        '
        'prog
        '
        Me.prog.Location = New System.Drawing.Point(13, 357)
        Me.prog.Name = "prog"
        Me.prog.Size = New System.Drawing.Size(713, 12)
        Me.prog.TabIndex = 9
        '
        'btnPool
        '
        Me.btnPool.Enabled = False
        Me.btnPool.Location = New System.Drawing.Point(458, 375)
        Me.btnPool.Name = "btnPool"
        Me.btnPool.Size = New System.Drawing.Size(80, 28)
        Me.btnPool.TabIndex = 10
        Me.btnPool.Text = "Pool Details"
        Me.btnPool.UseVisualStyleBackColor = True
        Me.btnPool.Visible = False
        '
        'btnRegistered
        '
        Me.btnRegistered.Enabled = False
        Me.btnRegistered.Location = New System.Drawing.Point(320, 375)
        Me.btnRegistered.Name = "btnRegistered"
        Me.btnRegistered.Size = New System.Drawing.Size(218, 28)
        Me.btnRegistered.TabIndex = 11
        Me.btnRegistered.Text = "Export Registered Machines"
        Me.btnRegistered.UseVisualStyleBackColor = True
        '
        'btnCreatePool
        '
        Me.btnCreatePool.Enabled = False
        Me.btnCreatePool.Location = New System.Drawing.Point(200, 375)
        Me.btnCreatePool.Name = "btnCreatePool"
        Me.btnCreatePool.Size = New System.Drawing.Size(114, 28)
        Me.btnCreatePool.TabIndex = 13
        Me.btnCreatePool.Text = "Create Manual Pool"
        Me.btnCreatePool.UseVisualStyleBackColor = True
        '
        'btnRefreshPools
        '
        Me.btnRefreshPools.Enabled = False
        Me.btnRefreshPools.Location = New System.Drawing.Point(669, 18)
        Me.btnRefreshPools.Name = "btnRefreshPools"
        Me.btnRefreshPools.Size = New System.Drawing.Size(54, 28)
        Me.btnRefreshPools.TabIndex = 14
        Me.btnRefreshPools.Text = "Refresh"
        Me.btnRefreshPools.UseVisualStyleBackColor = True
        '
        'lblVersion
        '
        Me.lblVersion.AutoSize = True
        Me.lblVersion.Location = New System.Drawing.Point(114, 45)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(85, 13)
        Me.lblVersion.TabIndex = 15
        Me.lblVersion.Text = "Horizon Version:"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(735, 24)
        Me.MenuStrip1.TabIndex = 17
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
        Me.AboutToolStripMenuItem.Text = "About..."
        '
        'cmenu
        '
        Me.cmenu.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportReultsToCSVToolStripMenuItem})
        Me.cmenu.Name = "cmenu"
        Me.cmenu.Size = New System.Drawing.Size(184, 48)
        '
        'ExportReultsToCSVToolStripMenuItem
        '
        Me.ExportReultsToCSVToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ExportReultsToCSVToolStripMenuItem.Name = "ExportReultsToCSVToolStripMenuItem"
        Me.ExportReultsToCSVToolStripMenuItem.Size = New System.Drawing.Size(183, 22)
        Me.ExportReultsToCSVToolStripMenuItem.Text = "Export Results to .CSV"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(735, 409)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.btnRefreshPools)
        Me.Controls.Add(Me.btnCreatePool)
        Me.Controls.Add(Me.btnRegistered)
        Me.Controls.Add(Me.btnPool)
        Me.Controls.Add(Me.prog)
        Me.Controls.Add(Me.cmbpools)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnentitle)
        Me.Controls.Add(Me.btnConnectCS)
        Me.Controls.Add(Me.txtconnserver)
        Me.Controls.Add(Me.lblhznserver)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.lstPools)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Add Unmanaged Desktops to Horizon"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.cmenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lstPools As ListView
    Friend WithEvents ClmMachine As ColumnHeader
    Friend WithEvents ClmUsers As ColumnHeader
    Friend WithEvents clmstatus As ColumnHeader
    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents btnImport As Button
    Friend WithEvents btnConnectCS As Button
    Friend WithEvents txtconnserver As TextBox
    Friend WithEvents lblhznserver As Label
    Friend WithEvents btnentitle As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents cmbpools As ComboBox
    Friend WithEvents prog As ProgressBar
    Friend WithEvents btnPool As Button
    Friend WithEvents btnRegistered As Button
    Friend WithEvents btnCreatePool As Button
    Friend WithEvents btnRefreshPools As Button
    Friend WithEvents lblVersion As Label
    Friend WithEvents clmDomain As ColumnHeader
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents AboutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents cmenu As ContextMenuStrip
    Friend WithEvents ExportReultsToCSVToolStripMenuItem As ToolStripMenuItem
End Class

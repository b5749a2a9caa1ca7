<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Pools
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
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmbpools = New System.Windows.Forms.ComboBox()
        Me.btnPoolDetails = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtHTML = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtdefaultproto = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtstate = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtSource = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtaa = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtassignment = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtPoolType = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtPoolName = New System.Windows.Forms.Label()
        Me.lblPoolName = New System.Windows.Forms.Label()
        Me.lstMachines = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader5 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader6 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(634, 388)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Pool Name:"
        '
        'cmbpools
        '
        Me.cmbpools.FormattingEnabled = True
        Me.cmbpools.Location = New System.Drawing.Point(79, 6)
        Me.cmbpools.Name = "cmbpools"
        Me.cmbpools.Size = New System.Drawing.Size(190, 21)
        Me.cmbpools.TabIndex = 2
        '
        'btnPoolDetails
        '
        Me.btnPoolDetails.Location = New System.Drawing.Point(275, 2)
        Me.btnPoolDetails.Name = "btnPoolDetails"
        Me.btnPoolDetails.Size = New System.Drawing.Size(98, 27)
        Me.btnPoolDetails.TabIndex = 4
        Me.btnPoolDetails.Text = "Get Pool Details"
        Me.btnPoolDetails.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtHTML)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.txtdefaultproto)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.txtstate)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.txtSource)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.txtaa)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.txtassignment)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtPoolType)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtPoolName)
        Me.GroupBox1.Controls.Add(Me.lblPoolName)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 39)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(689, 75)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Pool Details"
        '
        'txtHTML
        '
        Me.txtHTML.AutoSize = True
        Me.txtHTML.Location = New System.Drawing.Point(599, 48)
        Me.txtHTML.Name = "txtHTML"
        Me.txtHTML.Size = New System.Drawing.Size(57, 13)
        Me.txtHTML.TabIndex = 15
        Me.txtHTML.Text = "Pool Name"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(520, 48)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(73, 13)
        Me.Label10.TabIndex = 14
        Me.Label10.Text = "HTML Access:"
        '
        'txtdefaultproto
        '
        Me.txtdefaultproto.AutoSize = True
        Me.txtdefaultproto.Location = New System.Drawing.Point(419, 48)
        Me.txtdefaultproto.Name = "txtdefaultproto"
        Me.txtdefaultproto.Size = New System.Drawing.Size(57, 13)
        Me.txtdefaultproto.TabIndex = 13
        Me.txtdefaultproto.Text = "Pool Name"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(325, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 13)
        Me.Label9.TabIndex = 12
        Me.Label9.Text = "Default Protocol:"
        '
        'txtstate
        '
        Me.txtstate.AutoSize = True
        Me.txtstate.Location = New System.Drawing.Point(249, 48)
        Me.txtstate.Name = "txtstate"
        Me.txtstate.Size = New System.Drawing.Size(57, 13)
        Me.txtstate.TabIndex = 11
        Me.txtstate.Text = "Pool Name"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(196, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(49, 13)
        Me.Label7.TabIndex = 10
        Me.Label7.Text = "Enabled:"
        '
        'txtSource
        '
        Me.txtSource.AutoSize = True
        Me.txtSource.Location = New System.Drawing.Point(106, 48)
        Me.txtSource.Name = "txtSource"
        Me.txtSource.Size = New System.Drawing.Size(57, 13)
        Me.txtSource.TabIndex = 9
        Me.txtSource.Text = "Pool Name"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(14, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(86, 13)
        Me.Label5.TabIndex = 8
        Me.Label5.Text = "Machine Source:"
        '
        'txtaa
        '
        Me.txtaa.AutoSize = True
        Me.txtaa.Location = New System.Drawing.Point(599, 21)
        Me.txtaa.Name = "txtaa"
        Me.txtaa.Size = New System.Drawing.Size(62, 13)
        Me.txtaa.TabIndex = 7
        Me.txtaa.Text = "Assignment"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(501, 21)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(92, 13)
        Me.Label6.TabIndex = 6
        Me.Label6.Text = "Auto Assignment:"
        '
        'txtassignment
        '
        Me.txtassignment.AutoSize = True
        Me.txtassignment.Location = New System.Drawing.Point(419, 21)
        Me.txtassignment.Name = "txtassignment"
        Me.txtassignment.Size = New System.Drawing.Size(62, 13)
        Me.txtassignment.TabIndex = 5
        Me.txtassignment.Text = "Assignment"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(322, 21)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(91, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "User Assignment:"
        '
        'txtPoolType
        '
        Me.txtPoolType.AutoSize = True
        Me.txtPoolType.Location = New System.Drawing.Point(249, 21)
        Me.txtPoolType.Name = "txtPoolType"
        Me.txtPoolType.Size = New System.Drawing.Size(54, 13)
        Me.txtPoolType.TabIndex = 3
        Me.txtPoolType.Text = "Pool Type"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(185, 21)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(58, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Pool Type:"
        '
        'txtPoolName
        '
        Me.txtPoolName.AutoSize = True
        Me.txtPoolName.Location = New System.Drawing.Point(64, 21)
        Me.txtPoolName.Name = "txtPoolName"
        Me.txtPoolName.Size = New System.Drawing.Size(57, 13)
        Me.txtPoolName.TabIndex = 1
        Me.txtPoolName.Text = "Pool Name"
        '
        'lblPoolName
        '
        Me.lblPoolName.AutoSize = True
        Me.lblPoolName.Location = New System.Drawing.Point(14, 21)
        Me.lblPoolName.Name = "lblPoolName"
        Me.lblPoolName.Size = New System.Drawing.Size(38, 13)
        Me.lblPoolName.TabIndex = 0
        Me.lblPoolName.Text = "Name:"
        '
        'lstMachines
        '
        Me.lstMachines.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader4, Me.ColumnHeader5, Me.ColumnHeader6})
        Me.lstMachines.GridLines = True
        Me.lstMachines.HideSelection = False
        Me.lstMachines.Location = New System.Drawing.Point(14, 122)
        Me.lstMachines.Name = "lstMachines"
        Me.lstMachines.Size = New System.Drawing.Size(687, 260)
        Me.lstMachines.TabIndex = 6
        Me.lstMachines.UseCompatibleStateImageBehavior = False
        Me.lstMachines.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Machine Name"
        Me.ColumnHeader1.Width = 120
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Type"
        Me.ColumnHeader2.Width = 120
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Agent Version"
        Me.ColumnHeader4.Width = 120
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "State"
        Me.ColumnHeader5.Width = 120
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Assigned User"
        Me.ColumnHeader6.Width = 200
        '
        'Pools
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(714, 415)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.lstMachines)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnPoolDetails)
        Me.Controls.Add(Me.cmbpools)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Pools"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Pool Details"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmbpools As System.Windows.Forms.ComboBox
    Friend WithEvents btnPoolDetails As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents txtaa As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents txtassignment As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents txtPoolType As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents txtPoolName As Label
    Friend WithEvents lblPoolName As Label
    Friend WithEvents txtstate As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents txtSource As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents txtHTML As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents txtdefaultproto As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents lstMachines As ListView
    Friend WithEvents ColumnHeader1 As ColumnHeader
    Friend WithEvents ColumnHeader2 As ColumnHeader
    Friend WithEvents ColumnHeader4 As ColumnHeader
    Friend WithEvents ColumnHeader5 As ColumnHeader
    Friend WithEvents ColumnHeader6 As ColumnHeader
End Class

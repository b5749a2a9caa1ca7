<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CreatePool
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.cmbag = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPoolName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtPoolDisplay = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.chkHTML = New System.Windows.Forms.CheckBox()
        Me.chkSC = New System.Windows.Forms.CheckBox()
        Me.grpProto = New System.Windows.Forms.GroupBox()
        Me.RADPCOIP = New System.Windows.Forms.RadioButton()
        Me.RadRDP = New System.Windows.Forms.RadioButton()
        Me.radBlast = New System.Windows.Forms.RadioButton()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.grpProto.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(100, 259)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 8
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 9
        Me.Cancel_Button.Text = "Cancel"
        '
        'cmbag
        '
        Me.cmbag.FormattingEnabled = True
        Me.cmbag.Location = New System.Drawing.Point(106, 169)
        Me.cmbag.Name = "cmbag"
        Me.cmbag.Size = New System.Drawing.Size(133, 21)
        Me.cmbag.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(39, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(61, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Pool Name:"
        '
        'txtPoolName
        '
        Me.txtPoolName.Location = New System.Drawing.Point(106, 12)
        Me.txtPoolName.Name = "txtPoolName"
        Me.txtPoolName.Size = New System.Drawing.Size(133, 21)
        Me.txtPoolName.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(24, 172)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(76, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Access Group:"
        '
        'txtPoolDisplay
        '
        Me.txtPoolDisplay.Location = New System.Drawing.Point(106, 43)
        Me.txtPoolDisplay.Name = "txtPoolDisplay"
        Me.txtPoolDisplay.Size = New System.Drawing.Size(133, 21)
        Me.txtPoolDisplay.TabIndex = 1
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(25, 46)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Display Name:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(50, 81)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(50, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Protocol:"
        '
        'chkHTML
        '
        Me.chkHTML.AutoSize = True
        Me.chkHTML.Location = New System.Drawing.Point(106, 199)
        Me.chkHTML.Name = "chkHTML"
        Me.chkHTML.Size = New System.Drawing.Size(88, 17)
        Me.chkHTML.TabIndex = 6
        Me.chkHTML.Text = "HTML Access"
        Me.chkHTML.UseVisualStyleBackColor = True
        '
        'chkSC
        '
        Me.chkSC.AutoSize = True
        Me.chkSC.Location = New System.Drawing.Point(106, 222)
        Me.chkSC.Name = "chkSC"
        Me.chkSC.Size = New System.Drawing.Size(128, 17)
        Me.chkSC.TabIndex = 7
        Me.chkSC.Text = "Session Collaboration"
        Me.chkSC.UseVisualStyleBackColor = True
        '
        'grpProto
        '
        Me.grpProto.Controls.Add(Me.RADPCOIP)
        Me.grpProto.Controls.Add(Me.RadRDP)
        Me.grpProto.Controls.Add(Me.radBlast)
        Me.grpProto.Location = New System.Drawing.Point(106, 73)
        Me.grpProto.Name = "grpProto"
        Me.grpProto.Size = New System.Drawing.Size(132, 83)
        Me.grpProto.TabIndex = 11
        Me.grpProto.TabStop = False
        '
        'RADPCOIP
        '
        Me.RADPCOIP.AutoSize = True
        Me.RADPCOIP.Location = New System.Drawing.Point(25, 57)
        Me.RADPCOIP.Name = "RADPCOIP"
        Me.RADPCOIP.Size = New System.Drawing.Size(54, 17)
        Me.RADPCOIP.TabIndex = 4
        Me.RADPCOIP.Text = "PCoIP"
        Me.RADPCOIP.UseVisualStyleBackColor = True
        '
        'RadRDP
        '
        Me.RadRDP.AutoSize = True
        Me.RadRDP.Location = New System.Drawing.Point(25, 37)
        Me.RadRDP.Name = "RadRDP"
        Me.RadRDP.Size = New System.Drawing.Size(45, 17)
        Me.RadRDP.TabIndex = 3
        Me.RadRDP.TabStop = True
        Me.RadRDP.Text = "RDP"
        Me.RadRDP.UseVisualStyleBackColor = True
        '
        'radBlast
        '
        Me.radBlast.AutoSize = True
        Me.radBlast.Checked = True
        Me.radBlast.Location = New System.Drawing.Point(25, 17)
        Me.radBlast.Name = "radBlast"
        Me.radBlast.Size = New System.Drawing.Size(48, 17)
        Me.radBlast.TabIndex = 2
        Me.radBlast.TabStop = True
        Me.radBlast.Text = "Blast"
        Me.radBlast.UseVisualStyleBackColor = True
        '
        'CreatePool
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(258, 300)
        Me.Controls.Add(Me.grpProto)
        Me.Controls.Add(Me.chkSC)
        Me.Controls.Add(Me.chkHTML)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtPoolDisplay)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtPoolName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbag)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CreatePool"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Create Manual Pool"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.grpProto.ResumeLayout(False)
        Me.grpProto.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents cmbag As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPoolName As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtPoolDisplay As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents chkHTML As System.Windows.Forms.CheckBox
    Friend WithEvents chkSC As System.Windows.Forms.CheckBox
    Friend WithEvents grpProto As System.Windows.Forms.GroupBox
    Friend WithEvents RADPCOIP As System.Windows.Forms.RadioButton
    Friend WithEvents RadRDP As System.Windows.Forms.RadioButton
    Friend WithEvents radBlast As System.Windows.Forms.RadioButton

End Class

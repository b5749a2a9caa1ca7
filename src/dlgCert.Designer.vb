<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgCert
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
        Me.lblIssuedBy = New System.Windows.Forms.Label()
        Me.lblIssuedto = New System.Windows.Forms.Label()
        Me.lblsn = New System.Windows.Forms.Label()
        Me.lblvalidfrom = New System.Windows.Forms.Label()
        Me.lbl256fp = New System.Windows.Forms.Label()
        Me.lblCertError = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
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
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(376, 150)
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
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'lblIssuedBy
        '
        Me.lblIssuedBy.AutoSize = True
        Me.lblIssuedBy.Location = New System.Drawing.Point(12, 12)
        Me.lblIssuedBy.Name = "lblIssuedBy"
        Me.lblIssuedBy.TabIndex = 2
        Me.lblIssuedBy.Text = "Issued By:"
        '
        'lblIssuedto
        '
        Me.lblIssuedto.AutoSize = True
        Me.lblIssuedto.Location = New System.Drawing.Point(12, 34)
        Me.lblIssuedto.Name = "lblIssuedto"
        Me.lblIssuedto.TabIndex = 3
        Me.lblIssuedto.Text = "Issued To:"
        '
        'lblsn
        '
        Me.lblsn.AutoSize = True
        Me.lblsn.Location = New System.Drawing.Point(12, 56)
        Me.lblsn.Name = "lblsn"
        Me.lblsn.TabIndex = 4
        Me.lblsn.Text = "Serial Number:"
        '
        'lblvalidfrom
        '
        Me.lblvalidfrom.AutoSize = True
        Me.lblvalidfrom.Location = New System.Drawing.Point(12, 78)
        Me.lblvalidfrom.Name = "lblvalidfrom"
        Me.lblvalidfrom.TabIndex = 5
        Me.lblvalidfrom.Text = "Valid from"
        '
        'lbl256fp
        '
        Me.lbl256fp.AutoSize = True
        Me.lbl256fp.Location = New System.Drawing.Point(12, 100)
        Me.lbl256fp.Name = "lbl256fp"
        Me.lbl256fp.TabIndex = 6
        Me.lbl256fp.Text = "Thumbprint:"
        '
        'lblCertError
        '
        Me.lblCertError.AutoSize = True
        Me.lblCertError.Location = New System.Drawing.Point(12, 122)
        Me.lblCertError.Name = "lblCertError"
        Me.lblCertError.TabIndex = 7
        Me.lblCertError.Text = "Certificate Errors:"
        '
        'dlgCert
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(534, 191)
        Me.Controls.Add(Me.lblIssuedBy)
        Me.Controls.Add(Me.lblIssuedto)
        Me.Controls.Add(Me.lblsn)
        Me.Controls.Add(Me.lblvalidfrom)
        Me.Controls.Add(Me.lbl256fp)
        Me.Controls.Add(Me.lblCertError)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgCert"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Trust the Connection Server's Certificate?"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents lblIssuedBy As System.Windows.Forms.Label
    Friend WithEvents lblIssuedto As System.Windows.Forms.Label
    Friend WithEvents lblsn As System.Windows.Forms.Label
    Friend WithEvents lblvalidfrom As System.Windows.Forms.Label
    Friend WithEvents lbl256fp As System.Windows.Forms.Label
    Friend WithEvents lblCertError As System.Windows.Forms.Label

End Class

Imports System.Security.Cryptography

Public Class RegMachines
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub RegMachines_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The server text becomes the URL's host part exactly as typed, so text that Uri cannot
        ' parse throws UriFormatException while the form loads.
        Dim requestUri As Uri = New Uri("https://" + Form1.txtconnserver.Text + "/view-vlsi/rest/v1/queryservice/query")

        Form1.getdata(requestUri, "application/json", "POST", "SearchRegMachine")

    End Sub
End Class

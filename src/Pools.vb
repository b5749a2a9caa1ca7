' Lets the user pick a pool from Form1's pool table and fetch its details. Loading fills the combo
' box from the keys of Form1.htpools and clears the shared Form1.sthepool, and picking an item
' copies it there. The details button looks up the pool's id in htpools. It then makes two
' Form1.getdata calls to the host in Form1.txtconnserver: a GET for the pool, then a POST query
' for machine data.
Imports System.Web.Script.Serialization
Imports System.Text.Encoding

Public Class Pools
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' OK clears the shared selection too, so Form1 sees an empty sthepool after this dialog.
        Form1.sthepool = ""
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub Pools_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Form1.sthepool = ""
        Me.cmbpools.Items.Clear()
        Dim pool
        For Each pool In Form1.htpools.Keys
            Me.cmbpools.Items.Add(pool)
        Next
        ' This placeholder text doubles as the "nothing chosen" marker that btnPoolDetails_Click
        ' tests.
        Me.cmbpools.Text = "<Select Pool>"
    End Sub

    Private Sub PoolTypeTxt_Click(sender As Object, e As EventArgs) Handles txtPoolType.Click

    End Sub

    Private Sub btnPoolDetails_Click(sender As Object, e As EventArgs) Handles btnPoolDetails.Click
        lstMachines.Items.Clear()
        Try
            If Me.cmbpools.Text = "<Select Pool>" Then
                MsgBox("Select a Pool", MsgBoxStyle.Information, "Select Pool")
                Exit Sub
            End If

            ' The combo text is the htpools key, and its stored value becomes the id in the query
            ' string.
            Dim url As New Uri("https://" & Form1.txtconnserver.Text & "/view-vlsi/rest/v1/desktop/get?id=" & Form1.htpools(cmbpools.Text))

            Form1.getdata(url, "application/json", "GET", "PoolDetails")

            Dim url2 As New Uri("https://" & Form1.txtconnserver.Text & "/view-vlsi/rest/v1/queryservice/query")
            Form1.getdata(url2, "application/json", "POST", "GetMachineData")
        Catch ex As Exception
            MsgBox("Error: " + ex.Message, MsgBoxStyle.Exclamation, "Error Getting Pool Details")
        End Try

    End Sub

    Private Sub cmbpools_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbpools.SelectedIndexChanged
        Form1.sthepool = CType(Me.cmbpools.SelectedItem, String)
    End Sub
End Class

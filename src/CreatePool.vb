' A dialog that creates a desktop pool through REST calls to the server named in
' Form1.txtconnserver. On load it requests the access group list and fills the combo box from the
' keys of htag. Create_Pool checks the name, asks for confirmation, checks uniqueness through
' Form1.getdata and Form1.bunique, then posts the create request. The protocol radio buttons write
' their choice into the shared Form1.sproto.
Imports System.Web.Script.Serialization

Public Class CreatePool
    ''' <summary>
    ''' Its keys become the access-group choices when the form loads, so it must be filled by the
    ''' time that loop runs.
    ''' </summary>
    Public htag As New Hashtable
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' A refused name or a No to the prompt keeps the dialog open for another try or Cancel.
        If Create_Pool() = False Then Exit Sub
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    ''' <summary>
    ''' Returns False on an empty name, a declined prompt or a name in use, and True once the create
    ''' request is sent, without checking that request's result.
    ''' </summary>
    Public Function Create_Pool() As Boolean

        If txtPoolName.Text = "" Then
            MsgBox("Enter a Pool Name", vbInformation + vbOKOnly, "Enter Pool Name")
            Return False
        End If
        Dim answer As Integer = MsgBox("Are you sure you want to create a manual pool?", vbQuestion + vbYesNo, "Create Pool?")
        If answer <> vbYes Then
            MsgBox("Create Pool Cancelled", vbExclamation + vbOKOnly, "Cancelled")
            Return False
        End If

        Dim urlpoolname As New Uri("https://" + Form1.txtconnserver.Text + "/view-vlsi/rest/v1/Validator/validateName")

        Form1.getdata(urlpoolname, "application/json", "POST", "IsUnique")
        ' Read right after getdata, so this check relies on that call setting bunique before it
        ' returns.
        If Form1.bunique = False Then
            MsgBox("Pool name is in use - please use another name", vbExclamation + vbOKOnly, "Name in Use")
            Return False
        End If

        Dim url2 As New Uri("https://" + Form1.txtconnserver.Text + "/view-vlsi/rest/v1//desktop/create")
        Form1.getdata(url2, "application/json", "POST", "CreatePool")

        System.Threading.Thread.Sleep(1000)
        Return True
    End Function

    Private Sub CreatePool_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim url2 As New Uri("https://" + Form1.txtconnserver.Text + "/view-vlsi/rest/v1/AccessGroup/List")
        Form1.getdata(url2, "application/json", "GET", "GetAG")

        For Each objItemX As Object In htag.Keys
            cmbag.Items.Add(objItemX)
        Next

        ' Preselects only when there is an item, because Items.Item(0) throws on an empty list.
        If cmbag.Items.Count > 0 Then
            cmbag.Text = cmbag.Items.Item(0)
        End If
        ' If radBlast was not already checked, this fires radBlast_CheckedChanged, which sets
        ' Form1.sproto to BLAST and enables chkSC.
        radBlast.Checked = True
        txtPoolName.Text = ""
        txtPoolDisplay.Text = ""

    End Sub

    Private Sub RadRDP_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadRDP.CheckedChanged
        ' RDP and PCoIP both clear and disable chkSC, and only Blast enables it again.
        If RadRDP.Checked = True Then
            Form1.sproto = "RDP"
            chkSC.Checked = False
            chkSC.Enabled = False
        End If

    End Sub

    Private Sub radBlast_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radBlast.CheckedChanged
        If radBlast.Checked = True Then
            Form1.sproto = "BLAST"
            chkSC.Enabled = True
        End If

    End Sub

    Private Sub RADPCOIP_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RADPCOIP.CheckedChanged
        If RADPCOIP.Checked = True Then
            Form1.sproto = "PCOIP"
            chkSC.Checked = False
            chkSC.Enabled = False
        End If


    End Sub
End Class

' Collects connection-server credentials, logs in through a JSON POST to the REST login endpoint,
' and on success unlocks the main form's pool controls. State is shared through Form1's fields:
' the cookie container, session string, CSRF token, trusted certificate hash list and the last
' seen certificate hash. The TLS validation callback records the server certificate and fills the
' certificate dialog's labels. When the handshake is rejected, SendRequest shows that dialog,
' persists the accepted hash and resends the request, which the callback then accepts by hash.
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Web.Script.Serialization

Public Class dlgcs
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = DialogResult.OK
        ' Copies the entered credentials into Form1's shared fields for later calls. Only username
        ' and domain are written to the registry; the password stays in memory.
        Form1.scsuser = Me.txtusername.Text
        Form1.CsPassword = Me.txtpw.Text
        Form1.sdomain = Me.txtdomain.Text
        Call Form1.Reg_Write("Software\EvteTo Flings\Horizon Unmanaged", "Username", Me.txtusername.Text)
        Call Form1.Reg_Write("Software\EvteTo Flings\Horizon Unmanaged", "Domain", Me.txtdomain.Text)
        ' The login URL is built from Form1.horizonserver, which replaces this argument inside
        ' connect_horizon.
        Call connect_horizon(Form1.txtconnserver.Text)
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
    Public Sub connect_horizon(ByVal horizon As String)
        Try
            ' Overwrites the parameter, so the login host always comes from Form1.horizonserver
            ' whatever the caller passed.
            horizon = Form1.horizonserver
            Dim svcusername As String = Me.txtusername.Text
            Dim svcpw As String = Me.txtpw.Text
            Dim sdomain As String = Me.txtdomain.Text

            Dim serializer As New JavaScriptSerializer()
            ' Serialize wraps each value in quotes and escapes it, so a password such as ab"c
            ' becomes "ab\"c" and cannot break the JSON object.
            Dim jsonStr As String = "{""name"" : " & serializer.Serialize(svcusername) & " , ""passwd"" : " & serializer.Serialize(svcpw) & " , ""domain"" : " & serializer.Serialize(sdomain) & "}"
            Dim jsonDataBytes As Byte() = Encoding.UTF8.GetBytes(jsonStr)

            Form1.theuri = New System.Uri("https://" & horizon & "/view-vlsi/rest/v1/login")
            ' A login is only attempted while no session cookie has been captured; once ssession
            ' is set, later calls send nothing.
            If Form1.ssession = "" Then

                Dim response As String = SendRequest(Form1.theuri, jsonDataBytes, "application/json", "POST")

                ' SendRequest already shows its own message boxes, so "Failed", "BadCert" and any
                ' other result need no handling here.
                Select Case response
                    Case "Success"
                        Form1.refresh_pool()
                        Form1.btnCreatePool.Enabled = True
                        Form1.btnRegistered.Enabled = True
                        Form1.btnRefreshPools.Enabled = True
                        Form1.btnPool.Enabled = True
                        Form1.btnentitle.Enabled = True
                        Form1.btnConnectCS.Enabled = False
                        Dim turi = New System.Uri("https://" & Form1.txtconnserver.Text & "/view-vlsi/rest/v1/ConnectionServer/list")
                        ' Runs only after a successful login, so the request can reuse the session
                        ' cookies and CSRF token that SendRequest stored.
                        Call Form1.getdata(turi, "application/json", "GET", "GetVersion")
                    Case "Failed"

                    Case "BadCert"

                    Case Else

                End Select

            End If
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, vbExclamation, "Error Logging Into Connection Server")
        End Try
    End Sub
    ''' <summary>
    ''' Returns "Success", "Failed" or "BadCert". The response body is read but not inspected, so
    ''' "Success" only means the server returned a non-error status.
    ''' </summary>
    Public Function SendRequest(ByVal uri As Uri, ByVal jsonDataBytes() As Byte, ByVal contentType As String, ByVal method As String) As String
        Try

            Dim request As HttpWebRequest = WebRequest.Create(uri)
            request.ContentType = contentType
            request.Method = method
            request.ContentLength = jsonDataBytes.Length
            ' The shared container keeps the login cookies so that later requests made through
            ' Form1 stay in the same session.
            request.CookieContainer = Form1.cookies
            request.ServerCertificateValidationCallback =
    AddressOf ServerCertificateValidationCallback
            ' Send the request.
            Dim reqstream As Stream = request.GetRequestStream()
            reqstream.Write(jsonDataBytes, 0, jsonDataBytes.Length)
            reqstream.Close()
            Dim response As HttpWebResponse = request.GetResponse
            Dim revstream As Stream = request.GetResponse.GetResponseStream
            ' Each cookie overwrites ssession, so the last cookie returned is the one kept.
            For Each c As Cookie In response.Cookies
                Form1.ssession = c.ToString
            Next

            Dim sr As New StreamReader(revstream)
            Dim responseFromServer As String = sr.ReadToEnd
            'set the csrf token from the response header
            Form1.csrftoken = response.Headers("csrftoken")

            sr.Close()
            response.Close()
            SendRequest = "Success"
        Catch webEx As WebException
            ' A TrustFailure means the validation callback returned False. That callback has
            ' already set scerthash and filled the certificate dialog's labels, so the dialog can
            ' be shown directly.
            If webEx.Status = WebExceptionStatus.TrustFailure Then
                Form1.dlgCert.ShowDialog()
                If Form1.dlgCert.DialogResult = Windows.Forms.DialogResult.OK Then
                    Try
                        ' The hashes are persisted pipe-joined; two entries AB12 and CD34 are
                        ' stored as "AB12|CD34".
                        Form1.atrustedcerts.Add(Form1.scerthash)
                        Dim response As HttpWebResponse
                        Dim cstream As Stream
                        If Form1.atrustedcerts.Count > 0 Then
                            Dim strcerts As String = ""
                            For Each c In Form1.atrustedcerts
                                If strcerts = "" Then
                                    strcerts = c
                                Else
                                    strcerts = strcerts & "|" & c
                                End If
                            Next
                            Call Form1.Reg_Write("Software\EvteTo Flings\Horizon Unmanaged", "TrustedCerts", strcerts)
                        Else
                            Call Form1.Reg_Write("Software\EvteTo Flings\Horizon Unmanaged", "TrustedCerts", Form1.scerthash)
                        End If
                        'rebuild command
                        Dim request As HttpWebRequest = WebRequest.Create(uri)
                        request.ContentType = contentType
                        request.Method = method
                        request.ContentLength = jsonDataBytes.Length
                        request.CookieContainer = Form1.cookies
                        request.ServerCertificateValidationCallback =
    AddressOf ServerCertificateValidationCallback
                        ' Send the request.
                        Dim reqstream As Stream = request.GetRequestStream()
                        reqstream.Write(jsonDataBytes, 0, jsonDataBytes.Length)
                        reqstream.Close()
                        response = request.GetResponse
                        cstream = request.GetResponse.GetResponseStream
                        For Each c As Cookie In response.Cookies
                            Form1.ssession = c.ToString
                        Next

                        Form1.csrftoken = response.Headers("csrftoken")
                        Dim sr As New StreamReader(cstream)
                        Dim responseFromServer As String = sr.ReadToEnd
                        sr.Close()
                        response.Close()
                        Return "Success"
                    Catch wb As WebException
                        ' For any other WebException this block ends without returning, and
                        ' control reaches the generic message below, which shows the original
                        ' exception's text. A non-web exception thrown here is not caught by the
                        ' sibling Catch and propagates to the caller's handler.
                        If wb.Status = WebExceptionStatus.ConnectFailure Then
                            Return "Failed"
                        ElseIf InStr(wb.Message, "404") > 0 Then
                            MsgBox(wb.Message, vbExclamation, "Error")
                            Return "Failed"
                        End If


                    End Try

                Else
                    ' The user declined the certificate; no hash is stored and no message is
                    ' shown.
                    Return "BadCert"
                End If

            End If
            MsgBox("Error: " & webEx.Message, vbExclamation, "Error")
            Return "Failed"


        Catch ex As Exception
            MsgBox("Error: " & ex.Message, vbExclamation, "Error")
            Return "Failed"
        End Try
    End Function

    ''' <summary>
    ''' Reg_Read returns "NO_VALUE" when nothing is stored, so fields are only prefilled with saved
    ''' values. The password is never prefilled.
    ''' </summary>
    Private Sub dlgcs_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.txtusername.Text = ""
        Me.txtpw.Text = ""
        Me.txtdomain.Text = ""
        If Form1.Reg_Read("Software\EvteTo Flings\Horizon Unmanaged", "Username") <> "NO_VALUE" Then
            Me.txtusername.Text = Form1.Reg_Read("Software\EvteTo Flings\Horizon Unmanaged", "Username")
        End If
        If Form1.Reg_Read("Software\EvteTo Flings\Horizon Unmanaged", "Domain") <> "NO_VALUE" Then
            Me.txtdomain.Text = Form1.Reg_Read("Software\EvteTo Flings\Horizon Unmanaged", "Domain")
        End If
        Me.txtusername.Focus()
    End Sub

    ''' <summary>
    ''' Acceptance depends only on the stored hash list. sslPolicyErrors is displayed but never
    ''' decides the result, so even a chain-valid certificate is rejected until its hash has been
    ''' accepted once.
    ''' </summary>
    Private Shared Function ServerCertificateValidationCallback(
        ByVal sender As Object,
        ByVal certificate As X509Certificate2,
        ByVal chain As X509Chain,
        ByVal sslPolicyErrors As SslPolicyErrors) As Boolean
        ' Recorded for every handshake, so SendRequest can store exactly the certificate the user
        ' just approved.
        Form1.scerthash = certificate.GetCertHashString
        ' With an empty trust list, every certificate is rejected after its details are shown.
        ' This forces the TrustFailure path that asks the user.
        If Form1.atrustedcerts.Count = 0 Then

            Form1.dlgCert.lblIssuedBy.Text = "Issued By: " & certificate.Issuer
            Form1.dlgCert.lblIssuedto.Text = "Issued To: " & certificate.Subject
            Form1.dlgCert.lblsn.Text = "Serial Number: " & certificate.GetSerialNumberString
            Form1.dlgCert.lblvalidfrom.Text = "Valid from " & certificate.GetEffectiveDateString & " to " & certificate.GetExpirationDateString
            Form1.dlgCert.lbl256fp.Text = "Thumbprint: " & certificate.Thumbprint
            Form1.dlgCert.lblCertError.Text = "Certificate Errors: " & sslPolicyErrors.ToString
            Return False
        Else
            For Each c In Form1.atrustedcerts
                ' Comparison is an exact string match against the hex hash string, with no
                ' normalisation.
                If c = certificate.GetCertHashString Then
                    Return True

                End If

            Next

            ' No stored hash matched, so the dialog is refreshed with this certificate's details
            ' before the connection is refused.
            Form1.dlgCert.lblIssuedBy.Text = "Issued By: " & certificate.Issuer
            Form1.dlgCert.lblIssuedto.Text = "Issued To: " & certificate.Subject
            Form1.dlgCert.lblsn.Text = "Serial Number: " & certificate.GetSerialNumberString
            Form1.dlgCert.lblvalidfrom.Text = "Valid from " & certificate.GetEffectiveDateString & " to " & certificate.GetExpirationDateString
            Form1.dlgCert.lbl256fp.Text = "Thumbprint: " & certificate.Thumbprint
            Form1.dlgCert.lblCertError.Text = "Certificate Errors: " & sslPolicyErrors.ToString

            Return False
        End If

    End Function
End Class

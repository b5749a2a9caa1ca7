Imports HorizonUnmanagedMachines

''' <summary>
''' Tests connecting to the connection server from the main form. Each UI.Run drives the form
''' against a StandIn server and checks the messages collected in Seen, control text, button
''' enablement and the registry. The first test runs the form twice with the same server. The second
''' run depends on what the first stored: the server address, the trusted thumbprint and the login
''' name. The second test goes through three refusals in order within one run and checks what each
''' leaves behind.
''' </summary>
Public Class LoginTests
    ''' <summary>
    ''' Prefix of the certificate-trust prompt; compared as a substring of Seen and, after a
    ''' decline, as the whole last message.
    ''' </summary>
    Const Trust As String = "Trust the Connection Server's Certificate?: "

    <Fact>
    Sub LoginTrustsTheCertificateOnceAndListsTheManualPools()
        Using server As New StandIn()
            UI.Run(Sub(main)
                       Login(main, server)
                       Assert.Contains(Trust, Seen)
                       Assert.Equal("Issued By: CN=connection-server-stand-in", Form1.dlgCert.lblIssuedBy.Text)
                       Assert.Equal({"Physical"}, main.cmbpools.Items.Cast(Of String))
                       Assert.Equal("<Select Pool>", main.cmbpools.Text)
                       Assert.Equal("Horizon Version: 8.0.0-standin", main.lblVersion.Text)
                       Assert.True(main.btnentitle.Enabled And main.btnCreatePool.Enabled And main.btnRegistered.Enabled And main.btnRefreshPools.Enabled)
                       Assert.False(main.btnConnectCS.Enabled)
                       ' The thumbprint shown in the dialog, with its label removed, must be
                       ' inside the TrustedCerts registry value; this is what lets the second run
                       ' skip the prompt.
                       Assert.Contains(Form1.dlgCert.lbl256fp.Text.Replace("Thumbprint: ", ""), main.Reg_Read(RegKey, "TrustedCerts"))
                   End Sub)
            UI.Run(Sub(main)
                       Dim prefilled As String = ""
                       ' Registered before the click at 30 so the handler is in place when the
                       ' login dialog opens; it records the prefilled name and domain, then
                       ' submits.
                       Expect("Login To Horizon Connection Server", Sub(form)
                                                                        Dim login = CType(form, dlgcs)
                                                                        prefilled = login.txtusername.Text & "@" & login.txtdomain.Text
                                                                        login.txtpw.Text = "Passw0rd!"
                                                                        login.OK_Button.PerformClick()
                                                                    End Sub)
                       ' The address typed in the first run is restored on this start.
                       Assert.Equal(server.Address, main.txtconnserver.Text)
                       main.btnConnectCS.PerformClick()
                       Assert.Equal("administrator@CORP", prefilled)
                       ' No trust prompt this time because the thumbprint was already stored.
                       Assert.DoesNotContain(Trust, Seen)
                       Assert.False(main.btnConnectCS.Enabled)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Sub LoginRefusesAnEmptyServerADeclinedCertificateAndAWrongPassword()
        Using server As New StandIn()
            UI.Run(Sub(main)
                       main.txtconnserver.Text = ""
                       main.btnConnectCS.PerformClick()
                       ' Single proves the empty server produced exactly one message and nothing
                       ' else.
                       Assert.StartsWith("No Server Specified: ", Seen.Single())
                       Login(main, server, trust:=False)
                       ' A declined certificate stops the login at the prompt, so the buttons stay
                       ' disabled.
                       Assert.Equal(Trust, Seen.Last())
                       Assert.False(main.btnentitle.Enabled)
                       Login(main, server, "wrong")
                       Assert.StartsWith("Error: ", Seen.Last())
                       Assert.False(main.btnentitle.Enabled Or main.btnCreatePool.Enabled)
                       ' After a failed login, connect is enabled again so the user can retry.
                       Assert.True(main.btnConnectCS.Enabled)
                   End Sub)
        End Using
    End Sub
End Class

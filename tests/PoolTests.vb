Imports HorizonUnmanagedMachines

''' <summary>
''' Tests the pool list, pool creation, pool details and the export of registered machines. Two
''' StandIn servers are used. The default one has the manual pool Physical. The one loaded from
''' edge-inventory.json, judging by the assertions, has no manual pools and no registered machines.
''' Logging in to it brings up the Create Manual Pool offer, which these tests cancel with Expect.
''' Several tests compare only the part of each Seen message before the colon, which acts as its
''' title.
''' </summary>
Public Class PoolTests
    <Fact>
    Sub RefreshListsOnlyUnmanagedPoolsOrOffersToCreateOne()
        Using server As New StandIn(), edge As New StandIn("edge-inventory.json")
            UI.Run(Sub(main)
                       Login(main, server)
                       ' A selection made before refreshing is cleared: the text goes back to the
                       ' placeholder.
                       main.cmbpools.SelectedItem = "Physical"
                       main.btnRefreshPools.PerformClick()
                       Assert.Equal({"Physical"}, main.cmbpools.Items.Cast(Of String))
                       Assert.Equal("<Select Pool>", main.cmbpools.Text)
                   End Sub)
            UI.Run(Sub(main)
                       ' Registered before Login because logging in to this server already offers
                       ' to create a pool.
                       Expect("Create Manual Pool", DialogResult.Cancel)
                       Login(main, edge)
                       ' Skip(2) passes over the first two messages of this run.
                       Assert.Equal({"No Manual Pools", "Create Manual Pool"}, Seen.Skip(2).Select(Function(s) s.Split(":"c)(0)))
                       Assert.Empty(main.cmbpools.Items)
                   End Sub)
        End Using
    End Sub

    <Fact>
    Sub CreatePoolStoresTheChosenSettingsAndSelectsThePool()
        Using server As New StandIn()
            UI.Run(Sub(main)
                       Login(main, server)
                       ' Captured inside the handler, while the dialog and its controls are still
                       ' open.
                       Dim groups As String() = Nothing
                       Expect("Create Manual Pool", Sub(form)
                                                        Dim create = CType(form, CreatePool)
                                                        groups = create.cmbag.Items.Cast(Of String).ToArray()
                                                        create.txtPoolName.Text = "Lab"
                                                        create.txtPoolDisplay.Text = "Lab Desktops"
                                                        create.RadRDP.Checked = True
                                                        create.chkHTML.Checked = True
                                                        create.OK_Button.PerformClick()
                                                    End Sub)
                       main.btnCreatePool.PerformClick()
                       ' Root is the only access group this server offers.
                       Assert.Equal({"Root"}, groups)
                       Assert.Contains("Pool Creation Status: Pool Status: Created Pool", Seen)
                       Assert.Equal({"Physical", "Lab"}, main.cmbpools.Items.Cast(Of String))
                       Assert.Equal("Lab", main.cmbpools.Text)
                       ' The fields are in the order shown at 184. Compared with Physical, the
                       ' sixth field is True, matching chkHTML, and the protocol is RDP, matching
                       ' RadRDP.
                       Assert.Equal({"Lab Desktops", "MANUAL", "UNMANAGED", "DEDICATED", "False", "True", "RDP", "True"}, PoolDetails("Lab"))
                   End Sub)
        End Using
    End Sub

    <Fact>
    Sub CreatePoolRefusesAnEmptyNameACancelAndANameInUse()
        Using server As New StandIn()
            UI.Run(Sub(main)
                       Login(main, server)
                       Seen.Clear()
                       Dim stillOpen As New List(Of Boolean)
                       Expect("Create Manual Pool", Sub(form)
                                                        ' Three attempts in one open dialog: an empty name,
                                                        ' Other declined at the confirmation, and Physical,
                                                        ' which already exists.
                                                        For Each name In {"", "Other", "Physical"}
                                                            CType(form, CreatePool).txtPoolName.Text = name
                                                            ' Set just before this click so the No answers the
                                                            ' Other confirmation, which yields Cancelled.
                                                            If name = "Other" Then Expect("Create Pool?", DialogResult.No)
                                                            CType(form, CreatePool).OK_Button.PerformClick()
                                                            ' Every refusal leaves the dialog open for another
                                                            ' try.
                                                            stillOpen.Add(form.Visible)
                                                        Next
                                                        CType(form, CreatePool).Cancel_Button.PerformClick()
                                                    End Sub)
                       main.btnCreatePool.PerformClick()
                       Assert.Equal({True, True, True}, stillOpen)
                       ' Traced: the empty name gives Enter Pool Name with no confirmation; Other
                       ' gives Create Pool? then Cancelled; Physical gives Create Pool? then Name
                       ' in Use.
                       Assert.Equal({"Create Manual Pool", "Enter Pool Name", "Create Pool?", "Cancelled", "Create Pool?", "Name in Use"}, Seen.Select(Function(s) s.Split(":"c)(0)))
                       Assert.Equal({"Physical"}, main.cmbpools.Items.Cast(Of String))
                   End Sub)
        End Using
    End Sub

    <Fact>
    Sub PoolDetailsShowThePoolAndItsMachinesOrAskForAPool()
        Using server As New StandIn()
            UI.Run(Sub(main)
                       Login(main, server)
                       ' Eight pool fields followed by one line per machine; before any import,
                       ' pc09 is the only machine in Physical.
                       Assert.Equal({"Physical Desktops", "MANUAL", "UNMANAGED", "DEDICATED", "False", "False", "BLAST", "True", "pc09.corp.local,UNMANAGED,7.12.1,AVAILABLE,No Entitlememnts"}, PoolDetails("Physical"))
                       Seen.Clear()
                       Expect("Pool Details", Sub(form)
                                                  ' Asking for details with no pool selected; the
                                                  ' handler then closes the form so ShowDialog at 190
                                                  ' returns.
                                                  CType(form, Pools).btnPoolDetails.PerformClick()
                                                  form.Close()
                                              End Sub)
                       Global.HorizonUnmanagedMachines.My.MyProject.Forms.Pools.ShowDialog()
                       Assert.Equal("Select Pool: Select a Pool", Seen.Last())
                   End Sub)
        End Using
    End Sub

    <Fact>
    Sub ExportRegisteredWritesTheMachinesInNoPoolOrSaysThereAreNone()
        Using server As New StandIn(), edge As New StandIn("edge-inventory.json")
            Dim exported As String = Nothing
            UI.Run(Sub(main)
                       Login(main, server)
                       main.btnRegistered.PerformClick()
                       ' pc01 to pc03 are registered and in no pool; pc09 is left out because it
                       ' is in Physical.
                       Assert.StartsWith("Done Exporting Registered Systems: Done exporting 3 records", Seen.Last())
                       exported = FileNamed(Seen.Last())
                       Assert.Equal({"Machine", "pc01", "pc02", "pc03"}, Lines(exported))
                       ' Deleted so the second run can show that the None Found path writes no
                       ' file at this name.
                       File.Delete(exported)
                   End Sub)
            UI.Run(Sub(main)
                       Expect("Create Manual Pool", DialogResult.Cancel)
                       Login(main, edge)
                       main.btnRegistered.PerformClick()
                       Assert.Equal("None Found: No registered machines found", Seen.Last())
                       Assert.False(File.Exists(exported))
                   End Sub)
        End Using
    End Sub
End Class

Imports HorizonUnmanagedMachines

''' <summary>
''' Tests reading a CSV of machine, domain and user rows into lstPools, exporting that list, and
''' running the entitlement pass against a StandIn server. Imported is the text Rows is expected to
''' return for mappings.csv. Its last two rows show the status the import itself gives an unreadable
''' line and a line without a domain. The entitlement pass runs on ImportThread, so the test waits
''' for that thread to end before it reads the per-row statuses, the log and the pool contents.
''' </summary>
Public Class MappingTests
    ''' <summary>
    ''' Rows with an empty fourth field have no status yet; the pc05 row ends in a trailing comma
    ''' and so has five fields.
    ''' </summary>
    ReadOnly Imported As String() = {"pc0,CORP,bob,", "pc01,CORP,alice,", "pc02,CORP,alice,", "pc03,CORP,nobody,", "pc09,CORP,bob,", "pc77,CORP,bob,",
        "Not_Read,Not_Read,Not_Read,Not able to read - make sure line is comma separated", "pc05,No Domain,bob,This user cannot be processed without a domain,"}

    <Fact>
    Sub ImportReadsEachRowAndExportWritesThemBack()
        UI.Run(Sub(main)
                   Import(main, "mappings.csv")
                   Assert.Equal(Imported, Rows(main.lstPools))
                   Assert.Equal("Done Reading: Done reading 8 lines from the .CSV file", Seen.Last())
                   Assert.False(main.btnentitle.Enabled)
                   main.ExportReultsToCSVToolStripMenuItem.PerformClick()
                   Assert.StartsWith("Exported: Exported 8results", Seen.Last())
                   ' The file, named in the last message, must hold a header and then each row cut
                   ' to its first four fields; this drops the pc05 row's empty fifth field.
                   Assert.Equal({"Machine,Domain,Username,Status"}.Concat(Imported.Select(Function(row) String.Join(",", row.Split(","c).Take(4)))), Lines(FileNamed(Seen.Last())))
               End Sub)
    End Sub

    <Fact>
    Sub AddMachinesAndEntitleHandlesEveryKindOfRow()
        Using server As New StandIn()
            UI.Run(Sub(main)
                       Login(main, server)
                       Import(main, "mappings.csv")
                       Assert.True(main.btnentitle.Enabled)
                       ' Entitling before a pool is chosen only shows a prompt.
                       main.btnentitle.PerformClick()
                       Assert.Equal("Select A Pool: Please select a Pool", Seen.Last())
                       main.cmbpools.SelectedItem = "Physical"
                       main.btnentitle.PerformClick()
                       ' Viewing a pool's details while the run goes changes the shared pool selection.
                       PoolDetails("Physical")
                       ' The statuses are written by ImportThread, so reading them before it ends
                       ' would race.
                       WaitFor(Function() Not main.ImportThread.IsAlive)
                       ' One status per Imported row in the same order. For example, pc03 (user
                       ' nobody) is added to the pool but its user is not found, and pc09 is
                       ' already in Physical.
                       Assert.Equal({"Machine Not Found", "Added Machine to Pool |  Added user to DT |  Added user to Pool",
                                     "Added Machine to Pool | Already Assigned a DT | Already Entitled to Pool",
                                     "Added Machine to Pool |  User not found",
                                     "Already in Pool: Physical", "Machine Not Found",
                                     "Not able to read - make sure line is comma separated", "Machine Not Found"},
                                    main.lstPools.Items.Cast(Of ListViewItem).Select(Function(item) item.SubItems(3).Text))
                       ' The progress bar counts all eight rows, including the unreadable one.
                       Assert.Equal(8, main.prog.Value)
                       Assert.EndsWith("Log file: " & main.slogpath, Seen.Last())
                       Assert.Contains(Lines(main.slogpath), Function(line) line.EndsWith(",Adding desktop entitlement to pc01 to alice"))
                       ' Skip(8) drops the eight pool fields (compare PoolDetails at 184), leaving
                       ' one line per machine now in Physical.
                       Assert.Equal({"pc01.corp.local,UNMANAGED,7.13.0,AVAILABLE,CORP\alice", "pc02.corp.local,UNMANAGED,7.13.0,AVAILABLE,No Entitlememnts",
                                     "pc03.corp.local,UNMANAGED,7.12.1,AVAILABLE,No Entitlememnts", "pc09.corp.local,UNMANAGED,7.12.1,AVAILABLE,No Entitlememnts"}, PoolDetails("Physical").Skip(8))
                       ' Querying entitlements again refreshes dicpoolents from the server, where
                       ' alice is the only user entitled to Physical.
                       main.getdata(New Uri("https://" & server.Address & "/view-vlsi/rest/v1/queryservice/query"), "application/json", "POST", "GetPoolEntitlements")
                       Assert.Equal({main.dicusersbydomain("CORP")("alice")}, main.dicpoolents(main.htpools("Physical")).Cast(Of String))
                   End Sub)
        End Using
    End Sub
End Class

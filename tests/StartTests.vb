Imports Microsoft.Win32

''' <summary>
''' Tests startup. The first UI.Run writes ConnServer into the key the form has just created, and
''' the second checks that the value is loaded and that a log is started. It also checks the About
''' message.
''' </summary>
Public Class StartTests
    <Fact>
    Sub StartCreatesTheKeyFillsTheServerAndOpensTheLog()
        ' False means no exception when the key is absent, so each run starts from no key.
        Registry.CurrentUser.DeleteSubKeyTree(RegKey, False)
        ' OpenSubKey returns Nothing if the key was not created by the form's startup, so the
        ' chained SetValue relies on that.
        UI.Run(Sub(main) Registry.CurrentUser.OpenSubKey(RegKey, True).SetValue("ConnServer", "cs.example.test"))
        UI.Run(Sub(main)
                   Assert.Equal("cs.example.test", main.txtconnserver.Text)
                   Assert.Contains(Lines(main.slogpath), Function(line) line.StartsWith("Starting at "))
               End Sub)
    End Sub

    <Fact>
    Sub AboutShowsTheVersion()
        UI.Run(Sub(main)
                   main.AboutToolStripMenuItem.PerformClick()
                   Assert.EndsWith("2020 - Version 1.8", Seen.Single())
               End Sub)
    End Sub
End Class

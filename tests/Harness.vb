Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Threading
Imports HorizonUnmanagedMachines

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The stand-in connection server, started on a free loopback port with an inventory.
''' </summary>
Public Class StandIn
    Implements IDisposable
    Public ReadOnly Address As String
    ReadOnly server As Process

    Sub New(Optional inventory As String = "../stubs/ConnectionServer/inventory.json")
        ' Binding port 0 lets the system choose a free port; the listener is stopped again so the
        ' server process can bind that port.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        server = Process.Start(New ProcessStartInfo("dotnet", """" & UI.Root("../stubs/ConnectionServer/bin/Debug/net10.0/ConnectionServer.dll") & """ " & port & " """ & UI.Root(inventory) & """") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' The server prints its Listening line only after it has started, so reading it waits for
        ' startup; Nothing means the process ended first, and its remaining output goes into the
        ' exception.
        Dim said = server.StandardOutput.ReadLine()
        If said Is Nothing OrElse Not said.StartsWith("Listening") Then Throw New Exception("stand-in: " & said & server.StandardOutput.ReadToEnd())
        Address = "127.0.0.1:" & port
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Killing the process drops all in-memory changes, so each new StandIn starts again from
        ' its inventory file.
        server.Kill()
    End Sub
End Class

''' <summary>
''' Runs every test on one UI thread with a fresh main window, as the program's default instances
''' are kept per thread. A timer answers the dialogs the program opens, by their titles.
''' </summary>
Public Module UI
    ''' <summary>
    ''' Deleted when the module starts, so the first test sees no settings left by earlier runs.
    ''' </summary>
    Public Const RegKey As String = "Software\EvteTo Flings\Horizon Unmanaged"
    ''' <summary>"Title: text" of each dialog answered, message boxes with their text.</summary>
    Public ReadOnly Seen As New List(Of String)
    ''' <summary>
    ''' Work for the single UI thread, run one job at a time in the order added.
    ''' </summary>
    ReadOnly Jobs As New Concurrent.BlockingCollection(Of Action)
    ''' <summary>
    ''' Title and answer pairs; the first entry matching a window's title is used and removed, so
    ''' two expectations with one title are used in the order they were added.
    ''' </summary>
    ReadOnly Pending As New List(Of KeyValuePair(Of String, Action(Of Form)))
    ''' <summary>
    ''' Forms answered and still visible, so a later tick does not answer the same window twice.
    ''' </summary>
    ReadOnly Handled As New HashSet(Of Form)
    ReadOnly MessageText As FieldInfo = GetType(MessageBox).Assembly.GetType("System.Windows.Forms.MessageBox+MessageBoxForm").GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)

    Sub New()
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree(RegKey, False)
        Dim worker As New Thread(Sub()
                                     ' A Windows Forms timer ticks through the message loop of the
                                     ' thread that made it, so answers arrive only while a job
                                     ' pumps messages, through DoEvents or a modal dialog's own
                                     ' loop.
                                     Dim timer As New System.Windows.Forms.Timer With {.Interval = 150}
                                     AddHandler timer.Tick, AddressOf Answer
                                     timer.Start()
                                     For Each job In Jobs.GetConsumingEnumerable()
                                         job()
                                     Next
                                 End Sub)
        ' Windows Forms windows and the file dialog need a single-threaded apartment.
        worker.SetApartmentState(ApartmentState.STA)
        ' A background thread does not keep the test process alive after the tests end.
        worker.IsBackground = True
        worker.Start()
    End Sub

    Function Root(relative As String) As String
        ' BaseDirectory is the build output, for example tests/bin/Debug/net10.0/; three levels up
        ' is tests/, so "../stubs/x" resolves to the stubs folder beside it.
        Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../", relative))
    End Function

    ''' <summary>Shows a new main window, as a new start of the program, and hands it to the body.</summary>
    Sub Run(body As Action(Of Form1))
        Dim failure As Exception = Nothing
        Dim done As New ManualResetEventSlim
        Jobs.Add(Sub()
                     Try
                         ' Leftover expectations and records from the previous test would
                         ' otherwise answer or be reported for this one.
                         Pending.Clear()
                         Seen.Clear()
                         With Global.HorizonUnmanagedMachines.My.MyProject.Forms
                             ' A new start has closed the last one's log and holds no certificates but the registry's.
                             If .m_Form1 IsNot Nothing AndAlso .m_Form1.fstream IsNot Nothing Then .m_Form1.fstream.Close()
                             ' Assigning Nothing drops the default instance, so the next read of
                             ' .Form1 creates a new window.
                             .Form1 = Nothing
                             Form1.atrustedcerts.Clear()
                             .dlgcs = Nothing
                             .CreatePool = Nothing
                             .Pools = Nothing
                             .Form1.Show()
                             ' Lets the new window's load and paint messages run before the body
                             ' acts on it.
                             Application.DoEvents()
                             body(.Form1)
                         End With
                     Catch ex As Exception
                         failure = ex
                     End Try
                     ' Set even when the body throws, so the test thread stops waiting at once
                     ' instead of at the time limit.
                     done.Set()
                 End Sub)
        ' On timeout the message lists expectations still unused, open windows and answers given,
        ' which shows which dialog was left open.
        If Not done.Wait(TimeSpan.FromMinutes(2)) Then Throw New TimeoutException("Waiting for: " & String.Join(", ", Pending.Select(Function(p) p.Key)) & "; open: " & String.Join(", ", Application.OpenForms.Cast(Of Form).Select(Function(f) f.Text & If(f.Visible, "", " (hidden)") & If(Handled.Contains(f), " (answered)", ""))) & "; seen: " & String.Join(" | ", Seen))
        ' Rethrows the UI thread's exception on the test thread with its original stack trace.
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    ''' <summary>The next window with this title gets this answer. Message boxes not expected get Yes.</summary>
    Sub Expect(title As String, answer As Action(Of Form))
        Pending.Add(New KeyValuePair(Of String, Action(Of Form))(title, answer))
    End Sub

    Sub Expect(title As String, result As DialogResult)
        ' Setting DialogResult on a modal dialog closes it and returns that value from ShowDialog.
        Expect(title, Sub(box) box.DialogResult = result)
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs)
        SyncLock Handled
            ' Drops forms that have closed since, so one shown again can be answered.
            Handled.RemoveWhere(Function(form) Not form.Visible)
        End SyncLock
        For Each form In Application.OpenForms.Cast(Of Form).ToArray()
            ' The main window is never answered; only dialogs opened over it are.
            If Not form.Visible OrElse Handled.Contains(form) OrElse TypeOf form Is Form1 Then Continue For
            ' Message boxes are recognised by their form type, the same type whose private field
            ' holds their text.
            Dim isMessage = form.GetType() Is MessageText.DeclaringType
            Dim i = Pending.FindIndex(Function(p) p.Key = form.Text)
            ' A window nobody expects, other than a message box, stays open, and Run then times
            ' out naming it.
            If i < 0 AndAlso Not isMessage Then Continue For
            Dim reply As Action(Of Form) = If(i < 0, Sub(box) box.DialogResult = DialogResult.Yes, Pending(i).Value)
            If i >= 0 Then Pending.RemoveAt(i)
            SyncLock Handled
                Handled.Add(form)
            End SyncLock
            ' A dialog shown again soon after it closed is the same form: answer it again.
            RemoveHandler form.VisibleChanged, AddressOf Forget
            ' Removing first keeps one handler per form, however often it is answered.
            AddHandler form.VisibleChanged, AddressOf Forget
            Seen.Add(form.Text & ": " & If(isMessage, MessageText.GetValue(form), ""))
            ' The answer is queued rather than run inside the tick, so an answer that opens
            ' another modal dialog does not hold up answering the other open forms.
            form.BeginInvoke(Sub() reply(form))
        Next
    End Sub

    Private Sub Forget(sender As Object, e As EventArgs)
        SyncLock Handled
            ' Only hiding clears the mark; becoming visible leaves it for Answer to check.
            If Not CType(sender, Form).Visible Then Handled.Remove(CType(sender, Form))
        End SyncLock
    End Sub

    Sub WaitFor(done As Func(Of Boolean))
        ' Gives up silently after 90 seconds, so callers must check the condition themselves.
        Dim limit = DateTime.Now.AddSeconds(90)
        While Not done() AndAlso DateTime.Now < limit
            ' Pumping messages keeps the timer answering dialogs and the window responding while
            ' waiting.
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    ''' <summary>Connects as a user would: types the login, trusts the certificate when asked.</summary>
    Sub Login(main As Form1, server As StandIn, Optional password As String = "Passw0rd!", Optional trust As Boolean = True)
        main.txtconnserver.Text = server.Address
        ' Both expectations are registered before the click, because the click blocks in the login
        ' dialog's modal loop until it closes.
        Expect("Login To Horizon Connection Server", Sub(form)
                                                         Dim login = CType(form, dlgcs)
                                                         login.txtusername.Text = "administrator"
                                                         login.txtpw.Text = password
                                                         login.txtdomain.Text = "CORP"
                                                         login.OK_Button.PerformClick()
                                                     End Sub)
        ' Cancel is the refusal when trust is False.
        Expect("Trust the Connection Server's Certificate?", Sub(form) CType(form, dlgCert).DialogResult = If(trust, DialogResult.OK, DialogResult.Cancel))
        main.btnConnectCS.PerformClick()
    End Sub

    ''' <summary>Picks a CSV in the file dialog and waits for the import to end.</summary>
    Sub Import(main As Form1, csv As String)
        main.OpenFileDialog1.FileName = Root(csv)
        ' The button is searched for through nested controls, and "&" is removed so a mnemonic in
        ' its text still matches.
        Expect("Open", Sub(form) Buttons(form).First(Function(b) b.Text.Replace("&", "") = "Open").PerformClick())
        main.btnImport.PerformClick()
        WaitFor(Function() Not main.ImportThread.IsAlive)
    End Sub

    ''' <summary>Opens the Pools dialog as btnPool_Click does, and reads a pool's details.</summary>
    Function PoolDetails(pool As String) As String()
        Dim shown As String() = Nothing
        Expect("Pool Details", Sub(form)
                                   Dim details = CType(form, Pools)
                                   details.cmbpools.SelectedItem = pool
                                   details.btnPoolDetails.PerformClick()
                                   ' Eight detail labels come first, then one comma-joined row per
                                   ' machine in the list.
                                   shown = {details.txtPoolName, details.txtPoolType, details.txtSource, details.txtassignment, details.txtaa, details.txtHTML, details.txtdefaultproto, details.txtstate}.Select(Function(label) label.Text).Concat(Rows(details.lstMachines)).ToArray()
                                   details.OK_Button.PerformClick()
                               End Sub)
        ' ShowDialog returns only after the answer has clicked OK, so shown is filled by then.
        Global.HorizonUnmanagedMachines.My.MyProject.Forms.Pools.ShowDialog()
        Return shown
    End Function

    Function Buttons(parent As Control) As IEnumerable(Of Button)
        ' Recursive, so buttons inside panels and other containers are found too.
        Return parent.Controls.OfType(Of Button).Concat(parent.Controls.Cast(Of Control).SelectMany(Function(c) Buttons(c)))
    End Function

    ''' <summary>The file named at the end of the last message, after " to ".</summary>
    Function FileNamed(message As String) As String
        ' For "Saved to C:\out.csv" this gives "C:\out.csv"; with no " to " LastIndexOf gives -1,
        ' and the text from its fourth character is returned.
        Return message.Substring(message.LastIndexOf(" to ") + 4)
    End Function

    Function Lines(file As String) As String()
        ' FileShare.ReadWrite lets this read a log the program still holds open for writing.
        Using reader As New StreamReader(New FileStream(file, FileMode.Open, FileAccess.Read, FileShare.ReadWrite))
            ' Listing CRLF before LF splits Windows line ends as one break, and empty lines are
            ' dropped.
            Return reader.ReadToEnd().Split({vbCrLf, vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Using
    End Function

    Function Rows(list As ListView) As String()
        ' The first subitem is the item's own text, so each row begins with it.
        Return list.Items.Cast(Of ListViewItem).Select(Function(item) String.Join(",", item.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))).ToArray()
    End Function
End Module

Imports Microsoft.Win32
Imports System.Security.Cryptography.X509Certificates
Imports System.Threading
Imports System.Net
Imports System.Net.Security
Imports System.IO
Imports System.Web.Script.Serialization
Imports System.ComponentModel
Imports HorizonUnmanagedMachines.Horizon

''' <summary>
''' Main window. The public fields also carry the inputs and outputs of getdata. Callers set
''' susertoadd, stheuserdomain, smachinefromcsv and sthepool or spoolid before a call, then read
''' smachine, sinpool, saddtopoolstatus or bunique after it.
''' </summary>
Public Class Form1
    ''' <summary>
    ''' Certificate hash strings that the validation callback accepts; Form1_Load fills it from the
    ''' pipe-separated TrustedCerts registry value. It is Shared so the Shared callback can read it.
    ''' </summary>
    Public Shared atrustedcerts As New ArrayList
    ''' <summary>
    ''' The certificate dialog. Shared, so the certificate callbacks fill the same instance that
    ''' dlgcs shows, whatever thread they run on.
    ''' </summary>
    Public Shared dlgCert As New dlgCert
    ''' <summary>
    ''' Parameterless delegate used to wrap the lambdas passed to Control.Invoke, so worker threads
    ''' change controls on the UI thread.
    ''' </summary>
    Public Delegate Sub VoidCallback()
    ''' <summary>
    ''' Holds the list row most recently added. Each Invoke in Import_CSV adds a subitem to whatever
    ''' row it points to at that moment, so a row is built by a strict sequence of Invoke calls.
    ''' </summary>
    Dim nitem As New ListViewItem
    Public apools As New ArrayList
    Public adesktops As New ArrayList
    Public bcurrentuser As Boolean = False
    Public scsuser As String
    Public CsPassword As String
    ''' <summary>
    ''' Overwritten at the start of every validation, before the trust check, so it holds the hash
    ''' of the most recent certificate seen, whether trusted or not.
    ''' </summary>
    Public Shared scerthash As String
    Public ssession As String
    ''' <summary>
    ''' Attached to every request getdata makes, so any session cookie it holds is sent with each
    ''' later call.
    ''' </summary>
    Public cookies As New System.Net.CookieContainer
    ''' <summary>
    ''' Sent as the CSRFToken header on every getdata request.
    ''' </summary>
    Public csrftoken As String
    Public horizonserver As String
    Public theuri As Uri
    ''' <summary>
    ''' Pool id placed in the GetPoolEntitlements, AddMachinetoPool and AddUserToPool bodies, and
    ''' used as the key into dicpoolents.
    ''' </summary>
    Public spoolid As String
    Public stheuser As String
    Public suserquery As String
    Public susertoadd As String
    Public suserstring As String
    ''' <summary>
    ''' Machine id found by SearchRegMachine or SearchPoolMachine, or "Not_Found". adddtanddents
    ''' later rewrites it into the assigned-machine form that AddUserToDT sends as its id.
    ''' </summary>
    Public smachine As String
    Public smachinefromcsv As String
    ''' <summary>
    ''' Maps pool name to pool id. The pool details requests look up the id through the pool name in
    ''' sthepool, so sthepool must be a name present here; the add and entitle run uses spoolid.
    ''' </summary>
    Public htpools As New Hashtable
    ''' <summary>
    ''' Status text built over one row: a successful AddMachinetoPool sets it, AddUserToDT and
    ''' AddUserToPool append to it, and adddtanddents copies it into the row's status column.
    ''' </summary>
    Public saddtopoolstatus As String
    Public ImportThread As Thread
    ''' <summary>
    ''' Takes the isUnique answer the server gives for the name in CreatePool.txtPoolName.
    ''' </summary>
    Public bunique As Boolean = False
    ''' <summary>
    ''' Name of the pool that a machine found by SearchPoolMachine belongs to. getdata sets it only
    ''' on a match, so adddtanddents resets it to "" first, and "" then means no pool member
    ''' matched.
    ''' </summary>
    Public sinpool As String
    ''' <summary>
    ''' Default display protocol inserted into the CreatePool body.
    ''' </summary>
    Public sproto As String
    Public sdomain As String
    Public sthepool As String
    ''' <summary>
    ''' Progress bar maximum: the number of list rows when the run starts.
    ''' </summary>
    Public imax As Integer
    ''' <summary>
    ''' Copy of the list rows taken on the UI thread before the worker starts, so the worker
    ''' iterates this copy and not lstPools.Items.
    ''' </summary>
    Public alitems As New ArrayList
    ''' <summary>
    ''' Current progress position. It starts at 1 and advances once per processed row.
    ''' </summary>
    Public icount As Integer
    ''' <summary>
    ''' Maps pool id to the list of entitled user or group ids. GetPoolEntitlements replaces the
    ''' entry for spoolid on each load.
    ''' </summary>
    Public dicpoolents As New Dictionary(Of String, ArrayList)
    Public sappuser As String
    ''' <summary>
    ''' Set in Form1_Load; if the load failed before that point it stays "", and the finish message
    ''' then shows an empty path.
    ''' </summary>
    Public slogpath As String = ""
    Public fstream As StreamWriter
    Public stheuserdomain As String
    ''' <summary>
    ''' User names already assigned a machine in the current run. btnentitle_Click clears it, so
    ''' within a run AddUserToDT is sent at most once per user name.
    ''' </summary>
    Public alprocessed As New ArrayList
    ''' <summary>
    ''' Maps domain name to a Hashtable of user name to user id or "Not_Found". CacheDomain fills a
    ''' domain in bulk, SearchUser adds single users, and the AddUserToDT and AddUserToPool bodies
    ''' read ids from it.
    ''' </summary>
    Public dicusersbydomain As New Dictionary(Of String, Hashtable)
    Public smachineass As String
    ''' <summary>
    ''' Short machine names from SearchAllReg, each the part before the first dot. A single
    ''' "Not_Found" entry marks an empty result.
    ''' </summary>
    Public alregmachines As New ArrayList
    ''' <summary>
    ''' Resets the progress bar and reads the chosen file on a separate thread so the form stays
    ''' responsive; for that reason Import_CSV reaches the controls only through Invoke.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        prog.Minimum = 0
        prog.Value = 0
        ImportThread = New Thread(New ThreadStart(AddressOf Import_CSV))
        ImportThread.Start()
    End Sub
    ''' <summary>
    ''' Reads the file line by line into lstPools, one row per line with the columns machine,
    ''' domain, user and status. Only the first line is skipped as a header, and only when it
    ''' contains a comma. Lines without a comma become Not_Read rows. Example: "PC01,CORP\jdoe"
    ''' becomes pc01 | CORP | jdoe | "", while "PC02,jdoe" becomes pc02 | No Domain | jdoe | a
    ''' message saying the user needs a domain.
    ''' </summary>
    Public Sub Import_CSV()
        Try

            ' Clears rows from any earlier import, on the UI thread.
            Dim setvalues As [Delegate] = New VoidCallback(Sub() lstPools.Items.Clear())
            lstPools.Invoke(setvalues)
            Using objReader As New System.IO.StreamReader(OpenFileDialog1.FileName)
                Dim i As Integer = 0
                Dim sTemp As String = ""
                Do While objReader.Peek() <> -1
                    ' i counts the lines read, header included. After 2000 lines, that is a header
                    ' plus 1999 rows, the import stops with a message; the rows already added
                    ' stay, and this path leaves btnentitle as it was.
                    If i = 2000 Then
                        MsgBox("You can only import 2000 desktops into a pool" & vbCrLf & "Please Create Another Pool", MsgBoxStyle.Exclamation, "Max size per pool reached")
                        Exit Sub
                    End If
                    sTemp = ""
                    sTemp = objReader.ReadLine()
                    ' Quotes are stripped before splitting, so "PC01" reads as PC01; a comma
                    ' inside quotes still splits the field.
                    If InStr(sTemp, ControlChars.Quote) > 0 Then
                        sTemp = Replace(sTemp, ControlChars.Quote, "")
                        write_log("Detected and removing quote symbol")
                    End If
                    If InStr(sTemp, ",") < 1 Then
                        ' Invoke runs synchronously, so the row assigned to nitem here is in place
                        ' before the following calls add its subitems.
                        setvalues = New VoidCallback(Sub() nitem = lstPools.Items.Add("Not_Read"))
                        lstPools.Invoke(setvalues)
                        setvalues = New VoidCallback(Sub() nitem.SubItems.Add("Not_Read"))
                        lstPools.Invoke(setvalues)
                        setvalues = New VoidCallback(Sub() nitem.SubItems.Add("Not_Read"))
                        lstPools.Invoke(setvalues)
                        setvalues = New VoidCallback(Sub() nitem.SubItems.Add("Not able to read - make sure line is comma separated"))
                        lstPools.Invoke(setvalues)
                    Else
                        Dim saParts As Array
                        If i = 0 Then
                            i += 1
                            Continue Do
                        End If
                        ' Only the first two fields are used and any further fields are ignored. A
                        ' line such as "PC01," has an empty second field, which yields No Domain
                        ' and an empty user.
                        saParts = Split(sTemp, ",")
                        setvalues = New VoidCallback(Sub() nitem = lstPools.Items.Add(LCase(Trim(saParts(0)))))
                        lstPools.Invoke(setvalues)
                        ' A backslash splits the second field into domain and user; with more than
                        ' one backslash only the first two pieces are kept.
                        If InStr(saParts(1), "\") > 0 Then
                            Dim saDomainType As Array
                            saDomainType = Split(saParts(1), "\")
                            setvalues = New VoidCallback(Sub() nitem.SubItems.Add(Trim(saDomainType(0))))
                            lstPools.Invoke(setvalues)
                            setvalues = New VoidCallback(Sub() nitem.SubItems.Add(Trim(saDomainType(1))))
                            lstPools.Invoke(setvalues)
                        Else
                            setvalues = New VoidCallback(Sub() nitem.SubItems.Add("No Domain"))
                            lstPools.Invoke(setvalues)
                            setvalues = New VoidCallback(Sub() nitem.SubItems.Add(Trim(saParts(1))))
                            lstPools.Invoke(setvalues)
                            setvalues = New VoidCallback(Sub() nitem.SubItems.Add("This user cannot be processed without a domain"))
                            lstPools.Invoke(setvalues)
                        End If
                        ' Adds the empty status column that adddtanddents fills through
                        ' SubItems(3). On No Domain rows, position 3 already holds the message, so
                        ' this becomes a fifth column.
                        setvalues = New VoidCallback(Sub() nitem.SubItems.Add(""))
                        lstPools.Invoke(setvalues)
                    End If
                    i += 1
                Loop
                ' The entitle button is enabled only when rows exist and ssession is non-empty.
                If lstPools.Items.Count > 0 And ssession <> "" Then
                    setvalues = New VoidCallback(Sub() btnentitle.Enabled = True)
                    btnentitle.Invoke(setvalues)
                End If
                ' i - 1 leaves out the header line, while the log entry below reports i with the
                ' header included.
                MsgBox("Done reading " & i - 1 & " lines from the .CSV file", MsgBoxStyle.Information, "Done Reading")
                write_log("Read " & i & " lines from CSV")
            End Using
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Exclamation, "Error Importing CSV")
        End Try

    End Sub
    ''' <summary>
    ''' Opens the key read-only under HKEY_CURRENT_USER and closes it at once, reporting only
    ''' whether it exists.
    ''' </summary>
    Public Function reg_key_exists(spath As String) As Boolean
        Dim thekey As Microsoft.Win32.RegistryKey
        thekey = Registry.CurrentUser.OpenSubKey(spath, False)
        If thekey Is Nothing Then
            reg_key_exists = False
        Else
            reg_key_exists = True
            thekey.Close()
        End If
    End Function
    ''' <summary>
    ''' Writes a string value into an existing key. If the key is missing, OpenSubKey returns
    ''' Nothing, SetValue throws, and the error is shown instead of raised.
    ''' </summary>
    Public Sub Reg_Write(spath As String, sname As String, svalue As String)
        Dim RegKey As Microsoft.Win32.RegistryKey
        Try
            RegKey = Registry.CurrentUser.OpenSubKey(spath, True)
            RegKey.SetValue(sname, svalue)
            RegKey.Close()
        Catch ex As Exception
            MessageBox.Show("Error:  " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the value, or "NO_VALUE" when the value is absent or empty, since VB compares ""
    ''' equal to Nothing. Returns "ERROR" when the key cannot be opened, after showing the message.
    ''' Callers test against these two marker strings.
    ''' </summary>
    Public Function Reg_Read(spath As String, sname As String) As String
        Dim RegKey As Microsoft.Win32.RegistryKey
        Dim sValue As String

        Try
            RegKey = Registry.CurrentUser.OpenSubKey(spath, True)
            sValue = RegKey.GetValue(sname)
            RegKey.Close()
            If sValue = Nothing Then
                Reg_Read = "NO_VALUE"
            Else
                Reg_Read = sValue
            End If

        Catch ex As Exception
            MessageBox.Show("Error: " & ex.Message)
            Reg_Read = "ERROR"
        End Try
    End Function
    ''' <summary>
    ''' Encodes the UTF-8 bytes of the text as Base64.
    ''' </summary>
    Function EncodeBase64(ByVal input As String) As String
        Return System.Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(input))
    End Function
    ''' <summary>
    ''' Reverses EncodeBase64; FromBase64String throws FormatException on text that is not valid
    ''' Base64.
    ''' </summary>
    Function DecodeBase64(ByVal input As String) As String
        Dim byteArray As Byte() = System.Convert.FromBase64String(input)
        Return System.Text.Encoding.UTF8.GetString(byteArray, 0, byteArray.Length)
    End Function
    ''' <summary>
    ''' Creates the registry key, loads the trusted certificate hashes and the last server, then
    ''' opens the log. Errors are swallowed, and write_log writes only when fstream was opened here.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'Check the reg key
            Dim skey As String
            ' The same key path appears as a literal in each registry call below and in
            ' btnConnectCS_Click, so changing it means changing every copy.
            skey = "Software\EvteTo Flings\Horizon Unmanaged"
            If reg_key_exists(skey) = False Then
                Try
                    Registry.CurrentUser.CreateSubKey("Software\EvteTo Flings\Horizon Unmanaged")
                Catch ex As Exception
                    MessageBox.Show("Error: " & ex.Message)
                End Try
            End If

            If Reg_Read("Software\EvteTo Flings\Horizon Unmanaged", "TrustedCerts") <> "NO_VALUE" Then
                Dim sTemp As String
                sTemp = Reg_Read("Software\EvteTo Flings\Horizon Unmanaged", "TrustedCerts")
                ' The value holds hashes separated by "|"; a value without a separator is one
                ' hash. A trailing separator adds an empty entry, which matches no certificate
                ' hash.
                If InStr(sTemp, "|") > 0 Then
                    Dim saCerts As Array
                    saCerts = Split(sTemp, "|")
                    For Each thing In saCerts
                        atrustedcerts.Add(thing)
                    Next
                Else
                    atrustedcerts.Add(sTemp)
                End If
            End If

            ' Prefills the server box with the address btnConnectCS_Click last saved.
            If Reg_Read("Software\EvteTo Flings\Horizon Unmanaged", "ConnServer") <> "NO_VALUE" Then
                txtconnserver.Text = Reg_Read("Software\EvteTo Flings\Horizon Unmanaged", "ConnServer")
            End If

            sappuser = (Environment.UserDomainName & "\" & Environment.UserName)
            Dim smachinename, scustomtemp As String
            smachinename = System.Environment.MachineName
            scustomtemp = My.Computer.FileSystem.SpecialDirectories.Temp
            ' VB turns a midnight Date into its date part only, in the current culture's format.
            ' Slashes are then replaced so the text can sit in a file name, giving one log file
            ' per day.
            Dim sdatenow As String = Replace(DateTime.Now.Date, "/", "_")
            slogpath = scustomtemp & "\Horizon_Manual" & sdatenow & ".log"

            ' Append mode keeps every start on the same day in one file.
            fstream = New StreamWriter(slogpath, True)
            fstream.WriteLine("Starting at " & Now & " From: " & smachinename & " as: " & sappuser & "******************")
            fstream.Flush()
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Each entry is the current time, a comma, then the text, flushed at once so the file stays
    ''' current. It is called from the worker threads as well as the UI thread.
    ''' </summary>
    Sub write_log(stext As String)
        ' No log is written when Form1_Load could not open it.
        If fstream Is Nothing Then Exit Sub
        fstream.WriteLine(DateTime.Now & "," & stext)
        fstream.Flush()
    End Sub
    ''' <summary>
    ''' A certificate is accepted only when its hash string is in atrustedcerts, whatever
    ''' sslPolicyErrors reports. The dlgCert labels are filled on every call so the certificate can
    ''' be shown afterwards. The method is Shared and may run on another thread, so scerthash is
    ''' Shared too.
    ''' </summary>
    Public Shared Function ServerCertificateValidationCallback( _
    ByVal sender As Object, _
     ByVal certificate As X509Certificate2, _
     ByVal chain As X509Chain, _
     ByVal sslPolicyErrors As SslPolicyErrors) _
   As Boolean
        Form1.scerthash = certificate.GetCertHashString
        ' GetExpirationDateString gives a culture-formatted date that CDate parses back under the
        ' same culture. For an expired certificate the user is asked first. Yes still requires the
        ' hash to be trusted. No leaves the If, and the function returns the Boolean default
        ' False, without filling dlgCert.
        If CDate(certificate.GetExpirationDateString) < Now Then

            Dim sans As MsgBoxResult = MsgBox("Certificate has expired on " & certificate.GetExpirationDateString & vbNewLine & "Would you still like to connect?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Certificate Has Expired")
            If sans = MsgBoxResult.Yes Then
                Dim shash As String = certificate.GetCertHashString
                For Each cert As String In Form1.atrustedcerts
                    If cert = shash Then
                        dlgCert.lblIssuedBy.Text = "Issued By: " & certificate.Issuer
                        dlgCert.lblIssuedto.Text = "Issued To: " & certificate.Subject
                        dlgCert.lblsn.Text = "Serial Number: " & certificate.GetSerialNumberString
                        dlgCert.lblvalidfrom.Text = "Valid from " & certificate.GetEffectiveDateString & " to " & certificate.GetExpirationDateString
                        dlgCert.lbl256fp.Text = "Thumbprint: " & certificate.Thumbprint
                        dlgCert.lblCertError.Text = "Certificate Errors: " & sslPolicyErrors.ToString
                        Return True
                    End If
                Next
                dlgCert.lblIssuedBy.Text = "Issued By: " & certificate.Issuer
                dlgCert.lblIssuedto.Text = "Issued To: " & certificate.Subject
                dlgCert.lblsn.Text = "Serial Number: " & certificate.GetSerialNumberString
                dlgCert.lblvalidfrom.Text = "Valid from " & certificate.GetEffectiveDateString & " to " & certificate.GetExpirationDateString
                dlgCert.lbl256fp.Text = "Thumbprint: " & certificate.Thumbprint
                dlgCert.lblCertError.Text = "Certificate Errors: " & sslPolicyErrors.ToString
                Return False
            Else
            End If
        Else
            Dim shash As String = certificate.GetCertHashString
            ' The comparison is exact and case-sensitive on the hex text, so stored hashes must be
            ' in the uppercase form GetCertHashString returns.
            For Each cert As String In Form1.atrustedcerts
                If cert = shash Then
                    dlgCert.lblIssuedBy.Text = "Issued By: " & certificate.Issuer
                    dlgCert.lblIssuedto.Text = "Issued To: " & certificate.Subject
                    dlgCert.lblsn.Text = "Serial Number: " & certificate.GetSerialNumberString
                    dlgCert.lblvalidfrom.Text = "Valid from " & certificate.GetEffectiveDateString & " to " & certificate.GetExpirationDateString
                    dlgCert.lbl256fp.Text = "Thumbprint: " & certificate.Thumbprint
                    dlgCert.lblCertError.Text = "Certificate Errors: " & sslPolicyErrors.ToString
                    Return True
                End If
            Next
            ' No stored hash matched. The labels still describe the certificate so it can be
            ' shown, and False makes the request fail with a WebException, which getdata reports.
            dlgCert.lblIssuedBy.Text = "Issued By: " & certificate.Issuer
            dlgCert.lblIssuedto.Text = "Issued To: " & certificate.Subject
            dlgCert.lblsn.Text = "Serial Number: " & certificate.GetSerialNumberString
            dlgCert.lblvalidfrom.Text = "Valid from " & certificate.GetEffectiveDateString & " to " & certificate.GetExpirationDateString
            dlgCert.lbl256fp.Text = "Thumbprint: " & certificate.Thumbprint
            dlgCert.lblCertError.Text = "Certificate Errors: " & sslPolicyErrors.ToString
            Return False
        End If
    End Function


    ''' <summary>
    ''' Runs one named API call. thequery chooses both the JSON body written and how the response is
    ''' parsed. Names without a body case, such as GetVersion, GetAG and PoolDetails, send only the
    ''' headers with the given method. Results land in form fields or controls rather than a return
    ''' value. A WebException is shown in a message box and swallowed, so callers find the fields as
    ''' they were before the parse step. Other exception types propagate to the caller.
    ''' </summary>
    Public Sub getdata(ByVal uri As Uri, ByVal contentType As String, ByVal method As String, ByVal thequery As String)
        Dim responseString As String = ""
        Try
            ' create the HttpWebRequest object
            Dim request As System.Net.HttpWebRequest = DirectCast(System.Net.WebRequest.Create(uri), System.Net.HttpWebRequest)
            request.ContentType = contentType
            request.Method = method
            request.CookieContainer = cookies
            request.Accept = "application/json"
            request.Headers.Add("CSRFToken:" & csrftoken)
            ' The callback is set on this request, so the hash-based trust check applies to each
            ' call made here.
            request.ServerCertificateValidationCallback = AddressOf ServerCertificateValidationCallback
            Select Case thequery
                Case Is = "SearchUser"
                    ' Asks for at most one non-group entry whose domain and name equal
                    ' stheuserdomain and susertoadd. Both are inserted into the JSON text as they
                    ' are, so they must not hold double quotes or backslashes.
                    Dim sdata As String = "{""queryEntityType"":""ADUserOrGroupSummaryView"",""startingOffset"":0,""limit"":1,""filter"":{""type"":""And"",""filters"":[{""type"":""Equals"",""memberName"":""base.domain"",""value"":""" & stheuserdomain & """},{""type"":""Equals"",""memberName"":""base.group"",""value"":false},{""type"":""Equals"",""memberName"":""base.name"",""value"":""" & susertoadd & """}]}}"
                    Dim rData As Byte() = System.Text.Encoding.UTF8.GetBytes(sdata)
                    request.ContentLength = rData.Length
                    Dim requestStream As IO.Stream = request.GetRequestStream()
                    requestStream.Write(rData, 0, rData.Length)
                    requestStream.Close()
                Case Is = "CacheDomain"
                    ' Fetches up to 2000 non-group entries of one domain in a single page. A
                    ' larger domain is cached only in part, and users beyond the page are found
                    ' later through SearchUser.
                    Dim sdata As String = "{""queryEntityType"":""ADUserOrGroupSummaryView"",""startingOffset"":0,""limit"":2000,""filter"":{""type"":""And"",""filters"":[{""type"":""Equals"",""memberName"":""base.group"",""value"":false},{""type"":""Equals"",""memberName"":""base.domain"",""value"":""" & stheuserdomain & """}]}}"
                    Dim rData As Byte() = System.Text.Encoding.UTF8.GetBytes(sdata)
                    request.ContentLength = rData.Length
                    Dim requestStream As IO.Stream = request.GetRequestStream()
                    requestStream.Write(rData, 0, rData.Length)
                    requestStream.Close()
                Case Is = "SearchRegMachine"
                    ' The filter uses Contains, so the parse step keeps only the machine whose name,
                    ' or its part before the first dot, is the CSV name.
                    Dim sdata As String = "{""entityType"":""RegisteredPhysicalMachineInfo"",""queryEntityType"":""RegisteredPhysicalMachineInfo"",""sortDescending"":false,""startingOffset"": 0,""filter"": {""type"":""And"",""filters"": [{""type"": ""Contains"",""memberName"": ""machineBase.name"",""value"":""" & smachinefromcsv & """}]}}"
                    Dim rData As Byte() = System.Text.Encoding.UTF8.GetBytes(sdata)
                    request.ContentLength = rData.Length
                    Dim requestStream As IO.Stream = request.GetRequestStream()
                    requestStream.Write(rData, 0, rData.Length)
                    requestStream.Close()
                Case Is = "SearchPoolMachine"
                    ' The same Contains search, run against machines already in pools; the matched
                    ' entry's base.desktopname becomes sinpool.
                    Dim sdata As String = "{""entityType"":""MachineSummaryView"",""queryEntityType"":""MachineSummaryView"",""sortDescending"":false,""startingOffset"":0,""filter"":{""type"":""Contains"",""memberName"":""base.name"",""value"":""" & smachinefromcsv & """}}"
                    Dim rData As Byte() = System.Text.Encoding.UTF8.GetBytes(sdata)
                    request.ContentLength = rData.Length
                    Dim requestStream As IO.Stream = request.GetRequestStream()
                    requestStream.Write(rData, 0, rData.Length)
                    requestStream.Close()
                Case Is = "CreatePool"
                    ' Builds a manual pool with dedicated assignment, an unmanaged source and no
                    ' machines. It takes the name and display name from CreatePool, the access
                    ' group id looked up by the combo text in CreatePool.htag, and sproto as the
                    ' default protocol. The check boxes are lowercased into JSON true or false. A
                    ' group name missing from htag yields Nothing, which concatenates as an empty
                    ' id.
                    Dim sdata As String = "{""base"":{""name"":""" & CreatePool.txtPoolName.Text & """,""displayName"":""" & CreatePool.txtPoolDisplay.Text & """,""description"":""Created at " & Now & " by " & Environment.UserName & " using Horizon Unmanaged Machines" & """,""accessGroup"":""" & CreatePool.htag(CreatePool.cmbag.Text) & """},""desktopSettings"":{""enabled"":true,""cloudManaged"":false,""cloudAssigned"":false,""deleting"":false,""connectionServerRestrictions"":null,""logoffSettings"":{""powerPolicy"":""TAKE_NO_POWER_ACTION"",""automaticLogoffPolicy"":""NEVER"",""automaticLogoffMinutes"":120,""allowUsersToResetMachines"":false,""allowMultipleSessionsPerUser"":false,""deleteOrRefreshMachineAfterLogoff"":""NEVER"",""refreshOsDiskAfterLogoff"":""NEVER"",""refreshPeriodDaysForReplicaOsDisk"":1,""refreshThresholdPercentageForReplicaOsDisk"":1},""displayProtocolSettings"":{""supportedDisplayProtocols"":[""PCOIP"",""RDP"",""BLAST""],""defaultDisplayProtocol"":""" & sproto & """,""allowUsersToChooseProtocol"":true,""pcoipDisplaySettings"":{""renderer3D"":""DISABLED"",""enableGRIDvGPUs"":false,""vRamSizeMB"":96,""vRamSizeKB"":0,""maxNumberOfMonitors"":""2"",""maxResolutionOfAnyOneMonitor"":""WUXGA""},""enableHTMLAccess"":" & LCase(CreatePool.chkHTML.Checked) & ",""enableCollaboration"":" & LCase(CreatePool.chkSC.Checked) & "},""flashSettings"":{""quality"":""NO_CONTROL"",""throttling"":""DISABLED""},""mirageConfigurationOverrides"":{""overrideGlobalSetting"":false,""enabled"":false},""clientRestrictions"":false,""shortcutLocations"":null,""supportedSessionType"":""DESKTOP""},""type"":""MANUAL"",""manualDesktopSpec"":{""userAssignment"":{""userAssignment"":""DEDICATED"",""automaticAssignment"":false},""source"":""UNMANAGED"",""machines"":[],""viewStorageAcceleratorSettings"":{""useViewStorageAccelerator"":false,""viewComposerDiskTypes"":""OS_DISKS"",""regenerateViewStorageAcceleratorDays"":7,""blackoutTimes"":null}},""globalEntitlementData"":null}"
                    Dim rData As Byte() = System.Text.Encoding.UTF8.GetBytes(sdata)
                    request.ContentLength = rData.Length
                    Dim requestStream As IO.Stream = request.GetRequestStream()
                    requestStream.Write(rData, 0, rData.Length)
                    requestStream.Close()
                Case Is = "GetPools"
                    ' Unfiltered page of pool summaries; the parse step keeps only pools whose
                    ' source is UNMANAGED.
                    Dim sdata As String = "{""entityType"":""DesktopSummaryView"",""queryEntityType"":""DesktopSummaryView"",""sortDescending"":false,""startingOffset"":0}"
                    Dim rData As Byte() = System.Text.Encoding.UTF8.GetBytes(sdata)
                    request.ContentLength = rData.Length
                    Dim requestStream As IO.Stream = request.GetRequestStream()
                    requestStream.Write(rData, 0, rData.Length)
                    requestStream.Close()
                Case Is = "GetPoolEntitlements"
                    ' spoolid is the pool id that btnentitle_Click took for the run.
                    Dim sdata As String = "{""entityType"":""EntitledUserOrGroupLocalSummaryView"",""queryEntityType"":""EntitledUserOrGroupLocalSummaryView"",""sortDescending"":false,""startingOffset"":0,""filter"":{""type"":""Contains"",""memberName"":""localData.desktops"",""value"":[""" & spoolid & """]}}"
                    Dim rData As Byte() = System.Text.Encoding.UTF8.GetBytes(sdata)
                    request.ContentLength = rData.Length
                    Dim requestStream As IO.Stream = request.GetRequestStream()
                    requestStream.Write(rData, 0, rData.Length)
                    requestStream.Close()
                Case Is = "IsUnique"
                    ' Asks whether the name typed into CreatePool is free for a desktop pool.
                    Dim sdata As String = "{""name"":""" & CreatePool.txtPoolName.Text & """,""type"":""DESKTOP""}"
                    Dim rData As Byte() = System.Text.Encoding.UTF8.GetBytes(sdata)
                    request.ContentLength = rData.Length
                    Dim requestStream As IO.Stream = request.GetRequestStream()
                    requestStream.Write(rData, 0, rData.Length)
                    requestStream.Close()
                Case Is = "GetMachineData"
                    ' htpools(sthepool) gives the pool id for the name in sthepool; a name missing
                    ' from htpools yields Nothing and sends an empty id.
                    Dim sdata As String = "{""entityType"":""MachineDetailsView"",""queryEntityType"":""MachineDetailsView"",""sortDescending"":false,""startingOffset"":0,""filter"":{""type"":""Equals"",""memberName"":""desktopData.id"",""value"":""" & htpools(sthepool) & """}}"
                    Dim rData As Byte() = System.Text.Encoding.UTF8.GetBytes(sdata)
                    request.ContentLength = rData.Length
                    Dim requestStream As IO.Stream = request.GetRequestStream()
                    requestStream.Write(rData, 0, rData.Length)
                    requestStream.Close()
                Case Is = "AddMachinetoPool"
                    ' Adds the registered machine id held in smachine to pool spoolid.
                    Dim sdata As String = "{""id"":""" & spoolid & """, ""machines"": [""" & smachine & """]}"
                    Dim rData As Byte() = System.Text.Encoding.UTF8.GetBytes(sdata)
                    request.ContentLength = rData.Length
                    Dim requestStream As IO.Stream = request.GetRequestStream()
                    requestStream.Write(rData, 0, rData.Length)
                    requestStream.Close()
                Case Is = "AddUserToDT"
                    ' Sets the machine's assigned user to the cached id. Indexing throws
                    ' KeyNotFoundException when stheuserdomain has no entry, so the user lookup
                    ' must run first.
                    Dim sdata As String = "{""id"":""" & smachine & """,""updates"":{""base.user"":""" & dicusersbydomain(stheuserdomain).Item(susertoadd) & """}}"
                    Dim rData As Byte() = System.Text.Encoding.UTF8.GetBytes(sdata)
                    request.ContentLength = rData.Length
                    Dim requestStream As IO.Stream = request.GetRequestStream()
                    requestStream.Write(rData, 0, rData.Length)
                    requestStream.Close()
                Case Is = "AddUserToPool"
                    ' The entitlement body is a JSON array holding one user-to-pool pair.
                    Dim sdata As String = "[{""userOrGroup"":""" & dicusersbydomain(stheuserdomain).Item(susertoadd) & """,""resource"":""" & spoolid & """}]"
                    Dim rData As Byte() = System.Text.Encoding.UTF8.GetBytes(sdata)
                    request.ContentLength = rData.Length
                    Dim requestStream As IO.Stream = request.GetRequestStream()
                    requestStream.Write(rData, 0, rData.Length)
                    requestStream.Close()
                Case Is = "SearchAllReg"
                    ' Unfiltered list of registered machines, used for the export.
                    Dim sdata As String = "{""entityType"":""RegisteredPhysicalMachineInfo"",""queryEntityType"":""RegisteredPhysicalMachineInfo"",""sortDescending"":false,""startingOffset"":0}"
                    Dim rData As Byte() = System.Text.Encoding.UTF8.GetBytes(sdata)
                    request.ContentLength = rData.Length
                    Dim requestStream As IO.Stream = request.GetRequestStream()
                    requestStream.Write(rData, 0, rData.Length)
                    requestStream.Close()
            End Select

            ' The request is sent here. A failing status raises WebException and skips the parse
            ' step. For POST, the body stream has already been closed above, which must happen
            ' before GetResponse.
            Dim responseStream As IO.Stream = request.GetResponse().GetResponseStream()

            ' read response stream into a string via StreamReader
            Dim reader As New System.IO.StreamReader(responseStream)
            responseString = reader.ReadToEnd()
            reader.Close()
            Dim js As New JavaScriptSerializer()
            Select Case thequery
                Case Is = "GetPools"
                    ' The response is a single JSON object; wrapping it in brackets lets the
                    ' serializer read it as a one-element list, so rresp(0) is that object.
                    ' GetVersion and GetAG skip the wrapping because their responses are already
                    ' arrays.
                    Dim thejson As String = "[" & responseString & "]"
                    Dim rresp As List(Of desktop_pools) = DirectCast(js.Deserialize(thejson, GetType(List(Of desktop_pools))), List(Of desktop_pools))
                    cmbpools.Items.Clear()
                    For x As Integer = 0 To rresp(0).results.Count - 1
                        If rresp(0).results(x).desktopSummaryData.source = "UNMANAGED" Then
                            ' Hashtable.Add throws ArgumentException on a name already present,
                            ' which is why refresh_pool clears htpools before this call.
                            htpools.Add(rresp(0).results(x).desktopSummaryData.name, rresp(0).results(x).ID)
                            cmbpools.Items.Add(rresp(0).results(x).desktopSummaryData.name)
                        End If
                    Next
                Case Is = "GetPoolEntitlements"
                    Dim thejson As String = "[" & responseString & "]"
                    Dim rresp As List(Of PoolEnts) = DirectCast(js.Deserialize(thejson, GetType(List(Of PoolEnts))), List(Of PoolEnts))
                    ' The entry for spoolid is replaced, not merged, so it mirrors the latest
                    ' server response.
                    If dicpoolents.ContainsKey(spoolid) Then
                        dicpoolents.Remove(spoolid)
                    End If
                    Dim alents As New ArrayList
                    For pe As Integer = 0 To rresp(0).results.Count - 1
                        alents.Add(rresp(0).results(pe).id)
                    Next
                    dicpoolents.Add(spoolid, alents)

                Case Is = "SearchRegMachine"
                    smachine = ""
                    Dim thejson As String = "[" & responseString & "]"
                    Dim rresp As List(Of machines) = DirectCast(js.Deserialize(thejson, GetType(List(Of machines))), List(Of machines))
                    ' Drops each result whose full name and first dot-separated label both differ
                    ' from the CSV name, ignoring case. Example: for pc01 it keeps PC01 and
                    ' pc01.corp.local but drops pc010 and xpc01.corp.local. If several remain, the
                    ' first is taken.
                    rresp(0).results.RemoveAll(Function(m) LCase(m.machinebase.name) <> LCase(smachinefromcsv) And LCase(Split(m.machinebase.name, ".")(0)) <> LCase(smachinefromcsv))
                    If rresp(0).results.Count = 0 Then
                        smachine = "Not_Found"
                    Else
                        smachine = rresp(0).results(0).id
                    End If
                Case Is = "SearchAllReg"
                    alregmachines.Clear()
                    Dim thejson As String = "[" & responseString & "]"
                    Dim rresp As List(Of machines) = DirectCast(js.Deserialize(thejson, GetType(List(Of machines))), List(Of machines))
                    ' An empty result leaves one Not_Found marker, which btnRegistered_Click tests
                    ' at index 0, and leaves before any names are added.
                    If rresp(0).results.Count = 0 Then
                        alregmachines.Add("Not_Found")
                        MsgBox("No registered machines found", MsgBoxStyle.Exclamation, "None Found")
                        Exit Sub
                    End If
                    For x As Integer = 0 To rresp(0).results.Count - 1
                        Dim saparts As Array
                        ' Only the part before the first dot is kept, so pc01.corp.local is
                        ' exported as pc01.
                        saparts = Split(rresp(0).results(x).machinebase.name, ".")
                        alregmachines.Add(saparts(0))
                    Next

                Case Is = "GetVersion"

                    Dim thejson As String = responseString
                    Dim rresp As List(Of ConnectionServers) = DirectCast(js.Deserialize(thejson, GetType(List(Of ConnectionServers))), List(Of ConnectionServers))

                    For x As Integer = 0 To rresp.Count - 1
                        ' Shows the version from the entry flagged as the local server; with no
                        ' flagged entry the label is left unchanged.
                        If rresp(x).general.localConnectionServer = "True" Then
                            lblVersion.Text = "Horizon Version: " & rresp(x).general.version
                        End If
                    Next
                Case Is = "GetMachineData"
                    Dim thejson As String = "[" & responseString & "]"
                    Dim rresp As List(Of machines) = DirectCast(js.Deserialize(thejson, GetType(List(Of machines))), List(Of machines))
                    For r As Integer = 0 To rresp(0).results.Count - 1
                        ' Appends to the Pools form's machine list; this case does not clear the
                        ' list first.
                        nitem = Pools.lstMachines.Items.Add(rresp(0).results(r).data.name)
                        nitem.SubItems.Add(rresp(0).results(r).data.type)
                        nitem.SubItems.Add(rresp(0).results(r).data.agentversion)
                        nitem.SubItems.Add(rresp(0).results(r).data.basicState)
                        ' Only the first assigned user name is shown.
                        If rresp(0).results(r).data.assignedUserNames.Count > 0 Then
                            nitem.SubItems.Add(rresp(0).results(r).data.assignedUserNames(0))
                        Else
                            nitem.SubItems.Add("No Entitlememnts")
                        End If
                    Next

                Case Is = "GetAG"
                    ' Rebuilt from scratch so the CreatePool body looks up current group names and
                    ' ids.
                    CreatePool.htag.Clear()
                    Dim thejson As String = responseString
                    Dim rresp As List(Of AssignmentGroup) = DirectCast(js.Deserialize(thejson, GetType(List(Of AssignmentGroup))), List(Of AssignmentGroup))
                    For r As Integer = 0 To rresp.Count - 1
                        CreatePool.htag.Add(rresp(r).AssignmentGroupBase.name, rresp(r).id)
                    Next
                Case Is = "IsUnique"
                    Dim thejson As String = "[" & responseString & "]"
                    Dim rresp As List(Of PoolUnique) = DirectCast(js.Deserialize(thejson, GetType(List(Of PoolUnique))), List(Of PoolUnique))
                    bunique = rresp(0).isUnique
                Case Is = "SearchUser"
                    Dim thejson As String = "[" & responseString & "]"
                    Dim htuser As New Hashtable
                    Dim rresp As List(Of User) = DirectCast(js.Deserialize(thejson, GetType(List(Of User))), List(Of User))
                    ' No match stores "Not_Found" for the user so adddtanddents can still add the
                    ' machine without a user; an existing entry for the user is left as it is.
                    If rresp(0).results.Count = 0 Then
                        If dicusersbydomain.ContainsKey(stheuserdomain) = False Then
                            htuser.Add(susertoadd, "Not_Found")
                            dicusersbydomain.Add(stheuserdomain, htuser)
                        Else
                            'add a value to the hastable if not there??
                            If dicusersbydomain(stheuserdomain).ContainsKey(susertoadd) Then
                                'nop
                            Else
                                dicusersbydomain(stheuserdomain).Add(susertoadd, "Not_Found")
                            End If
                        End If
                    Else

                        ' With a limit of 1 this loop runs at most once. A new domain takes htuser
                        ' as its table; otherwise the id goes into the existing table unless the
                        ' user already has an entry there.
                        For us As Integer = 0 To rresp(0).results.Count - 1
                            htuser.Add(susertoadd, rresp(0).results(us).id)
                            If dicusersbydomain.ContainsKey(stheuserdomain) = False Then
                                dicusersbydomain.Add(stheuserdomain, htuser)
                            Else
                                'add a value to the hastable if not there??
                                If dicusersbydomain(stheuserdomain).ContainsKey(susertoadd) Then
                                    'nop
                                Else
                                    dicusersbydomain(stheuserdomain).Add(susertoadd, rresp(0).results(us).id)
                                End If
                            End If
                        Next
                    End If

                Case Is = "CacheDomain"
                    Dim thejson As String = "[" & responseString & "]"
                    Dim htcachedomainusers As New Hashtable
                    Dim rresp As List(Of User) = DirectCast(js.Deserialize(thejson, GetType(List(Of User))), List(Of User))
                    ' An empty result leaves the domain out of dicusersbydomain, so adddtanddents
                    ' goes on to SearchUser, which creates the entry.
                    If rresp(0).results.Count = 0 Then
                        'log an error that not caching enmy users
                        write_log("Unable to cache " & stheuserdomain & " domain users")

                    Else
                        write_log("Caching " & rresp(0).results.Count & " users")
                        For us As Integer = 0 To rresp(0).results.Count - 1
                            ' Keys are base.loginname values and Hashtable keys compare
                            ' case-sensitively, so a CSV user name finds its cached id only when
                            ' it matches the stored login name exactly.
                            htcachedomainusers.Add(rresp(0).results(us).base.loginname, rresp(0).results(us).id)
                        Next
                        ' A domain seen for the first time takes the whole cached table.
                        If dicusersbydomain.ContainsKey(stheuserdomain) = False Then
                            dicusersbydomain.Add(stheuserdomain, htcachedomainusers)
                        Else
                            'add a value to the hastable if not there??
                            If dicusersbydomain(stheuserdomain).ContainsKey(susertoadd) Then
                                'nop
                            Else
                                dicusersbydomain.Add(stheuserdomain, htcachedomainusers)
                            End If
                        End If
                    End If

                Case Is = "SearchPoolMachine"
                    smachine = ""
                    Dim thejson As String = "[" & responseString & "]"
                    Dim rresp As List(Of machines) = DirectCast(js.Deserialize(thejson, GetType(List(Of machines))), List(Of machines))
                    ' The same name match as SearchRegMachine, applied to pool members; sinpool is
                    ' set only when a match remains.
                    rresp(0).results.RemoveAll(Function(m) LCase(m.base.name) <> LCase(smachinefromcsv) And LCase(Split(m.base.name, ".")(0)) <> LCase(smachinefromcsv))
                    If rresp(0).results.Count = 0 Then
                        smachine = "Not_Found"
                    Else
                        smachine = rresp(0).results(0).id
                        sinpool = ""
                        sinpool = rresp(0).results(0).base.desktopname
                    End If
                Case Is = "CreatePool"
                    Dim spoolst As String = ""
                    ' An empty body counts as failure and any other body as success. On success
                    ' the pool list is reloaded, and the new pool is selected by name and copied
                    ' into sthepool.
                    If responseString = "" Then
                        spoolst = "Failed to Create Pool"
                    Else
                        spoolst = "Created Pool"
                        Thread.Sleep(500)
                        refresh_pool()
                        Thread.Sleep(500)
                        cmbpools.Text = CreatePool.txtPoolName.Text
                        sthepool = cmbpools.Text

                    End If

                    MsgBox("Pool Status: " & spoolst, MsgBoxStyle.Information, "Pool Creation Status")
                Case Is = "AddMachinetoPool"
                    ' Reached only after a successful response: AddMachinetoPool starts the status
                    ' text, and the two user calls below append to it.
                    saddtopoolstatus = "Added Machine to Pool"
                Case Is = "AddUserToDT"
                    saddtopoolstatus = saddtopoolstatus & " |  Added user to DT"
                Case Is = "AddUserToPool"
                    saddtopoolstatus = saddtopoolstatus & " |  Added user to Pool"

                Case Is = "PoolDetails"
                    Dim thejson As String = "[" & responseString & "]"
                    Dim rresp As List(Of PoolDetails) = DirectCast(js.Deserialize(thejson, GetType(List(Of PoolDetails))), List(Of PoolDetails))
                    ' Copies the pool's settings into the Pools form's text boxes.
                    Pools.txtPoolName.Text = rresp(0).PoolBaseInfo.displayname
                    Pools.txtPoolType.Text = rresp(0).type
                    Pools.txtSource.Text = rresp(0).source
                    Pools.txtassignment.Text = rresp(0).manualdesktopdata.userAssignment.userAssignment
                    Pools.txtaa.Text = rresp(0).manualdesktopdata.userAssignment.automaticAssignment
                    Pools.txtHTML.Text = rresp(0).desktopSettings.displayprotocolsettings.enableHTMLAccess
                    Pools.txtdefaultproto.Text = rresp(0).desktopSettings.displayprotocolsettings.defaultDisplayProtocol
                    Pools.txtstate.Text = rresp(0).desktopSettings.enabled
            End Select
        Catch ex As WebException
            ' The status code is looked for in the exception's message text, and a 403 is treated
            ' as an expired session.
            If InStr(ex.Message, "403") <> 0 Then
                MsgBox("Session expired. Please login again.")
            Else
                MsgBox("Error: " & ex.Message, MsgBoxStyle.Exclamation, "Error Getting API Data - " & thequery)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Saves the address for the next start, then opens the connection dialog modally; every later
    ''' request reads the address again from txtconnserver.
    ''' </summary>
    Private Sub btnConnectCS_Click(sender As Object, e As EventArgs) Handles btnConnectCS.Click
        Try

            If txtconnserver.Text = "" Then
                MsgBox("Please enter the address to a Connection Server", MsgBoxStyle.Information, "No Server Specified")
                Exit Sub
            Else
                horizonserver = txtconnserver.Text
                Reg_Write("Software\EvteTo Flings\Horizon Unmanaged", "ConnServer", txtconnserver.Text)
                dlgcs.ShowDialog()
                Exit Sub
            End If

        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Exclamation, "Error Logging In")
        End Try
    End Sub

    ''' <summary>
    ''' Confirms, copies the rows and the pool id on the UI thread, disables the button and starts
    ''' adddtanddents on a new thread. The confirmation shows sthepool from the last combo
    ''' selection, before it is read again from cmbpools.Text.
    ''' </summary>
    Private Sub btnentitle_Click(sender As Object, e As EventArgs) Handles btnentitle.Click
        Dim wantimport As MsgBoxResult = MsgBox("Are you sure you want to add machines and entitlements to the pool " & sthepool & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Import Data")
        If wantimport = MsgBoxResult.Yes Then
            alitems.Clear()
            alprocessed.Clear()
            If lstPools.Items.Count = 0 Then
                MsgBox("No items to import", MsgBoxStyle.Exclamation, "Import CSV")
                Exit Sub
            End If
            sthepool = ""
            sthepool = cmbpools.Text
            ' The placeholder text set by refresh_pool means no pool has been chosen; a typed name
            ' that is not in htpools gives spoolid Nothing.
            If sthepool = "<Select Pool>" Then
                MsgBox("Please select a Pool", MsgBoxStyle.Information, "Select A Pool")
                btnentitle.Enabled = True
                Exit Sub
            End If
            For Each item In lstPools.Items
                alitems.Add(item)
            Next
            ' The run's requests use this pool id, so changing or refreshing the pools while it
            ' runs does not move its rows to another pool.
            spoolid = htpools(sthepool)
            btnentitle.Enabled = False
            ImportThread = New Thread(New ThreadStart(AddressOf adddtanddents))
            ImportThread.Start()
        Else
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Worker loop over alitems. Each row's machine is first looked up among registered machines;
    ''' if absent, the pools are checked and the row is only reported. If present, the user id is
    ''' resolved through dicusersbydomain and the machine is added to the pool. For a known user,
    ''' the machine is then assigned and the user entitled to the pool, unless alprocessed or
    ''' dicpoolents show that was already done. Each outcome goes to the row's status column and to
    ''' the log.
    ''' </summary>
    Public Sub adddtanddents()
        Try
            Dim setvalues As [Delegate]
            Dim hmachines As New Hashtable
            Dim theuri As System.Uri

            ' The list and progress bar are read and set through Invoke because this runs off the
            ' UI thread. The bar runs from 1 to the row count, and icount advances once per row on
            ' each path through the loop.
            setvalues = New VoidCallback(Sub() imax = lstPools.Items.Count)
            cmbpools.Invoke(setvalues)
            setvalues = New VoidCallback(Sub() prog.Minimum = 1)
            prog.Invoke(setvalues)
            setvalues = New VoidCallback(Sub() prog.Maximum = imax)
            prog.Invoke(setvalues)
            icount = 1
            write_log("Starting to add users and entitlements")
            theuri = New System.Uri("https://" & txtconnserver.Text & "/view-vlsi/rest/v1/queryservice/query")
            ' Loads the pool's current entitlements once before the loop so the check at the end
            ' of each row can skip users already entitled.
            Call getdata(theuri, "application/json", "POST", "GetPoolEntitlements")
            write_log("Inital Get Pool Entitlements for pool: " & sthepool)
            For Each thing As ListViewItem In alitems
                write_log("*******************************************************************************")
                If thing.Text = "" Then
                    setvalues = New VoidCallback(Sub() prog.Value = icount)
                    prog.Invoke(setvalues)
                    icount += 1
                    Continue For
                End If
                ' The shared fields are reset for each row so values from the previous row cannot
                ' reach this row's request bodies.
                smachine = ""
                susertoadd = ""
                smachinefromcsv = ""
                stheuserdomain = ""

                smachinefromcsv = thing.Text
                stheuserdomain = thing.SubItems.Item(1).Text
                susertoadd = thing.SubItems.Item(2).Text
                ' Only Not_Read rows are skipped here. No Domain rows go on, with that literal
                ' text sent as the domain.
                If smachinefromcsv = "Not_Read" Then
                    write_log("Line could not be read - make sure it is comma separated")
                    setvalues = New VoidCallback(Sub() prog.Value = icount)
                    prog.Invoke(setvalues)
                    icount += 1
                    Continue For
                End If

                write_log("Processing Machine " & smachinefromcsv & " for user " & susertoadd)

                write_log("Searching for " & smachinefromcsv & " in registered devices")
                theuri = New System.Uri("https://" & txtconnserver.Text & "/view-vlsi/rest/v1/queryservice/query")
                ' smachine receives the id of the matching registered machine, or Not_Found.
                Call getdata(theuri, "application/json", "POST", "SearchRegMachine")
                write_log(smachinefromcsv & "=" & smachine)
                ' Not among registered machines: the row is only reported, either as already in a
                ' named pool or as not found, and nothing is added.
                If smachine = "Not_Found" Then
                    write_log(smachinefromcsv & " not found in registered devices - checking pools")
                    'can add these later in case they need to be added to the pool
                    sinpool = ""
                    ' hmachines caches the pool found for each machine in this run, "" for none.
                    If hmachines.ContainsKey(smachinefromcsv) Then
                        write_log(smachinefromcsv & " found locally in hashtable")
                        sinpool = hmachines.Item(smachinefromcsv)
                    Else
                        write_log(smachinefromcsv & " not found locally in hashtable - running query")
                        theuri = New System.Uri("https://" & txtconnserver.Text & "/view-vlsi/rest/v1/queryservice/query")
                        Call getdata(theuri, "application/json", "POST", "SearchPoolMachine")
                        write_log(smachinefromcsv & " added to local hashtable")
                        If hmachines.ContainsKey(smachinefromcsv) Then
                            'nop
                        Else
                            ' Stores sinpool, which is "" when no pool member matched, so a repeat
                            ' of the machine name later in the CSV skips the query.
                            hmachines.Add(smachinefromcsv, sinpool)
                        End If

                    End If
                    If sinpool <> "" Then
                        'error already in pool
                        write_log(smachinefromcsv & " already in pool " & sinpool & " skipping")
                        setvalues = New VoidCallback(Sub() thing.SubItems.Item(3).Text = "Already in Pool: " & sinpool)
                        lstPools.Invoke(setvalues)
                    Else
                        'not found in registered machines or pool to add to pool
                        write_log(smachinefromcsv & " not found - check the name and that it has a Horizon agent registered to " & txtconnserver.Text)
                        setvalues = New VoidCallback(Sub() thing.SubItems.Item(3).Text = "Machine Not Found")
                        lstPools.Invoke(setvalues)
                    End If
                Else
                    write_log("Searching for user: " & stheuserdomain & "\" & susertoadd)
                    write_log("Checking local hashtable for the user")
                    ' A domain not yet in dicusersbydomain is bulk-loaded with CacheDomain, and
                    ' then SearchUser runs for this user.
                    If dicusersbydomain.ContainsKey(stheuserdomain) = False Then
                        write_log("No local hashtable entry for domain " & stheuserdomain & " adding")
                        write_log("Only 2000 users can be cached")
                        theuri = New System.Uri("https://" & txtconnserver.Text & "/view-vlsi/rest/v1/queryservice/query")
                        Call getdata(theuri, "application/json", "POST", "CacheDomain")
                        write_log("Sleeping for 3 seconds to let query finish")
                        ' Fixed three-second pause between the bulk load and the single-user
                        ' query.
                        Thread.Sleep(3000)
                        write_log("Done sleeping")
                        write_log("User not found in local hashtable - running query against connection server")
                        theuri = New System.Uri("https://" & txtconnserver.Text & "/view-vlsi/rest/v1/queryservice/query")
                        Call getdata(theuri, "application/json", "POST", "SearchUser")
                    Else
                        If dicusersbydomain(stheuserdomain).ContainsKey(stheuserdomain) = False Then
                            write_log("User not found in local hashtable - running query against connection server")
                            theuri = New System.Uri("https://" & txtconnserver.Text & "/view-vlsi/rest/v1/queryservice/query")
                            Call getdata(theuri, "application/json", "POST", "SearchUser")
                        Else
                            write_log("Local Hashtable for domain " & stheuserdomain & " found - searching")
                            ' Skips the query when the user already has an id or Not_Found in the
                            ' domain's table.
                            If dicusersbydomain(stheuserdomain).ContainsKey(susertoadd) Then
                                write_log("User found in  local hashtable")
                            Else
                                write_log("User not found in local hashtable - running query against connection server")
                                theuri = New System.Uri("https://" & txtconnserver.Text & "/view-vlsi/rest/v1/queryservice/query")
                                Call getdata(theuri, "application/json", "POST", "SearchUser")
                            End If

                        End If
                        write_log("Done searching for user " & susertoadd)
                    End If
                    ' Relies on the lookup above having created the domain entry; if it is still
                    ' missing, the indexing throws and the catch at the end stops the whole run.
                    If dicusersbydomain(stheuserdomain).Item(susertoadd) = "Not_Found" Then
                        'find if the machine is free
                        If smachine <> "Not_Found" Then
                            'add this machine to the pool
                            write_log("Adding " & smachinefromcsv & " to pool " & sthepool)
                            ' Unknown user: the machine still goes into the pool, and the status
                            ' notes the missing user. A successful add overwrites
                            ' saddtopoolstatus, so the status starts from the add result.
                            theuri = New System.Uri("https://" & txtconnserver.Text & "/view-vlsi/rest/v1/Desktop/AddMachinesToManualDesktop")
                            Call getdata(theuri, "application/json", "POST", "AddMachinetoPool")
                            setvalues = New VoidCallback(Sub() thing.SubItems.Item(3).Text = saddtopoolstatus & " |  User not found")
                            lstPools.Invoke(setvalues)
                            write_log("DONE: Adding " & smachinefromcsv & " to pool " & sthepool)
                            Thread.Sleep(500)
                        End If
                    Else
                        'add dt
                        saddtopoolstatus = ""
                        write_log("Adding " & smachinefromcsv & " to pool " & sthepool)
                        ' Known user: the machine is added first, and the status shows that result
                        ' before the assignment and entitlement steps.
                        theuri = New System.Uri("https://" & txtconnserver.Text & "/view-vlsi/rest/v1/Desktop/AddMachinesToManualDesktop")
                        Call getdata(theuri, "application/json", "POST", "AddMachinetoPool")
                        setvalues = New VoidCallback(Sub() thing.SubItems.Item(3).Text = saddtopoolstatus)
                        lstPools.Invoke(setvalues)
                        write_log("DONE: Adding " & smachinefromcsv & " to pool " & sthepool)
                        Thread.Sleep(500)
                        'Add pool entitlement
                        write_log("Getting new internal identifier for the desktop")
                        write_log("Generating Base64 String")
                        Dim saParts As Array
                        ' The machine id is split on "/" and rebuilt as Machine/, segment 1, a
                        ' fixed Base64 segment, then segment 3; the result is the id AddUserToDT
                        ' sends. Example: a/b/c/d becomes Machine/b/<fixed>/d. At least four
                        ' segments are needed, or the indexing throws and ends the run.
                        saParts = Split(smachine, "/")
                        Dim sencoded As String = "QXNzaWduZWRNYWNoaW5l"
                        smachineass = ""
                        smachineass = "Machine/" & saParts(1) & "/" & sencoded & "/" & saParts(3)
                        smachine = smachineass
                        write_log("New Identifier for " & smachinefromcsv & ":" & smachine)
                        write_log("Adding desktop entitlement to " & smachinefromcsv & " to " & susertoadd)

                        ' A user given a machine by an earlier row keeps that one, and this
                        ' machine gets no user assignment in this run.
                        If alprocessed.Contains(susertoadd) Then
                            saddtopoolstatus = saddtopoolstatus & " | Already Assigned a DT"
                            setvalues = New VoidCallback(Sub() thing.SubItems.Item(3).Text = saddtopoolstatus)
                            lstPools.Invoke(setvalues)
                            write_log(susertoadd & " already assigned to a machine in this pool")
                        Else
                            'add pool dt
                            Thread.Sleep(1000)
                            ' Pause, then the assignment request. The user goes into alprocessed
                            ' once the call returns, whatever it reported, because getdata shows
                            ' errors itself instead of raising them.
                            theuri = New System.Uri("https://" & txtconnserver.Text & "/view-vlsi/rest/v1//Machine/Update")
                            Call getdata(theuri, "application/json", "POST", "AddUserToDT")
                            setvalues = New VoidCallback(Sub() thing.SubItems.Item(3).Text = saddtopoolstatus)
                            lstPools.Invoke(setvalues)
                            write_log("DONE: Adding desktop entitlement to " & smachinefromcsv & " to " & susertoadd)
                            alprocessed.Add(susertoadd)
                        End If
                        Thread.Sleep(500)
                        write_log("Check if " & susertoadd & " is already entitled to the pool " & sthepool)
                        ' dicpoolents holds the ids from the load before the loop plus the reload
                        ' after each new entitlement. Example: with two rows for the same user,
                        ' the first entitles and reloads, and the second finds the id and only
                        ' appends Already Entitled to Pool.
                        If dicpoolents(spoolid).Contains(dicusersbydomain(stheuserdomain).Item(susertoadd)) Then
                            saddtopoolstatus = saddtopoolstatus & " | Already Entitled to Pool"
                            setvalues = New VoidCallback(Sub() thing.SubItems.Item(3).Text = saddtopoolstatus)
                            lstPools.Invoke(setvalues)
                            write_log(susertoadd & " is already entitled to the pool " & sthepool)
                        Else
                            theuri = New System.Uri("https://" & txtconnserver.Text & "/view-vlsi/rest/v1//UserEntitlement/CreateUserEntitlements")
                            Call getdata(theuri, "application/json", "POST", "AddUserToPool")
                            setvalues = New VoidCallback(Sub() thing.SubItems.Item(3).Text = saddtopoolstatus)
                            lstPools.Invoke(setvalues)
                            write_log("Added and entitlement for " & susertoadd & " to the pool " & sthepool)
                            Thread.Sleep(500)
                            'refresh pool entitlements
                            theuri = New System.Uri("https://" & txtconnserver.Text & "/view-vlsi/rest/v1/queryservice/query")
                            ' Reload so the next row's check includes the entitlement just
                            ' created.
                            Call getdata(theuri, "application/json", "POST", "GetPoolEntitlements")
                        End If

                    End If
                End If
                setvalues = New VoidCallback(Sub() prog.Value = icount)
                prog.Invoke(setvalues)
                icount += 1
                write_log("**************************************************************************")
            Next
            ' The button stays disabled after the run until a later CSV import enables it again.
            setvalues = New VoidCallback(Sub() btnentitle.Enabled = False)
            btnentitle.Invoke(setvalues)
            write_log("Finished")

            MsgBox("Finsihed - View Pool Details For More Information" & vbNewLine & "Log file: " & slogpath, MsgBoxStyle.Information, "Finished")
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Exclamation, "Error Importing and Adding Entitlements")
        End Try
    End Sub

    ''' <summary>
    ''' Opens the Pools form's default instance modally; getdata fills its controls for the
    ''' PoolDetails and GetMachineData calls.
    ''' </summary>
    Private Sub btnPool_Click(sender As Object, e As EventArgs) Handles btnPool.Click
        Pools.ShowDialog()
    End Sub

    Private Sub btnCreatePool_Click(sender As Object, e As EventArgs) Handles btnCreatePool.Click
        CreatePool.ShowDialog()
    End Sub

    Private Sub btnRefreshPools_Click(sender As Object, e As EventArgs) Handles btnRefreshPools.Click
        refresh_pool()
    End Sub
    ''' <summary>
    ''' Rebuilds htpools and the combo list from GetPools, then resets the combo to the placeholder.
    ''' When no unmanaged pool exists it opens CreatePool instead. It is called both from the button
    ''' and from getdata after a pool is created, which then selects the new pool by name.
    ''' </summary>
    Public Sub refresh_pool()
        Dim theuri As System.Uri
        Thread.Sleep(500)
        ' Cleared first because GetPools adds with Hashtable.Add, which throws on a name already
        ' present.
        htpools.Clear()
        theuri = New System.Uri("https://" & txtconnserver.Text & "/view-vlsi/rest/v1/queryservice/query")
        Call getdata(theuri, "application/json", "POST", "GetPools")
        If htpools.Count = 0 Then
            MsgBox("There are no Manual Pools detected for Physical Desktop use - please Create one", MsgBoxStyle.Information, "No Manual Pools")
            CreatePool.ShowDialog()
            Exit Sub
        End If
        cmbpools.Text = "<Select Pool>"
    End Sub

    ''' <summary>
    ''' Writes the short names from SearchAllReg under a Machine header to a dated CSV in the temp
    ''' folder, replacing a file of the same day. Nothing is written when index 0 holds the
    ''' Not_Found marker. If the query failed and the list is empty, index 0 throws and the catch
    ''' shows the error.
    ''' </summary>
    Private Sub btnRegistered_Click(sender As Object, e As EventArgs) Handles btnRegistered.Click
        Try
            Dim theuri As System.Uri
            Dim wantimport As MsgBoxResult = MsgBox("Are you sure you want to export registered machines?" & vbNewLine & "This will only return registered machines not in a pool", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Export Registered")
            If wantimport = MsgBoxResult.Yes Then
                Dim scustomtemp As String
                scustomtemp = My.Computer.FileSystem.SpecialDirectories.Temp
                Dim sdatenow As String = Replace(DateTime.Now.Date, "/", "_")
                Dim sregpath As String = scustomtemp & "\Horizon_Reg_Machines_" & sdatenow & ".csv"
                theuri = New System.Uri("https://" & txtconnserver.Text & "/view-vlsi/rest/v1/queryservice/query")
                Call getdata(theuri, "application/json", "POST", "SearchAllReg")
                If System.IO.File.Exists(sregpath) Then
                    If alregmachines(0) = "Not_Found" Then

                    Else
                        System.IO.File.Delete(sregpath)
                        Dim sw As New System.IO.StreamWriter(sregpath, True)
                        sw.WriteLine("Machine")
                        For Each item In alregmachines
                            sw.WriteLine(item)
                            sw.Flush()
                        Next
                        sw.Close()
                        MsgBox("Done exporting " & alregmachines.Count & " records to " & sregpath, MsgBoxStyle.Information, "Done Exporting Registered Systems")
                    End If

                Else
                    If alregmachines(0) = "Not_Found" Then

                    Else
                        Dim sw As New System.IO.StreamWriter(sregpath, True)
                        sw.WriteLine("Machine")
                        For Each item In alregmachines
                            sw.WriteLine(item)
                            sw.Flush()
                        Next
                        sw.Close()
                        MsgBox("Done exporting " & alregmachines.Count & " records to " & sregpath, MsgBoxStyle.Information, "Done Exporting Registered Systems")
                    End If

                End If
            Else
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Information, "Error Exporting Registered Machines")
        End Try
    End Sub

    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click
        OpenFileDialog1.ShowDialog()
    End Sub

    ''' <summary>
    ''' Keeps sthepool in step with the selection; the confirmation in btnentitle_Click and the
    ''' GetMachineData body read it.
    ''' </summary>
    Private Sub cmbpools_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbpools.SelectedIndexChanged
        sthepool = cmbpools.SelectedItem
    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        MsgBox("Horizon Unmanaged Machines Tool" & vbNewLine & "Sam Example - @samexample" & vbNewLine & "2020 - Version 1.8", MsgBoxStyle.Information, "About...")
    End Sub

    Private Sub cmenu_Opening(sender As Object, e As CancelEventArgs) Handles cmenu.Opening

    End Sub

    ''' <summary>
    ''' Writes each list row as Machine,Domain,Username,Status to a dated file in the temp folder,
    ''' replacing a file of the same day. Fields are joined with commas and not quoted. With an
    ''' empty list, an existing file is deleted and No Results is shown; if there is no file, the
    ''' method returns silently.
    ''' </summary>
    Private Sub ExportReultsToCSVToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ExportReultsToCSVToolStripMenuItem.Click
        Try
            Dim wantimport As MsgBoxResult = MsgBox("Are you sure you want to export these results to a CSV file?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "Export?")
            If wantimport = MsgBoxResult.Yes Then
                Dim scustomtemp As String
                scustomtemp = My.Computer.FileSystem.SpecialDirectories.Temp
                Dim sdatenow As String = Replace(DateTime.Now.Date, "/", "_")
                Dim sregpath As String = scustomtemp & "\Horizon_Reg_Machines_Results" & sdatenow & ".csv"
                If System.IO.File.Exists(sregpath) Then
                    System.IO.File.Delete(sregpath)

                    If lstPools.Items.Count = 0 Then
                        MsgBox("No Results", MsgBoxStyle.Information, "Nothing")
                        Exit Sub
                    Else
                        System.IO.File.Delete(sregpath)
                        Dim sw As New System.IO.StreamWriter(sregpath, True)
                        sw.WriteLine("Machine,Domain,Username,Status")
                        For Each t As ListViewItem In lstPools.Items
                            sw.WriteLine(t.Text & "," & t.SubItems(1).Text & "," & t.SubItems(2).Text & "," & t.SubItems(3).Text)
                        Next
                        sw.Flush()
                        sw.Close()
                        MsgBox("Exported " & lstPools.Items.Count & "results to " & sregpath, MsgBoxStyle.Information, "Exported")
                    End If
                Else
                    If lstPools.Items.Count = 0 Then
                        Exit Sub
                    Else
                        System.IO.File.Delete(sregpath)
                        Dim sw As New System.IO.StreamWriter(sregpath, True)
                        sw.WriteLine("Machine,Domain,Username,Status")
                        For Each t As ListViewItem In lstPools.Items
                            sw.WriteLine(t.Text & "," & t.SubItems(1).Text & "," & t.SubItems(2).Text & "," & t.SubItems(3).Text)
                        Next
                        sw.Flush()
                        sw.Close()
                        MsgBox("Exported " & lstPools.Items.Count & "results to " & sregpath, MsgBoxStyle.Information, "Exported")
                    End If

                End If
            Else
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox("Error: " & ex.Message, MsgBoxStyle.Exclamation, "Error Exporting Results")
        End Try
    End Sub
End Class

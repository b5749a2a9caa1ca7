' Stand-in for the connection server's REST API (paths under /view-vlsi/rest/v1/), for running and
' testing the program here. The real server commands other machines and can't be had, so this one
' serves over HTTPS on 127.0.0.1 only the calls the program makes, working on a small inventory read
' from a JSON file and keeping every change in memory while it runs.
' Usage: ConnectionServer <port> <inventory.json>
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Security.Cryptography.X509Certificates
Imports System.Text.Json
Imports System.Text.Json.Nodes
Imports Microsoft.AspNetCore.Builder
Imports Microsoft.AspNetCore.Hosting
Imports Microsoft.AspNetCore.Http
Imports Microsoft.Extensions.Hosting
Imports Microsoft.Extensions.Logging

''' <summary>
''' Credentials are checked only against the one admin account read from the inventory, with name
''' and domain compared ignoring case; a real connection server authenticates the login against its
''' domain's directory.
''' </summary>
Module Program
    Const Prefix As String = "/view-vlsi/rest/v1/"
    ReadOnly Options As New JsonNodeOptions With {.PropertyNameCaseInsensitive = True}
    ReadOnly Gate As New Object
    Dim Admin As JsonNode
    Dim Version As String
    ReadOnly AccessGroups As New List(Of JsonObject)
    ReadOnly Users As New List(Of JsonObject)
    ReadOnly Machines As New List(Of JsonObject)
    ReadOnly PoolList As New List(Of JsonObject)
    ReadOnly Entitlements As New List(Of KeyValuePair(Of String, String))
    ReadOnly Sessions As New Dictionary(Of String, String)

    Sub Main(args As String())
        Load(JsonNode.Parse(File.ReadAllText(args(1)), Options))
        Dim builder = WebApplication.CreateBuilder()
        builder.Logging.ClearProviders()
        Dim cert = MakeCertificate()
        ' A new self-signed certificate is made at each start, whereas a real connection server
        ' presents the certificate configured on it.
        builder.WebHost.ConfigureKestrel(Sub(k) k.Listen(IPAddress.Loopback, CInt(args(0)), Sub(l) l.UseHttps(cert)))
        Dim app = builder.Build()
        app.Run(New RequestDelegate(AddressOf Handle))
        app.Start()
        System.Console.WriteLine("Listening on port " & args(0))
        app.WaitForShutdown()
    End Sub

    Function MakeCertificate() As X509Certificate2
        Using key = RSA.Create(2048)
            Dim request As New CertificateRequest("CN=connection-server-stand-in", key, HashAlgorithmName.SHA256, RSASignaturePadding.Pkcs1)
            Using made = request.CreateSelfSigned(DateTimeOffset.Now.AddDays(-1), DateTimeOffset.Now.AddYears(1))
                Return X509CertificateLoader.LoadPkcs12(made.Export(X509ContentType.Pfx), Nothing)
            End Using
        End Using
    End Function

    Sub Load(inventory As JsonNode)
        Admin = inventory("admin")
        Version = CStr(inventory("version"))
        For Each g In inventory("accessGroups").AsArray()
            AccessGroups.Add(New JsonObject From {{"id", "AccessGroup-" & (AccessGroups.Count + 1)}, {"name", CStr(g("name"))}, {"description", CStr(g("description"))}})
        Next
        For Each d In inventory("domains").AsObject()
            For Each u In d.Value.AsArray()
                Users.Add(New JsonObject From {{"id", "User-" & (Users.Count + 1)}, {"name", CStr(u("name"))}, {"loginName", CStr(u("loginName"))}, {"domain", d.Key}, {"group", u("group") IsNot Nothing AndAlso CBool(u("group"))}})
            Next
        Next
        For Each m In inventory("machines").AsArray()
            Machines.Add(New JsonObject From {{"number", (Machines.Count + 1).ToString()}, {"name", CStr(m("name"))}, {"agentVersion", CStr(m("agentVersion"))}, {"type", CStr(m("type"))}})
        Next
        If inventory("pools") IsNot Nothing Then
            For Each p In inventory("pools").AsArray()
                Dim pool = AddPool(CStr(p("name")), CStr(p("displayName")), AccessGroups(0)("id").ToString(), If(CStr(p("source")), "UNMANAGED"), "BLAST", False, False)
                If p("machines") IsNot Nothing Then
                    For Each name In p("machines").AsArray()
                        MachineByName(CStr(name))("pool") = pool("id").ToString()
                    Next
                End If
            Next
        End If
    End Sub

    Function AddPool(name As String, displayName As String, accessGroup As String, source As String, protocol As String, html As Boolean, collaboration As Boolean) As JsonObject
        Dim pool As New JsonObject From {{"id", "Desktop-" & (PoolList.Count + 1)}, {"name", name}, {"displayName", displayName}, {"accessGroup", accessGroup},
            {"source", source}, {"type", "MANUAL"}, {"enabled", True}, {"protocol", protocol}, {"html", html}, {"collaboration", collaboration}}
        PoolList.Add(pool)
        Return pool
    End Function

    Function MachineByName(name As String) As JsonObject
        Return Machines.First(Function(m) String.Equals(CStr(m("name")), name, StringComparison.OrdinalIgnoreCase))
    End Function

    Function Find(items As List(Of JsonObject), id As String) As JsonObject
        Dim found = items.FirstOrDefault(Function(x) CStr(x("id")) = id)
        If found Is Nothing Then Throw New KeyNotFoundException("Unknown id " & id)
        Return found
    End Function

    ' Registered machines have four-part ids; once in a pool the same machine answers to
    ' Machine/<part 1>/.../<part 3>, and is found again by those two parts.
    Function RegisteredId(m As JsonObject) As String
        Return "RegisteredPhysicalMachine/cs1/Unmanaged/" & CStr(m("number"))
    End Function

    Function PoolMachineId(m As JsonObject) As String
        Return "Machine/cs1/Desktop/" & CStr(m("number"))
    End Function

    Function UserName(id As String) As String
        Dim u = Find(Users, id)
        Return CStr(u("domain")) & "\" & CStr(u("loginName"))
    End Function

    Async Function Handle(context As HttpContext) As Task
        Dim status = 200
        Dim reply As String = ""
        Try
            Dim path = context.Request.Path.Value.Replace("//", "/")
            If Not path.StartsWith(Prefix, StringComparison.OrdinalIgnoreCase) Then Throw New KeyNotFoundException("Unknown path")
            Dim action = path.Substring(Prefix.Length).ToLowerInvariant()
            Dim body = Await New StreamReader(context.Request.Body).ReadToEndAsync()
            Dim request As JsonNode = If(body = "", Nothing, JsonNode.Parse(body, Options))
            SyncLock Gate
                If action = "login" Then
                    If Not (Same(request("name"), Admin("name")) AndAlso CStr(request("passwd")) = CStr(Admin("password")) AndAlso Same(request("domain"), Admin("domain"))) Then
                        status = 401
                    Else
                        Dim session = Guid.NewGuid().ToString("N"), token = Guid.NewGuid().ToString("N")
                        Sessions(session) = token
                        context.Response.Cookies.Append("JSESSIONID", session)
                        context.Response.Headers("CSRFToken") = token
                    End If
                ElseIf Not Sessions.ContainsKey(If(context.Request.Cookies("JSESSIONID"), "")) OrElse Sessions(context.Request.Cookies("JSESSIONID")) <> context.Request.Headers("CSRFToken").ToString() Then
                    status = 403
                Else
                    reply = Answer(context.Request.Method & " " & action, request, context.Request.Query("id").ToString()).ToJsonString()
                End If
            End SyncLock
        Catch ex As KeyNotFoundException
            status = 404 : reply = ex.Message
        Catch ex As Exception
            status = 400 : reply = ex.Message
        End Try
        context.Response.StatusCode = status
        context.Response.ContentType = "application/json"
        Await context.Response.WriteAsync(reply)
    End Function

    Function Answer(call_ As String, request As JsonNode, id As String) As JsonNode
        Select Case call_
            Case "GET connectionserver/list"
                Return New JsonArray(New JsonObject From {{"id", "cs1"}, {"general", New JsonObject From {{"name", "cs1"}, {"version", Version}, {"localConnectionServer", True}}}})
            Case "GET accessgroup/list"
                Return New JsonArray(AccessGroups.Select(Function(g) CType(New JsonObject From {{"id", CStr(g("id"))}, {"AssignmentGroupBase", New JsonObject From {{"name", CStr(g("name"))}, {"description", CStr(g("description"))}}}}, JsonNode)).ToArray())
            Case "POST validator/validatename"
                Return New JsonObject From {{"isUnique", Not PoolList.Any(Function(p) Same(p("name"), request("name")))}}
            ' Only the name, display name, access group, source and three protocol settings are
            ' kept, and every pool is stored with type MANUAL and enabled; other settings in the
            ' request are ignored here, while a real server creates the pool as specified.
            Case "POST desktop/create"
                Dim base = request("base"), protocols = request("desktopSettings")("displayProtocolSettings")
                If String.IsNullOrEmpty(CStr(base("name"))) OrElse PoolList.Any(Function(p) Same(p("name"), base("name"))) Then Throw New ArgumentException("Pool name missing or in use")
                Find(AccessGroups, CStr(base("accessGroup")))
                Dim pool = AddPool(CStr(base("name")), CStr(base("displayName")), CStr(base("accessGroup")), CStr(request("manualDesktopSpec")("source")),
                                   CStr(protocols("defaultDisplayProtocol")), CBool(protocols("enableHTMLAccess")), CBool(protocols("enableCollaboration")))
                Return JsonValue.Create(CStr(pool("id")))
            Case "GET desktop/get"
                Dim pool = Find(PoolList, id)
                ' User assignment is always DEDICATED, automatic assignment always False and
                ' protocol choice always allowed here, whatever the pool was created with; a real
                ' server reports each pool's own settings.
                Return New JsonObject From {{"id", id}, {"PoolBaseInfo", New JsonObject From {{"name", CStr(pool("name"))}, {"displayName", CStr(pool("displayName"))}, {"accessGroup", CStr(pool("accessGroup"))}}},
                    {"type", CStr(pool("type"))}, {"source", CStr(pool("source"))},
                    {"manualDesktopData", New JsonObject From {{"userAssignment", New JsonObject From {{"userAssignment", "DEDICATED"}, {"automaticAssignment", False}}}}},
                    {"desktopSettings", New JsonObject From {{"enabled", CBool(pool("enabled"))}, {"displayProtocolSettings", New JsonObject From {{"defaultDisplayProtocol", CStr(pool("protocol"))}, {"allowUsersToChooseProtocol", True}, {"enableHTMLAccess", CBool(pool("html"))}, {"enableCollaboration", CBool(pool("collaboration"))}}}}},
                    {"numMachines", Machines.Where(Function(m) CStr(m("pool")) = id).Count()}}
            Case "POST queryservice/query"
                Dim limit = If(request("limit") Is Nothing, Integer.MaxValue, CInt(request("limit")))
                Dim offset = If(request("startingOffset") Is Nothing, 0, CInt(request("startingOffset")))
                Dim found = Entities(CStr(request("queryEntityType"))).Where(Function(e) Holds(request("filter"), e)).Skip(offset).Take(limit)
                Return New JsonObject From {{"results", New JsonArray(found.Select(Function(e) CType(e, JsonNode)).ToArray())}}
            Case "POST desktop/addmachinestomanualdesktop"
                Dim pool = Find(PoolList, CStr(request("id")))
                Dim chosen = request("machines").AsArray().Select(Function(m) Machines.FirstOrDefault(Function(x) RegisteredId(x) = CStr(m) AndAlso x("pool") Is Nothing)).ToList()
                If chosen.Contains(Nothing) Then Throw New KeyNotFoundException("Unknown or pooled machine")
                chosen.ForEach(Sub(m) m("pool") = CStr(pool("id")))
                Return New JsonArray()
            Case "POST machine/update"
                Dim parts = CStr(request("id")).Split("/"c)
                Dim machine = Machines.FirstOrDefault(Function(m) m("pool") IsNot Nothing AndAlso parts.Length = 4 AndAlso PoolMachineId(m).Split("/"c)(1) = parts(1) AndAlso PoolMachineId(m).Split("/"c)(3) = parts(3))
                If machine Is Nothing Then Throw New KeyNotFoundException("Unknown machine " & CStr(request("id")))
                Dim user = Find(Users, CStr(request("updates")("base.user")))
                machine("user") = CStr(user("id"))
                Return New JsonArray()
            Case "POST userentitlement/createuserentitlements"
                For Each e In request.AsArray()
                    Dim user = Find(Users, CStr(e("userOrGroup"))), pool = Find(PoolList, CStr(e("resource")))
                    Dim pair As New KeyValuePair(Of String, String)(CStr(user("id")), CStr(pool("id")))
                    If Not Entitlements.Contains(pair) Then Entitlements.Add(pair)
                Next
                Return New JsonArray(request.AsArray().Select(Function(e) CType(New JsonObject From {{"id", CStr(e("userOrGroup"))}}, JsonNode)).ToArray())
        End Select
        Throw New KeyNotFoundException("Unknown call " & call_)
    End Function

    ' Each query entity type as the server would list it, built from the current state.
    Function Entities(type As String) As IEnumerable(Of JsonObject)
        Select Case type
            Case "DesktopSummaryView"
                Return PoolList.Select(Function(p) New JsonObject From {{"id", CStr(p("id"))}, {"desktopSummaryData", New JsonObject From {{"name", CStr(p("name"))}, {"displayName", CStr(p("displayName"))},
                    {"source", CStr(p("source"))}, {"type", CStr(p("type"))}, {"enabled", CBool(p("enabled"))}, {"userAssignment", "DEDICATED"}, {"numMachines", Machines.Where(Function(m) CStr(m("pool")) = CStr(p("id"))).Count()}}}})
            Case "RegisteredPhysicalMachineInfo"
                Return Machines.Where(Function(m) m("pool") Is Nothing).Select(Function(m) New JsonObject From {{"id", RegisteredId(m)}, {"machineBase", New JsonObject From {{"name", CStr(m("name"))}, {"agentVersion", CStr(m("agentVersion"))}, {"type", CStr(m("type"))}}}})
            Case "MachineSummaryView"
                Return Machines.Where(Function(m) m("pool") IsNot Nothing).Select(Function(m) New JsonObject From {{"id", PoolMachineId(m)}, {"base", New JsonObject From {{"name", CStr(m("name"))}, {"desktopName", CStr(Find(PoolList, CStr(m("pool")))("name"))}, {"user", CStr(m("user"))}}}})
            Case "MachineDetailsView"
                ' Every pooled machine reports basicState AVAILABLE in this stub, while a real
                ' server reports each machine's current state.
                Return Machines.Where(Function(m) m("pool") IsNot Nothing).Select(Function(m) New JsonObject From {{"id", PoolMachineId(m)}, {"desktopData", New JsonObject From {{"id", CStr(m("pool"))}, {"name", CStr(Find(PoolList, CStr(m("pool")))("name"))}}},
                    {"data", New JsonObject From {{"name", CStr(m("name"))}, {"type", CStr(m("type"))}, {"agentVersion", CStr(m("agentVersion"))}, {"basicState", "AVAILABLE"},
                        {"assignedUserNames", If(m("user") Is Nothing, New JsonArray(), New JsonArray(JsonValue.Create(UserName(CStr(m("user"))))))}}}})
            Case "ADUserOrGroupSummaryView"
                Return Users.Select(Function(u) New JsonObject From {{"id", CStr(u("id"))}, {"base", New JsonObject From {{"name", CStr(u("name"))}, {"loginName", CStr(u("loginName"))}, {"domain", CStr(u("domain"))}, {"group", CBool(u("group"))}}}})
            Case "EntitledUserOrGroupLocalSummaryView"
                Return Entitlements.GroupBy(Function(e) e.Key).Select(Function(g) New JsonObject From {{"id", g.Key}, {"localData", New JsonObject From {{"desktops", New JsonArray(g.Select(Function(e) CType(JsonValue.Create(e.Value), JsonNode)).ToArray())}}}})
        End Select
        Throw New ArgumentException("Unknown entity type " & type)
    End Function

    ' And of filters; Equals; Contains: a substring for text, every given value for a list.
    Function Holds(filter As JsonNode, entity As JsonNode) As Boolean
        If filter Is Nothing Then Return True
        Dim member As JsonNode = entity
        If filter("memberName") IsNot Nothing Then
            For Each part In CStr(filter("memberName")).Split("."c)
                member = member?(part)
            Next
        End If
        Select Case CStr(filter("type"))
            Case "And"
                Return filter("filters").AsArray().All(Function(f) Holds(f, entity))
            Case "Equals"
                Return Same(member, filter("value"))
            Case "Contains"
                If TypeOf member Is JsonArray Then
                    Dim wanted = If(TypeOf filter("value") Is JsonArray, filter("value").AsArray().ToList(), New List(Of JsonNode) From {filter("value")})
                    Return wanted.All(Function(w) member.AsArray().Any(Function(v) Same(v, w)))
                End If
                Return member IsNot Nothing AndAlso Text(member).IndexOf(Text(filter("value")), StringComparison.OrdinalIgnoreCase) >= 0
        End Select
        Throw New ArgumentException("Unknown filter " & CStr(filter("type")))
    End Function

    Function Same(a As JsonNode, b As JsonNode) As Boolean
        Return a IsNot Nothing AndAlso b IsNot Nothing AndAlso String.Equals(Text(a), Text(b), StringComparison.OrdinalIgnoreCase)
    End Function

    Function Text(node As JsonNode) As String
        Return If(node.GetValueKind() = JsonValueKind.String, node.GetValue(Of String)(), node.ToJsonString())
    End Function
End Module

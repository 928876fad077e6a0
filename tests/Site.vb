' Starts the site through start.sh on a free loopback port, with rows under patient numbers made up for this run.
Public Class Site
    Implements IDisposable

    ''' <summary>
    ''' Walks up from the test output folder to the first folder that holds start.sh; the database,
    ''' log and script paths all hang off it.
    ''' </summary>
    Public Shared ReadOnly Root As String = FindRoot(AppContext.BaseDirectory)
    ''' <summary>
    ''' Every seeded key starts with this value, so Dispose can remove this run's rows with LIKE and
    ''' leave other data alone.
    ''' </summary>
    Public ReadOnly Prefix As String = "T" & Random.Shared.Next(100000, 999999)
    Public ReadOnly Address As String
    Private ReadOnly _server As Process
    Private ReadOnly _db As String = Path.Combine(Root, "src", "App_Data", "emr.db")

    Public Sub New()
        ' Binding port 0 lets the system choose a free loopback port. The listener stops at once
        ' so start.sh can take that port.
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        _server = Process.Start(New ProcessStartInfo("bash", {Path.Combine(Root, "start.sh"), port.ToString()}) With {.RedirectStandardOutput = True})
        ' Blocks until start.sh prints its first line, which is taken as the site's base address.
        Address = _server.StandardOutput.ReadLine()
        Using client As New HttpClient()
            ' nginx answers 502 until the FastCGI server listens.
            For attempt As Integer = 1 To 120
                Try
                    If client.GetAsync(Address).Result.StatusCode <> HttpStatusCode.BadGateway Then Exit For
                Catch ex As AggregateException
                End Try
                Threading.Thread.Sleep(500)
            Next
        End Using
        Dim p As String = Prefix
        ' Patient A's birth date is thirty years ago plus one day, so the birthday falls tomorrow
        ' and the page shows age 29. B and C have no phone or address.
        Execute("INSERT INTO PATIENT VALUES (@p0, 'Asha Rao', 'F', @p1, '555-0101', '12 Lake Road <Gate 2>'), (@p2, 'Ravi Nair', 'M', '1970-01-01', NULL, NULL), (@p3, 'Lata Das', 'F', '1990-01-01', NULL, NULL)",
                p & "A", Date.Today.AddYears(-30).AddDays(1).ToString("yyyy-MM-dd"), p & "B", p & "C")
        Execute("INSERT INTO DOCTOR VALUES (@p0, 'Mehta'), (@p1, 'Iyer')", p & "D1", p & "D2")
        Execute("INSERT INTO CATEGORY VALUES (@p0, 'Tablet'), (@p1, 'Syrup')", p & "C1", p & "C2")
        ' Paracetamol and Amoxicillin fall under Tablet and Cough syrup under Syrup. In the bills
        ' below, A gets an OP bill from Mehta and an IP bill from Iyer.
        Execute("INSERT INTO ITEM VALUES (@p0, 'Paracetamol 500', @p3), (@p1, 'Cough syrup', @p4), (@p2, 'Amoxicillin', @p3)", p & "I1", p & "I2", p & "I3", p & "C1", p & "C2")
        ' Patient C's bill has no date.
        Execute("INSERT INTO BILL VALUES (@p0, '2026-03-05', 'OP', @p3, @p4), (@p1, '2026-03-09', 'IP', @p3, @p5), (@p2, NULL, 'OP', @p6, @p4)",
                p & "B1", p & "B2", p & "B3", p & "A", p & "D1", p & "D2", p & "C")
        ' Mehta's bill holds Paracetamol 10 and Cough syrup 1, and Iyer's holds Amoxicillin 21.
        ' For A this gives the three medicine rows under two date headers that the tests expect.
        Execute("INSERT INTO BILLDETAIL VALUES (@p0, @p3, 10), (@p0, @p4, 1), (@p1, @p5, 21), (@p2, @p3, 1)", p & "B1", p & "B2", p & "B3", p & "I1", p & "I2", p & "I3")
    End Sub

    ''' <summary>
    ''' Each call gets new cookies, so every test passes sign-in afresh.
    ''' </summary>
    Public Function Open(ByVal query As String) As Browser
        Dim page As New Browser()
        page.Open(Address & query)
        Return page
    End Function

    Public ReadOnly Property LogFile As String
        Get
            Return Path.Combine(Root, "src", "App_Data", "ErrorLog.txt")
        End Get
    End Property

    Private Sub Execute(ByVal sql As String, ByVal ParamArray values() As Object)
        Using con As New SqliteConnection("Data Source=" & _db)
            con.Open()
            Dim cmd As SqliteCommand = con.CreateCommand()
            cmd.CommandText = sql
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Shared Function FindRoot(ByVal folder As String) As String
        Do Until File.Exists(Path.Combine(folder, "start.sh"))
            ' BaseDirectory ends in a separator. Without TrimEnd, GetDirectoryName would return
            ' the same folder and the loop would never climb.
            folder = Path.GetDirectoryName(folder.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return folder
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Child rows go first: details, then bills, items, categories, doctors and patients. That
        ' way no row left behind refers to one already deleted.
        Dim mine As String = Prefix & "%"
        Execute("DELETE FROM BILLDETAIL WHERE BDC_SLNO LIKE @p0", mine)
        Execute("DELETE FROM BILL WHERE BMC_SLNO LIKE @p0", mine)
        Execute("DELETE FROM ITEM WHERE ITC_CODE LIKE @p0", mine)
        Execute("DELETE FROM CATEGORY WHERE CMC_CODE LIKE @p0", mine)
        Execute("DELETE FROM DOCTOR WHERE DOC_CODE LIKE @p0", mine)
        Execute("DELETE FROM PATIENT WHERE PTC_PTNO LIKE @p0", mine)
        ' True ends the whole process tree that start.sh started, not just bash.
        _server.Kill(True)
    End Sub
End Class

' A browser's part: cookies, redirects, and postbacks of the page's form as it stands.
Public Class Browser
    ''' <summary>
    ''' Redirects are followed by hand in Show so each hop lands in Visited. The cookie container
    ''' carries the session between requests.
    ''' </summary>
    Private ReadOnly _client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer()})
    Public ReadOnly Visited As New List(Of String)
    Public Url As String
    Public Html As String

    Public Sub Open(ByVal address As String)
        Show(_client.GetAsync(address).Result, address)
    End Sub

    ' Posts the form back with its current values, changed by name/value pairs; Nothing leaves a field out.
    Public Sub Post(ByVal target As String, ByVal ParamArray changes() As String)
        ' Starting from the page's own values carries its hidden fields back. Changes come as
        ' name, value pairs.
        Dim fields As Dictionary(Of String, String) = Values()
        For i As Integer = 0 To changes.Length - 1 Step 2
            fields(changes(i)) = changes(i + 1)
        Next
        ' ASP.NET WebForms reads __EVENTTARGET to decide which control raised the postback.
        fields("__EVENTTARGET") = target
        Dim sent = fields.Where(Function(f) f.Value IsNot Nothing)
        ' Posts to the current Url, so a query string such as ?PtNo stays on every postback.
        Show(_client.PostAsync(Url, New FormUrlEncodedContent(sent)).Result, Url)
    End Sub

    Private Sub Show(ByVal response As HttpResponseMessage, ByVal address As String)
        Visited.Add(address)
        If response.Headers.Location IsNot Nothing Then
            ' The Location is resolved against the request address and fetched by GET. This
            ' repeats until a response has no Location.
            Open(New Uri(New Uri(address), response.Headers.Location).ToString())
        Else
            Url = address
            Html = response.Content.ReadAsStringAsync().Result
        End If
    End Sub

    ' The values that the form would send: text and hidden inputs, checked radios and boxes.
    Public Function Values() As Dictionary(Of String, String)
        Dim fields As New Dictionary(Of String, String)
        ' Only double-quoted attributes are read, and their values are HTML-decoded, so &lt; comes
        ' back as <.
        For Each input As Match In Regex.Matches(Html, "<input\b([^>]*)>")
            Dim attributes As New Dictionary(Of String, String)
            For Each attribute As Match In Regex.Matches(input.Groups(1).Value, "(\w+)=""([^""]*)""")
                attributes(attribute.Groups(1).Value) = WebUtility.HtmlDecode(attribute.Groups(2).Value)
            Next
            Dim type As String = attributes.GetValueOrDefault("type", "text")
            If attributes.ContainsKey("name") AndAlso type <> "button" AndAlso
               (attributes.ContainsKey("checked") OrElse (type <> "radio" AndAlso type <> "checkbox")) Then
                ' An input without a type counts as text. A checked box without a value reports
                ' "on", as browsers do. A later input with the same name overwrites an earlier
                ' one.
                fields(attributes("name")) = attributes.GetValueOrDefault("value", If(type = "checkbox", "on", ""))
            End If
        Next
        Return fields
    End Function

    ' The list's rows as text: "date Dr.name" above each group, then "slno IP/OP category item qty".
    Public Function Rows() As String()
        ' Splits the HTML at each RwData row start and drops the text before the first. Each piece
        ' is kept up to its first </tr>, its tags become spaces and its whitespace is collapsed.
        Return Html.Split("<tr class=""RwData"">").Skip(1).
            Select(Function(row) Regex.Replace(Regex.Replace(row.Substring(0, row.IndexOf("</tr>")), "<[^>]+>", " "), "\s+", " ").Trim()).ToArray()
    End Function
End Class

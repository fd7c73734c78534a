''' <summary>
''' One test's own lab: its own LPRH and HO codes, its rows in PostgreSQL and a session on the site
''' that start.sh serves on 127.0.0.1:8080.
''' </summary>
Public Class Lab
    ''' <summary>
    ''' Base address of the lab portal pages; every request Lab makes goes under it.
    ''' </summary>
    Public Const Site As String = "http://127.0.0.1:8080/LP/"
    ''' <summary>
    ''' Climbs four levels from the test output folder into src, where GenFunction.AddToLogFile
    ''' writes the site's App_Data log.
    ''' </summary>
    Public Shared ReadOnly LogFile As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../src/App_Data/LabPortal.log")
    ''' <summary>
    ''' A new GUID prefix per Lab keeps each test's rows apart from other tests and earlier runs,
    ''' with no cleanup needed.
    ''' </summary>
    Public ReadOnly LPRHCode As String = "T" & Guid.NewGuid().ToString("N").Substring(0, 12)
    Public ReadOnly HoCode As String = "H" & LPRHCode
    ''' <summary>
    ''' Redirects are not followed, so a 302 stays visible. The cookie container keeps the session
    ''' cookie from SignIn for later calls.
    ''' </summary>
    Private ReadOnly Client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer})
    ''' <summary>
    ''' Numbers this lab's requests, so each request number is unique within the LPRH code.
    ''' </summary>
    Private RequestCount As Integer

    ''' <summary>
    ''' Seeds the three procedures once per run. ON CONFLICT DO NOTHING lets repeated runs insert
    ''' them again harmlessly. Values are code, alias and description, the columns LabPortalBLL
    ''' reads.
    ''' </summary>
    Shared Sub New()
        Execute("INSERT INTO procedures VALUES ('THB', 'HB', 'HAEMOGLOBIN TEST'), ('TGLU', 'GLU', 'GLUCOSE FASTING'), ('TLFT', 'LFT', 'LIVER FUNCTION') ON CONFLICT DO NOTHING")
    End Sub

    ''' <summary>
    ''' dd/MM/yyyy text with invariant digits, the form the page methods and the hidden date field
    ''' receive.
    ''' </summary>
    Public Shared Function DayText(ByVal Day As Date) As String
        Return Day.ToString("dd/MM/yyyy", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Adds a test of procedure Pdc to request ReqNo, a new request of this lab on Day when ReqNo is
    ''' Nothing. Returns the request number.
    ''' </summary>
    Public Function AddTest(ByVal Day As Date, ByVal Pdc As String, Optional ByVal Ready As Boolean = False, Optional ByVal Printed As Boolean = False,
                            Optional ByVal Amount As Decimal = 0, Optional ByVal ReqNo As String = Nothing, Optional ByVal Ho As String = Nothing, Optional ByVal LPRH As String = Nothing) As String
        ' Without ReqNo a new request row is created; with it, the test joins an existing request.
        If ReqNo Is Nothing Then
            RequestCount += 1
            ReqNo = LPRHCode & "-" & RequestCount
            ' Ho and LPRH override the lab's own codes to make rows that a count must leave out.
            Execute("INSERT INTO requests VALUES (@p0, @p1, @p2, @p3)", ReqNo, If(Ho, HoCode), If(LPRH, LPRHCode), Day)
        End If
        ' Ready and Printed fill the flags the counts filter on; Amount feeds the cost chart.
        Execute("INSERT INTO request_tests VALUES (@p0, @p1, @p2, @p3, @p4)", ReqNo, Pdc, Amount, Ready, Printed)
        Return ReqNo
    End Function

    Public Function SignIn() As Lab
        ' The page's response is discarded; only the session cookie it leaves in Client matters.
        Client.GetAsync(Site & "LPLogin.aspx?LPRHCode=" & LPRHCode & "&HoCode=" & HoCode).Result.Dispose()
        Return Me
    End Function

    Public Function Open(Optional ByVal Form As Dictionary(Of String, String) = Nothing) As HttpResponseMessage
        ' GET for a fresh page, form-encoded POST for a postback.
        Return If(Form Is Nothing, Client.GetAsync(Site & "LPDashboard.aspx").Result, Client.PostAsync(Site & "LPDashboard.aspx", New FormUrlEncodedContent(Form)).Result)
    End Function

    Public Function Dashboard(Optional ByVal Form As Dictionary(Of String, String) = Nothing) As String
        Dim Response = Open(Form)
        ' A redirect to sign-in fails here instead of returning the sign-in page's text.
        Assert.Equal(HttpStatusCode.OK, Response.StatusCode)
        Return Response.Content.ReadAsStringAsync().Result
    End Function

    ''' <summary>
    ''' Posts Args as JSON to the page method and returns the answer's "d".
    ''' </summary>
    Public Function PageMethod(ByVal Method As String, ByVal Args As Object) As Object
        Dim Json As New JavaScriptSerializer
        ' ASP.NET page methods take a JSON POST at the page path plus the method name.
        Dim Response = Client.PostAsync(Site & "LPDashboard.aspx/" & Method, New StringContent(Json.Serialize(Args), Text.Encoding.UTF8, "application/json")).Result
        Assert.Equal(HttpStatusCode.OK, Response.StatusCode)
        ' The result comes wrapped in a d property, which is unwrapped here.
        Return Json.DeserializeObject(Response.Content.ReadAsStringAsync().Result)("d")
    End Function

    Private Shared Sub Execute(ByVal Sql As String, ParamArray Values() As Object)
        Using Conn As New NpgsqlConnection("Host=127.0.0.1;Database=labportal;Username=labportal;Password=labportal"), Cmd As New NpgsqlCommand(Sql, Conn)
            For i = 0 To Values.Length - 1
                ' Values bind in order to @p0, @p1 and so on, matching the positional VALUES
                ' lists.
                Cmd.Parameters.AddWithValue("p" & i, Values(i))
            Next
            Conn.Open()
            Cmd.ExecuteNonQuery()
        End Using
    End Sub
End Class

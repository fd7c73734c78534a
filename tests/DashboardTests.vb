''' <summary>
''' End-to-end checks of the lab portal dashboard, run against the live site and database through
''' Lab. Each test builds its own Lab, inserts requests and tests under that lab's fresh codes, and
''' signs in. It then reads the rendered page, a postback, or a JSON page method, and compares exact
''' counts or chart XML. Rows added under another LPRH code, another HO code or another day check
''' what each count leaves out. The month tests place rows just inside and just outside Day's month.
''' </summary>
Public Class DashboardTests
    ''' <summary>
    ''' A fixed day, kept apart from Today, so the day and month periods can be checked against
    ''' known rows.
    ''' </summary>
    Private Shared ReadOnly Day As New Date(2026, 3, 15)

    <Fact>
    Public Sub DashboardWithoutSignInIsSentToSignIn()
        ' Without SignIn the client has no session cookie. Lab does not follow redirects, so the
        ' 302 from the sign-in check is seen directly.
        Dim Response = New Lab().Open()
        Assert.Equal(HttpStatusCode.Found, Response.StatusCode)
        Assert.Equal("/LP/LPLogin.aspx", Response.Headers.Location.OriginalString)
    End Sub

    ''' <summary>
    ''' Ready, printed and pending tests; a request is pending while one of its tests is. Other HO
    ''' codes count for tests, not for requests; other LPRH codes and other days count for neither.
    ''' </summary>
    <Fact>
    Public Sub DashboardShowsSummaryAndTodaysCounts()
        Dim Lab As New Lab
        ' Request one holds a ready, printed THB and a pending TGLU, so it counts as a pending
        ' request.
        Dim Req = Lab.AddTest(Today, "THB", Ready:=True, Printed:=True)
        Lab.AddTest(Today, "TGLU", ReqNo:=Req)
        Lab.AddTest(Today, "THB", Ready:=True)
        ' This request has another HO code: its test still counts in the test totals, but the
        ' request is not counted as pending.
        Lab.AddTest(Today, "TLFT", Ho:="X" & Lab.HoCode)
        ' Another LPRH code and the previous day leave these two rows out of every count.
        Lab.AddTest(Today, "THB", LPRH:="X" & Lab.LPRHCode)
        Lab.AddTest(Today.AddDays(-1), "TGLU")
        Dim Page = Lab.SignIn().Dashboard()
        ' The total label is rendered empty; the numbers reach the page through the LoadCount call
        ' instead.
        Assert.Contains("<label id='LBLTotalCount'></label>", Page)
        ' Four tests (THB, TGLU, THB, TLFT), two ready, one printed, two pending (TGLU, TLFT), and
        ' one pending request (request one), in that order.
        Assert.Contains("LoadCount('4','2','1','2','1')", Page)
    End Sub

    <Fact>
    Public Sub TempButtonPostbackReturnsThatDaysCounts()
        Dim Lab As New Lab
        ' Today's row must not appear in the postback answer, which concerns Day alone.
        Lab.AddTest(Today, "THB", Ready:=True)
        Lab.AddTest(Day, "TGLU")
        Lab.AddTest(Day, "TLFT", Ready:=True, Printed:=True)
        Dim Page = Lab.SignIn().Dashboard()
        ' The postback needs the page's own view state, taken from the first GET.
        Dim ViewState = Text.RegularExpressions.Regex.Match(Page, "id=""__VIEWSTATE"" value=""([^""]*)""").Groups(1).Value
        ' The field names carry the master page's content placeholder prefix. Sending the button's
        ' name with an empty value marks it as the clicked button.
        Page = Lab.Dashboard(New Dictionary(Of String, String) From {{"__VIEWSTATE", ViewState},
            {"ctl00$ContentPlaceHolder1$hidSelectedDate", Lab.DayText(Day)}, {"ctl00$ContentPlaceHolder1$TempButton", ""}})
        ' Day only: two tests, one ready, one printed, one pending, one pending request.
        Assert.Contains("LoadCount('2','1','1','1','1')", Page)
    End Sub

    <Fact>
    Public Sub LoadDailyCountAjaxGivesTheDaysFiveCounts()
        Dim Lab As New Lab
        Lab.AddTest(Day, "THB", Ready:=True, Printed:=True)
        Lab.AddTest(Day, "TGLU")
        ' Seldate is sent as dd/MM/yyyy text, as DayText makes it.
        Dim Counts = Lab.SignIn().PageMethod("LoadDailyCountAjax", New With {.Seldate = Lab.DayText(Day)})
        ' The answer is a JSON array string: the same five counts as text, then a sixth entry that
        ' is null.
        Assert.Equal(New Object() {"2", "1", "1", "1", "1", Nothing}, New JavaScriptSerializer().DeserializeObject(Counts))
    End Sub

    <Fact>
    Public Sub LoadDailyCountCountsTheMonthForDayTypeMAndElseTheDay()
        Dim Lab As New Lab
        Lab.AddTest(Day, "THB")
        Lab.AddTest(Day, "THB")
        ' This day is in Day's month, so it is counted only for DayType M.
        Lab.AddTest(New Date(2026, 3, 2), "TGLU")
        ' The first of the next month and the last day of the previous one fall outside both
        ' periods. The month period runs from the 1st up to, but not including, the next month's
        ' 1st.
        Lab.AddTest(New Date(2026, 4, 1), "TLFT")
        Lab.AddTest(New Date(2026, 2, 28), "TLFT")
        Lab.SignIn()
        Const Graph As String = "<graph xAxisName='Items' yAxisName='Count' pieSliceDepth='30' >"
        Const HB As String = "<set name='HB'  value='2' toolText='Haemoglobin Test' showName='0' />"
        ' Day only: the two THB rows give HB with value 2, and toolText shows the description in
        ' title case.
        Assert.Equal(Graph & HB & "</graph>", Lab.PageMethod("LoadDailyCount", New With {.CompType = "I", .Type = "COUNT", .DayType = "D", .Seldate = Lab.DayText(Day)}))
        ' Month: GLU 1 then HB 2, ordered by alias.
        Assert.Equal(Graph & "<set name='GLU'  value='1' toolText='Glucose Fasting' showName='0' />" & HB & "</graph>",
                     Lab.PageMethod("LoadDailyCount", New With {.CompType = "I", .Type = "COUNT", .DayType = "M", .Seldate = Lab.DayText(Day)}))
    End Sub

    <Fact>
    Public Sub LoadDailyCountCompletedGivesCompletedAndPendingPerTest()
        Dim Lab As New Lab
        Lab.AddTest(Day, "THB", Ready:=True)
        Lab.AddTest(Day, "THB")
        Lab.AddTest(Day, "TGLU", Ready:=True)
        Dim Xml As String = Lab.SignIn().PageMethod("LoadDailyCountCompleted", New With {.CompType = "I", .Type = "COUNT", .DayType = "D", .Seldate = Lab.DayText(Day)})
        ' Line feeds are dropped so the fragments match whatever line breaks the page writes
        ' between elements.
        Xml = Xml.Replace(vbLf, "")
        ' Categories follow description order, in upper case as stored, unlike the title-cased
        ' toolText of the other charts.
        Assert.Contains("<categories><category label='GLUCOSE FASTING' /><category label='HAEMOGLOBIN TEST' /></categories>", Xml)
        ' The Completed and Pending sets line up with the categories: GLU 1 and 0, HB 1 and 1. The
        ' pending list ends with a space before its closing tag.
        Assert.Contains("<dataset seriesname='Completed' color='91C728' showvalues='1'><set value='1' /><set value='1' /></dataset>", Xml)
        Assert.Contains("<dataset seriesname='Pending' color='AF1E1E' showvalues='1'><set value='0' /><set value='1' /> </dataset>", Xml)
    End Sub

    <Fact>
    Public Sub LoadTopTestRanksByCountAndCountsTheRows()
        Dim Lab As New Lab
        Lab.AddTest(Day, "TGLU")
        For i = 1 To 3
            Lab.AddTest(Day, "TLFT")
        Next
        Lab.AddTest(Day, "THB")
        Lab.AddTest(Day, "THB")
        Lab.SignIn()
        Dim Top = Lab.PageMethod("LoadTopTest", New With {.DayType = "D", .Seldate = Lab.DayText(Day)})
        ' Top is a dictionary read from the page method's JSON. The texts of the table's p
        ' elements are joined to check the header and rows at once.
        Dim Cells = From Cell In Text.RegularExpressions.Regex.Matches(Top("Table"), "<p>([^<]*)</p>").Cast(Of Text.RegularExpressions.Match)() Select Cell.Groups(1).Value
        ' Ranked by count, descending: LFT 3, HB 2, GLU 1, each with its serial number.
        Assert.Equal("Sl#|Test|Count|1|Liver Function|3|2|Haemoglobin Test|2|3|Glucose Fasting|1", String.Join("|", Cells))
        Assert.Equal("3", Top("RowsCount"))
        ' A day with no tests gives an empty table string and a row count of 0.
        Top = Lab.PageMethod("LoadTopTest", New With {.DayType = "D", .Seldate = Lab.DayText(Day.AddDays(1))})
        Assert.Equal("", Top("Table"))
        Assert.Equal("0", Top("RowsCount"))
    End Sub

    <Fact>
    Public Sub LoadDailyCountPendingCountsPendingTestsOfAnyDay()
        Dim Lab As New Lab
        ' No day is given, so the pending THB tests of both days count and HB is 2. The ready TGLU
        ' and the other lab's TLFT are left out.
        Lab.AddTest(Today, "THB")
        Lab.AddTest(Day, "THB")
        Lab.AddTest(Day, "TGLU", Ready:=True)
        Lab.AddTest(Day, "TLFT", LPRH:="X" & Lab.LPRHCode)
        Assert.Equal("<graph xAxisName='Items' yAxisName='Count' pieSliceDepth='30' ><set name='HB'  value='2' toolText='Haemoglobin Test' showName='0' /></graph>",
                     Lab.SignIn().PageMethod("LoadDailyCountPending", New With {.CompType = "I", .Type = "COUNT"}))
    End Sub

    <Fact>
    Public Sub LoadTotalAmountSumsTheAmountsPerTest()
        Dim Lab As New Lab
        Lab.AddTest(Day, "THB", Amount:=120.5D)
        Lab.AddTest(Day, "THB", Amount:=120.5D)
        Lab.AddTest(Day, "TGLU", Amount:=80D)
        ' Amounts are summed per test with two decimals: 120.5 twice gives 241.00. toolText adds
        ' the test count after a comma, with a trailing space.
        Assert.Equal("<graph xAxisName='Items' yAxisName='Cost' pieSliceDepth='30' >" &
                     "<set name='GLU'  value='80.00' toolText='Glucose Fasting,1 ' showName='0' />" &
                     "<set name='HB'  value='241.00' toolText='Haemoglobin Test,2 ' showName='0' /></graph>",
                     Lab.SignIn().PageMethod("LoadTotalAmount", New With {.CompType = "I", .Type = "COST", .DayType = "D", .Seldate = Lab.DayText(Day)}))
    End Sub

    ''' <summary>
    ''' An empty date means today; a date that en-GB can't read answers null and is logged.
    ''' </summary>
    <Fact>
    Public Sub EmptyDateMeansTodayAndAnUnreadableOneIsLogged()
        Dim Lab As New Lab
        Lab.AddTest(Today, "THB", Ready:=True)
        Lab.SignIn()
        ' An empty Seldate reads as today: one test, ready, none printed or pending.
        Assert.Equal(New Object() {"1", "1", "0", "0", "0", Nothing}, New JavaScriptSerializer().DeserializeObject(Lab.PageMethod("LoadDailyCountAjax", New With {.Seldate = ""})))
        ' The log length is taken before the call, so only text written by the next call is
        ' searched.
        Dim LogLength = If(IO.File.Exists(Lab.LogFile), IO.File.ReadAllText(Lab.LogFile).Length, 0)
        ' In dd/MM, 31 cannot be a month, so the method answers null and appends a log line naming
        ' the method.
        Assert.Null(Lab.PageMethod("LoadDailyCountAjax", New With {.Seldate = "12/31/2026"}))
        Assert.Contains("Method : LoadDailyCountAjax", IO.File.ReadAllText(Lab.LogFile).Substring(LogLength))
    End Sub
End Class

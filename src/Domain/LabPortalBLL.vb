Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>
    ''' The lab portal's counts and chart data, read from PostgreSQL. Every method is scoped to one
    ''' LPRH code. The tables' columns come back in lower case; DataRow lookups ignore case.
    ''' </summary>
    Public Class LabPortalBLL

        Private Const TestsOfLPRH As String = " FROM request_tests t JOIN requests r ON r.req_no = t.req_no" &
            " JOIN procedures p ON p.pdc_code = t.pdc_code WHERE r.lprh_code = @lprh"
        Private Const InPeriod As String = " AND r.req_date >= @from AND r.req_date < @to"
        Private Const PerProcedure As String = " GROUP BY p.pdc_code, p.pdc_alias, p.pdc_desc"
        Private Const CountOfTests As String = "SELECT COUNT(*)" & TestsOfLPRH & InPeriod

        Public Function GetTotalTest(ByVal SelDate As Date, ByVal LPRHCode As String) As Integer
            Return GetCount(CountOfTests, LPRHCode, SelDate)
        End Function

        Public Function GetTestRdyCnt(ByVal SelDate As Date, ByVal LPRHCode As String) As Integer
            Return GetCount(CountOfTests & " AND t.result_ready", LPRHCode, SelDate)
        End Function

        Public Function GetTestPrntCnt(ByVal SelDate As Date, ByVal LPRHCode As String) As Integer
            Return GetCount(CountOfTests & " AND t.result_printed", LPRHCode, SelDate)
        End Function

        Public Function GetTestPendingCnt(ByVal SelDate As Date, ByVal LPRHCode As String) As Integer
            Return GetCount(CountOfTests & " AND NOT t.result_ready", LPRHCode, SelDate)
        End Function

        ''' <summary>
        ''' The requests of the day, hospital and LPRH code that wait for at least one result.
        ''' </summary>
        Public Function GetPendingRequestCount(ByVal SelDate As Date, ByVal HoCode As String, ByVal LPRHCode As String) As Integer
            Return GetCount("SELECT COUNT(*) FROM requests r WHERE r.lprh_code = @lprh AND r.ho_code = @ho" & InPeriod &
                " AND EXISTS (SELECT 1 FROM request_tests t WHERE t.req_no = r.req_no AND NOT t.result_ready)", LPRHCode, SelDate, HoCode)
        End Function

        Public Function GetDailyProCount(ByVal LPRHCode As String, ByVal DayType As String, ByVal SelDate As Date) As DataTable
            Return GetTable("SELECT p.pdc_alias, p.pdc_desc, COUNT(*) AS cnt" & TestsOfLPRH & InPeriod & PerProcedure & " ORDER BY p.pdc_alias", LPRHCode, DayType, SelDate)
        End Function

        Public Function GetCountCompPending(ByVal LPRHCode As String, ByVal DayType As String, ByVal SelDate As Date) As DataTable
            Return GetTable("SELECT p.pdc_desc, COUNT(*) FILTER (WHERE t.result_ready) AS cntcomp, COUNT(*) FILTER (WHERE NOT t.result_ready) AS cntpend" &
                TestsOfLPRH & InPeriod & PerProcedure & " ORDER BY p.pdc_desc", LPRHCode, DayType, SelDate)
        End Function

        ''' <summary>
        ''' The ten procedures ordered most in the period.
        ''' </summary>
        Public Function GetTopTests(ByVal LPRHCode As String, ByVal DayType As String, ByVal SelDate As Date) As DataTable
            Return GetTable("SELECT p.pdc_desc, COUNT(*) AS cnt" & TestsOfLPRH & InPeriod & PerProcedure & " ORDER BY cnt DESC, p.pdc_desc LIMIT 10", LPRHCode, DayType, SelDate)
        End Function

        ''' <summary>
        ''' Tests still waiting for their result, whatever day they were ordered on.
        ''' </summary>
        Public Function GetDailyProCountPending(ByVal LPRHCode As String) As DataTable
            Return GetTable("SELECT p.pdc_alias, p.pdc_desc, COUNT(*) AS cnt" & TestsOfLPRH & " AND NOT t.result_ready" & PerProcedure & " ORDER BY p.pdc_alias", LPRHCode, "", Nothing)
        End Function

        Public Function GetTotalAmount(ByVal LPRHCode As String, ByVal DayType As String, ByVal SelDate As Date) As DataTable
            Return GetTable("SELECT p.pdc_alias, p.pdc_desc, COUNT(*) AS cnt, SUM(t.amount) AS amount" & TestsOfLPRH & InPeriod & PerProcedure & " ORDER BY p.pdc_alias", LPRHCode, DayType, SelDate)
        End Function

        ''' <summary>
        ''' Runs a count query over the single day SelDate.
        ''' </summary>
        Private Function GetCount(ByVal Sql As String, ByVal LPRHCode As String, ByVal SelDate As Date, Optional ByVal HoCode As String = Nothing) As Integer
            Return CInt(GetTable(Sql, LPRHCode, "", SelDate, HoCode).Rows(0)(0))
        End Function

        ''' <summary>
        ''' Runs the query with @lprh, @ho and the period from @from up to @to: the calendar month of
        ''' SelDate when DayType is "M", else that day alone.
        ''' </summary>
        Private Function GetTable(ByVal Sql As String, ByVal LPRHCode As String, ByVal DayType As String, ByVal SelDate As Date, Optional ByVal HoCode As String = Nothing) As DataTable
            Dim FromDate As Date = If(DayType = "M", New Date(SelDate.Year, SelDate.Month, 1), SelDate.Date)
            Dim ToDate As Date = If(DayType = "M", FromDate.AddMonths(1), FromDate.AddDays(1))
            Dim Table As New DataTable
            Using Conn As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("LabPortal").ConnectionString),
                  Cmd As New NpgsqlCommand(Sql, Conn)
                Cmd.Parameters.AddWithValue("lprh", If(CObj(LPRHCode), DBNull.Value))
                Cmd.Parameters.AddWithValue("ho", If(CObj(HoCode), DBNull.Value))
                Cmd.Parameters.AddWithValue("from", NpgsqlTypes.NpgsqlDbType.Date, FromDate)
                Cmd.Parameters.AddWithValue("to", NpgsqlTypes.NpgsqlDbType.Date, ToDate)
                Conn.Open()
                Table.Load(Cmd.ExecuteReader())
            End Using
            Return Table
        End Function

    End Class

End Namespace

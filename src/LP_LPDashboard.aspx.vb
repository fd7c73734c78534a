' Serves a lab dashboard page. On first load it draws a summary panel of empty count labels and
' registers a client script that passes five counts for the selected day. Several page web methods
' answer client calls with chart XML, an HTML top-tests table or a JSON count array. Each
' date-taking path reads a day-first dd/MM/yyyy string through the en-GB format, falls back to
' today when the string is blank, and passes the session value LPRHCode (plus HoCode for pending
' requests) to LabPortalBLL. The load handler and every data-building method catch and log their
' own exceptions through GenFunction, so a failure leaves an empty or null result instead of an
' error page.
Imports System.Web.Services
Imports Cylaza.Mediware.CAS.Domain
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Text
Imports System.Globalization

Partial Class LP_LPDashboard
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Only the instance methods use this GenFunction. The Shared web methods cannot reach an
    ''' instance field, so each of them creates its own.
    ''' </summary>
    Dim objGenFun As New GenFunction

    ''' <summary>
    ''' On a postback nothing is rebuilt here. Counts are refreshed on postback only through
    ''' TempButton_Click, and otherwise through the LoadDailyCountAjax web method.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' Runs on every request, postback or not, before any markup or counts are produced.
            objGenFun.CheckLPSession()
            If Not Page.IsPostBack Then
                ' Seeds the hidden field before UpdateSummaryCount reads it. The format must stay
                ' dd/MM/yyyy because that method parses the value with the day-first en-GB format.
                hidSelectedDate.Value = DateTime.Today.ToString("dd/MM/yyyy")
                ' The panel markup carrying the count labels is set before the count script is
                ' registered, and that script runs on document ready.
                CreateDashboard()
                UpdateSummaryCount()
            End If
        Catch ex As Exception
            ' The exception is logged with the method name and the raw request URL and then
            ' swallowed, so the page still renders without its panel or counts.
            objGenFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + (System.Web.HttpContext.Current.Request.RawUrl), ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Only wraps DrawSummaryDiv and adds no logic of its own.
    ''' </summary>
    Private Sub CreateDashboard()
        DrawSummaryDiv()
    End Sub

#Region "Draw Summary Div"
    ''' <summary>
    ''' Builds the summary panel as a static HTML string and sets it as DivSummary's inner HTML. The
    ''' labels are left empty and carry fixed ids (LBLTotalCount, LBLResultRdy, LBLResultPrint,
    ''' LBLResultPending, LBLPendingProceduresCount, LabResult) that client script can target.
    ''' Renaming any of these ids breaks that link.
    ''' </summary>
    Private Sub DrawSummaryDiv()
        Dim sBuilder As New StringBuilder
        Try
            sBuilder.Clear()
            ' The padding spaces inside these strings only add whitespace to the HTML and do not
            ' change how it renders.
            sBuilder.Append("<div id='SummaryDivRight' style='z-index:-1; background-color:#d8d8d8;' class='LGShadow'>            ")
            sBuilder.Append("<h3 style='padding:10px;'>Summary Informations</h3>                     ")
            sBuilder.Append("     <div class='SummaryMain'>                                             ")
            sBuilder.Append("     	<div class='SummaryCount'><label id='LBLTotalCount'></label></div> ")
            sBuilder.Append("         <div class='SummaryNote'>Total Test Count(s)</div>                   ")
            sBuilder.Append("     </div>                                                                ")
            sBuilder.Append("  ")
            sBuilder.Append("     <div class='SummaryMain'>                                             ")
            sBuilder.Append("     	<div class='SummaryCount'><label id='LBLResultRdy'></label></div> ")
            sBuilder.Append("         <div class='SummaryNote'>Total Result Ready</div>                   ")
            sBuilder.Append("     </div>                                                                ")
            sBuilder.Append("  ")
            sBuilder.Append("     <div class='SummaryMain'>                                             ")
            sBuilder.Append("     	<div class='SummaryCount'><label id='LBLResultPrint'></label></div> ")
            sBuilder.Append("         <div class='SummaryNote'>Total Result Print </div>                   ")
            sBuilder.Append("     </div>                                                                ")
            sBuilder.Append("  ")
            sBuilder.Append("     <div class='SummaryMain'>                                             ")
            sBuilder.Append("     	<div class='SummaryCount'><label id='LBLResultPending'></label></div> ")
            sBuilder.Append("         <div class='SummaryNote'>Total Result Pending </div>                   ")
            sBuilder.Append("     </div>                                                                ")
            sBuilder.Append("  ")
            sBuilder.Append("     <div class='SummaryMain'>                                             ")
            sBuilder.Append("     	<div class='SummaryCount'><label id='LBLPendingProceduresCount'></label></div> ")
            sBuilder.Append("         <div class='SummaryNote'>Total Requests Pending </div>                   ")
            sBuilder.Append("     </div>                                                                ")
            sBuilder.Append("  ")

            ' This block has no count label, only a fixed 200px-high area around the LabResult
            ' label.
            sBuilder.Append("     <div class='SummaryMain'>                                             ")
            sBuilder.Append("     	<div style='height:200px;'><label id='LabResult'></label></div> ")
            sBuilder.Append("     </div>                                                                ")
            sBuilder.Append("  ")
            sBuilder.Append(" </div>                                                                           ")
            DivSummary.InnerHtml = sBuilder.ToString
        Catch ex As Exception
            objGenFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + (System.Web.HttpContext.Current.Request.RawUrl), ex, "", "")
        End Try
    End Sub
    ''' <summary>
    ''' Reads the selected day from the hidden field, queries five counts for it and registers a
    ''' LoadCount client call carrying them. It is called on first load and again from
    ''' TempButton_Click, so it always reflects whatever value the hidden field holds at that
    ''' moment.
    ''' </summary>
    Public Sub UpdateSummaryCount()
        Dim objBLL As New LabPortalBLL
        Dim TotalTest As Integer = 0
        Dim TotalResultRdy As Integer = 0
        Dim TotalResultPrint As Integer = 0
        Dim TotalResultpending As Integer = 0
        Dim TotalReqPending As Integer = 0
        ' Nothing gives DateTime.MinValue, but one of the two Ifs below always replaces it,
        ' because their conditions are complementary.
        Dim seldate As DateTime = Nothing
        Dim provider As IFormatProvider = CultureInfo.CreateSpecificCulture("en-GB").DateTimeFormat
        Dim Dt As String = String.Format("{0}", hidSelectedDate.Value.Trim)
        Try
            ' en-GB reads the first part of the string as the day, which matches the dd/MM/yyyy
            ' value written in Page_Load.
            If Dt.Trim.Length > 0 Then seldate = Convert.ToDateTime(Dt, provider)
            ' With a blank field, today is formatted as dd/MM/yyyy and converted back through
            ' GenFunction into seldate.
            If Dt.Trim.Length <= 0 Then objGenFun.ConvertToDate(objGenFun.GetDateString(Today(), "dd/MM/yyyy"), seldate, "dd/MM/yyyy")

            TotalTest = objBLL.GetTotalTest(seldate, Session("LPRHCode"))
            TotalResultRdy = objBLL.GetTestRdyCnt(seldate, Session("LPRHCode"))
            TotalResultPrint = objBLL.GetTestPrntCnt(seldate, Session("LPRHCode"))
            TotalResultpending = objBLL.GetTestPendingCnt(seldate, Session("LPRHCode"))
            TotalReqPending = objBLL.GetPendingRequestCount(seldate, Session("HoCode"), Session("LPRHCode"))
            ' Each integer is sent as a quoted string. With counts 10, 4, 3, 6 and 2 the script is
            ' LoadCount('10','4','3','6','2'), wrapped in a document-ready handler because
            ' addScriptTag is True. If any query throws, no script is registered and the labels
            ' stay empty.
            RunScript("LoadCount('" + TotalTest.ToString.Trim + "','" + TotalResultRdy.ToString.Trim + "','" + TotalResultPrint.ToString.Trim + "','" + TotalResultpending.ToString.Trim + "','" + TotalReqPending.ToString.Trim + "')", True)
        Catch ex As Exception
            objGenFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + (System.Web.HttpContext.Current.Request.RawUrl), ex, "", "")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Registers a script block through ScriptManager, so it also works inside partial postbacks.
    ''' The addScriptTag flag only controls the document-ready wrapper, while the script tags
    ''' themselves are always added by the final True argument.
    ''' </summary>
    Private Sub RunScript(ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then
            Script = "$(document).ready(function() {   " & Script & "});"
        End If
        ' The key is the current time to the second plus the next Rnd value, since a positive
        ' argument to Rnd yields the next random number. Because the key differs on each call, two
        ' registrations in the same request both reach the page instead of the second being
        ' dropped as a duplicate key.
        ScriptManager.RegisterClientScriptBlock(Me, Me.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") & CStr(Rnd(1500)), Script, True)
    End Sub

    ''' <summary>
    ''' Returns chart XML for the per-test counts of the given day and day type. The result is a
    ''' graph element with one set per row: PDC_ALIAS as the name, CNT as the value and PDC_DESC in
    ''' proper case as the tooltip, so "BLOOD SUGAR" becomes "Blood Sugar". An empty table yields an
    ''' empty string, and an exception yields Nothing.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function LoadDailyCount(ByVal CompType As String, ByVal Type As String, ByVal DayType As String, ByVal Seldate As String) As String
        Dim ProTable As New DataTable
        Dim strBld As New StringBuilder
        Dim dr As DataRow
        Dim ChartXML As String
        Dim objBLL As New LabPortalBLL
        Dim provider As IFormatProvider = CultureInfo.CreateSpecificCulture("en-GB").DateTimeFormat
        Dim Seldate1 As DateTime
        Dim objGFun As New GenFunction
        ' String.Format turns a Nothing argument into an empty string, so the Trim calls below
        ' cannot throw on a missing date.
        Dim Dt As String = String.Format("{0}", Seldate)
        Try
            If Dt.Trim.Length > 0 Then Seldate1 = Convert.ToDateTime(Dt, provider)
            ' Today is passed as a Date here, while UpdateSummaryCount passes a formatted string.
            If Dt.Trim.Length <= 0 Then objGFun.ConvertToDate(Today(), Seldate1, "dd/MM/yyyy")
            ProTable = objBLL.GetDailyProCount(HttpContext.Current.Session("LPRHCode"), DayType, Seldate1)
            If Not IsNothing(ProTable) Then
                If ProTable.Rows.Count > 0 Then
                    ' Reassigning both values here means the header always comes from the first
                    ' branch below, whatever the caller sent.
                    CompType = "I"  'For Items
                    Type = "COUNT"

                    If (CompType = "I" And Type = "COUNT") Then
                        strBld.Append("<graph xAxisName='Items' yAxisName='Count' pieSliceDepth='30' >")
                    ElseIf (CompType = "I" And Type = "COST") Then
                        strBld.Append("<graph xAxisName='Items' yAxisName='Cost' pieSliceDepth='30' >")
                    ElseIf (CompType = "S" And Type = "COUNT") Then
                        strBld.Append("<graph xAxisName='Suppliers' yAxisName='Count' pieSliceDepth='30' >")
                    ElseIf (CompType = "S" And Type = "COST") Then
                        strBld.Append("<graph xAxisName='Suppliers' yAxisName='Cost' pieSliceDepth='30' >")
                    End If

                    For Each dr In ProTable.Rows
                        strBld.Append("<set name='" + dr("PDC_ALIAS").ToString.Trim + "'  value='" + dr("CNT").ToString.Trim + "' toolText='" + StrConv((dr("PDC_DESC")), vbProperCase) + "' showName='0' />")
                    Next
                    strBld.Append("</graph>")
                End If
            End If

            ChartXML = strBld.ToString
        Catch ex As Exception
            objGFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + (System.Web.HttpContext.Current.Request.RawUrl), ex, "", "")
        End Try
        Return ChartXML
    End Function

    ''' <summary>
    ''' Returns two-series chart XML, Completed and Pending, per test for the given day. Each row
    ''' adds one category label (PDC_DESC), one Completed value (CNTCOMP) and one Pending value
    ''' (CNTPEND). Because all three builders are filled in the same row order, the nth value of
    ''' each series belongs to the nth category. Two rows produce two categories and two sets in
    ''' each dataset.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function LoadDailyCountCompleted(ByVal CompType As String, ByVal Type As String, ByVal DayType As String, ByVal Seldate As String) As String
        Dim ProTable As New DataTable
        Dim Cat As New StringBuilder
        Dim SComp As New StringBuilder
        Dim SPend As New StringBuilder
        Dim Str As New System.Text.StringBuilder()
        Dim ChartXML As String
        Dim dr As DataRow
        Dim objBLL As New LabPortalBLL

        Dim provider As IFormatProvider = CultureInfo.CreateSpecificCulture("en-GB").DateTimeFormat
        Dim Dt As String = String.Format("{0}", Seldate)
        Dim objGFun As New GenFunction
        Dim Seldate1 As DateTime
        Try
            If Dt.Trim.Length > 0 Then Seldate1 = Convert.ToDateTime(Dt, provider)
            If Dt.Trim.Length <= 0 Then objGFun.ConvertToDate(Today(), Seldate1, "dd/MM/yyyy")
            ProTable = objBLL.GetCountCompPending(HttpContext.Current.Session("LPRHCode"), DayType, Seldate1)
            If Not IsNothing(ProTable) Then
                If ProTable.Rows.Count > 0 Then

                    For Each dr In ProTable.Rows
                        Cat.AppendLine("<category label='" + dr("PDC_DESC").ToString.Trim + "' />")
                        SComp.AppendLine("<set value='" + dr("CNTCOMP").ToString.Trim + "' />")
                        SPend.AppendLine("<set value='" + dr("CNTPEND").ToString.Trim + "' />")
                    Next
                    Str.Append("<graph  labelDisplay='auto' maxLabelWidthPercent='100' slantLabels='1' rotatevalues='1' placevaluesinside='0'  ")
                    ' Both branches append the same axis names, so Type does not change the
                    ' output.
                    If (Type = "M") Then
                        Str.Append("xAxisName='Test' yAxisName='Count'")
                    Else
                        Str.Append("xAxisName='Test' yAxisName='Count'")
                    End If

                    ' Series colours and values are fixed in the dataset tags that follow. The
                    ' categories block must come before the datasets so the values line up with
                    ' the labels.
                    Str.Append(" decimals='1' useEllipsesWhenOverflow='auto' showLabel='0'  legendshadow='0' legendborderalpha='0' legendbgcolor='FFFFFF'  pieSliceDepth='30'>")
                    Str.Append("<categories>")
                    Str.Append(Cat.ToString)
                    Str.Append("</categories>")
                    Str.Append("<dataset seriesname='Completed' color='91C728' showvalues='1'>")
                    Str.Append(SComp.ToString)
                    Str.Append("</dataset>")
                    Str.Append("<dataset seriesname='Pending' color='AF1E1E' showvalues='1'>")
                    Str.Append(SPend.ToString)
                    Str.Append(" </dataset>")
                    Str.Append(" </graph>")
                End If
            End If

            ChartXML = Str.ToString
        Catch ex As Exception
            objGFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + (System.Web.HttpContext.Current.Request.RawUrl), ex, "", "")
        End Try
        Return ChartXML
    End Function

    ''' <summary>
    ''' Returns a dictionary with "Table", an HTML table of tests ordered by count, and "RowsCount",
    ''' the number of rows written. When there are no rows, Table is an empty string and RowsCount
    ''' is 0. If an exception occurs before the dictionary is created, Nothing is returned.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function LoadTopTest(ByVal DayType As String, ByVal Seldate As String) As Dictionary(Of String, String)
        Dim ProTable As New DataTable
        Dim Str As System.Text.StringBuilder
        Dim dr As DataRow
        Dim objBLL As New LabPortalBLL
        Dim iCnt As Integer
        Dim objGFun As New GenFunction
        Dim Dic As Dictionary(Of String, String)
        Str = New StringBuilder
        ' iCnt serves as both the serial number in the first column and the running row counter.
        iCnt = 1
        Dim provider As IFormatProvider = CultureInfo.CreateSpecificCulture("en-GB").DateTimeFormat
        Dim Dt As String = String.Format("{0}", Seldate)
        Dim seldate1 As DateTime
        Try
            If Dt.Trim.Length > 0 Then seldate1 = Convert.ToDateTime(Dt, provider)
            If Dt.Trim.Length <= 0 Then objGFun.ConvertToDate(Today(), seldate1, "dd/MM/yyyy")
            ProTable = objBLL.GetTopTests(HttpContext.Current.Session("LPRHCode"), DayType, seldate1)
            If Not IsNothing(ProTable) Then
                If ProTable.Rows.Count > 0 Then
                    Str.Append("<div id='divStock' ><table id='tblprocedures' class='gradienttable' width='100%' border='0' cellpadding='0' cellspacing='1' style='color:black !important;'>")
                    Str.Append("<thead><tr bgcolor='#e3e3e3'>")
                    Str.Append("<th><p>Sl#</p></th>")
                    Str.Append("<th align='left'><p>Test</p></th>")
                    Str.Append("<th><p>Count</p></th>")
                    Str.Append("</tr></thead>")
                    ' Select with an empty filter keeps every row and orders them by CNT from
                    ' highest to lowest.
                    For Each dr In ProTable.Select("", "CNT DESC")
                        Str.Append("<tr>")
                        Str.Append("<td align='center'><p>" & iCnt & "</p></td>")
                        Str.Append("<td><p>" & StrConv((dr("PDC_DESC").ToString.Trim), vbProperCase) & "</p></td>")
                        ' FormatNumber with 0 digits gives a whole number with group separators
                        ' from the current culture, so 1234 shows as "1,234" under an English
                        ' culture.
                        Str.Append("<td align='right' style='padding-right: 1%;'><p>" & FormatNumber(dr("CNT"), 0) & "</p></td>")
                        Str.Append("</tr>")
                        iCnt = iCnt + 1
                        ' The loop stops only once iCnt passes the row count, which happens after
                        ' the last row. For three rows iCnt goes 1, 2, 3 and then 4, so all three
                        ' are written.
                        If (iCnt > ProTable.Rows.Count) Then
                            Exit For
                        End If
                    Next
                    Str.Append("</table></div>")
                End If
            End If
            Dic = New Dictionary(Of String, String)
            Dic.Add("Table", Str.ToString)
            ' iCnt is one past the last serial written, so subtracting one gives the row count,
            ' which is stored as its string form.
            Dic.Add("RowsCount", iCnt - 1)
        Catch ex As Exception
            objGFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + (System.Web.HttpContext.Current.Request.RawUrl), ex, "", "")
        End Try
        Return Dic
    End Function

    ''' <summary>
    ''' Builds the same single-series chart XML as LoadDailyCount, but for pending items and without
    ''' a date or day type. Only the LPRHCode session value selects the data, and CompType and Type
    ''' are overwritten before use.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function LoadDailyCountPending(ByVal CompType As String, ByVal Type As String) As String
        Dim ProTable As New DataTable
        Dim strBld As New StringBuilder
        Dim dr As DataRow
        Dim ChartXML As String
        Dim objBLL As New LabPortalBLL
        Dim objGFun As New GenFunction

        Try
            ProTable = objBLL.GetDailyProCountPending(HttpContext.Current.Session("LPRHCode"))
            If Not IsNothing(ProTable) Then
                If ProTable.Rows.Count > 0 Then
                    CompType = "I"  'For Items
                    Type = "COUNT"

                    If (CompType = "I" And Type = "COUNT") Then
                        strBld.Append("<graph xAxisName='Items' yAxisName='Count' pieSliceDepth='30' >")
                    ElseIf (CompType = "I" And Type = "COST") Then
                        strBld.Append("<graph xAxisName='Items' yAxisName='Cost' pieSliceDepth='30' >")
                    ElseIf (CompType = "S" And Type = "COUNT") Then
                        strBld.Append("<graph xAxisName='Suppliers' yAxisName='Count' pieSliceDepth='30' >")
                    ElseIf (CompType = "S" And Type = "COST") Then
                        strBld.Append("<graph xAxisName='Suppliers' yAxisName='Cost' pieSliceDepth='30' >")
                    End If

                    For Each dr In ProTable.Rows
                        strBld.Append("<set name='" + dr("PDC_ALIAS").ToString.Trim + "'  value='" + dr("CNT").ToString.Trim + "' toolText='" + StrConv((dr("PDC_DESC")), vbProperCase) + "' showName='0' />")
                    Next
                    strBld.Append("</graph>")
                End If
            End If

            ChartXML = strBld.ToString
        Catch ex As Exception
            objGFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + (System.Web.HttpContext.Current.Request.RawUrl), ex, "", "")
        End Try
        Return ChartXML
    End Function

    ''' <summary>
    ''' Returns single-series chart XML of amounts per test for the given day. Each set's value is
    ''' AMOUNT and its tooltip joins the proper-cased description and the count with a comma, so
    ''' "BLOOD SUGAR" with CNT 12 gives "Blood Sugar,12 ". Type is forced to COST, so the y-axis is
    ''' always labelled Cost.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function LoadTotalAmount(ByVal CompType As String, ByVal Type As String, ByVal DayType As String, ByVal Seldate As String) As String
        Dim ProTable As New DataTable
        Dim strBld As New StringBuilder
        Dim dr As DataRow
        Dim ChartXML As String
        Dim objBLL As New LabPortalBLL
        Dim provider As IFormatProvider = CultureInfo.CreateSpecificCulture("en-GB").DateTimeFormat
        Dim Seldate1 As DateTime
        Dim objGFun As New GenFunction
        Dim Dt As String = String.Format("{0}", Seldate)
        Try
            If Dt.Trim.Length > 0 Then Seldate1 = Convert.ToDateTime(Dt, provider)
            If Dt.Trim.Length <= 0 Then objGFun.ConvertToDate(Today(), Seldate1, "dd/MM/yyyy")
            ProTable = objBLL.GetTotalAmount(HttpContext.Current.Session("LPRHCode"), DayType, Seldate1)
            If Not IsNothing(ProTable) Then
                If ProTable.Rows.Count > 0 Then

                    CompType = "I"  'For Items
                    Type = "COST" 'For Cost

                    If (CompType = "I" And Type = "COUNT") Then
                        strBld.Append("<graph xAxisName='Items' yAxisName='Count' pieSliceDepth='30' >")
                    ElseIf (CompType = "I" And Type = "COST") Then
                        strBld.Append("<graph xAxisName='Items' yAxisName='Cost' pieSliceDepth='30' >")
                    ElseIf (CompType = "S" And Type = "COUNT") Then
                        strBld.Append("<graph xAxisName='Suppliers' yAxisName='Count' pieSliceDepth='30' >")
                    ElseIf (CompType = "S" And Type = "COST") Then
                        strBld.Append("<graph xAxisName='Suppliers' yAxisName='Cost' pieSliceDepth='30' >")
                    End If

                    For Each dr In ProTable.Rows
                        strBld.Append("<set name='" + dr("PDC_ALIAS").ToString.Trim + "'  value='" + dr("AMOUNT").ToString.Trim + "' toolText='" + StrConv((dr("PDC_DESC")), vbProperCase) + "," + dr("CNT").ToString.Trim + " ' showName='0' />")
                    Next
                    strBld.Append("</graph>")
                End If
            End If

            ChartXML = strBld.ToString
        Catch ex As Exception
            objGFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + (System.Web.HttpContext.Current.Request.RawUrl), ex, "", "")
        End Try
        Return ChartXML
    End Function

    ''' <summary>
    ''' Runs on a postback, where Page_Load skips its first-load work. It re-reads the hidden date,
    ''' which client code may have changed, and registers a fresh LoadCount call.
    ''' </summary>
    Protected Sub TempButton_Click(sender As Object, e As EventArgs)
        UpdateSummaryCount()
    End Sub

    ''' <summary>
    ''' Returns the same five counts as UpdateSummaryCount, serialized as a JSON string array
    ''' followed by a null sixth element. Counts of 10, 4, 3, 6 and 2 give
    ''' ["10","4","3","6","2",null]. The order must match what the client indexes: total, ready,
    ''' printed, pending results, then pending requests.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function LoadDailyCountAjax(ByVal Seldate As String) As String
        Dim LabTotalTest As Integer = 0
        Dim ResultRdy As Integer = 0
        Dim ResultPrint As Integer = 0
        Dim ResultPending As Integer = 0
        Dim ReqPending As Integer = 0
        Dim CountsJson As String
        Dim objGFun As New GenFunction
        Dim objBLL As New LabPortalBLL
        Dim provider As IFormatProvider = CultureInfo.CreateSpecificCulture("en-GB").DateTimeFormat
        Dim Dt As String = String.Format("{0}", Seldate)
        Dim seldate1 As DateTime
        Try
            If Dt.Trim.Length > 0 Then seldate1 = Convert.ToDateTime(Dt, provider)
            If Dt.Trim.Length <= 0 Then objGFun.ConvertToDate(Today(), seldate1, "dd/MM/yyyy")
            LabTotalTest = objBLL.GetTotalTest(seldate1, HttpContext.Current.Session("LPRHCode"))
            ResultRdy = objBLL.GetTestRdyCnt(seldate1, HttpContext.Current.Session("LPRHCode"))
            ResultPrint = objBLL.GetTestPrntCnt(seldate1, HttpContext.Current.Session("LPRHCode"))
            ResultPending = objBLL.GetTestPendingCnt(seldate1, HttpContext.Current.Session("LPRHCode"))
            ' Like the server-side path, only the pending-request count also takes HoCode from the
            ' session.
            ReqPending = objBLL.GetPendingRequestCount(seldate1, HttpContext.Current.Session("HoCode"), HttpContext.Current.Session("LPRHCode"))
            Dim Arr() As String = {LabTotalTest.ToString.Trim(), ResultRdy.ToString.Trim(), ResultPrint.ToString.Trim(), ResultPending.ToString.Trim(), ReqPending.ToString.Trim(), Nothing}
            Dim js As New Script.Serialization.JavaScriptSerializer()
            CountsJson = js.Serialize(Arr)
        Catch ex As Exception
            objGFun.AddToLogFile("Method : " + System.Reflection.MethodBase.GetCurrentMethod().Name + " , Exception: " + ex.Message + " Exception Path : " + (System.Web.HttpContext.Current.Request.RawUrl), ex, "", "")
        End Try
        ' If anything above throws, CountsJson is never assigned and the client receives null.
        Return CountsJson
    End Function

End Class

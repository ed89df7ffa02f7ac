Imports Npgsql
Imports SiteClient

' The database-down test would fail the others' queries, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Server-side tests over plain HTTP, each with its own user, so only that user's rows count.
''' </summary>
Public Class StoreRequisitionTests
    Private ReadOnly _site As New SiteClient

    ''' <summary>
    ''' Formats the date as dd/MM/yyyy in the invariant culture, the form the date boxes show.
    ''' Day(0) is today.
    ''' </summary>
    Private Function Day(ByVal iDaysAgo As Integer) As String
        Return Date.Today.AddDays(-iDaysAgo).ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function Search(ByVal sFrom As String, ByVal sTo As String) As String
        ' PostBack expands "$$" to the content placeholder's prefix. The .x and .y fields are how
        ' a browser posts an image button click, and ASP.NET raises the click from them.
        _site.PostBack(Page & "ST", "$$txtFromDate", sFrom, "$$txtToDate", sTo, "$$ImgPendingSearch.x", "1", "$$ImgPendingSearch.y", "1")
        Return _site.Rows()
    End Function

    Private Function Filter(ByVal sFilter As String) As String
        ' Sets the hidden filter field, then raises btnLoadSumm's postback through __EVENTTARGET.
        _site.PostBack(Page & "ST", "$$hdnFilter", sFilter, "__EVENTTARGET", "ctl00$DoctorContentPlaceHolder$btnLoadSumm")
        Return _site.Rows()
    End Function

    Private Function Counters() As String
        ' Reads the High, Low and total counters, as in "2/1/3".
        Return _site.Text("divHigReq") & "/" & _site.Text("divLowReq") & "/" & _site.Text("divtotReq")
    End Function

    <Fact>
    Public Sub WithoutSessionSendsToSignIn()
        ' Auto-redirect is off, so the Location header is visible. UrlEncode writes lower-case
        ' escapes such as %2f.
        Assert.Equal("/Login.aspx?ReturnUrl=%2fStoreRequisition.aspx%3fType%3dST", _site.Send(Page & "ST").Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub OpensOnTheLastSevenDays()
        ' The default range runs from seven days before today up to today.
        _site.OpenAs("ST")
        Assert.Equal(Day(7), _site.Value("txtFromDate"))
        Assert.Equal(Day(0), _site.Value("txtToDate"))
    End Sub

    <Fact>
    Public Sub ListsTheUsersPendingLinesOfTheTypeWithinTheDates()
        _site.AddLine(3, 0, "Low")
        _site.AddLine(1, 7, "High")
        _site.AddLine(2, 3, "High", sStatus:="I")
        _site.AddLine(4, 8, "High")
        _site.AddLine(5, -1, "High")
        _site.AddLine(6, 1, "High", sOutlet:="O2")
        _site.AddLine(7, 1, "High", sHo:="H2")
        _site.AddLine(8, 1, "High", sUser:="Other")
        _site.AddLine(9, 1, "Low", "PH")
        _site.OpenAs("ST")
        Assert.Equal("1,3", _site.Rows())
        ' One High and one Low line pass, for a total of two.
        Assert.Equal("1/1/2", Counters())
        Assert.Equal("Store", _site.Text("lblHead"))
        _site.Send(Page & "PH")
        Assert.Equal("9", _site.Rows())
        Assert.Equal("Pharmacy", _site.Text("lblHead"))
    End Sub

    <Fact>
    Public Sub FilterShowsOnePriorityAndKeepsTheCounters()
        _site.AddLine(1, 1, "High")
        _site.AddLine(2, 1, "Low")
        _site.AddLine(3, 1, "High")
        _site.OpenAs("ST")
        ' Filtering hides rows but leaves the counters on the whole list. An unknown filter such
        ' as X shows every row.
        Assert.Equal("1,3", Filter("H"))
        Assert.Equal("2", Filter("L"))
        Assert.Equal("2/1/3", Counters())
        Assert.Equal("1,2,3", Filter("X"))
    End Sub

    <Fact>
    Public Sub FilterOnAPriorityWithNoLineShowsAllWithAWarning()
        _site.AddLine(1, 1, "High")
        _site.OpenAs("ST")
        ' There is no Low line, so the whole list stays and a warning is added.
        Assert.Equal("1", Filter("L"))
        Assert.Contains("ShowError('Warning','No Data Found for Search Criteria');", _site.Html)
        Assert.Equal("Store", _site.Text("lblHead"))
    End Sub

    <Fact>
    Public Sub RefreshShowsTheWholeListAgainOrClearsIt()
        _site.AddLine(1, 1, "High")
        _site.AddLine(2, 1, "Low")
        _site.OpenAs("ST")
        Filter("L")
        ' Refresh drops the filter. Once every line is set to status 'I', the list and all
        ' counters become empty.
        _site.PostBack(Page & "ST", "__EVENTTARGET", "ctl00$DoctorContentPlaceHolder$btnRefresh")
        Assert.Equal("1,2", _site.Rows())
        Sql("UPDATE sr_dtl SET srd_status = 'I' WHERE sr_no LIKE @p0", _site.User & "-%")
        _site.PostBack(Page & "ST", "__EVENTTARGET", "ctl00$DoctorContentPlaceHolder$btnRefresh")
        Assert.Equal("", _site.Rows())
        Assert.Equal("0/0/0", Counters())
    End Sub

    <Fact>
    Public Sub SearchListsThePharmacyLinesOfTheIndentOutlet()
        _site.AddLine(2, 10, "Low", "PH", "I1")
        _site.AddLine(1, 12, "High", "PH", "I1")
        _site.AddLine(3, 10, "High", "PH")
        _site.AddLine(4, 10, "High", "ST", "I1")
        _site.OpenAs("ST")
        Assert.Equal("1,2", Search(Day(12), Day(10)))
        Assert.Equal("", Search(Day(9), Day(9)))
        Assert.Contains("ShowError('Warning','No Data Found')", _site.Html)
    End Sub

    <Fact>
    Public Sub SearchWarnsOnBadDatesAndChangesNothing()
        _site.AddLine(1, 0, "High")
        _site.OpenAs("ST")
        ' The cases are an empty from date, an empty to date, a wrong format, an impossible day
        ' and a reversed range. Each must leave the list at "1".
        For Each sCase As String() In {({"", Day(0), "Enter From Date"}), ({Day(0), "", "Enter To Date"}), ({"2026-12-01", Day(0), "Error in From Date"}),
                                       ({Day(0), "31/02/2026", "Error in To Date"}), ({Day(0), Day(1), "From Date cannot be greater than To Date"})}
            Assert.Equal("1", Search(sCase(0), sCase(1)))
            Assert.Contains("ShowError('Warning','" & sCase(2) & "')", _site.Html)
        Next
    End Sub

    <Fact>
    Public Sub EditPutsTheClickedRowsSrNoInHdnViewAndClicksBtSave()
        _site.AddLine(1, 1, "High")
        _site.AddLine(2, 1, "Low")
        _site.OpenAs("ST")
        ' ctl02 is the repeater's second item, the row of requisition 2. After filtering on L,
        ' that row is the first item, ctl01. Either way, hdnView gets its number and a script
        ' clicks btSave.
        _site.PostBack(Page & "ST", "__EVENTTARGET", "ctl00$DoctorContentPlaceHolder$RptItemDetails$ctl02$lnkEdit")
        Assert.Equal(_site.User & "-2", _site.Value("hdnView"))
        Assert.Contains("id=""DoctorContentPlaceHolder_btSave""", _site.Html)
        Assert.Contains("$('#DoctorContentPlaceHolder_btSave').trigger('click');", _site.Html)
        Filter("L")
        _site.PostBack(Page & "ST", "__EVENTTARGET", "ctl00$DoctorContentPlaceHolder$RptItemDetails$ctl01$lnkEdit")
        Assert.Equal(_site.User & "-2", _site.Value("hdnView"))
    End Sub

    <Fact>
    Public Sub RendersAndLogsWhenTheDatabaseIsDown()
        ' Goes four directories up from the test output to the site's App_Data, where AddToLogFile
        ' writes.
        Dim sLog As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "src", "App_Data", "Log.txt")
        _site.OpenAs("ST")
        ' The size is noted first, so only text written during this test is checked.
        Dim lSize As Long = If(IO.File.Exists(sLog), New IO.FileInfo(sLog).Length, 0)
        ' ALTER DATABASE has to run from another database, here postgres. Finally lets storereq
        ' accept connections again even if an assertion fails.
        Using con As New NpgsqlConnection(ConnectionString.Replace("Database=storereq", "Database=postgres"))
            con.Open()
            Try
                Call New NpgsqlCommand("ALTER DATABASE storereq ALLOW_CONNECTIONS false", con).ExecuteNonQuery()
                Assert.Equal(Net.HttpStatusCode.OK, _site.Send(Page & "ST").StatusCode)
                Assert.Contains("id=""txtFromDate""", _site.Html)
            Finally
                Call New NpgsqlCommand("ALTER DATABASE storereq ALLOW_CONNECTIONS true", con).ExecuteNonQuery()
            End Try
        End Using
        ' The page must still answer 200 with its form and log the failed list load.
        Assert.Contains("LoadStoreReqPendingList", IO.File.ReadAllText(sLog).Substring(lSize))
    End Sub
End Class

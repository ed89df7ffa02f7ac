Imports Npgsql
Imports SiteClient

Public Class StoreRequisitionTests
    Private ReadOnly _site As New SiteClient
    Private ReadOnly _user As String = "U" & Guid.NewGuid().ToString("N").Substring(0, 8)

    Private Sub OpenAs(ByVal sType As String)
        _site.SignIn(_user, "H1", "O1", "I1")
        _site.Send(Page & sType)
    End Sub

    Private Function Day(ByVal iDaysAgo As Integer) As String
        Return Date.Today.AddDays(-iDaysAgo).ToString("dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Function Search(ByVal sFrom As String, ByVal sTo As String) As String
        _site.PostBack(Page & "ST", "$$txtFromDate", sFrom, "$$txtToDate", sTo, "$$ImgPendingSearch.x", "1", "$$ImgPendingSearch.y", "1")
        Return _site.Rows()
    End Function

    Private Function Filter(ByVal sFilter As String) As String
        _site.PostBack(Page & "ST", "$$hdnFilter", sFilter, "__EVENTTARGET", "ctl00$DoctorContentPlaceHolder$btnLoadSumm")
        Return _site.Rows()
    End Function

    <Fact>
    Public Sub WithoutSessionSendsToSignIn()
        Assert.Equal("/Login.aspx?ReturnUrl=%2fStoreRequisition.aspx%3fType%3dST", _site.Send(Page & "ST").Headers.Location.OriginalString)
    End Sub

    <Fact>
    Public Sub OpensOnTheLastSevenDays()
        OpenAs("ST")
        Assert.Equal(Day(7), _site.Value("txtFromDate"))
        Assert.Equal(Day(0), _site.Value("txtToDate"))
    End Sub

    <Fact>
    Public Sub ListsTheUsersPendingLinesOfTheTypeWithinTheDates()
        AddLine(_user & "-3", 0, "ST", "H1", "O1", _user, "Low")
        AddLine(_user & "-1", 7, "ST", "H1", "O1", _user, "High")
        AddLine(_user & "-2", 3, "ST", "H1", "O1", _user, "High", "I")
        AddLine(_user & "-4", 8, "ST", "H1", "O1", _user, "High")
        AddLine(_user & "-5", -1, "ST", "H1", "O1", _user, "High")
        AddLine(_user & "-6", 1, "ST", "H1", "O2", _user, "High")
        AddLine(_user & "-7", 1, "ST", "H2", "O1", _user, "High")
        AddLine(_user & "-8", 1, "ST", "H1", "O1", _user & "X", "High")
        AddLine(_user & "-9", 1, "PH", "H1", "O1", _user, "Low")
        OpenAs("ST")
        Assert.Equal(_user & "-1," & _user & "-3", _site.Rows())
        Assert.Equal({"1", "1", "2", "Store"}, {_site.Text("divHigReq"), _site.Text("divLowReq"), _site.Text("divtotReq"), _site.Text("lblHead")})
        _site.Send(Page & "PH")
        Assert.Equal(_user & "-9", _site.Rows())
        Assert.Equal("Pharmacy", _site.Text("lblHead"))
    End Sub

    <Fact>
    Public Sub FilterShowsOnePriorityAndKeepsTheCounters()
        AddLine(_user & "-1", 1, "ST", "H1", "O1", _user, "High")
        AddLine(_user & "-2", 1, "ST", "H1", "O1", _user, "Low")
        AddLine(_user & "-3", 1, "ST", "H1", "O1", _user, "High")
        OpenAs("ST")
        Assert.Equal(_user & "-1," & _user & "-3", Filter("H"))
        Assert.Equal(_user & "-2", Filter("L"))
        Assert.Equal({"2", "1", "3"}, {_site.Text("divHigReq"), _site.Text("divLowReq"), _site.Text("divtotReq")})
        Assert.Equal(_user & "-1," & _user & "-2," & _user & "-3", Filter("X"))
    End Sub

    <Fact>
    Public Sub FilterOnAPriorityWithNoLineShowsAllWithAWarning()
        AddLine(_user & "-1", 1, "ST", "H1", "O1", _user, "High")
        OpenAs("ST")
        Assert.Equal(_user & "-1", Filter("L"))
        Assert.Contains("ShowError('Warning','No Data Found for Search Criteria');", _site.Html)
        Assert.Equal("Store", _site.Text("lblHead"))
    End Sub

    <Fact>
    Public Sub RefreshShowsTheWholeListAgain()
        AddLine(_user & "-1", 1, "ST", "H1", "O1", _user, "High")
        AddLine(_user & "-2", 1, "ST", "H1", "O1", _user, "Low")
        OpenAs("ST")
        Filter("L")
        _site.PostBack(Page & "ST", "__EVENTTARGET", "ctl00$DoctorContentPlaceHolder$btnRefresh")
        Assert.Equal(_user & "-1," & _user & "-2", _site.Rows())
    End Sub

    <Fact>
    Public Sub SearchListsThePharmacyLinesOfTheIndentOutlet()
        AddLine(_user & "-2", 10, "PH", "H1", "I1", _user, "Low")
        AddLine(_user & "-1", 12, "PH", "H1", "I1", _user, "High")
        AddLine(_user & "-3", 10, "PH", "H1", "O1", _user, "High")
        AddLine(_user & "-4", 10, "ST", "H1", "I1", _user, "High")
        OpenAs("ST")
        Assert.Equal(_user & "-1," & _user & "-2", Search(Day(12), Day(10)))
        Assert.Equal("", Search(Day(9), Day(9)))
        Assert.Contains("ShowError('Warning','No Data Found')", _site.Html)
    End Sub

    <Fact>
    Public Sub SearchWarnsOnBadDatesAndChangesNothing()
        AddLine(_user & "-1", 0, "ST", "H1", "O1", _user, "High")
        OpenAs("ST")
        For Each sCase As String() In {({"", Day(0), "Enter From Date"}), ({Day(0), "", "Enter To Date"}), ({"2026-12-01", Day(0), "Error in From Date"}),
                                       ({Day(0), "31/02/2026", "Error in To Date"}), ({Day(0), Day(1), "From Date cannot be greater than To Date"})}
            Assert.Equal(_user & "-1", Search(sCase(0), sCase(1)))
            Assert.Contains("ShowError('Warning','" & sCase(2) & "')", _site.Html)
        Next
    End Sub

    <Fact>
    Public Sub EditPutsTheSrNoInHdnViewAndClicksBtSave()
        AddLine(_user & "-1", 1, "ST", "H1", "O1", _user, "High")
        AddLine(_user & "-2", 1, "ST", "H1", "O1", _user, "Low")
        OpenAs("ST")
        _site.PostBack(Page & "ST", "__EVENTTARGET", "ctl00$DoctorContentPlaceHolder$RptItemDetails$ctl02$lnkEdit")
        Assert.Equal(_user & "-2", _site.Value("hdnView"))
        Assert.Contains("id=""DoctorContentPlaceHolder_btSave""", _site.Html)
        Assert.Contains("$('#DoctorContentPlaceHolder_btSave').trigger('click');", _site.Html)
    End Sub

    <Fact>
    Public Sub RendersAndLogsWhenTheDatabaseIsDown()
        Dim sLog As String = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "src", "App_Data", "Log.txt")
        OpenAs("ST")
        Dim lSize As Long = If(IO.File.Exists(sLog), New IO.FileInfo(sLog).Length, 0)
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
        Assert.Contains("LoadStoreReqPendingList", IO.File.ReadAllText(sLog).Substring(lSize))
    End Sub
End Class

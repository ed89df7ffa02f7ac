Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome
Imports OpenQA.Selenium.Support.UI
Imports SiteClient

''' <summary>The page's client scripts, in headless Chromium against the running site.</summary>
Public Class BrowserTests
    Implements IDisposable
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets a fresh random user, and rows
    ''' added by other tests never show in its list.
    ''' </summary>
    Private ReadOnly _site As New SiteClient
    Private ReadOnly _drv As ChromeDriver

    Public Sub New()
        Dim opts As New ChromeOptions With {.BinaryLocation = "/usr/bin/chromium"}
        opts.AddArguments("--headless", "--no-sandbox", "--disable-gpu", "--disable-quic", "--no-first-run", "--disable-background-networking", "--disable-component-update", "--disable-sync")
        _drv = New ChromeDriver(ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver"), opts)
    End Sub

    ''' <summary>
    ''' Runs after each test and closes the browser that the constructor started.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _drv.Quit()
    End Sub

    ''' <summary>
    ''' The page has no session at first, so it redirects to Login.aspx with a ReturnUrl. The form
    ''' is filled and submitted there, and the sign-in page sends the browser back. The wait holds
    ''' until the path is StoreRequisition.aspx again, so the next step finds the page's controls.
    ''' </summary>
    Private Sub OpenAs(ByVal sType As String)
        _drv.Navigate().GoToUrl("http://127.0.0.1:8080/" & Page & sType)
        For Each sField As String() In {({"UserCode", _site.User}), ({"HoCode", "H1"}), ({"OutletCode", "O1"}), ({"IndentOutletCode", "I1"})}
            _drv.FindElement(By.Name(sField(0))).SendKeys(sField(1))
        Next
        _drv.FindElement(By.CssSelector("input[type=submit]")).Click()
        WaitFor("StoreRequisition.aspx", "location.pathname.substr(1)")
    End Sub

    ''' <summary>Waits until the script returns the expected text.</summary>
    Private Sub WaitFor(ByVal sExpected As String, ByVal sScript As String)
        ' Keeps the last value the script returned. On a timeout, Assert.Equal then reports the
        ' expected and the actual text instead of a bare timeout.
        Dim sLast As String = Nothing
        Try
            Call New WebDriverWait(_drv, TimeSpan.FromSeconds(10)).Until(Function(d)
                                                                              sLast = CStr(_drv.ExecuteScript("return " & sScript))
                                                                              Return sLast = sExpected
                                                                          End Function)
        Catch ex As WebDriverTimeoutException
            Assert.Equal(sExpected, sLast)
        End Try
    End Sub

    ''' <summary>
    ''' A row's first cell reads like "Uab12cd34-2". Splitting on '-' keeps "2", so rows 1 and 2
    ''' give "1,2".
    ''' </summary>
    Private Const VisibleRows As String = "$('#tblPending tbody tr:visible td:first-child').map(function () { return $(this).text().split('-')[1]; }).get().join(',')"

    <Fact>
    Public Sub WarningShowsInADialog()
        OpenAs("ST")
        _drv.FindElement(By.Id("txtFromDate")).Clear()
        _drv.FindElement(By.Id("ImgPendingSearch")).Click()
        ' Joins the title and text of the topmost open dialog, so a warning drawn as a jQuery UI
        ' dialog reads "Warning:Enter From Date".
        WaitFor("Warning:Enter From Date", "$('.ui-dialog:visible').last().find('.ui-dialog-title').text() + ':' + $('.ui-dialog-content:visible').last().text()")
    End Sub

    <Fact>
    Public Sub PickerFillsTheDateAfterAPartialPostback()
        _site.AddLine(1, 1, "High")
        _site.AddLine(2, 1, "Low")
        OpenAs("ST")
        ' The marker lives only as long as this window's document. If it survives the filter
        ' click, the list was updated by a partial postback and not by a full page load.
        _drv.ExecuteScript("window.bNotReloaded = true")
        _drv.FindElement(By.CssSelector("a[data-filter=H]")).Click()
        WaitFor("1", VisibleRows)
        Assert.Equal(True, _drv.ExecuteScript("return window.bNotReloaded === true"))
        _drv.FindElement(By.Id("txtFromDate")).Click()
        ' Picks day 1 of the month the picker shows. The expected text "01/MM/yyyy" assumes that
        ' is the current month. This works only if the picker is still wired after the partial
        ' postback.
        _drv.FindElement(By.XPath("//div[@id='ui-datepicker-div']//a[text()='1']")).Click()
        WaitFor("01" & Date.Today.ToString("/MM/yyyy", Globalization.CultureInfo.InvariantCulture), "$('#txtFromDate').val()")
    End Sub

    <Fact>
    Public Sub CountersFilterTheList()
        _site.AddLine(1, 1, "High")
        _site.AddLine(2, 1, "Low")
        OpenAs("ST")
        ' Row 1 is High and row 2 is Low, so L shows only 2, and the empty filter shows both.
        _drv.FindElement(By.CssSelector("a[data-filter=L]")).Click()
        WaitFor("2", VisibleRows)
        _drv.FindElement(By.CssSelector("a[data-filter='']")).Click()
        WaitFor("1,2", VisibleRows)
    End Sub

    <Fact>
    Public Sub SearchOfMoreThanTenLinesIsPaged()
        ' Twelve pharmacy lines at indent outlet I1, numbered 10 to 21, all dated within the
        ' default range. Ten rows per page gives page links 1 and 2, and page 2 holds 20 and 21.
        For i As Integer = 10 To 21
            _site.AddLine(i, 1, "High", "PH", "I1")
        Next
        OpenAs("ST")
        _drv.FindElement(By.Id("ImgPendingSearch")).Click()
        WaitFor("1,2", "$('#divPages a').map(function () { return $(this).text(); }).get().join(',')")
        Assert.Equal(10, _drv.ExecuteScript("return $('#tblPending tbody tr:visible').length"))
        _drv.FindElement(By.LinkText("2")).Click()
        WaitFor("20,21", VisibleRows)
    End Sub

    <Fact>
    Public Sub EditOpensTheRequisitionsDialog()
        _site.AddLine(1, 1, "High")
        _site.AddLine(2, 1, "Low")
        ' A second line for requisition 2, so its dialog lists two rows, and both read "2".
        Sql("INSERT INTO sr_dtl VALUES (@p0, 'Second', 2, 'High', 'P')", _site.User & "-2")
        OpenAs("ST")
        ' Index 1 is the second Edit link, the row of requisition 2.
        _drv.FindElements(By.LinkText("Edit"))(1).Click()
        WaitFor("Requisition " & _site.User & "-2:2,2", "$('.ui-dialog-title:visible').text() + ':' + $('.ui-dialog-content:visible td:first-child').map(function () { return $(this).text().split('-')[1]; }).get().join(',')")
    End Sub
End Class

' Lists pending store requisitions for a date range, counts them by priority and lets the user
' filter, search and open one row. Page_Load sets a seven-day default range on first load and
' rebinds the repeater on each request, except postbacks raised from inside the repeater. The
' Refresh and counter buttons reload through LoadStoreReqPendingList, and the counter button also
' passes a priority code from hdnFilter. The search image button validates the dates and runs its
' own query, with a fixed type and a different outlet session key. An Edit command stores the
' row's argument in hdnView and clicks a save button on the client.
Imports Cylaza
Imports System.Web.Script.Serialization
Imports System.Web.Services
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports Cylaza.Mediware.CAS.Domain
Imports System.Data
Imports System.IO

Partial Class Pharmacy_StoreRequisition
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Helper used across the handlers for the session check, date parsing, client scripts and
    ''' error logging.
    ''' </summary>
    Dim _genFun As New GenFunction
    Public Dur As String
    Public Durinmin As String
    Dim StrType As String
    ''' <summary>
    ''' Runs on every request, postbacks included, so the list is rebuilt before any button handler
    ''' runs. The handlers then load it again. An Edit click is the exception: its row must stay the
    ''' one clicked, whatever filter or search showed it.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        _genFun.CheckSession()
        Me.hidReqType.Value = Request.QueryString("Type")
        If Not IsPostBack Then
            ' Dates are written as dd/MM/yyyy with the invariant culture, the same format
            ' ConvertToDate is given when they are read back. If today is 15/05, the default range
            ' is 08/05 to 15/05.
            Me.txtToDate.Value = Date.Now.Date.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
            Me.txtFromDate.Value = Date.Now.Date.AddDays(-7).ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)
        End If
        ' Like with a trailing * matches the repeater's UniqueID and every control ID under it, so
        ' a postback from any row button skips this rebind.
        If Not Request.Form("__EVENTTARGET") Like Me.RptItemDetails.UniqueID & "*" Then
            LoadStoreReqPendingList(Request.QueryString("Type"))
        End If
        _genFun.RunScript(Me, "DrawPicker();", False)
    End Sub
    Private Sub LoadStoreReqPendingList(ByVal StrType As String, Optional ByVal sFilter As String = "")
        Try
            Dim dtPending As New DataTable
            Dim Frdt, tdt As Date
            Dim strOrderBy As String
            ' A bad date only shows a warning. The load still runs with whatever value
            ' ConvertToDate left in Frdt or tdt.
            If (_genFun.ConvertToDate(Me.txtFromDate.Value, Frdt, "dd/MM/yyyy") = False) Then
                _genFun.RunScript(Me, "ShowError('Warning','Error in From Date')", False)
            End If
            If (_genFun.ConvertToDate(Me.txtToDate.Value, tdt, "dd/MM/yyyy") = False) Then
                _genFun.RunScript(Me, "ShowError('Warning','Error in To Date')", False)
            End If

            ' With no Type, dtPending stays the empty table created above, so nothing is bound and
            ' the counters keep their previous text, unless Refresh or a counter clears them below.
            If StrType <> "" Then
                dtPending = New IndentBLL().GetStoreReqPendingList(StrType, Session("UserCode").ToString.Trim, Session("HoCode").ToString.Trim, Session("OutletCode").ToString.Trim, Frdt, tdt, "")
                strOrderBy = "SR_NO ASC"
            End If
            ' The counters are taken from the full table before any filter, so they show every
            ' priority even when the list is filtered.
            If dtPending.Rows.Count > 0 Then
                Me.divLowReq.InnerText = dtPending.Select("SRD_PRIORITY='Low'").Count
                Me.divHigReq.InnerText = dtPending.Select("SRD_PRIORITY='High'").Count
                Me.divtotReq.InnerText = dtPending.Rows.Count
                If sFilter.Length > 0 Then
                    ' An L filter keeps Low rows, H keeps High rows, and any other value shows all
                    ' rows. When nothing matches, the user gets a warning and the whole list is
                    ' shown instead of an empty repeater. For example, if 3 rows are all High, L
                    ' warns and still shows all 3 rows.
                    Select Case sFilter
                        Case "L"
                            If dtPending.Select("SRD_PRIORITY='Low'").Count = 0 Then
                                _genFun.RunScript(Me, "ShowError('Warning','No Data Found for Search Criteria');", False)
                                RptItemDetails.DataSource = dtPending.Select("", strOrderBy)
                                RptItemDetails.DataBind()
                            Else
                                RptItemDetails.DataSource = dtPending.Select("SRD_PRIORITY='Low'", strOrderBy)
                                RptItemDetails.DataBind()
                            End If

                        Case "H"
                            If dtPending.Select("SRD_PRIORITY='High'").Count = 0 Then
                                _genFun.RunScript(Me, "ShowError('Warning','No Data Found for Search Criteria');", False)
                                RptItemDetails.DataSource = dtPending.Select("", strOrderBy)
                                RptItemDetails.DataBind()
                            Else
                                RptItemDetails.DataSource = dtPending.Select("SRD_PRIORITY='High'", strOrderBy)
                                RptItemDetails.DataBind()
                            End If
                            RptItemDetails.DataBind()
                        Case Else
                            RptItemDetails.DataSource = dtPending.Select("", strOrderBy)
                            RptItemDetails.DataBind()
                    End Select
                Else
                    RptItemDetails.DataSource = dtPending.Select("", strOrderBy)
                    RptItemDetails.DataBind()
                End If

                ' The header text follows the query string Type, not the StrType argument. The
                ' cast expects the repeater's first child to be the header item, with lblHead
                ' inside its first control.
                If Request.QueryString("Type") = "ST" Then
                    CType(RptItemDetails.Controls(0).Controls(0).FindControl("lblHead"), HtmlControls.HtmlGenericControl).InnerText = "Store"
                Else
                    CType(RptItemDetails.Controls(0).Controls(0).FindControl("lblHead"), HtmlControls.HtmlGenericControl).InnerText = "Pharmacy"
                End If
            ElseIf Request.Form("__EVENTTARGET") = Me.btnRefresh.UniqueID OrElse Request.Form("__EVENTTARGET") = Me.btnLoadSumm.UniqueID Then
                ' Refresh and the counters clear what an earlier load left. A search shows its own rows,
                ' or keeps them when its dates are wrong.
                Me.divLowReq.InnerText = 0
                Me.divHigReq.InnerText = 0
                Me.divtotReq.InnerText = 0
                RptItemDetails.DataSource = Nothing
                RptItemDetails.DataBind()
            End If

        Catch ex As Exception
            ' Failures are logged with the method name and raw URL but are not shown to the user.
            ' The counters and list keep whatever state they had reached.
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    ''' <summary>
    ''' Because this is a shared page method, client script can call it without a postback and
    ''' without the page's controls. The number is trimmed before PatientBLL converts it.
    ''' </summary>
    <WebMethod()> _
    Public Shared Function PatientNoConvert(ByVal Ptno As String) As String
        Dim _PatBL As New PatientBLL()
        Return _PatBL.PatientNumberConvert(Ptno.Trim)
    End Function

    Protected Sub ImgPendingSearch_Click(ByVal sender As Object, ByVal e As System.Web.UI.ImageClickEventArgs) Handles ImgPendingSearch.Click
        Try
            Dim dtPending As New DataTable
            Dim Frdt, tdt As Date
            Dim strOrderBy As String
            Dim str As String
            ' The pagination script is queued before validation, so it runs even when a check
            ' below exits early.
            _genFun.RunScript(Me, "setPageNation();", False)
            If Me.txtFromDate.Value = "" Then
                _genFun.RunScript(Me, "ShowError('Warning','Enter From Date')", False)
                Me.txtFromDate.Focus()
                Exit Sub
            End If
            If Me.txtToDate.Value = "" Then
                _genFun.RunScript(Me, "ShowError('Warning','Enter To Date')", False)
                Me.txtToDate.Focus()
                Exit Sub
            End If
            If (_genFun.ConvertToDate(Me.txtFromDate.Value, Frdt, "dd/MM/yyyy") = False) Then
                _genFun.RunScript(Me, "ShowError('Warning','Error in From Date')", False)
                Me.txtFromDate.Focus()
                Exit Sub
            End If
            If (_genFun.ConvertToDate(Me.txtToDate.Value, tdt, "dd/MM/yyyy") = False) Then
                _genFun.RunScript(Me, "ShowError('Warning','Error in To Date')", False)
                Me.txtToDate.Focus()
                Exit Sub
            End If
            ' DateDiff in days is negative only when From is later than To. From 10/05 with To
            ' 09/05 gives -1 and stops here, while equal dates give 0 and pass.
            If (DateDiff("d", Frdt, tdt)) < 0 Then
                _genFun.RunScript(Me, "ShowError('Warning','From Date cannot be greater than To Date')", False)
                Me.txtFromDate.Focus()
                Exit Sub
            End If
            ' The search always asks for type PH, whatever the page's Type. It reads the outlet
            ' from IndentOutletCode rather than OutletCode, so its rows can differ from the list
            ' Page_Load shows.
            str = "PH"
            If str <> "" Then
                dtPending = New IndentBLL().GetStoreReqPendingList(str, Session("UserCode").ToString.Trim, Session("HoCode").ToString.Trim, Session("IndentOutletCode").ToString.Trim, Frdt, tdt, "")
                strOrderBy = "SR_NO ASC"
            End If

            ' The counters are not updated here. Only the repeater is replaced, or emptied with a
            ' warning when nothing matches.
            If dtPending.Rows.Count > 0 Then
                RptItemDetails.DataSource = dtPending.Select("", strOrderBy)
                RptItemDetails.DataBind()
            Else
                _genFun.RunScript(Me, "ShowError('Warning','No Data Found')", False)
                RptItemDetails.DataSource = Nothing
                RptItemDetails.DataBind()
            End If
        Catch ex As Exception
            _genFun.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & System.Web.HttpContext.Current.Request.RawUrl, ex, "", "")
        End Try
    End Sub

    Protected Sub btnLoadSumm_ServerClick(sender As Object, e As EventArgs) Handles btnLoadSumm.ServerClick
        ' hdnFilter carries the priority code that LoadStoreReqPendingList checks against L and H.
        ' Page_Load has already bound the unfiltered list before this handler runs.
        LoadStoreReqPendingList(Request.QueryString("Type"), Me.hdnFilter.Value)
    End Sub

    Protected Sub btnRefresh_ServerClick(sender As Object, e As EventArgs) Handles btnRefresh.ServerClick
        ' Reloads without a filter. Refresh is one of the two postback targets that zero the
        ' counters when no rows come back.
        LoadStoreReqPendingList(Request.QueryString("Type"))
    End Sub

    Protected Sub RptItemDetails_ItemCommand(source As Object, e As RepeaterCommandEventArgs) Handles RptItemDetails.ItemCommand
        Select Case e.CommandName
            Case "EditRow"
                ' The row's CommandArgument is kept in hdnView for the next step. The script then
                ' clicks the element with ID DoctorContentPlaceHolder_btSave on the client, which
                ' passes the work on to that button.
                hdnView.Value = e.CommandArgument.ToString
                _genFun.RunScript(Me, " $('#DoctorContentPlaceHolder_btSave').trigger('click');", False)
        End Select
    End Sub

End Class

' Stand-in for the larger program's sign-in page: no passwords. It stores the four codes that
' StoreRequisition.aspx reads in the session and goes back to where the user came from.
Partial Public Class Login
    Inherits System.Web.UI.Page

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If IsPostBack Then
            For Each sKey As String In {"UserCode", "HoCode", "OutletCode", "IndentOutletCode"}
                Session(sKey) = Request.Form(sKey)
            Next
            Response.Redirect(If(Request.QueryString("ReturnUrl"), "StoreRequisition.aspx?Type=ST"))
        End If
    End Sub
End Class

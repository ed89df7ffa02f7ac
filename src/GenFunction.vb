Namespace Cylaza
    Public Class GenFunction
        ''' <summary>Sends a request with no signed-in user to the sign-in page, to come back here.</summary>
        Public Sub CheckSession()
            Dim ctx As HttpContext = HttpContext.Current
            If ctx.Session("UserCode") Is Nothing Then
                ctx.Response.Redirect("~/Login.aspx?ReturnUrl=" & HttpUtility.UrlEncode(ctx.Request.RawUrl))
            End If
        End Sub

        ''' <summary>Runs the script in the browser after this response, full or partial postback alike. The ";" ends a script that lacks one, as the scripts run one after another in one block.</summary>
        Public Sub RunScript(ByVal pg As Page, ByVal sScript As String, ByVal bFlag As Boolean)
            ScriptManager.RegisterStartupScript(pg, pg.GetType(), sScript, sScript & ";", True)
        End Sub

        Public Function ConvertToDate(ByVal sDate As String, ByRef dtResult As Date, ByVal sFormat As String) As Boolean
            Return Date.TryParseExact(sDate, sFormat, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dtResult)
        End Function

        Public Sub AddToLogFile(ByVal sMessage As String, ByVal ex As Exception, ByVal sInfo1 As String, ByVal sInfo2 As String)
            Dim strDir As String = IO.Path.Combine(HttpRuntime.AppDomainAppPath, "App_Data")
            IO.Directory.CreateDirectory(strDir)
            IO.File.AppendAllText(IO.Path.Combine(strDir, "Log.txt"), Date.Now.ToString("dd/MM/yyyy HH:mm:ss") & " " & sMessage & " " & sInfo1 & " " & sInfo2 & Environment.NewLine & ex.ToString() & Environment.NewLine)
        End Sub
    End Class
End Namespace

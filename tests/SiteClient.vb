Imports Npgsql

''' <summary>Drives the running site over HTTP as one browser session, and adds test rows to its database.</summary>
Public Class SiteClient
    Public Const Page As String = "StoreRequisition.aspx?Type="
    Public Const ConnectionString As String = "Host=127.0.0.1;Database=storereq;Username=storereq;Password=storereq;Pooling=false"
    Private ReadOnly _client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False}) With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}
    Public Html As String

    Public Function Send(ByVal sUrl As String, Optional ByVal fields As Dictionary(Of String, String) = Nothing) As HttpResponseMessage
        Dim resp As HttpResponseMessage = If(fields Is Nothing, _client.GetAsync(sUrl).Result, _client.PostAsync(sUrl, New FormUrlEncodedContent(fields)).Result)
        Html = resp.Content.ReadAsStringAsync().Result
        Return resp
    End Function

    ''' <summary>Posts the last page's hidden and text inputs back, with the given names and values on top.</summary>
    Public Function PostBack(ByVal sUrl As String, ByVal ParamArray sNameValues() As String) As HttpResponseMessage
        Dim fields As New Dictionary(Of String, String)
        For Each m As Match In Regex.Matches(Html, "<input[^>]*>")
            Dim sName As Match = Regex.Match(m.Value, "name=""([^""]*)""")
            If sName.Success AndAlso Regex.IsMatch(m.Value, "type=""(hidden|text)""") Then
                fields(sName.Groups(1).Value) = Net.WebUtility.HtmlDecode(Regex.Match(m.Value, "value=""([^""]*)""").Groups(1).Value)
            End If
        Next
        For i As Integer = 0 To sNameValues.Length - 1 Step 2
            fields(sNameValues(i).Replace("$$", "ctl00$DoctorContentPlaceHolder$")) = sNameValues(i + 1)
        Next
        Return Send(sUrl, fields)
    End Function

    Public Sub SignIn(ByVal sUser As String, ByVal sHo As String, ByVal sOutlet As String, ByVal sIndentOutlet As String)
        Send("Login.aspx")
        PostBack("Login.aspx", "UserCode", sUser, "HoCode", sHo, "OutletCode", sOutlet, "IndentOutletCode", sIndentOutlet)
    End Sub

    Public Function Text(ByVal sId As String) As String
        Return Regex.Match(Html, "id=""" & sId & """[^>]*>([^<]*)<").Groups(1).Value
    End Function

    Public Function Value(ByVal sId As String) As String
        Return Regex.Match(Html, "id=""" & sId & """[^>]*value=""([^""]*)""").Groups(1).Value
    End Function

    ''' <summary>The SR numbers of the list's rows, as shown.</summary>
    Public Function Rows() As String
        Return String.Join(",", Regex.Matches(Html, "<tr><td>([^<]*)</td>").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
    End Function

    Public Shared Sub Sql(ByVal sSql As String, ByVal ParamArray args() As Object)
        Using con As New NpgsqlConnection(ConnectionString), cmd As New NpgsqlCommand(sSql, con)
            For i As Integer = 0 To args.Length - 1
                cmd.Parameters.AddWithValue("p" & i, args(i))
            Next
            con.Open()
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>Adds a requisition with one line, dated iDaysAgo days before today.</summary>
    Public Shared Sub AddLine(ByVal sSrNo As String, ByVal iDaysAgo As Integer, ByVal sType As String, ByVal sHo As String, ByVal sOutlet As String, ByVal sUser As String, ByVal sPriority As String, Optional ByVal sStatus As String = "P")
        Sql("INSERT INTO sr_hdr VALUES (@p0, current_date - @p1, @p2, @p3, @p4, @p5); INSERT INTO sr_dtl VALUES (@p0, 'Item', 1, @p6, @p7)", sSrNo, iDaysAgo, sType, sHo, sOutlet, sUser, sPriority, sStatus)
    End Sub
End Class

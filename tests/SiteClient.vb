Imports Npgsql

''' <summary>Drives the running site over HTTP as one browser session of its own user, and adds that user's rows to the database.</summary>
Public Class SiteClient
    Public Const Page As String = "StoreRequisition.aspx?Type="
    Public Const ConnectionString As String = "Host=127.0.0.1;Database=storereq;Username=storereq;Password=storereq;Pooling=false"
    Private ReadOnly _client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False}) With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}
    Public ReadOnly User As String = "U" & Guid.NewGuid().ToString("N").Substring(0, 8)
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

    ''' <summary>Signs in through the stand-in at head office H1, outlet O1 and indent outlet I1, and opens the page.</summary>
    Public Sub OpenAs(ByVal sType As String)
        Send("Login.aspx")
        PostBack("Login.aspx", "UserCode", User, "HoCode", "H1", "OutletCode", "O1", "IndentOutletCode", "I1")
        Send(Page & sType)
    End Sub

    ''' <summary>The text of the control whose client id ends in sId.</summary>
    Public Function Text(ByVal sId As String) As String
        Return Regex.Match(Html, "id=""[^""]*" & sId & """[^>]*>([^<]*)<").Groups(1).Value
    End Function

    Public Function Value(ByVal sId As String) As String
        Return Regex.Match(Html, "id=""[^""]*" & sId & """[^>]*value=""([^""]*)""").Groups(1).Value
    End Function

    ''' <summary>The numbers of the list's rows as shown, without the user's prefix that AddLine gives them.</summary>
    Public Function Rows() As String
        Return String.Join(",", Regex.Matches(Html, "<tr><td>([^<]*)</td>").Cast(Of Match).Select(Function(m) m.Groups(1).Value.Replace(User & "-", "")))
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

    ''' <summary>Adds requisition User-iNo with one line, dated iDaysAgo days before today.</summary>
    Public Sub AddLine(ByVal iNo As Integer, ByVal iDaysAgo As Integer, ByVal sPriority As String, Optional ByVal sType As String = "ST", Optional ByVal sOutlet As String = "O1", Optional ByVal sStatus As String = "P", Optional ByVal sHo As String = "H1", Optional ByVal sUser As String = Nothing)
        Sql("INSERT INTO sr_hdr VALUES (@p0, current_date - @p1, @p2, @p3, @p4, @p5); INSERT INTO sr_dtl VALUES (@p0, 'Item', 1, @p6, @p7)", User & "-" & iNo, iDaysAgo, sType, sHo, sOutlet, If(sUser, User), sPriority, sStatus)
    End Sub
End Class

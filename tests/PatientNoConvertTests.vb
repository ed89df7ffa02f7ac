''' <summary>
''' The tests post JSON to the page method PatientNoConvert and read its answer, which ASP.NET wraps
''' as {"d":...}. A number given with spaces around it comes back trimmed, padded to "PT00000042". A
''' full number comes back unchanged. A null number answers 500, and the next call still succeeds.
''' </summary>
Public Class PatientNoConvertTests
    Private ReadOnly _client As New HttpClient

    Private Function Convert(ByVal sJson As String) As HttpResponseMessage
        Return _client.PostAsync("http://127.0.0.1:8080/StoreRequisition.aspx/PatientNoConvert", New StringContent(sJson, Text.Encoding.UTF8, "application/json")).Result
    End Function

    <Fact>
    Public Sub PadsAndPrefixesANumberOfDigits()
        Assert.Equal("{""d"":""PT00000042""}", Convert("{""Ptno"":"" 42 ""}").Content.ReadAsStringAsync().Result)
    End Sub

    <Fact>
    Public Sub LeavesAFullNumberAsItIs()
        Assert.Equal("{""d"":""PT00000042""}", Convert("{""Ptno"":""PT00000042""}").Content.ReadAsStringAsync().Result)
    End Sub

    <Fact>
    Public Sub NullNumberAnswersAnErrorAndTheSiteGoesOn()
        Assert.Equal(Net.HttpStatusCode.InternalServerError, Convert("{""Ptno"":null}").StatusCode)
        Assert.True(Convert("{""Ptno"":""7""}").IsSuccessStatusCode)
    End Sub
End Class

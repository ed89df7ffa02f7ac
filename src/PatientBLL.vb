Namespace Cylaza.Mediware.CAS.Domain
    Public Class PatientBLL
        ''' <summary>A number of digits only gets its zeros and prefix; anything else is returned as given.</summary>
        Public Function PatientNumberConvert(ByVal sPatNo As String) As String
            If Not Text.RegularExpressions.Regex.IsMatch(sPatNo, "^[0-9]+$") Then Return sPatNo
            Return ConfigurationManager.AppSettings("PatientNoPrefix") & sPatNo.PadLeft(CInt(ConfigurationManager.AppSettings("PatientNoLength")), "0"c)
        End Function
    End Class
End Namespace

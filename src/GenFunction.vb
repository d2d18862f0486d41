Public Class GenFunction

    ' Sends a user without an outlet in the session to the sign-in page.
    Public Sub CheckSession()
        If HttpContext.Current.Session("MRDOutletCode") Is Nothing Then
            HttpContext.Current.Response.Redirect("~/Login.aspx")
        End If
    End Sub

    ' Parses the text exactly in the given format with the invariant culture.
    Public Function ConvertToDate(ByVal text As String, ByRef result As Date, ByVal format As String) As Boolean
        Return Date.TryParseExact(text, format, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, result)
    End Function

    ' Appends a timestamped entry to App_Data/Error.log.
    Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal info1 As String, ByVal info2 As String)
        IO.File.AppendAllText(Hosting.HostingEnvironment.MapPath("~/App_Data/Error.log"),
            DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & vbCrLf & ex.ToString() & vbCrLf & info1 & " " & info2 & vbCrLf)
    End Sub

End Class

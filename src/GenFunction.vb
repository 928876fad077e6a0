''' <summary>
''' Helpers that pages call while a request is running. ConvertToDate parses with the invariant
''' culture and needs an exact format match; on failure it returns False and leaves value at its
''' default. GetGender turns M and F into words and passes any other code through. Logging and the
''' session check read HttpContext.Current, so they need a live request. When UserID is missing from
''' the session, the visitor is sent to Login.aspx with the raw URL as ReturnUrl.
''' </summary>
Public Class GenFunction

    Public Function ConvertToDate(ByVal text As String, ByRef value As Date, ByVal format As String) As Boolean
        Return Date.TryParseExact(text, format, CultureInfo.InvariantCulture, DateTimeStyles.None, value)
    End Function

    Public Function GetGender(ByVal code As String) As String
        Select Case code
            Case "M"
                Return "Male"
            Case "F"
                Return "Female"
            Case Else
                Return code
        End Select
    End Function

    Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception)
        File.AppendAllText(HttpContext.Current.Server.MapPath("~/App_Data/ErrorLog.txt"),
                           DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & vbCrLf & ex.ToString() & vbCrLf)
    End Sub

    Public Sub CheckSession()
        Dim context As HttpContext = HttpContext.Current
        If context.Session("UserID") Is Nothing Then
            context.Response.Redirect("~/Login.aspx?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl))
        End If
    End Sub
End Class

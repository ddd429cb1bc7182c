''' <summary>
''' Provides page helpers shared across the site. CheckSession redirects to the sign-in page when
''' the session holds no UserCode. RunScript registers the script under a new GUID key on every
''' call, so repeated scripts add up instead of replacing one another. AddToLogFile appends a
''' timestamped line, plus the exception text when one is given, to App_Data/ErrorLog.txt and
''' swallows any error while writing. GetDateString gives an empty string for Nothing, DBNull or
''' blank values and formats anything else in the invariant culture. ConvertToDate accepts exactly
''' one format and returns False instead of throwing.
''' </summary>
Public Class GenFunction

    'Sends a request without a signed-in user to the sign-in page.
    Public Sub CheckSession()
        If IsNothing(System.Web.HttpContext.Current.Session("UserCode")) Then
            System.Web.HttpContext.Current.Response.Redirect("~/Login.aspx")
        End If
    End Sub

    'Runs the script in the browser after the load or partial postback; onReady waits for the document.
    Public Sub RunScript(ByVal page As System.Web.UI.Page, ByVal script As String, ByVal onReady As Boolean)
        If onReady Then script = "$(function () { " + script + " });"
        System.Web.UI.ScriptManager.RegisterStartupScript(page, page.GetType(), Guid.NewGuid().ToString(), script, True)
    End Sub

    Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal source As String, ByVal details As String)
        Try
            System.IO.File.AppendAllText(System.Web.Hosting.HostingEnvironment.MapPath("~/App_Data/ErrorLog.txt"),
                Date.Now.ToString("yyyy-MM-dd HH:mm:ss") + " " + message + " " + source + " " + details + Environment.NewLine +
                If(IsNothing(ex), "", ex.ToString() + Environment.NewLine))
        Catch
        End Try
    End Sub

    Public Function GetDateString(ByVal value As Object, ByVal format As String) As String
        If IsNothing(value) OrElse IsDBNull(value) OrElse value.ToString.Trim.Length = 0 Then Return ""
        Return CDate(value).ToString(format, System.Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Function ConvertToDate(ByVal text As String, ByRef value As Date, ByVal format As String) As Boolean
        Return Date.TryParseExact(text, format, System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, value)
    End Function
End Class

''' <summary>
''' General functions shared by the pages: the session gate, the error log, client scripts and
''' date text.
''' </summary>
Public Class GenFunction

    ''' <summary>
    ''' Sends a visitor without a signed-in user to the sign-in page named in Web.config, with the
    ''' current URL as ReturnUrl so the same page comes back.
    ''' </summary>
    Public Sub CheckSession()
        Dim context As HttpContext = HttpContext.Current
        If Len(Trim(context.Session("UserCode") & "")) = 0 Then
            Dim loginPage As String = VirtualPathUtility.ToAbsolute(ConfigurationManager.AppSettings("LoginPage"))
            context.Response.Redirect(loginPage & "?ReturnUrl=" & HttpUtility.UrlEncode(context.Request.RawUrl))
        End If
    End Sub

    ''' <summary>
    ''' Appends a dated line to the log file named in Web.config. A failure to log is ignored.
    ''' </summary>
    Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal extra1 As String, ByVal extra2 As String)
        Try
            Dim logFile As String = System.Web.Hosting.HostingEnvironment.MapPath(ConfigurationManager.AppSettings("LogFile"))
            Directory.CreateDirectory(Path.GetDirectoryName(logFile))
            File.AppendAllText(logFile, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & " " & message & " " & If(ex Is Nothing, "", ex.ToString()) & Environment.NewLine)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Registers a client script on the page, inside $(document).ready when addScriptTag is True,
    ''' under a key of its own so that no two calls in one request collapse into one.
    ''' </summary>
    Public Sub RunScript(ByVal page As Page, ByVal script As String, Optional ByVal addScriptTag As Boolean = False)
        If addScriptTag Then
            script = "$(document).ready(function() {   " & script & "});"
        End If
        ScriptManager.RegisterClientScriptBlock(page, page.GetType(), Guid.NewGuid().ToString(), script, True)
    End Sub

    Public Function GetDateString(ByVal value As Date, ByVal format As String) As String
        Return value.ToString(format, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>True and the date when the text matches the format exactly.</summary>
    Public Function ConvertToDate(ByVal text As String, ByRef result As Date, ByVal format As String) As Boolean
        Return Date.TryParseExact(Trim(text), format, CultureInfo.InvariantCulture, DateTimeStyles.None, result)
    End Function

End Class

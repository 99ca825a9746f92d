Namespace Cylaza.Sysatro.CAS.Core

    'General functions of the screens: session, scripts, dates and the log file.
    Public Class GenFunction

        ''' <summary>
        ''' A missing or empty session user code sends the request to the sign-in page.
        ''' </summary>
        Public Sub CheckSession()
            If String.IsNullOrEmpty(HttpContext.Current.Session("UserCode")) Then
                HttpContext.Current.Response.Redirect("~/Login.aspx")
            End If
        End Sub

        Public Sub RunScript(ByVal page As Page, ByVal Script As String, Optional addScriptTag As Boolean = False)
            If (addScriptTag = True) Then
                ' Wrapped this way, the script waits until the page's DOM is ready.
                Script = "$(document).ready(function() {   " & Script & "});"
            End If
            ' The key joins the current second with a random number, so scripts registered in one
            ' request seldom share a key.
            ScriptManager.RegisterClientScriptBlock(page, page.GetType, Date.Now.ToString("yyyyMMddHHmmss") & Rnd(1500), Script, True)
        End Sub

        Public Function GetDateString(ByVal value As Date, ByVal format As String) As String
            Return value.ToString(format, CultureInfo.InvariantCulture)
        End Function

        Public Sub ConvertToDate(ByVal text As String, ByRef value As Date, ByVal format As String)
            ' On a mismatch with format, value is set to Date.MinValue, and success isn't
            ' reported.
            Date.TryParseExact(text, format, CultureInfo.InvariantCulture, DateTimeStyles.None, value)
        End Sub

        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal formName As String, ByVal userCode As String)
            ' Writes a sortable timestamp, the message, the form and the user on one line, then
            ' the exception's full text.
            File.AppendAllText(HttpContext.Current.Server.MapPath("~/App_Data/log.txt"),
                               Date.Now.ToString("s") & " " & message & " " & formName & " " & userCode & Environment.NewLine & ex.ToString() & Environment.NewLine)
        End Sub

    End Class

End Namespace

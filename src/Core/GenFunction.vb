Imports System.Configuration
Imports System.Globalization
Imports System.IO
Imports System.Web.UI

Namespace Cylaza.Mediware.CAS.Core
    Public Class GenFunction
        'Exact parse of strDate in strFormat; False, leaving dtResult as it was, when the text does not fit.
        Public Function ConvertToDate(ByVal strDate As String, ByRef dtResult As DateTime, ByVal strFormat As String) As Boolean
            Dim parsed As DateTime
            If Not DateTime.TryParseExact(strDate, strFormat, CultureInfo.InvariantCulture, DateTimeStyles.None, parsed) Then Return False
            dtResult = parsed
            Return True
        End Function

        Public Function GetDateString(ByVal dtValue As DateTime, ByVal strFormat As String) As String
            Return dtValue.ToString(strFormat, CultureInfo.InvariantCulture)
        End Function

        'Appends the message and the exception to the log file that Web.config's appSetting LogFile names (relative to the site).
        Public Sub AddToLogFile(ByVal strMessage As String, ByVal ex As Exception)
            Dim logFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigurationManager.AppSettings("LogFile"))
            File.AppendAllText(logFile, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & strMessage & Environment.NewLine & ex.ToString() & Environment.NewLine)
        End Sub

        Public Sub RunScript(ByVal page As Page, ByVal Script As String, Optional ByVal addScriptTag As Boolean = False)
            If addScriptTag Then
                Script = "$(document).ready(function() {   " & Script & "});"
            End If
            ScriptManager.RegisterClientScriptBlock(page, page.GetType(), DateTime.Now.ToString("yyyyMMddHHmmss") + CStr(Rnd(1500)), Script, True)
        End Sub
    End Class
End Namespace

Imports System.Globalization
Imports System.IO
Imports System.Web.Hosting

Namespace Cylaza.Mediware.CAS.Core
    ''' <summary>
    ''' Helpers shared by the pages: client scripts, the error log and date parsing.
    ''' </summary>
    Public Class GenFunction

        ''' <summary>
        ''' Registers the script to run when the page (or an async postback's answer) reaches the
        ''' browser, under a key of its own, so several calls in one request all run. With
        ''' onDocumentReady True it runs once the page's DOM is ready.
        ''' </summary>
        Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal onDocumentReady As Boolean)
            If onDocumentReady Then script = "$(function () { " & script & " });"
            ScriptManager.RegisterStartupScript(page, page.GetType(), "RunScript" & Guid.NewGuid().ToString("N"), script, True)
        End Sub

        ''' <summary>
        ''' Appends a dated line to App_Data/BloodBank.log under the web root.
        ''' </summary>
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal detail1 As String, ByVal detail2 As String)
            Dim folder As String = HostingEnvironment.MapPath("~/App_Data")
            Directory.CreateDirectory(folder)
            Dim line As String = String.Join(" | ", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), message, detail1, detail2, If(ex Is Nothing, "", ex.ToString().Replace(Environment.NewLine, " ")))
            SyncLock GetType(GenFunction)
                File.AppendAllText(Path.Combine(folder, "BloodBank.log"), line & Environment.NewLine)
            End SyncLock
        End Sub

        ''' <summary>
        ''' Parses text in exactly the given format; False where it is no such date.
        ''' </summary>
        Public Function ConvertToDate(ByVal text As String, ByRef value As Date, ByVal format As String) As Boolean
            Return Date.TryParseExact(text, format, CultureInfo.InvariantCulture, DateTimeStyles.None, value)
        End Function
    End Class
End Namespace

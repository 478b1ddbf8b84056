Imports System.Net
Imports System.Net.Http
Imports HtmlAgilityPack

''' <summary>
''' A browser of the page over HTTP: opens it, keeps its form's fields as the browser would post
''' them, and posts back with __EVENTTARGET set to the control clicked, in full or async postbacks.
''' </summary>
Public Class PageClient
    Public Shared ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("BLOODBANK_URL"), "http://127.0.0.1:8080")

    Private ReadOnly _http As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})
    Private _url As String

    ''' <summary>The last whole page, or the panels that the last async postback replaced.</summary>
    Public Property Document As HtmlDocument
    ''' <summary>The form's fields as the next postback sends them.</summary>
    Public ReadOnly Property Fields As New Dictionary(Of String, String)
    ''' <summary>The startup scripts that the last answer registered.</summary>
    Public Property Scripts As String
    Public Property Source As String

    Public Sub Open(ByVal query As String)
        _url = BaseUrl & "/BloodBank/BloodBankSearch.aspx" & query
        Load(_http.GetAsync(_url).Result)
    End Sub

    ''' <summary>Clicks the control: a postback with __EVENTTARGET set to it.</summary>
    Public Sub Post(ByVal target As String, Optional ByVal argument As String = "", Optional ByVal async As Boolean = False)
        Dim form As New Dictionary(Of String, String)(Fields)
        form("__EVENTTARGET") = target
        form("__EVENTARGUMENT") = argument
        Dim request As New HttpRequestMessage(HttpMethod.Post, _url)
        If async Then
            form("ScriptManager2") = "UpdatePanel2|" & target
            form("__ASYNCPOST") = "true"
            request.Headers.Add("X-MicrosoftAjax", "Delta=true")
        End If
        request.Content = New FormUrlEncodedContent(form)
        Dim response As HttpResponseMessage = _http.SendAsync(request).Result
        If async Then LoadDelta(response) Else Load(response)
    End Sub

    ''' <summary>Ticks the checkbox with this ID, or in a grid the one in the data row that shows cellText.</summary>
    Public Sub Check(ByVal id As String, Optional ByVal grid As String = Nothing, Optional ByVal cellText As String = Nothing)
        Dim root As HtmlNode = Document.DocumentNode
        If grid IsNot Nothing Then root = root.SelectNodes("//table[@id='" & grid & "']//tr").First(Function(tr) tr.SelectNodes("td") IsNot Nothing AndAlso tr.SelectNodes("td").Any(Function(td) td.InnerText.Trim() = cellText))
        Dim box As HtmlNode = root.SelectNodes(".//input[@type='checkbox']").First(Function(b) b.Id = id OrElse FieldName(b).EndsWith("$" & id))
        Fields(FieldName(box)) = "on"
    End Sub

    ''' <summary>The texts of the cells of the grid's data rows.</summary>
    Public Function Rows(ByVal grid As String) As List(Of String())
        Dim found = Document.DocumentNode.SelectNodes("//table[@id='" & grid & "']/tr[contains(@class,'DocRow')] | //table[@id='" & grid & "']/tbody/tr[contains(@class,'DocRow')]")
        If found Is Nothing Then Return New List(Of String())
        Return found.Select(Function(tr) tr.SelectNodes("td").Select(Function(td) HtmlEntity.DeEntitize(td.InnerText).Trim()).ToArray()).ToList()
    End Function

    Public Function Options(ByVal selectName As String) As List(Of String)
        Return Document.DocumentNode.SelectNodes("//select[@id='" & selectName & "']/option").Select(Function(o) HtmlEntity.DeEntitize(o.InnerText).Trim()).ToList()
    End Function

    Private Sub Load(ByVal response As HttpResponseMessage)
        Source = response.Content.ReadAsStringAsync().Result
        response.EnsureSuccessStatusCode()
        Document = New HtmlDocument()
        Document.LoadHtml(Source)
        Fields.Clear()
        ReadFields(Document.DocumentNode)
        Dim inline = Document.DocumentNode.SelectNodes("//form//script[not(@src)]")
        Scripts = inline.Last().InnerText
    End Sub

    ''' <summary>An async postback's answer: "length|type|id|content|" blocks.</summary>
    Private Sub LoadDelta(ByVal response As HttpResponseMessage)
        Source = response.Content.ReadAsStringAsync().Result
        response.EnsureSuccessStatusCode()
        Dim panels As New Text.StringBuilder(), scripts As New Text.StringBuilder()
        Dim at As Integer = 0
        While at < Source.Length
            Dim bar As Integer = Source.IndexOf("|"c, at)
            Dim length As Integer = Integer.Parse(Source.Substring(at, bar - at))
            Dim typeEnd As Integer = Source.IndexOf("|"c, bar + 1), idEnd As Integer = Source.IndexOf("|"c, typeEnd + 1)
            Dim type As String = Source.Substring(bar + 1, typeEnd - bar - 1), id As String = Source.Substring(typeEnd + 1, idEnd - typeEnd - 1)
            Dim content As String = Source.Substring(idEnd + 1, length)
            Select Case type
                Case "updatePanel" : panels.Append(content)
                Case "hiddenField" : Fields(id) = content
                Case "scriptStartupBlock" : scripts.Append(content)
            End Select
            at = idEnd + 1 + length + 1
        End While
        Document = New HtmlDocument()
        Document.LoadHtml(panels.ToString())
        ReadFields(Document.DocumentNode)
        Me.Scripts = scripts.ToString()
    End Sub

    ''' <summary>What a browser posts: text, hidden and ticked boxes, each select's chosen option, text areas.</summary>
    Private Sub ReadFields(ByVal root As HtmlNode)
        For Each input As HtmlNode In If(root.SelectNodes("//input[@name]"), Enumerable.Empty(Of HtmlNode)())
            Dim name As String = FieldName(input)
            Select Case input.GetAttributeValue("type", "text")
                Case "text", "hidden" : Fields(name) = HtmlEntity.DeEntitize(input.GetAttributeValue("value", ""))
                Case "checkbox" : If input.Attributes("checked") IsNot Nothing Then Fields(name) = "on" Else Fields.Remove(name)
            End Select
        Next
        For Each list As HtmlNode In If(root.SelectNodes("//select[@name]"), Enumerable.Empty(Of HtmlNode)())
            Dim chosen As HtmlNode = If(list.SelectSingleNode("option[@selected]"), list.SelectSingleNode("option"))
            If chosen IsNot Nothing Then Fields(FieldName(list)) = HtmlEntity.DeEntitize(chosen.GetAttributeValue("value", ""))
        Next
        For Each area As HtmlNode In If(root.SelectNodes("//textarea[@name]"), Enumerable.Empty(Of HtmlNode)())
            Fields(FieldName(area)) = HtmlEntity.DeEntitize(area.InnerText).TrimStart(ChrW(13), ChrW(10))
        Next
    End Sub

    ''' <summary>The name a browser posts the field under: its first name attribute.</summary>
    Private Shared Function FieldName(ByVal node As HtmlNode) As String
        Return node.Attributes.AttributesWithName("name").First().Value
    End Function

    ''' <summary>Whether the answer's scripts show (or hide) the element.</summary>
    Public Function Shows(ByVal id As String) As Boolean
        Return Scripts.Contains("$('#" & id & "').show();")
    End Function

    Public Function Hides(ByVal id As String) As Boolean
        Return Scripts.Contains("$('#" & id & "').hide();")
    End Function
End Class

Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

'A browser's session with the running site: pages, their form fields, postbacks and page methods.
Public Class Site
    Public Const Page As String = "Radiology/RadiologyWaitingList.aspx"
    Private ReadOnly _client As HttpClient
    ''' <summary>
    ''' Html and Url describe the last response. Fields holds the form values the next post sends;
    ''' it is rebuilt on each full page and updated by postbacks.
    ''' </summary>
    Public Html As String
    Public Url As String
    Public ReadOnly Fields As New Dictionary(Of String, String)

    Public Sub New()
        ' The cookie container keeps the session cookie, so one Site acts as one browser, and a
        ' new Site starts signed out.
        _client = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})
        _client.BaseAddress = New Uri("http://127.0.0.1:8080/")
    End Sub

    Public Function [Get](ByVal path As String) As String
        Return Read(_client.GetAsync(path).Result)
    End Function

    'Signs in through the sign-in page and lands on the waiting list.
    Public Function SignIn(Optional ByVal userCode As String = "U001") As String
        ' The sign-in page is read first so that its hidden fields go back along with the user
        ' code. The redirect after sign-in is followed, so Url ends on the landing page.
        [Get]("Login.aspx")
        Fields("txtUserCode") = userCode
        Fields("btnSignIn") = "Sign in"
        Return Read(_client.PostAsync("Login.aspx", New FormUrlEncodedContent(Fields)).Result)
    End Function

    'An UpdatePanel postback of the waiting list, as the browser sends it, after the fields are set.
    Public Function PostBack(ByVal target As String, ByVal ParamArray values() As String) As String
        ' values come in name/value pairs of control ids under ContentPlaceHolder1. They are
        ' stored in Fields, so they carry over into later postbacks.
        For i As Integer = 0 To values.Length - 1 Step 2
            Fields("ctl00$ContentPlaceHolder1$" + values(i)) = values(i + 1)
        Next
        Dim form As New Dictionary(Of String, String)(Fields)
        ' These fields and the X-MicrosoftAjax header make ASP.NET treat the post as an
        ' asynchronous postback of the UpdHome panel raised by the target, so the reply is a delta
        ' rather than a full page.
        form("ctl00$ScriptManager1") = "ctl00$ContentPlaceHolder1$UpdHome|ctl00$ContentPlaceHolder1$" + target
        form("__EVENTTARGET") = "ctl00$ContentPlaceHolder1$" + target
        form("__ASYNCPOST") = "true"
        Dim request As New HttpRequestMessage(HttpMethod.Post, Page) With {.Content = New FormUrlEncodedContent(form)}
        request.Headers.Add("X-MicrosoftAjax", "Delta=true")
        Dim delta As String = _client.SendAsync(request).Result.Content.ReadAsStringAsync().Result
        Dim pos As Integer = 0
        Html = ""
        While pos < delta.Length
            ' The delta is a run of length|type|id|content| records. For example,
            ' 5|updatePanel|X|hello| gives the content hello and advances 1+11+1+5 plus 4
            ' separators, 22 characters. The content is cut by length because it may itself
            ' contain a pipe.
            Dim parts() As String = delta.Substring(pos).Split({"|"c}, 4)
            Dim content As String = parts(3).Substring(0, CInt(parts(0)))
            pos += parts(0).Length + parts(1).Length + parts(2).Length + 4 + content.Length
            ' Only the last updatePanel record stays in Html. A hiddenField record updates Fields
            ' directly, and a pageRedirect record sets Url without being followed.
            If parts(1) = "updatePanel" Then Html = content : ReadFields(content)
            If parts(1) = "hiddenField" Then Fields(parts(2)) = content
            If parts(1) = "pageRedirect" Then Url = WebUtility.UrlDecode(content)
        End While
        Return Html
    End Function

    'Calls a page method of the waiting list and gives back its answer (d).
    Public Function PageMethod(ByVal name As String, ByVal json As String) As Object
        ' ASP.NET page methods take JSON and wrap their return value in a d property; that value
        ' is returned as deserialized.
        Dim response As HttpResponseMessage = _client.PostAsync(Page + "/" + name, New StringContent(json, Text.Encoding.UTF8, "application/json")).Result
        Dim body As String = response.Content.ReadAsStringAsync().Result
        Return New Web.Script.Serialization.JavaScriptSerializer().Deserialize(Of Dictionary(Of String, Object))(body)("d")
    End Function

    'The row of the patient in the lists ("" when it is in none): its id tells the list, rptArrived or RptCompleted.
    Public Function Row(ByVal ptNo As String) As String
        ' Finds a table row whose id contains _trRow and which holds the exact title before its
        ' closing tag. The lookaheads keep a match from running into the next row.
        Return Regex.Match(Html, "<tr id=""[^""]*_trRow[^""]*""(?:(?!</tr>).)*?title=""" + ptNo + """(?:(?!</tr>).)*</tr>", RegexOptions.Singleline).Value
    End Function

    Private Function Read(ByVal response As HttpResponseMessage) As String
        ' Url is the path reached after any redirects. Fields is cleared so values from the
        ' previous page are not posted again.
        Url = response.RequestMessage.RequestUri.AbsolutePath
        Html = response.Content.ReadAsStringAsync().Result
        Fields.Clear()
        ReadFields(Html)
        Return Html
    End Function

    Private Sub ReadFields(ByVal content As String)
        For Each input As Match In Regex.Matches(content, "<input [^>]*>")
            Dim name As String = Attribute(input.Value, "name")
            Dim type As String = Attribute(input.Value, "type")
            ' Inputs with no name, buttons and unchecked checkboxes are skipped, just as a browser
            ' would not post them.
            If name = "" OrElse type = "button" OrElse type = "submit" OrElse (type = "checkbox" AndAlso Not input.Value.Contains("checked")) Then Continue For
            Fields(name) = Attribute(input.Value, "value")
        Next
        For Each sel As Match In Regex.Matches(content, "<select name=""([^""]+)""(.*?)</select>", RegexOptions.Singleline)
            ' A select posts its option marked selected, or its first option when none is marked.
            ' The pattern expects selected to come before value.
            Dim opt As Match = Regex.Match(sel.Groups(2).Value, "<option selected=""selected"" value=""([^""]*)""")
            If Not opt.Success Then opt = Regex.Match(sel.Groups(2).Value, "<option value=""([^""]*)""")
            Fields(sel.Groups(1).Value) = WebUtility.HtmlDecode(opt.Groups(1).Value)
        Next
    End Sub

    ''' <summary>
    ''' Reads a double-quoted attribute that follows a space and HTML-decodes it. A missing
    ''' attribute gives an empty string.
    ''' </summary>
    Private Shared Function Attribute(ByVal tag As String, ByVal name As String) As String
        Return WebUtility.HtmlDecode(Regex.Match(tag, " " + name + "=""([^""]*)""").Groups(1).Value)
    End Function
End Class

Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text
Imports System.Text.RegularExpressions
Imports MySqlConnector

'A browser's session with the running site: its cookies, and the form's hidden fields as the page last rendered them
Public Class Browser
    Public Shared ReadOnly Site As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://localhost:8080")
    Public Const PagePath As String = "/Collection/BillAutomation.aspx"
    Public Const Database As String = "Server=localhost;Database=cas;User ID=cas;Password=cas"

    Private ReadOnly client As HttpClient
    Public ReadOnly Fields As New Dictionary(Of String, String)
    Public Html As String

    Sub New(Optional followRedirects As Boolean = True)
        client = New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer, .AllowAutoRedirect = followRedirects}) With {.BaseAddress = New Uri(Site)}
    End Sub

    'Signed in as the sample user through the sign-in stand-in, on the page
    Shared Function SignedIn(Optional hospital As String = "H01") As Browser
        Dim b As New Browser()
        b.Open("/SignIn.aspx?UserCode=ADMIN&UserName=Admin&HoCode=" & hospital & "&OuCode=OU1&CnCode=CN01&ReturnUrl=" & PagePath)
        Return b
    End Function

    Function Open(Optional url As String = PagePath) As HttpResponseMessage
        Dim response As HttpResponseMessage = client.GetAsync(url).Result
        Take(response)
        Return response
    End Function

    'A full postback of the form, as a browser submits it: multipart, with the file chosen (or none)
    Function Submit(file As String, ParamArray pairs() As String) As String
        Dim form As New MultipartFormDataContent()
        For Each field In WithPairs(pairs)
            form.Add(New StringContent(field.Value), field.Key)
        Next
        Dim upload As New ByteArrayContent(If(file Is Nothing, {}, IO.File.ReadAllBytes(file)))
        form.Add(upload, "fileuploadExcel", If(file Is Nothing, """""", Path.GetFileName(file)))
        Take(client.PostAsync(PagePath, form).Result)
        Return Html
    End Function

    'An async postback of panel1 through its trigger BtnShow, as the page's script makes it; the answer is the page's delta
    Function ShowSheet(sheet As String) As String
        Dim request As New HttpRequestMessage(HttpMethod.Post, PagePath) With {
            .Content = New FormUrlEncodedContent(WithPairs({"hdnSheetName", sheet, "__EVENTTARGET", "BtnShow", "ScriptManager1", "panel1|BtnShow", "__ASYNCPOST", "true"}))}
        request.Headers.Add("X-MicrosoftAjax", "Delta=true")
        Html = client.SendAsync(request).Result.Content.ReadAsStringAsync().Result
        Read(Html)
        Return Html
    End Function

    Function PageMethod(name As String, json As String) As String
        Return client.PostAsync(PagePath & "/" & name, New StringContent(json, Encoding.UTF8, "application/json")).Result.Content.ReadAsStringAsync().Result
    End Function

    Shared Function Query(sql As String) As Object
        Using con As New MySqlConnection(Database)
            con.Open()
            Return New MySqlCommand(sql, con).ExecuteScalar()
        End Using
    End Function

    Private Function WithPairs(pairs() As String) As Dictionary(Of String, String)
        Dim values As New Dictionary(Of String, String)(Fields)
        For i As Integer = 0 To pairs.Length - 1 Step 2
            values(pairs(i)) = pairs(i + 1)
        Next
        Return values
    End Function

    Private Sub Take(response As HttpResponseMessage)
        Html = response.Content.ReadAsStringAsync().Result
        Fields.Clear()
        Read(Html)
    End Sub

    'The hidden inputs, and the hidden fields an async postback's delta sets
    Private Sub Read(text As String)
        For Each field As Match In Regex.Matches(text, "\|hiddenField\|([^|]*)\|([^|]*)\|")
            Fields(field.Groups(1).Value) = field.Groups(2).Value
        Next
        For Each input As Match In Regex.Matches(Html, "<input[^>]*type=""hidden""[^>]*>")
            Fields(Regex.Match(input.Value, "name=""([^""]*)""").Groups(1).Value) = WebUtility.HtmlDecode(Regex.Match(input.Value, "value=""([^""]*)""").Groups(1).Value)
        Next
    End Sub

End Class

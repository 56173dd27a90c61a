''' <summary>
''' Goes through the start page and the popup as a browser does: one session cookie, redirects
''' not followed, and on Submit the form's hidden fields, the event target and the given fields.
''' </summary>
Public Class Browser

    Public Const Site As String = "http://127.0.0.1:8080"

    Private ReadOnly Client As New HttpClient(New HttpClientHandler With {.AllowAutoRedirect = False, .CookieContainer = New CookieContainer})
    Public Page As String
    Public Location As String

    ''' <summary>Signs in through the start page, then opens the popup.</summary>
    Public Function SignIn(ByVal Query As String) As Browser
        Open("/signin.aspx?" & Query)
        Open("/requestaccesspopup.aspx")
        Return Me
    End Function

    Public Sub Open(ByVal Path As String)
        Keep(Client.GetAsync(Site & Path).Result)
    End Sub

    ''' <summary>Clicks Submit with the given fields ("AccessType=V", ...).</summary>
    Public Sub Submit(ByVal ParamArray Fields() As String)
        Dim Form As Dictionary(Of String, String) = Regex.Matches(Page, "<input type=""hidden"" name=""([^""]+)"" id=""[^""]+"" value=""([^""]*)""").Cast(Of Match).ToDictionary(Function(Field) Field.Groups(1).Value, Function(Field) WebUtility.HtmlDecode(Field.Groups(2).Value))
        Form("__EVENTTARGET") = "SubmitButton"
        For Each Field As String In Fields
            Form(Field.Split("="c)(0)) = Field.Substring(Field.IndexOf("="c) + 1)
        Next
        Keep(Client.PostAsync(Site & "/requestaccesspopup.aspx", New FormUrlEncodedContent(Form)).Result)
    End Sub

    Private Sub Keep(ByVal Response As HttpResponseMessage)
        Location = If(Response.Headers.Location Is Nothing, "", Response.Headers.Location.OriginalString)
        Page = Response.Content.ReadAsStringAsync().Result
    End Sub

End Class

' Posts the page back as a browser does: the form's fields as the last response drew them, then the given ones.
Friend Class PageClient
    Private Const Url As String = "http://127.0.0.1:8080/EMR/DynamicTemplateMaster.aspx"
    ''' <summary>
    ''' The cookies are kept for every request, so all posts of one client share one session.
    ''' </summary>
    Private ReadOnly _cookies As New CookieContainer
    Public Property Html As String

    Public Sub New()
        ' The first request is a GET, and its HTML seeds the form for the first Post.
        Html = Send(Nothing)
    End Sub

    ' Each field is "name=value"; an HtmlInputButton is "__EVENTTARGET=name".
    Public Function Post(ParamArray fields() As String) As String
        ' Later keys overwrite earlier ones, so the given fields replace the values the page drew.
        Dim form As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(Html, "<input\b[^>]*>")
            Dim name As String = Attr(input.Value, "name")
            ' Buttons and disabled inputs are left out, so only a button named in the fields
            ' counts as clicked.
            If name IsNot Nothing AndAlso Not Regex.IsMatch(input.Value, "type=""(submit|image|button)""|disabled") Then
                form(name) = HttpUtility.HtmlDecode(If(Attr(input.Value, "value"), ""))
            End If
        Next
        ' Only an option marked selected is sent; a select without one is left out of the form.
        For Each sel As Match In Regex.Matches(Html, "<select name=""(\w+)""[\s\S]*?</select>")
            Dim selected As Match = Regex.Match(sel.Value, "<option selected=""selected"" value=""([^""]*)""")
            If selected.Success Then form(sel.Groups(1).Value) = selected.Groups(1).Value
        Next
        ' Text areas are encoded again as the editor's submit script does, so the page decodes
        ' them back to the HTML as typed.
        For Each area As Match In Regex.Matches(Html, "<textarea name=""(\w+)""[^>]*>([\s\S]*?)</textarea>")
            form(area.Groups(1).Value) = Encode(HttpUtility.HtmlDecode(area.Groups(2).Value))
        Next
        For Each field As String In fields
            Dim pair() As String = field.Split({"="c}, 2)
            ' Values are given raw here and are URL-encoded once, when the form is sent.
            form(pair(0)) = pair(1)
        Next
        Html = Send(String.Join("&", form.Select(Function(f) f.Key & "=" & HttpUtility.UrlEncode(f.Value))))
        Return Html
    End Function

    ' What the CKEditor stand-in does to its text in the browser before a submit.
    Public Shared Function Encode(text As String) As String
        ' The ampersand is replaced first so the & of "&lt;" is not encoded again; "a<b" becomes
        ' "a&lt;b".
        Return text.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function

    ' The drawn controls by caption, two spaces for each window that holds them.
    Public Function Outline() As String
        ' Each opening div pushes whether it is a window (its tag contains "divfor_"), and each
        ' closing div pops one entry.
        Dim windows As New Stack(Of Boolean)
        Dim lines As New List(Of String)
        For Each token As Match In Regex.Matches(Html, "<div\b[^>]*>|</div>|[Cc]lass=""(TDisplay|tdLabelName)"">([^<]*)")
            If token.Value.StartsWith("</") Then
                windows.Pop()
            ElseIf token.Value.StartsWith("<") Then
                windows.Push(token.Value.Contains("""divfor_"))
            Else
                ' A TDisplay caption counts one window fewer than those open around it, so a
                ' top-level window's caption gets depth 0; a tdLabelName caption counts all of
                ' them.
                Dim depth As Integer = windows.Where(Function(w) w).Count() - If(token.Groups(1).Value = "TDisplay", 1, 0)
                lines.Add(New String(" "c, 2 * depth) & token.Groups(2).Value)
            End If
        Next
        Return String.Join("|", lines)
    End Function

    Public Function IdOf(caption As String) As String
        ' The id follows the caption either as an img tag's data-cntrid or as the id of the html
        ' content div; the result is empty when the caption is not found.
        Return Regex.Match(Html, ">" & caption & "(<img[^>]*|</td><td class=""tdHtmlContent""><div) (data-cntrid|id)=""(\d+)""").Groups(3).Value
    End Function

    Private Function Send(body As String) As String
        Dim request As HttpWebRequest = CType(WebRequest.Create(Url), HttpWebRequest)
        request.CookieContainer = _cookies
        ' Nothing means a GET; any other body, even an empty one, is posted as a URL-encoded form.
        If body IsNot Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Using writer As New IO.StreamWriter(request.GetRequestStream())
                writer.Write(body)
            End Using
        End If
        ' GetResponse throws a WebException on an error status, so a failing page fails the test.
        Using response As WebResponse = request.GetResponse(), reader As New IO.StreamReader(response.GetResponseStream())
            Return reader.ReadToEnd()
        End Using
    End Function

    Private Shared Function Attr(tag As String, name As String) As String
        ' Returns Nothing when the attribute is absent, which keeps nameless inputs out of the
        ' form and makes a valueless input post "".
        Dim m As Match = Regex.Match(tag, "\b" & name & "=""([^""]*)""")
        Return If(m.Success, m.Groups(1).Value, Nothing)
    End Function
End Class

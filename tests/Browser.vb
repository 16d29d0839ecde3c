''' <summary>
''' Test helper: opens pages of the running sites (TEST_BASE_URL, default http://127.0.0.1:8080) and
''' posts their forms back as a browser does, with every field the form holds.
''' </summary>
Public Class Browser
    ''' <summary>
    ''' Only an unset variable falls back to the default. Paths given to Open are appended as they
    ''' are, so they must begin with a slash.
    ''' </summary>
    Public Shared ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("TEST_BASE_URL"), "http://127.0.0.1:8080")
    ''' <summary>
    ''' Holds the last response. Post and FormFields read it, so a Post only makes sense after an
    ''' Open or an earlier Post.
    ''' </summary>
    Public Html As String
    ''' <summary>
    ''' Address of the last page. Post resolves the form's action against it, so a relative or empty
    ''' action resolves the way a browser would resolve it.
    ''' </summary>
    Private url As String

    Public Function Open(ByVal path As String) As String
        url = BaseUrl & path
        Html = Send(url, Nothing)
        Return Html
    End Function

    ''' <summary>Posts the form; fields are name/value pairs over the form's own, a Nothing value drops the field.</summary>
    Public Function Post(ByVal ParamArray fields As String()) As String
        ' Starts from what the page would submit, then applies the caller's pairs in order. fields
        ' must hold an even count; for example ("a", "1", "b", Nothing) sets a to 1 and drops b
        ' even if the page had it.
        Dim form As Dictionary(Of String, String) = FormFields()
        For i As Integer = 0 To fields.Length - 1 Step 2
            If fields(i + 1) Is Nothing Then form.Remove(fields(i)) Else form(fields(i)) = fields(i + 1)
        Next
        Dim body As New List(Of String)
        For Each pair As KeyValuePair(Of String, String) In form
            ' Each key and value is URL-encoded, so "Tom & <Jerry>" travels as
            ' "Tom+%26+%3cJerry%3e".
            body.Add(HttpUtility.UrlEncode(pair.Key) & "=" & HttpUtility.UrlEncode(pair.Value))
        Next
        ' Only the first form tag is used. A missing action gives "", which resolves to the
        ' current url itself.
        url = New Uri(New Uri(url), Attr(Regex.Match(Html, "<form\b[^>]*>").Value, "action")).ToString()
        ' No cookies are kept between requests. Any page state must come back through the form's
        ' hidden inputs, which FormFields includes because only submit, image and button inputs
        ' are skipped.
        Html = Send(url, String.Join("&", body))
        Return Html
    End Function

    Public Function PostBack(ByVal target As String, ByVal argument As String, ByVal ParamArray fields As String()) As String
        ' The event pair goes first, so a later pair in fields with the same name overrides it.
        Return Post(New String() {"__EVENTTARGET", target, "__EVENTARGUMENT", argument}.Concat(fields).ToArray())
    End Function

    ''' <summary>Clicks an image button, which posts its name's .x and .y coordinates.</summary>
    Public Function ClickImage(ByVal name As String, ByVal ParamArray fields As String()) As String
        ' The coordinates are fixed. FormFields skips image inputs, so this pair is the only sign
        ' of which button was pressed.
        Return Post(New String() {name & ".x", "5", name & ".y", "5"}.Concat(fields).ToArray())
    End Function

    Private Function FormFields() As Dictionary(Of String, String)
        Dim form As New Dictionary(Of String, String)
        ' The type is lower-cased, so "Checkbox" also counts. An input with no type reads as ""
        ' and is sent like a text box. A later input with the same name overwrites an earlier one.
        For Each tag As Match In Regex.Matches(Html, "<input\b[^>]*>", RegexOptions.IgnoreCase)
            Dim type As String = Attr(tag.Value, "type").ToLower()
            Dim name As String = Attr(tag.Value, "name")
            If name = "" OrElse type = "submit" OrElse type = "image" OrElse type = "button" Then Continue For
            If (type = "checkbox" Or type = "radio") AndAlso Not Regex.IsMatch(tag.Value, "\bchecked\b") Then Continue For
            ' A checked box with no value attribute sends "on", as browsers do.
            form(name) = If(type = "checkbox" AndAlso Attr(tag.Value, "value") = "", "on", Attr(tag.Value, "value"))
        Next
        ' One newline right after the opening tag is dropped, as HTML parsing drops it. The
        ' content is HTML-decoded before it is posted.
        For Each area As Match In Regex.Matches(Html, "(<textarea\b[^>]*>)\r?\n?(.*?)</textarea>", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            form(Attr(area.Groups(1).Value, "name")) = HttpUtility.HtmlDecode(area.Groups(2).Value)
        Next
        For Each sel As Match In Regex.Matches(Html, "(<select\b[^>]*>)(.*?)</select>", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
            Dim options As MatchCollection = Regex.Matches(sel.Groups(2).Value, "<option\b[^>]*>")
            Dim chosen As String = Nothing
            ' The first option is the default until a selected one replaces it and stops the scan.
            ' For options A, B (selected), C the result is B. A select with no options posts
            ' nothing.
            For Each opt As Match In options
                If chosen Is Nothing OrElse Regex.IsMatch(opt.Value, "\bselected\b") Then chosen = Attr(opt.Value, "value")
                If Regex.IsMatch(opt.Value, "\bselected\b") Then Exit For
            Next
            If Not chosen Is Nothing Then form(Attr(sel.Groups(1).Value, "name")) = chosen
        Next
        Return form
    End Function

    Private Shared Function Attr(ByVal tag As String, ByVal name As String) As String
        ' Only double-quoted attributes are found. A missing attribute gives "". name goes into
        ' the pattern unescaped, so callers pass plain words.
        Return HttpUtility.HtmlDecode(Regex.Match(tag, "\b" & name & "\s*=\s*""([^""]*)""", RegexOptions.IgnoreCase).Groups(1).Value)
    End Function

    Private Shared Function Send(ByVal address As String, ByVal body As String) As String
        Dim request As HttpWebRequest = CType(WebRequest.Create(address), HttpWebRequest)
        ' 120000 ms, two minutes, for slow first compiles of a page.
        request.Timeout = 120000
        If Not body Is Nothing Then
            request.Method = "POST"
            request.ContentType = "application/x-www-form-urlencoded"
            Using writer As New StreamWriter(request.GetRequestStream())
                writer.Write(body)
            End Using
        End If
        Try
            Using response As WebResponse = request.GetResponse(), reader As New StreamReader(response.GetResponseStream())
                Return reader.ReadToEnd()
            End Using
        Catch ex As WebException When Not ex.Response Is Nothing
            Using reader As New StreamReader(ex.Response.GetResponseStream())
                Throw New Exception(address & " answered " & ex.Message & vbLf & reader.ReadToEnd())
            End Using
        End Try
    End Function
End Class

Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports Npgsql

''' <summary>Drives the running site as a browser does: it keeps the session cookie and posts the page's form back
''' (full postbacks) with the fields that a browser sends.</summary>
Public Class Site
    ''' <summary>
    ''' SITE_URL overrides the base address; without it, the local site is used.
    ''' </summary>
    Public Shared ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080")
    Public Const PagePath As String = "/Insurance/AddHospitalInsurance.aspx"
    ''' <summary>
    ''' This hospital code matches the HOSPITAL row seeded by the shared constructor.
    ''' </summary>
    Public Const Hospital As String = "TH1"

    Private ReadOnly client As HttpClient

    ''' <summary>A new browser, or another page of sameSession's (a frame).</summary>
    Public Sub New(Optional ByVal sameSession As Site = Nothing)
        ' A frame reuses the given Site's client and so its cookie container; a new browser gets
        ' its own container, so sessions never mix.
        client = If(sameSession?.client, New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer}))
    End Sub
    ''' <summary>
    ''' Html, Url and Fields describe the last response; Read rebuilds them all, and Post sends
    ''' Fields as the form.
    ''' </summary>
    Public Html As String
    Public Url As Uri
    Public Fields As New Dictionary(Of String, String)
    Private Checkboxes As New List(Of String)
    Private Images As New List(Of String)
    Private Disabled As New List(Of String)

    Public Sub Open(ByVal path As String)
        Read(client.GetAsync(BaseUrl & path).Result)
    End Sub

    Public Sub SignIn(Optional ByVal hoCode As String = Hospital)
        ' The ReturnUrl makes a successful sign-in land on PagePath.
        Open("/stubs/Login.aspx?ReturnUrl=" & Uri.EscapeDataString(PagePath))
        Fields("txtUserCode") = "TESTER"
        Fields("txtHoCode") = hoCode
        Fields("btnSignIn") = "Sign in"
        Post()
    End Sub

    ''' <summary>The value of the last field whose name ends in suffix (the footer's, where rows have the same control).</summary>
    Public Function Value(ByVal suffix As String) As String
        ' Throws ArgumentException when no field ends with the suffix.
        Return Fields(Name(suffix, Fields.Keys))
    End Function

    ''' <summary>Types into a field; a disabled one is enabled first, as the page's scripts do.</summary>
    Public Sub SetValue(ByVal suffix As String, ByVal text As String)
        ' Including the disabled names lets a locked field be added to Fields, so Post then sends
        ' it.
        Fields(Name(suffix, Fields.Keys.Concat(Disabled))) = text
    End Sub

    Public Sub Check(ByVal suffix As String, ByVal checked As Boolean, Optional ByVal index As Integer = -1)
        Dim field As String = Name(suffix, Checkboxes, index)
        ' Unchecked boxes are dropped from Fields, since browsers send nothing for them.
        If checked Then Fields(field) = "on" Else Fields.Remove(field)
    End Sub

    ''' <summary>Raises a server control's click the way its __doPostBack does.</summary>
    Public Sub PostBack(ByVal target As String)
        Fields("__EVENTTARGET") = target
        Post()
    End Sub

    ''' <summary>Clicks an image button; index picks the row (-1: the last, the footer's).</summary>
    Public Sub ClickImage(ByVal suffix As String, Optional ByVal index As Integer = -1)
        Dim image As String = Name(suffix, Images, index)
        ' An image button posts its name with .x and .y click coordinates, and any values will do.
        Fields(image & ".x") = "5"
        Fields(image & ".y") = "5"
        Post()
    End Sub

    Public Function Count(ByVal suffix As String) As Integer
        ' Only names ending in "$" plus the suffix are counted, so a repeater's
        ' "rprtHospInsurance$ctl01$imgEdit" counts while a bare "imgEdit" does not.
        Return Images.Where(Function(n) n.EndsWith("$" & suffix)).Count()
    End Function

    Private Shared Function Name(ByVal suffix As String, ByVal names As IEnumerable(Of String), Optional ByVal index As Integer = -1) As String
        ' Matches the whole name or a "$"-led ending, so "imgEdit" does not pick
        ' "$ListingimgEdit"; an index past the matches throws.
        Dim found As List(Of String) = names.Where(Function(n) n = suffix OrElse n.EndsWith("$" & suffix)).ToList()
        If found.Count = 0 Then Throw New ArgumentException("No field " & suffix)
        Return found(If(index < 0, found.Count - 1, index))
    End Function

    Private Sub Post()
        ' Posts to the first form's action, resolved against the current URL.
        Dim action As String = Attr(Regex.Match(Html, "<form[^>]*>").Value, "action")
        Read(client.PostAsync(New Uri(Url, action), New FormUrlEncodedContent(Fields)).Result)
    End Sub

    Private Sub Read(ByVal response As HttpResponseMessage)
        ' The client follows redirects, so this is the final address, not the one first requested.
        Url = response.RequestMessage.RequestUri
        Html = response.Content.ReadAsStringAsync().Result
        ' Everything from the previous page is cleared, so no stale field is ever posted.
        Fields.Clear() : Checkboxes.Clear() : Images.Clear() : Disabled.Clear()
        For Each tag As Match In Regex.Matches(Html, "<input[^>]*>")
            Dim field As String = Attr(tag.Value, "name")
            If field = "" Then Continue For
            ' Disabled inputs are not posted, but their names are kept so SetValue can still fill
            ' them.
            If tag.Value.Contains("disabled=") Then Disabled.Add(field) : Continue For
            Select Case Attr(tag.Value, "type")
                Case "image" : Images.Add(field)
                Case "checkbox"
                    Checkboxes.Add(field)
                    If tag.Value.Contains("checked=") Then Fields(field) = "on"
                ' Buttons are posted only when clicked; PostBack uses __EVENTTARGET, and SignIn
                ' adds its button by hand.
                Case "submit", "button"
                Case Else : Fields(field) = Attr(tag.Value, "value")
            End Select
        Next
        For Each sel As Match In Regex.Matches(Html, "<select([^>]*)>(.*?)</select>", RegexOptions.Singleline)
            If sel.Groups(1).Value.Contains("disabled=") Then Continue For
            Dim options As MatchCollection = Regex.Matches(sel.Groups(2).Value, "<option[^>]*>")
            ' With no selected option, the first one is sent, as a browser would.
            Dim chosen = options.Cast(Of Match).FirstOrDefault(Function(o) o.Value.Contains("selected="))
            Fields(Attr(sel.Value, "name")) = Attr(If(chosen, options(0)).Value, "value")
        Next
        Fields("__EVENTTARGET") = ""
        Fields("__EVENTARGUMENT") = ""
    End Sub

    Private Shared Function Attr(ByVal tag As String, ByVal attribute As String) As String
        ' Only reads double-quoted attributes preceded by whitespace, and yields "" when the
        ' attribute is missing.
        Return WebUtility.HtmlDecode(Regex.Match(tag, "\s" & attribute & "=""([^""]*)""").Groups(1).Value)
    End Function

    ''' <summary>
    ''' Parameters are named p0, p1… by position, each call opens its own connection, and the result
    ''' is the first column of the first row.
    ''' </summary>
    Public Shared Function Sql(ByVal text As String, ByVal ParamArray parameters() As Object) As Object
        Using cn As New NpgsqlConnection("Host=127.0.0.1;Database=hospital;Username=hospital;Password=hospital")
            cn.Open()
            Using cmd As New NpgsqlCommand(text, cn)
                For i As Integer = 0 To parameters.Length - 1
                    cmd.Parameters.AddWithValue("p" & i, parameters(i))
                Next
                Return cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>The masters the tests use: a hospital, patients, relations, an insurance company and policy.</summary>
    Shared Sub New()
        ' ON CONFLICT DO NOTHING lets reruns keep existing rows; this runs once, before Site is
        ' first used.
        Sql("INSERT INTO HOSPITAL VALUES ('TH1', 'Test Hospital', 3) ON CONFLICT DO NOTHING;" &
            "INSERT INTO PATIENT VALUES ('TP1', 'Test Patient One'), ('TP2', 'Test Patient Two') ON CONFLICT DO NOTHING;" &
            "INSERT INTO RELATION VALUES ('TSP', 'Test Spouse') ON CONFLICT DO NOTHING;" &
            "INSERT INTO INSURANCE VALUES ('TIN', 'Test Insurer') ON CONFLICT DO NOTHING;" &
            "INSERT INTO POLICY VALUES ('TPO', 'TIN', 'Test Family Policy') ON CONFLICT DO NOTHING")
    End Sub
End Class

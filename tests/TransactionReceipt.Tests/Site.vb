''' <summary>Starts the site with the README's start.sh for the tests, and stops it after them.</summary>
Public Class Site
    Implements IDisposable

    ''' <summary>
    ''' Browser builds every URL from this address, so its port must match the PORT value that Run
    ''' exports.
    ''' </summary>
    Public Const Address As String = "http://127.0.0.1:8089/"

    ''' <summary>
    ''' xUnit builds this fixture once, before the first test of the class. The constructor blocks
    ''' until start.sh returns.
    ''' </summary>
    Public Sub New()
        Run("")
    End Sub

    ''' <summary>
    ''' xUnit disposes the fixture after the class's last test, and this runs start.sh stop.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Run("stop")
    End Sub

    ''' <summary>
    ''' Runs bash start.sh with the argument, from five directories above the test output directory.
    ''' Because of WaitForExit, start.sh must return once the site is up; if it kept running in the
    ''' foreground, the constructor would hang.
    ''' </summary>
    Private Shared Sub Run(argument As String)
        Dim start As New ProcessStartInfo("bash", "start.sh " & argument) With {.UseShellExecute = False,
            .WorkingDirectory = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "..")}
        ' The PORT value matches Address; FASTCGI_PORT is passed to start.sh as given.
        start.EnvironmentVariables("PORT") = "8089"
        start.EnvironmentVariables("FASTCGI_PORT") = "9089"
        Process.Start(start).WaitForExit()
    End Sub

End Class

''' <summary>A signed-in user's browser on the page: posts its form back with the fields that a click changes.</summary>
Public Class Browser
    ''' <summary>
    ''' The cookie container keeps the session cookie from sign-in, so every later post runs as the
    ''' same signed-in user.
    ''' </summary>
    Private ReadOnly client As New HttpClient(New HttpClientHandler With {.CookieContainer = New CookieContainer()})
    ''' <summary>
    ''' Holds the last HTML page received. Post reads its inputs and replaces it only when the
    ''' answer is HTML, so a PDF download leaves it unchanged.
    ''' </summary>
    Public Html As String

    Public Sub New(userId As String, orgElementId As String)
        ' Sign-in redirects to TransactionReceipt.aspx and HttpClient follows the redirect, so
        ' Html starts as that page.
        Html = client.GetStringAsync(Site.Address & "SignIn.aspx?userId=" & userId & "&orgElementId=" & orgElementId).Result
    End Sub

    ''' <summary>
    ''' Rebuilds the form as a browser would, then applies the changes as name and value pairs that
    ''' override it. For example, Post("a", "1", "b", "2") sets a=1 and b=2; an odd count throws on
    ''' the missing value.
    ''' </summary>
    Public Function Post(ParamArray changes() As String) As HttpResponseMessage
        Dim form As New Dictionary(Of String, String)
        For Each input As Match In Regex.Matches(Html, "<input [^>]*>")
            Dim type As String = Attribute(input.Value, "type")
            ' Radios share one name, so only the checked one is kept. An input without a value
            ' attribute posts an empty string.
            If type <> "submit" AndAlso (type <> "radio" OrElse input.Value.Contains("checked")) Then form(Attribute(input.Value, "name")) = Attribute(input.Value, "value")
        Next
        For i As Integer = 0 To changes.Length - 1 Step 2
            form(changes(i)) = changes(i + 1)
        Next
        Dim response As HttpResponseMessage = client.PostAsync(Site.Address & "TransactionReceipt.aspx", New FormUrlEncodedContent(form)).Result
        If response.Content.Headers.ContentType.MediaType = "text/html" Then Html = response.Content.ReadAsStringAsync().Result
        Return response
    End Function

    Public Sub Display(fromDate As String, toDate As String)
        ' Posts both date boxes together with the Display button's name and value, as a click on
        ' Display would.
        Post("ctl00$CPH_HelpDesk$uxfromDate$uxDate", fromDate, "ctl00$CPH_HelpDesk$uxToDate$uxDate", toDate, "ctl00$CPH_HelpDesk$uxShow", "Display")
    End Sub

    Public ReadOnly Property TransferIds As String()
        Get
            ' Collects the ids from table cells whose whole text is TR followed by digits, in page
            ' order.
            Return Regex.Matches(Html, ">(TR\d+)</td>").Cast(Of Match).Select(Function(m) m.Groups(1).Value).ToArray()
        End Get
    End Property

    Public ReadOnly Property Message As String
        Get
            ' Returns an empty string when the label is not rendered or has no text.
            Return Regex.Match(Html, "id=""ctl00_uxMessageBox""[^>]*>([^<]*)<").Groups(1).Value
        End Get
    End Property

    Private Shared Function Attribute(tag As String, name As String) As String
        Return Regex.Match(tag, " " & name & "=""([^""]*)""").Groups(1).Value
    End Function
End Class

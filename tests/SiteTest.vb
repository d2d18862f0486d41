<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Starts each test on empty tables with a headless Chromium, against the site that ./start serves.
Public MustInherit Class SiteTest
    Implements IDisposable

    ''' <summary>
    ''' Four levels up from the test binaries, where src/ is found.
    ''' </summary>
    Protected Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../../.."))
    Protected Shared ReadOnly Url As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080")
    ''' <summary>
    ''' The tests use the same database the site is configured with. First throws if Web.config
    ''' lacks the key.
    ''' </summary>
    Private Shared ReadOnly Connection As String = XDocument.Load(Path.Combine(Root, "src/Web.config")).Descendants("add").First(Function(e) e.@key = "MRDConnection").@value
    Protected ReadOnly Driver As ChromeDriver

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with two doctors, two
    ''' patients, and no consultations or check-ins. RESTART IDENTITY makes slno start over.
    ''' </summary>
    Public Sub New()
        Sql("TRUNCATE chart_checkin, op_consultation, patient, doctor RESTART IDENTITY")
        Sql("INSERT INTO doctor VALUES ('D1', 'Asha Menon'), ('D2', 'Ravi Kumar')")
        Sql("INSERT INTO patient VALUES ('0000000123', 'John Doe'), ('0000000456', 'Mary Roe')")
        Dim options As New ChromeOptions With {.BinaryLocation = "/usr/bin/chromium"}
        options.AddArguments("--headless", "--no-sandbox", "--disable-gpu", "--disable-background-networking",
                             "--disable-component-update", "--disable-sync", "--no-first-run")
        ' Keeps all browser console entries so PageScriptTests can read them.
        options.SetLoggingPreference(LogType.Browser, LogLevel.All)
        Driver = New ChromeDriver(ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver"), options)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Driver.Quit()
    End Sub

    Protected Shared Function Sql(ByVal text As String, ByVal ParamArray values() As Object) As Object
        Using con As New NpgsqlConnection(Connection), cmd As New NpgsqlCommand(text, con)
            con.Open()
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("p" & i, values(i))
            Next
            Return cmd.ExecuteScalar()
        End Using
    End Function

    ' Adds a consultation requested the given minutes from now (negative: earlier); returns its SLNO.
    Protected Shared Function Consult(ByVal outlet As String, ByVal minutes As Integer, ByVal doctor As String, ByVal patient As String) As Integer
        ' RETURNING hands the new slno back through ExecuteScalar.
        Return Sql("INSERT INTO op_consultation (outletcode, reqdate, docode, ptno) VALUES (@p0, now() + make_interval(mins => @p1), @p2, @p3) RETURNING slno",
                   outlet, minutes, doctor, patient)
    End Function

    Protected Sub SignIn(ByVal outlet As String)
        Driver.Navigate().GoToUrl(Url & "/Login.aspx")
        Driver.FindElement(By.Id("txtOutlet")).SendKeys(outlet)
        Driver.FindElement(By.Id("btnSignIn")).Click()
        ' Sign-in counts as done once the grid is on the page.
        Wait(Function() Driver.FindElements(By.Id("grdChartList")).Count > 0)
    End Sub

    ' Presses Show and waits until the update panel has drawn the grid again.
    Protected Sub Show()
        ' The grid is taken before the click because the partial postback replaces it, and the old
        ' element going stale is the sign that the new one is drawn.
        Dim grid As IWebElement = Driver.FindElement(By.Id("grdChartList"))
        Driver.FindElement(By.Id("btnShow")).Click()
        Wait(Function() IsStale(grid))
    End Sub

    Protected Function Wait(Of T)(ByVal condition As Func(Of T)) As T
        ' Polls for up to 20 seconds. A Boolean condition must come true, and any other must
        ' return something not Nothing, which is then returned.
        Dim waiter As New WebDriverWait(Driver, TimeSpan.FromSeconds(20))
        waiter.IgnoreExceptionTypes(GetType(NoAlertPresentException), GetType(StaleElementReferenceException))
        Return waiter.Until(Function(d) condition())
    End Function

    Private Shared Function IsStale(ByVal element As IWebElement) As Boolean
        Try
            ' A detached element throws on any read. An attached but disabled one also counts as
            ' stale.
            Return Not element.Enabled
        Catch ex As StaleElementReferenceException
            Return True
        End Try
    End Function

    ' The grid's data rows, each as its cells' text.
    Protected Function Rows() As List(Of String())
        Return Driver.FindElements(By.CssSelector("#grdChartList tr")).
            Select(Function(r) r.FindElements(By.TagName("td")).Select(Function(c) c.Text.Trim()).ToArray()).
            Where(Function(cells) cells.Length > 1).ToList()
    End Function

    ' The patient ID and Requested By of each row.
    Protected Function Listed() As String()
        Return Rows().Select(Function(cells) cells(2) & " " & cells(5)).ToArray()
    End Function

End Class

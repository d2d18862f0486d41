''' <summary>
''' Drives the consultation list in Chromium, signed in as outlet OPA, seeding rows through
''' SiteTest's Consult and Sql and reading the grid back through Listed and Rows. Rows are expected
''' oldest first, each read as its patient ID and the requesting doctor. The tests cover the sign-in
''' redirect, the default window and outlet, the padded patient search and the multiple-visit count.
''' They also cover the row marks, the chart-track overlay, and a query that fails while the grid
''' keeps its earlier rows.
''' </summary>
Public Class ConsultationListTests
    Inherits SiteTest

    <Fact>
    Public Sub SignInListsTheOutletsConsultationsInTheDefaultWindow()
        ' Only the -60 and -120 rows are expected. The -300 and +60 rows fall outside the window
        ' the page opens with, and the OPB row belongs to another outlet.
        Consult("OPA", -60, "D1", "0000000123")
        Consult("OPA", -120, "D2", "0000000456")
        Consult("OPA", -300, "D1", "0000000456")
        Consult("OPA", 60, "D2", "0000000123")
        Consult("OPB", -30, "D1", "0000000123")
        Driver.Navigate().GoToUrl(Url & "/MRD/ConsultationList.aspx")
        ' With no outlet signed in, the list sends the browser to the sign-in page.
        Assert.EndsWith("/Login.aspx", Driver.Url)
        SignIn("OPA")
        Assert.Equal({"0000000456 Ravi Kumar", "0000000123 Asha Menon"}, Listed())
    End Sub

    <Fact>
    Public Sub SearchByPatientIdShowsTheStoredNumberAndItsConsultations()
        Consult("OPA", -60, "D1", "0000000123")
        Consult("OPA", -90, "D2", "0000000456")
        Consult("OPA", -120, "D2", "0000000123")
        SignIn("OPA")
        Driver.FindElement(By.Id("txtptno")).SendKeys("123")
        Show()
        ' The typed 123 is expected back padded to ten digits, the form in which patient numbers
        ' are stored.
        Assert.Equal("0000000123", Driver.FindElement(By.Id("txtptno")).GetAttribute("value"))
        Assert.Equal({"0000000123 Ravi Kumar", "0000000123 Asha Menon"}, Listed())
        Driver.FindElement(By.Id("txtptno")).Clear()
        Driver.FindElement(By.Id("txtptno")).SendKeys("999")
        Show()
        Assert.Empty(Rows())
        ' Without the date filter every date is searched, and the multiple-visit mark counts every visit.
        Driver.ExecuteScript("document.getElementById('ChkDate').checked = false;")
        Driver.FindElement(By.Id("txtptno")).Clear()
        Driver.FindElement(By.Id("txtptno")).SendKeys("456")
        ' The -600 row lies ten hours back, so it can be found only because the date filter is
        ' off. With it, both of 456's rows carry the multiple-visit mark.
        Consult("OPA", -600, "D1", "0000000456")
        Show()
        Assert.Equal(2, Driver.FindElements(By.CssSelector("#grdChartList img[title='Multiple visit']")).Count)
    End Sub

    <Fact>
    Public Sub RowsShowTheTokenAndInfoMarks()
        Dim marked As Integer = Consult("OPA", -60, "D1", "0000000123")
        Consult("OPA", -90, "D2", "0000000456")
        Consult("OPA", -120, "D2", "0000000123")
        Sql("UPDATE op_consultation SET opc_token_chk = 'Y', token = 7, tslno = 31, bk_slno = 5, refdocode = 'D2', mlc = 'Y', emergency = 'Y'," &
            " visitcancel = 'Y', pattype = 'N', ptc_scanned = 'Y' WHERE slno = @p0", marked)
        Sql("UPDATE op_consultation SET token = 8, tslno = 42 WHERE slno <> @p0", marked)
        SignIn("OPA")
        Dim cells As List(Of String()) = Rows()
        ' The rows run -120, -90, -60, so the marked row is last. It is expected to show its token
        ' 7, and the others their tslno 42.
        Assert.Equal({"42", "42", "7"}, cells.Select(Function(c) c(7)).ToArray())
        Dim marks = Driver.FindElements(By.CssSelector("#grdChartList tr")).Skip(1).
            Select(Function(r) String.Join(",", r.FindElements(By.CssSelector("td:nth-child(9) img")).Select(Function(i) i.GetAttribute("title").Trim())) & " " & r.FindElements(By.TagName("td"))(8).Text.Trim()).ToArray()
        ' Patient 123 has two visits, so its first row carries the multiple-visit mark while 456's
        ' single row does not. The fully flagged row shows every image, followed by its text.
        Assert.Equal({"Direct Visit,Multiple visit ", "Direct Visit ", "Appointment,Emergency,Visit Cancelled,Multiple visit,New Patient,Scanned File Cross MLC"}, marks)
    End Sub

    <Fact>
    Public Sub TheTrackIconShowsTheChartsMovementsInTheOverlay()
        Dim tracked As Integer = Consult("OPA", -60, "D1", "0000000123")
        Consult("OPA", -90, "D2", "0000000123")
        Dim other As Integer = Consult("OPB", -60, "D1", "0000000123")
        Sql("INSERT INTO chart_checkin VALUES ('CK1', '0000000123', @p0, now() - interval '10 minutes', 'Clinic 2')," &
            " ('CK1', '0000000123', @p0, now() - interval '50 minutes', 'Records room'), ('CK2', '0000000123', @p1, now(), 'Ward 5')", tracked, other)
        SignIn("OPA")
        Dim icons = Driver.FindElements(By.CssSelector("#grdChartList tr")).Skip(1).Select(Function(r) r.FindElements(By.ClassName("track")).Count).ToArray()
        ' Only the tracked consultation has a check-in, and it is listed second, after the -90
        ' row.
        Assert.Equal({0, 1}, icons)
        Driver.FindElement(By.ClassName("track")).Click()
        Wait(Function() Driver.FindElement(By.Id("divchartmove")).Displayed)
        Driver.SwitchTo().Frame(Driver.FindElement(By.Id("iFrameGraphPage")))
        ' Only CK1's moves appear, oldest first: the 50-minute-old move comes before the
        ' 10-minute-old one, and CK2's is left out.
        Assert.Equal({"Records room", "Clinic 2"}, Driver.FindElements(By.CssSelector("#grdMovement td:last-child")).Select(Function(c) c.Text.Trim()).ToArray())
    End Sub

    <Fact>
    Public Sub AFailedQueryIsLoggedAndTheGridKeepsItsRows()
        Consult("OPA", -60, "D1", "0000000123")
        SignIn("OPA")
        Dim log As String = Path.Combine(Root, "src/App_Data/Error.log")
        ' Only bytes written after this length are searched, so an earlier log entry cannot make
        ' the check pass.
        Dim before As Long = If(File.Exists(log), New FileInfo(log).Length, 0)
        Sql("ALTER TABLE op_consultation RENAME TO op_consultation_away")
        Try
            Show()
        Finally
            ' Restoring the table in Finally keeps it for the later tests even when Show throws.
            Sql("ALTER TABLE op_consultation_away RENAME TO op_consultation")
        End Try
        Assert.Equal({"0000000123 Asha Menon"}, Listed())
        Assert.Contains("op_consultation", File.ReadAllText(log).Substring(CInt(before)))
    End Sub

End Class

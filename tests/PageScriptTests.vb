''' <summary>
''' Checks the list page's browser-side behaviour in Chromium: the grid turning into a DataTable
''' without console errors, the date-time picker and its blank-date alert, the doctor look-up, and
''' the Close button. Pick works the picker by clicking its day cell and then its hour cell. All
''' waiting goes through SiteTest's Wait.
''' </summary>
Public Class PageScriptTests
    Inherits SiteTest

    <Fact>
    Public Sub PageOpensWithoutErrorsAndTheGridBecomesADataTable()
        Consult("OPA", -60, "D1", "0000000123")
        SignIn("OPA")
        Wait(Function() Driver.FindElements(By.CssSelector(".dataTables_wrapper #grdChartList")).Count > 0)
        ' Severe console entries fail the test, except one about a missing favicon.
        Assert.Empty(Driver.Manage().Logs.GetLog(LogType.Browser).Where(Function(entry) entry.Level = LogLevel.Severe AndAlso Not entry.Message.Contains("/favicon.ico")))
    End Sub

    <Fact>
    Public Sub DatesPickedWithThePickerListTheirConsultationsAndABlankFromIsRefused()
        Dim day As Date = Date.Today.AddDays(-3)
        For Each hour As Integer In {10, 14, 20}
            ' Gives the minutes from now to that hour of the day, which CInt rounds. The
            ' database's now() is assumed to run on the same clock.
            Consult("OPA", CInt((day.AddHours(hour) - Date.Now).TotalMinutes), If(hour = 14, "D2", "D1"), "0000000123")
        Next
        Consult("OPA", -60, "D1", "0000000456")
        SignIn("OPA")
        Pick("txtReqFrom", day.AddHours(9))
        Pick("txtReqTo", day.AddHours(15))
        Assert.Equal(day.AddHours(9).ToString("dd/MM/yyyy hh:mm tt", Globalization.CultureInfo.InvariantCulture), Driver.FindElement(By.Id("txtReqFrom")).GetAttribute("value"))
        Show()
        ' Only the 10:00 and 14:00 visits lie between 09:00 and 15:00. The 20:00 visit and the
        ' recent 456 visit fall outside.
        Assert.Equal({"0000000123 Asha Menon", "0000000123 Ravi Kumar"}, Listed())
        Driver.ExecuteScript("$('#txtReqFrom').val('')")
        Driver.FindElement(By.Id("btnShow")).Click()
        Dim warning As IAlert = Wait(Function() Driver.SwitchTo().Alert())
        Assert.Equal("From date cannot be blank", warning.Text)
        warning.Accept()
        ' Once the alert is dismissed, the grid is expected to end up with no rows.
        Wait(Function() Rows().Count = 0)
    End Sub

    ' Opens the box's date-time picker and picks the day, then the hour.
    Private Sub Pick(ByVal box As String, ByVal time As Date)
        Driver.FindElement(By.Id(box)).Click()
        Dim picker As IWebElement = Wait(Function() Driver.FindElements(By.CssSelector(".xdsoft_datetimepicker")).FirstOrDefault(Function(p) p.Displayed))
        ' The picker numbers months from zero, hence Month - 1.
        Dim day As String = String.Format("td[data-date='{0}'][data-month='{1}'][data-year='{2}']", time.Day, time.Month - 1, time.Year)
        ' The loop only pages back, so the time must not be later than the month the picker opens
        ' on.
        While picker.FindElements(By.CssSelector(day)).Count = 0
            picker.FindElement(By.CssSelector(".xdsoft_prev")).Click()
        End While
        ' The picker redraws its days and hours after each click, so a click is tried again on the redrawn element.
        For Each target As String In {day, ".xdsoft_time[data-hour='" & time.Hour & "']"}
            ' Wait repeats the click while the element is stale. The script returns true, so Until
            ' stops at the first click that lands.
            Wait(Function() Driver.ExecuteScript("arguments[0].click(); return true", picker.FindElement(By.CssSelector(target))))
        Next
    End Sub

    <Fact>
    Public Sub APickedDoctorFiltersTheListUntilTheDoctorIsEmptied()
        Consult("OPA", -60, "D1", "0000000123")
        Consult("OPA", -90, "D2", "0000000456")
        SignIn("OPA")
        Driver.FindElement(By.Id("txtDoctor")).SendKeys("avi")
        ' SingleOrDefault stays Nothing while the list is empty, so Wait polls until exactly one
        ' doctor is offered.
        Wait(Function() Driver.FindElements(By.CssSelector("#doctorlist li")).SingleOrDefault()).Click()
        Assert.Equal("Ravi Kumar", Driver.FindElement(By.Id("txtDoctor")).GetAttribute("value"))
        Show()
        Assert.Equal({"0000000456 Ravi Kumar"}, Listed())
        Driver.FindElement(By.Id("txtDoctor")).SendKeys(Keys.Control & "a" & Keys.Backspace)
        Show()
        Assert.Equal({"0000000456 Ravi Kumar", "0000000123 Asha Menon"}, Listed())
    End Sub

    <Fact>
    Public Sub CloseClosesTheListsWindow()
        SignIn("OPA")
        ' The window is opened by script because browsers let script close only windows that
        ' script opened.
        Driver.ExecuteScript("window.open(arguments[0], 'list')", Url & "/MRD/ConsultationList.aspx")
        Driver.SwitchTo().Window(Driver.WindowHandles.Last())
        Wait(Function() Driver.FindElements(By.Id("btnwindowClose")).Count > 0)
        Driver.FindElement(By.Id("btnwindowClose")).Click()
        Driver.SwitchTo().Window(Driver.WindowHandles.First())
        Wait(Function() Driver.WindowHandles.Count = 1)
    End Sub

End Class

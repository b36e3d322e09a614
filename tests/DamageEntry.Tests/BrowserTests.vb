Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome
Imports OpenQA.Selenium.Support.UI

''' <summary>The page in headless Chromium (Debian's chromium and chromedriver), with its client script.</summary>
Public Class BrowserTests
    Implements IDisposable
    ''' <summary>
    ''' Holds one Chromium session per test class instance. xUnit builds a new instance for each
    ''' test, so every test starts with a fresh browser and Dispose closes it.
    ''' </summary>
    ReadOnly _driver As ChromeDriver

    Public Sub New()
        ' Uses fixed paths to the Debian chromium binary and its chromedriver, so the tests cannot
        ' start where either is missing.
        Dim _options As New ChromeOptions With {.BinaryLocation = "/usr/bin/chromium"}
        _options.AddArguments("--headless", "--no-sandbox", "--disable-gpu", "--disable-quic", "--no-first-run", "--disable-background-networking",
                              "--disable-component-update", "--disable-sync", "--window-size=1400,1000")
        ' Browser console logging at every level is what lets Dispose inspect script errors after
        ' each test.
        _options.SetLoggingPreference(LogType.Browser, LogLevel.All)
        _driver = New ChromeDriver(ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver"), _options)
    End Sub

    ''' <summary>
    ''' Signs in through the site's sign-in form, which returns to the page. It then waits until the
    ''' entry number box exists and jQuery has no request running, so any startup message is already
    ''' on the page.
    ''' </summary>
    Sub SignIn(Optional outlet As String = "OP01")
        _driver.Navigate().GoToUrl(SiteClient.BaseUrl & SiteClient.PagePath)
        _driver.FindElement(By.CssSelector("select[name=Outlet] option[value='" & outlet & "']")).Click()
        _driver.FindElement(By.CssSelector("input[type=submit]")).Click()
        WaitFor(Function() _driver.FindElements(By.Id("txt_sl")).Count = 1 AndAlso MonthChecked())
    End Sub

    ''' <summary>
    ''' Returns True once jQuery's count of active ajax requests is zero. SignIn relies on it to
    ''' know the page's startup requests have finished.
    ''' </summary>
    Function MonthChecked() As Boolean
        Return _driver.ExecuteScript("return $.active == 0") = True
    End Function

    ''' <summary>
    ''' Polls the condition for up to 15 seconds and throws a timeout exception, failing the test,
    ''' if it never holds.
    ''' </summary>
    Sub WaitFor(condition As Func(Of Boolean))
        Call New WebDriverWait(_driver, TimeSpan.FromSeconds(15)).Until(Function(d) condition())
    End Sub

    ''' <summary>
    ''' Finds an entry-row control by an id ending in an underscore plus the name, since the grid
    ''' gives the control a generated prefix. If several ids end alike, the first match wins.
    ''' </summary>
    Function Entry(name As String) As IWebElement
        Return _driver.FindElement(By.CssSelector("[id$='_" & name & "']"))
    End Function

    ''' <summary>
    ''' Counts the hidden item-code fields, one per grid line, so the result is the number of lines.
    ''' </summary>
    Function Lines() As Integer
        Return _driver.FindElements(By.CssSelector("[id*='_hdnMedCode']")).Count
    End Function

    Sub ClickButton(text As String)
        _driver.FindElement(By.XPath("//button[text()='" & text & "']")).Click()
    End Sub

    Function Message() As String
        Return _driver.FindElement(By.Id("divMsg")).Text
    End Function

    ''' <summary>
    ''' Adds a line the way a user would. The count is taken first so that the final wait looks for
    ''' exactly one more line, not just any line.
    ''' </summary>
    Sub AddLine(code As String, qty As String)
        Dim _count = Lines()
        ' Pressing Enter in the code box brings up the batch pop-up list, and the first row of
        ' that list is the one picked.
        Entry("txt_ItemAlias").SendKeys(code & Keys.Enter)
        WaitFor(Function() _driver.FindElements(By.CssSelector("#tblIpList tbody tr")).Count > 0)
        _driver.FindElement(By.CssSelector("#tblIpList tbody tr")).Click()
        Entry("txt_IssueQty").SendKeys(qty)
        Entry("StoreReqImagebtnAdd").Click()
        WaitFor(Function() Lines() = _count + 1)
    End Sub

    ''' <summary>
    ''' Always saves one line of PCM with quantity 2 and the given description. It returns the
    ''' number read before saving, because a successful save moves the box on to the next number.
    ''' </summary>
    Function SaveEntry(description As String) As String
        AddLine("PCM", "2")
        Dim _dmNo = _driver.FindElement(By.Id("txt_sl")).GetAttribute("value")
        _driver.FindElement(By.Id("txt_desc")).SendKeys(description)
        _driver.FindElement(By.Id("SaveButton")).Click()
        ' The Yes button of the print question appears only after the save, so its presence marks
        ' the save's end.
        WaitFor(Function() _driver.FindElements(By.XPath("//button[text()='Yes']")).Count = 1)
        Return _dmNo
    End Function

    Sub ViewEntry(dmNo As String)
        _driver.FindElement(By.Id("viewList")).Click()
        ' Picks the history row that has a cell whose text equals the number, and clicks that
        ' row's image button.
        _driver.FindElement(By.XPath("//table[@id='idRptrStoreReqHistory']//tr[td[normalize-space()='" & dmNo & "']]//input[@type='image']")).Click()
        ' The cancel button is present only in view mode, so its appearance shows the entry has
        ' opened.
        WaitFor(Function() _driver.FindElements(By.Id("BtnCancel")).Count = 1)
    End Sub

    Function PrintView() As String
        ' The print page opens in an iframe inside a jQuery UI dialog, and its elements can be
        ' reached only after switching into that frame.
        WaitFor(Function() _driver.FindElements(By.CssSelector(".ui-dialog iframe")).Count = 1)
        _driver.SwitchTo().Frame(_driver.FindElement(By.CssSelector(".ui-dialog iframe")))
        ' The wait ends when exactly one of the total span (entry found) or the not-found block is
        ' present.
        WaitFor(Function() _driver.FindElements(By.Id("spnTotal")).Count + _driver.FindElements(By.Id("divNotFound")).Count = 1)
        Dim _text = _driver.FindElement(By.TagName("body")).Text
        ' Switches back so that later lookups search the main page again.
        _driver.SwitchTo().DefaultContent()
        Return _text
    End Function

    <Fact>
    Public Sub PickBatchFromThePopUpAndAddLine()
        SignIn()
        AddLine("AMX", "5")
        ' After the add, the entry row's item name is empty again, and AMX with quantity 5 totals
        ' 30.00, matching the HTTP grid tests.
        Assert.Equal("", Entry("txt_MedList").GetAttribute("value"))
        Assert.Contains("Amoxicillin 250mg Cap", _driver.FindElement(By.Id("tblDeptIssue")).Text)
        Assert.Equal("30.00", _driver.FindElement(By.Id("div_amount")).Text)
    End Sub

    <Fact>
    Public Sub SaveAndAnswerThePrintQuestion()
        SignIn()
        Dim _dmNo = SaveEntry("Broken in transit")
        Assert.Equal("Data Saved Successfully", Message())
        ' Answering Yes to the print question opens the print view, which must hold the saved
        ' number and description.
        ClickButton("Yes")
        Dim _print = PrintView()
        Assert.Contains(_dmNo, _print)
        Assert.Contains("Broken in transit", _print)
    End Sub

    <Fact>
    Public Sub ViewPreviousAndViewTheEntry()
        SignIn()
        Dim _dmNo = SaveEntry("Seal broken")
        ' Answering No declines printing and leaves the page ready for the history list.
        ClickButton("No")
        ViewEntry(_dmNo)
        Assert.Equal(1, Lines())
        Assert.Equal("Seal broken", _driver.FindElement(By.Id("txt_desc")).GetAttribute("value"))
        Assert.True(_driver.FindElement(By.Id("BackButton")).Displayed)
        ' In view mode the add button is hidden and the back button is shown.
        Assert.False(Entry("StoreReqImagebtnAdd").Displayed)
        _driver.FindElement(By.Id("btnPrint")).Click()
        Assert.Contains("Seal broken", PrintView())
    End Sub

    <Fact>
    Public Sub DeleteThroughItsConfirmations()
        SignIn()
        Dim _dmNo = SaveEntry("Mould")
        ClickButton("No")
        ViewEntry(_dmNo)
        ' In view mode, BtnCancel deletes the entry after a Yes confirmation, and the history row
        ' for its number must then be gone.
        _driver.FindElement(By.Id("BtnCancel")).Click()
        WaitFor(Function() _driver.FindElements(By.XPath("//button[text()='Yes']")).Count = 1)
        ClickButton("Yes")
        WaitFor(Function() Message() = "Data deleted successfully")
        Assert.Empty(_driver.FindElements(By.XPath("//table[@id='idRptrStoreReqHistory']//td[normalize-space()='" & _dmNo & "']")))
    End Sub

    <Fact>
    Public Sub ClosedMonthWarnsAndSaveDoesNotPost()
        ' Outlet OP02 has its month closed, so the warning is already shown at sign-in.
        SignIn("OP02")
        Assert.Equal("The month is closed: the entry cannot be saved", Message())
        AddLine("PCM", "1")
        _driver.FindElement(By.Id("txt_desc")).SendKeys("Closed")
        Dim _dmNo = _driver.FindElement(By.Id("txt_sl")).GetAttribute("value")
        _driver.FindElement(By.Id("SaveButton")).Click()
        ' A refused save changes nothing on the page to wait for, so a fixed one-second pause
        ' gives it time. The line staying and the number not moving show that no save happened.
        Threading.Thread.Sleep(1000)
        Assert.Equal(1, Lines())
        Assert.Equal(_dmNo, _driver.FindElement(By.Id("txt_sl")).GetAttribute("value"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The log is read before Quit because the session ends with Quit. Any severe console error
        ' other than a failed resource load fails the test that just ran.
        Dim _errors = _driver.Manage().Logs.GetLog(LogType.Browser).Where(Function(l) l.Level = LogLevel.Severe AndAlso Not l.Message.Contains("Failed to load resource"))
        _driver.Quit()
        Assert.Empty(_errors.Select(Function(l) l.Message))
    End Sub
End Class

Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome
Imports OpenQA.Selenium.Support.UI
Imports Xunit

''' <summary>The page's script in headless Chromium (Debian's chromium and chromedriver).</summary>
Public Class BrowserTests
    <Fact>
    Public Sub SelectAllBoxesAndMessagesWorkInTheBrowser()
        ' E01 gets two bed rights and no OPD or group rights, so the assigned-bed grid should show
        ' exactly two rows.
        EmployeeRightsTests.SetRights("E01", "BD01,BD04", "", "")
        Dim options As New ChromeOptions With {.BinaryLocation = "/usr/bin/chromium"}
        ' A fresh temporary profile folder for each run keeps state from earlier runs out of the
        ' page.
        options.AddArguments("--headless", "--no-sandbox", "--disable-gpu", "--disable-quic", "--no-first-run", "--disable-background-networking",
                             "--disable-component-update", "--disable-sync", "--window-size=1280,1200", "--user-data-dir=" & IO.Directory.CreateTempSubdirectory().FullName)
        Using driver As New ChromeDriver(ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver"), options)
            Dim wait As New WebDriverWait(driver, TimeSpan.FromSeconds(20))
            ' Returns the ticked state of every element matching the selector, in page order, so a
            ' whole grid can be compared at once.
            Dim boxes = Function(css As String) driver.FindElements(By.CssSelector(css)).Select(Function(b) b.Selected).ToArray()
            driver.Navigate().GoToUrl(PageClient.Url)
            ' Changing the list posts back; the wait below is needed because the grid arrives only
            ' after that round trip.
            driver.FindElement(By.CssSelector("#ddlEmployee option[value='E01']")).Click()
            wait.Until(Function(d) boxes(".check input").Length = 2)

            ' The header box of the assigned beds starts ticked, like its rows.
            driver.FindElement(By.CssSelector(".CheckAll")).Click()
            ' So the first click unticks both rows and flips the label, and the second click
            ' restores both.
            Assert.Equal({False, False}, boxes(".check input"))
            Assert.Equal("Select All", driver.FindElement(By.CssSelector("#grdAssBeds th span")).Text)
            driver.FindElement(By.CssSelector(".CheckAll")).Click()
            Assert.Equal({True, True}, boxes(".check input"))
            Assert.Equal("UnSelect All", driver.FindElement(By.CssSelector("#grdAssBeds th span")).Text)

            ' After a second partial postback the bed grid's header box works the same way.
            driver.FindElement(By.CssSelector("#ddlNS option[value='NS1']")).Click()
            ' Station NS1 offers the two Ward A beds that E01 does not hold, A-102 and A-103.
            wait.Until(Function(d) boxes(".checkRooms input").Length = 2)
            ' Unlike the assigned grid, this header starts unticked, so the first click ticks both
            ' rows.
            driver.FindElement(By.CssSelector(".CheckAllRooms")).Click()
            Assert.Equal({True, True}, boxes(".checkRooms input"))
            Assert.Equal("UnSelect All", driver.FindElement(By.CssSelector("#grdBed th span")).Text)
            driver.FindElement(By.CssSelector(".CheckAllRooms")).Click()
            Assert.Equal("Select All", driver.FindElement(By.CssSelector("#grdBed th span")).Text)

            ' Both bed boxes are now unticked, so adding must warn instead of adding anything.
            driver.FindElement(By.Id("Button1")).Click()
            wait.Until(Function(d) d.FindElements(By.Id("divMessages")).Any(Function(m) m.Displayed AndAlso m.Text = "Warning: Beds are not selected."))
        End Using
    End Sub
End Class

Imports System.IO
Imports OpenQA.Selenium
Imports OpenQA.Selenium.Chrome
Imports OpenQA.Selenium.Interactions
Imports OpenQA.Selenium.Support.UI
Imports Xunit

Public Class BlueprintBrowserTests

    ' Draws a PNG of one colour in the browser; returns it as a data URL.
    Private Const MakePng As String =
        "var c = document.createElement('canvas'); c.width = 40; c.height = 20; var x = c.getContext('2d');" &
        "x.fillStyle = arguments[0]; x.fillRect(0, 0, 40, 20); return c.toDataURL();"
    ''' <summary>
    ''' Given a data URL, this decodes its base64 part into a PNG file named b.png; given an empty
    ''' string, it carries only plain text. The paste event bubbles up from whatever element has
    ''' focus.
    ''' </summary>
    Private Const Paste As String =
        "var d = new DataTransfer(); if (arguments[0]) d.items.add(new File([Uint8Array.from(atob(arguments[0].split(',')[1]), " &
        "ch => ch.charCodeAt(0))], 'b.png', {type: 'image/png'})); else d.setData('text/plain', 'text');" &
        "document.activeElement.dispatchEvent(new ClipboardEvent('paste', {clipboardData: d, bubbles: true, cancelable: true}));"
    ''' <summary>
    ''' Reads the middle pixel of the overlay canvas as "r,g,b,a". A one-colour image drawn over the
    ''' centre therefore reads as, for example, "255,0,0,255" for #ff0000.
    ''' </summary>
    Private Const CentrePixel As String =
        "var c = document.querySelector('.w-widget canvas'); return c.getContext('2d').getImageData(c.width / 2, c.height / 2, 1, 1).data.join();"
    Private Const Message As String = "return document.querySelector('.w-widget div').textContent;"

    <Fact>
    Public Sub BlueprintIsPastedOrLoadedOntoTheOverlay()
        Dim options As New ChromeOptions With {.BinaryLocation = "/usr/bin/chromium"}
        options.AddArguments("--headless", "--no-sandbox", "--disable-gpu", "--disable-quic", "--no-first-run", "--disable-background-networking",
                             "--disable-component-update", "--disable-sync", "--window-size=1450,800")
        Using browser As New ChromeDriver(ChromeDriverService.CreateDefaultService("/usr/bin", "chromedriver"), options)
            Dim wait As New WebDriverWait(browser, TimeSpan.FromSeconds(10))
            browser.Navigate().GoToUrl(Server.Address & "/")
            ' The button exists only once the session's first update has been drawn, so the test
            ' waits for it before clicking.
            wait.Until(Function(b) b.FindElements(By.CssSelector("[data-name=cmdLoadBlueprint]")).Count = 1)
            browser.FindElement(By.CssSelector("[data-name=cmdLoadBlueprint]")).Click()
            ' The click moves focus to a textarea, and the Paste script relies on that focused
            ' element as its target.
            wait.Until(Function(b) CStr(browser.ExecuteScript("return document.activeElement.tagName")) = "TEXTAREA")
            Assert.Equal("Paste (Ctrl+V) or right-click to paste/load.", CStr(browser.ExecuteScript(Message)))

            browser.ExecuteScript(Paste, "")
            ' A paste that carries only text leaves the prompt in place.
            Assert.Equal("Paste (Ctrl+V) or right-click to paste/load.", CStr(browser.ExecuteScript(Message)))
            browser.ExecuteScript(Paste, browser.ExecuteScript(MakePng, "#ff0000"))
            ' Drawing happens asynchronously, so the test waits for the red pixel before it checks
            ' that the prompt has been cleared.
            wait.Until(Function(b) CStr(browser.ExecuteScript(CentrePixel)) = "255,0,0,255")
            Assert.Equal("", CStr(browser.ExecuteScript(Message)))

            Dim file = Path.Combine(Path.GetTempPath(), "blueprint.png")
            IO.File.WriteAllBytes(file, Convert.FromBase64String(browser.ExecuteScript(MakePng, "#00ff00").ToString().Split(","c)(1)))
            ' Every input element's click now only sets a flag. The headless browser therefore
            ' never opens a file dialog, yet the test can still see that one was asked for.
            browser.ExecuteScript("HTMLInputElement.prototype.click = function () { window.chooserOpened = true; };")
            Call New Actions(browser).ContextClick(browser.FindElement(By.CssSelector(".w-widget canvas"))).Perform()
            browser.FindElement(By.XPath("//div[@class='w-menu']/div[.='Load image...']")).Click()
            wait.Until(Function(b) CStr(browser.ExecuteScript("return String(window.chooserOpened)")) = "true")
            ' SendKeys with a path sets the file input's file, which the overlay then draws as
            ' green.
            browser.FindElement(By.CssSelector(".w-widget input[type=file]")).SendKeys(file)
            wait.Until(Function(b) CStr(browser.ExecuteScript(CentrePixel)) = "0,255,0,255")
        End Using
    End Sub

End Class

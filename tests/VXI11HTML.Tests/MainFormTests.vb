''' <summary>
''' Each test opens MainForm as the program does and presses its buttons as a user does. Paths that
''' open a MsgBox wait for an answer, so apart from the size limits of Add Selected File they are
''' left to hand runs.
''' </summary>
Public Class MainFormTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance of the test class for each test, so each test gets its own form,
    ''' and Dispose below tears it down.
    ''' </summary>
    Private ReadOnly form As New MainForm()

    Public Sub New()
        ' Showing the form matters because Button.PerformClick only raises Click on a button that
        ' can be selected, and that needs the button visible.
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        ' Clearing VXI11_UNITS makes the next test read vxi11-units.txt beside the program again.
        ' FindServerListsTheUnitsOrSaysWhyNot depends on this to see its four units first.
        Environment.SetEnvironmentVariable("VXI11_UNITS", Nothing)
    End Sub

    ''' <summary>
    ''' A new folder holding the named files, 1536 bytes each, shown through the folder box.
    ''' </summary>
    Private Function Browse(ByVal ParamArray names() As String) As String
        ' A random folder name keeps tests from seeing each other's files. 1536 bytes is 1.5 KB,
        ' so each file adds 1.50 to the load size: one file shows 1.50, three show 4.50 and four
        ' show 6.00.
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        IO.Directory.CreateDirectory(folder)
        For Each name As String In names
            ' A VB array bound is the last index, so Byte(1535) holds 1536 zero bytes.
            IO.File.WriteAllBytes(IO.Path.Combine(folder, name), New Byte(1535) {})
        Next
        ' Setting Dir1.Path re-reads its folder and raises Change. BrowsingShowsTheFolderWebFiles
        ' checks that the current folder and the file box then follow the new path.
        form.Dir1.Path = folder
        Return folder
    End Function

    ''' <summary>
    ''' Makes the stand-in network hold only the given unit lines.
    ''' </summary>
    Private Sub Units(ByVal ParamArray lines() As String)
        Dim file As String = IO.Path.GetTempFileName()
        IO.File.WriteAllLines(file, lines)
        ' ReadUnits reads the named file again at each findVXIserver and initEth488. A new
        ' variable value therefore takes effect on the next click, without rebuilding the form.
        Environment.SetEnvironmentVariable("VXI11_UNITS", file)
    End Sub

    Private Sub Link(ByVal unit As String)
        ' Find Server runs first so the units are read and the combo is filled. The combo's text
        ' then names the unit that Link Server uses, and an empty text gives "No server selected".
        form.cmdFindSrvrs.PerformClick()
        form.combSrvrs.Text = unit
        form.cmdLink.PerformClick()
    End Sub

    ''' <summary>
    ''' Presses button, closes each message box that it opens and returns how many there were.
    ''' </summary>
    Private Function MessageBoxesOf(ByVal button As Button) As Integer
        Dim boxes As Integer
        ' A modal MsgBox runs its own message loop, which still dispatches this Windows Forms
        ' timer's ticks. So while PerformClick is blocked, each tick closes every form other than
        ' the test form and counts it. If no box opens, the click returns before any tick and the
        ' count is 0.
        Using closer As New Timer With {.Interval = 200}
            AddHandler closer.Tick, Sub()
                                        ' ToList copies the open forms first, because closing one
                                        ' changes Application.OpenForms during the loop.
                                        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(shown) shown IsNot form).ToList()
                                            box.Close()
                                            boxes = boxes + 1
                                        Next
                                    End Sub
            closer.Start()
            button.PerformClick()
        End Using
        Return boxes
    End Function

    Private Sub Press(ByVal target As Object, ByVal handler As String)
        ' This raises an event that has no public trigger, such as a double-click or a timer tick.
        ' It calls the protected On handler by name through reflection, and that search also finds
        ' inherited handlers.
        target.GetType().GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(target, New Object() {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub StartShowsTheWindowWithTheUploadButtonsOff()
        Assert.Equal("Contoso VXI-11 HTML File Load Program", form.Text)
        Assert.Equal("Revised 12-23-2019", form.txtRev.Text)
        Assert.True(form.cmdFindSrvrs.Enabled And form.cmdHelp.Enabled And form.cmdExit.Enabled)
        For Each button As Button In {form.cmdLink, form.cmdAddFile, form.cmdAddAll, form.cmdLdList, form.cmdClear, form.cmdLdFlash, form.cmdReboot}
            Assert.False(button.Enabled, button.Name)
        Next
        ' Before anything is added the load size reads "0". After Clear List it reads "0.00", as
        ' ClearListEmptiesTheList shows.
        Assert.Equal("0", form.txtLoadSize.Text)
        Assert.Empty(form.lstFiles.Items)
        Assert.Equal(CurDir(), form.Dir1.Path)
        Assert.Equal(CurDir(), form.fileBox.Path)
    End Sub

    <Fact>
    Public Sub FindServerListsTheUnitsOrSaysWhyNot()
        ' With no VXI11_UNITS set, the units file beside the test output is read, and its four
        ' names fill the combo in this order.
        form.cmdFindSrvrs.PerformClick()
        Assert.Equal({"ctl8065", "ctl9065", "ctl9055gpib", "ctl9055usb"}, form.combSrvrs.Items.Cast(Of String)())
        Assert.Contains("4 servers found", form.txtResults.Text)

        ' The fields are name one, interface gpib0, address 32 and state 1, and the rest of the
        ' line is the reply. With a single unit, its name becomes the combo text.
        Units("one gpib0 32 1 Contoso, 8065, 1, 1.0")
        form.cmdFindSrvrs.PerformClick()
        Assert.Equal("one", form.combSrvrs.Text)

        ' An unreadable units file makes findVXIserver return -1.
        Environment.SetEnvironmentVariable("VXI11_UNITS", "/nonexistent/units.txt")
        form.cmdFindSrvrs.PerformClick()
        Assert.StartsWith("Find Server Error", form.txtError.Text)

        ' A file holding only a comment reads successfully but has no units, so findVXIserver
        ' returns 0 for index 0.
        Units("# no units")
        form.cmdFindSrvrs.PerformClick()
        Assert.Equal("No Servers found", form.txtError.Text)
        form.combSrvrs.Text = ""
        form.cmdLink.PerformClick()
        Assert.StartsWith("No server selected", form.txtError.Text)
    End Sub

    <Theory>
    <InlineData("ctl8065", "Found a Contoso 8065 Server", True)>
    <InlineData("ctl9065", "Found a Contoso 9065 Server", False)>
    <InlineData("ctl9055gpib", "Found a Model 9055", False)>
    <InlineData("ctl9055usb", " 3 instruments found", False)>
    Public Sub LinkIdentifiesEachShippedUnit(ByVal unit As String, ByVal found As String, ByVal is8k As Boolean)
        Link(unit)
        Assert.Contains(found, form.txtResults.Text)
        ' Linking sets exactly one of the two flash flags. Only the 8065 unit sets Flash8kFlg.
        Assert.Equal(is8k, form.Flash8kFlg)
        Assert.Equal(Not is8k, form.Flash9kFlg)
        Assert.True(form.cmdAddFile.Enabled And form.cmdAddAll.Enabled And form.cmdLdList.Enabled And form.cmdClear.Enabled)
        Assert.False(form.txtError.Visible)
    End Sub

    <Theory>
    <InlineData("u gpib0 32 1", "Found an unknown gpib Server")>
    <InlineData("u gpib0 32 1 Contoso, 8100, 1, 1.0", "Found an unknown 8k Contoso Server, Model 8")>
    <InlineData("u inst0 33 0 Contoso, 9055, 1, 1.0", "CAUTION - The 8055/9055 is not active")>
    <InlineData("u inst0 33 2 Contoso, 9055, 1, 1.0", "detected another GPIB Controller")>
    <InlineData("u inst0 33 1 Contoso, 8055, 1, 1.0", "Found a Model 8055")>
    <InlineData("u inst0 33 1 Other, 1234, 1, 1.0", "CAUTION - This is not a Contoso")>
    <InlineData("u inst0 0 1 Contoso, 8055, 1, 1.0", " 1 instruments found")>
    <InlineData("u gpib0-lan-controller 32 1 Contoso, 8065, 1, 1.0", "Found a Contoso 8065 Server")>
    <InlineData("u inst0-lan-controller 33 1 Contoso, 8055, 1, 1.0", "Found a Model 8055")>
    <InlineData("u inst0-lan-controller 33 1 Contoso, 9055, 1, 1.0", "Found a Model 9055")>
    Public Sub LinkReportsEachOtherBranch(ByVal unit As String, ByVal found As String)
        ' Each line differs in one field to reach one branch. With no reply text idnReply returns
        ' 4. State 0 or 2 gives the cautions, and address 0 on inst0 gives the instrument count.
        Units(unit)
        Link("u")
        Assert.Contains(found, form.txtResults.Text)
    End Sub

    <Theory>
    <InlineData("u inst0 0 1 Other reply", "Unable to resolve Model number")>
    <InlineData("u vxi0 0 1 Contoso, 9055, 1, 1.0", "Interface name vxi0")>
    Public Sub LinkRefusesWhatItCannotIdentify(ByVal unit As String, ByVal refusal As String)
        ' A reply with no comma fields, or the interface vxi0, leaves the form unlinked, so Add
        ' Selected File stays off.
        Units(unit)
        Link("u")
        Assert.Contains(refusal, form.txtError.Text)
        Assert.False(form.cmdAddFile.Enabled)
    End Sub

    <Fact>
    Public Sub LinkTakesTheFallbackModelFromTheModelField()
        ' A 9055 reply on a gpib0 interface gives the fallback text with Model 9 and sets the 9k
        ' flag.
        Units("u gpib0 32 1 Contoso, 9055, 1, 1.0")
        Link("u")
        Assert.Contains("Found an unknown 9k Contoso Server, Model 9", form.txtResults.Text)
        Assert.True(form.Flash9kFlg)
        Assert.False(form.Flash8kFlg)
    End Sub

    <Fact>
    Public Sub BrowsingShowsTheFolderWebFiles()
        Dim folder As String = Browse("index.html", "logo.GIF", "style.css", "notes.txt")
        Assert.Equal(folder, CurDir())
        ' notes.txt is left out by the file box pattern. logo.GIF stays because matching ignores
        ' case, and names are sorted ignoring case.
        Assert.Equal({"index.html", "logo.GIF", "style.css"}, form.fileBox.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub DoubleClickShowsANewFile()
        Dim folder As String = Browse("index.html")
        IO.File.WriteAllText(IO.Path.Combine(folder, "new.html"), "")
        IO.Directory.CreateDirectory(IO.Path.Combine(folder, "images"))
        ' Files made after browsing stay hidden until a double-click on the file box refreshes
        ' both boxes. The new images folder then shows in Dir1.
        Assert.DoesNotContain("new.html", form.fileBox.Items.Cast(Of String)())
        Press(form.fileBox, "OnDoubleClick")
        Assert.Contains("new.html", form.fileBox.Items.Cast(Of String)())
        Assert.Contains("images", form.Dir1.Items.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub AddSelectedFileListsItWithItsSize()
        Link("ctl8065")
        Browse("index.html")
        form.fileBox.SelectedIndex = 0
        form.cmdAddFile.PerformClick()
        Assert.Equal({"index.html"}, form.lstFiles.Items.Cast(Of String)())
        Assert.Equal("1.50", form.txtLoadSize.Text)
        Assert.True(form.cmdLdFlash.Enabled)
    End Sub

    <Fact>
    Public Sub AddSelectedFileRefusesNoSelectionLongNamesAndSpaces()
        Link("ctl8065")
        ' The case-insensitive sort puts the 31-character name at row 0 and "my page.html" at row
        ' 1, which sets the order of the refusals below.
        Browse("my page.html", "a_name_of_thirty_one_chars.html")
        form.cmdAddFile.PerformClick()
        Assert.StartsWith("No file selected", form.txtError.Text)
        form.fileBox.SelectedIndex = 0
        form.cmdAddFile.PerformClick()
        Assert.StartsWith("File name is too long", form.txtError.Text)
        form.fileBox.SelectedIndex = 1
        form.cmdAddFile.PerformClick()
        Assert.StartsWith("File name cannot contain spaces", form.txtError.Text)
        Assert.Empty(form.lstFiles.Items)
        ' The load size stays 0 because none of the three refusals adds a file.
        Assert.Equal(0, form.LoadSize)
    End Sub

    <Fact>
    Public Sub AddSelectedFileAllows255KOnA9kUnit()
        Link("ctl9065")
        Dim folder As String = Browse("big.gif")
        ' This rewrites big.gif as 204800 bytes, which is 200 KB. The first add fits on a 9k unit.
        ' A second add would total 400 KB, over the limit the test name gives, so it opens one box
        ' and turns Load Flash off.
        IO.File.WriteAllBytes(IO.Path.Combine(folder, "big.gif"), New Byte(204799) {})
        form.fileBox.SelectedIndex = 0
        Assert.Equal(0, MessageBoxesOf(form.cmdAddFile))
        Assert.True(form.cmdLdFlash.Enabled)
        Assert.Equal(1, MessageBoxesOf(form.cmdAddFile))
        Assert.False(form.cmdLdFlash.Enabled)
    End Sub

    <Fact>
    Public Sub AddAllFilesListsEveryShownFile()
        Link("ctl9065")
        Browse("404.html", "500.html", "index.html", "logo.gif")
        form.cmdAddAll.PerformClick()
        Assert.Equal({"404.html", "500.html", "index.html", "logo.gif"}, form.lstFiles.Items.Cast(Of String)())
        Assert.Equal("6.00", form.txtLoadSize.Text)
    End Sub

    <Fact>
    Public Sub LoadListReadsUserlistAndKeepsTheLinkedModel()
        Link("ctl8065")
        Dim folder As String = Browse("404.html", "500.html", "index.html")
        ' Names are split at commas and line breaks, and the blank line is skipped. The
        ' 31-character name is refused with an error while the other three load: 3 × 1.5 = 4.50.
        IO.File.WriteAllText(IO.Path.Combine(folder, "userlist.txt"), "index.html, 404.html" & vbCrLf & vbCrLf & "a_name_of_thirty_one_chars.html" & vbCrLf & "500.html" & vbCrLf)
        form.cmdLdList.PerformClick()
        Assert.Equal({"index.html", "404.html", "500.html"}, form.lstFiles.Items.Cast(Of String)())
        Assert.Equal("4.50", form.txtLoadSize.Text)
        Assert.StartsWith("File name is too long", form.txtError.Text)
        Assert.True(form.Flash8kFlg)
        Assert.False(form.Flash9kFlg)
    End Sub

    <Fact>
    Public Sub RelinkTotalsOnlyTheListedFilesStillThere()
        Link("ctl9065")
        Dim folder As String = Browse("404.html", "500.html", "index.html")
        form.cmdAddAll.PerformClick()
        ' After 500.html is deleted, re-linking totals only the two listed files still on disk: 2
        ' × 1.5 = 3.00.
        IO.File.Delete(IO.Path.Combine(folder, "500.html"))
        form.cmdLink.PerformClick()
        Assert.Equal("3.00", form.txtLoadSize.Text)
    End Sub

    <Fact>
    Public Sub ClearListEmptiesTheList()
        Link("ctl9065")
        Browse("index.html")
        form.fileBox.SelectedIndex = 0
        form.cmdAddFile.PerformClick()
        form.cmdClear.PerformClick()
        Assert.Empty(form.lstFiles.Items)
        Assert.Equal("0.00", form.txtLoadSize.Text)
    End Sub

    ''' <summary>
    ''' Links to the 8065 and uploads three files; returns the flash folder of the stand-in unit.
    ''' </summary>
    Private Function Upload() As String
        Link("ctl8065")
        Browse("404.html", "500.html", "index.html")
        form.cmdAddAll.PerformClick()
        form.cmdLdFlash.PerformClick()
        ' SaveInFlash writes beside the units file. Since the variable is cleared, that is the
        ' base directory, and it reads the listed names from the folder Browse made current.
        Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "flash", "ctl8065")
    End Function

    <Fact>
    Public Sub UploadSavesTheListInFlash()
        Dim flash As String = Upload()
        Assert.StartsWith("Listed files sucessfully saved in flash", form.txtResults.Text)
        Assert.True(form.cmdReboot.Enabled)
        ' SaveInFlash deletes the unit's previous flash folder before writing, so exactly these
        ' three files remain.
        Assert.Equal({"404.html", "500.html", "index.html"}, IO.Directory.GetFiles(flash).Select(AddressOf IO.Path.GetFileName).OrderBy(Function(name) name))

        form.cmdClear.PerformClick()
        ' Uploading with an emptied list ends in the flash save error.
        form.cmdLdFlash.PerformClick()
        Assert.StartsWith("Webservice flash save error", form.txtError.Text)
    End Sub

    <Fact>
    Public Sub RebootTurnsTheUploadButtonsOff()
        Upload()
        Dim linked As Integer = form.budlink
        form.cmdReboot.PerformClick()
        Assert.Equal(0, form.ErrorCode)
        ' destroy_link returns 4 for a link that isn't open, which proves reboot closed the link.
        Assert.Equal(4, destroy_link(linked))
        For Each button As Button In {form.cmdReboot, form.cmdAddFile, form.cmdAddAll, form.cmdLdFlash, form.cmdClear, form.cmdLdList, form.cmdLink}
            Assert.False(button.Enabled, button.Name)
        Next
        Assert.StartsWith("Find Server and re-link when reboot is complete", form.txtResults.Text)
    End Sub

    <Fact>
    Public Sub ExitReleasesTheLinksAndClosesTheWindow()
        Link("ctl9055usb")
        Dim linked As Integer = form.udlink
        form.cmdExit.PerformClick()
        ' Exit must have destroyed the USB unit's link before the window was disposed.
        Assert.Equal(4, destroy_link(linked))
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub KeepAliveTicksWithoutError()
        Link("ctl9055usb")
        ' Two ticks on one link, then a tick after re-linking to another unit, must all leave
        ' ErrorCode at 0.
        Press(form.Timer2, "OnTick")
        Press(form.Timer2, "OnTick")
        Assert.Equal(0, form.ErrorCode)
        Link("ctl9065")
        Press(form.Timer2, "OnTick")
        Assert.Equal(0, form.ErrorCode)
    End Sub

    <Fact>
    Public Sub HelpFileShipsAndHelpOpensWithoutError()
        Assert.True(IO.File.Exists(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "VXI-11HTML_help.chm")))
        ' HtmlHelp returns 0 instead of throwing when xchm can't start, so the test asks only that
        ' the click raises nothing.
        form.cmdHelp.PerformClick()
    End Sub

    <Fact>
    Public Sub OconvIPSplitsTheAddress()
        Dim address As String = "10.1.2.3"
        form.oconvIP(address)
        ' The four parts of the address fill the first four bytes of the private ip field, and the
        ' fifth stays 0.
        Assert.Equal(New Byte() {10, 1, 2, 3, 0}, GetType(MainForm).GetField("ip", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(form))
    End Sub

    <Fact>
    Public Sub PrepItemPadsA25CharacterNameWithThreeTabs()
        form.PrepItem(New String("x"c, 25), "1.5")
        ' A 25-character name is followed by three tabs and then the size.
        Assert.Equal(New String("x"c, 25) & vbTab & vbTab & vbTab & "1.5", form.Item)
    End Sub
End Class

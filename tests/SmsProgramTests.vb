Imports System.Windows.Forms
Imports NorreLio.Obberen.Common.Settings
Imports NorreLio.RalsaLix
Imports NPOI.SS.UserModel

''' <summary>
''' The SMS program's own screens (002), driven as the program joins them, under Mono with a
''' display (Xvfb). Modal dialogs are answered through UiHelpers.WithDialogs.
''' </summary>
Public Class SmsProgramTests
    Implements IDisposable

    ''' <summary>
    ''' A new GUID per instance keeps each test's files in their own folder, and Dispose deletes the
    ''' folder with everything in it.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "SmsProgramTests-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' xUnit builds a new instance of the class for each test, so every test starts with a fresh
    ''' message form and an empty recipient list.
    ''' </summary>
    Private ReadOnly _sms As New frmSMSMessages

    ''' <summary>
    ''' The folder must exist before any test writes into it. The form is shown so that its controls
    ''' are visible, because Button.PerformClick does nothing on a control that cannot be selected.
    ''' </summary>
    Public Sub New()
        Directory.CreateDirectory(_folder)
        _sms.Show()
    End Sub

    ''' <summary>
    ''' The contacts-file variable is process-wide, so it is cleared here to keep one test's Outlook
    ''' file from reaching later tests in the same run.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        _sms.Dispose()
        Environment.SetEnvironmentVariable("OUTLOOK_CONTACTS_FILE", Nothing)
        Directory.Delete(_folder, True)
    End Sub

    ''' <summary>
    ''' The recipients come back as strings, in the order the list box holds them.
    ''' </summary>
    Private Function Recipients() As String()
        Return _sms.lstRecipients.Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray()
    End Function

    ''' <summary>
    ''' The number is typed first, then Add is clicked, and any dialog handlers are passed to
    ''' WithDialogs in the order given.
    ''' </summary>
    Private Sub AddNumber(ByVal number As String, ParamArray handlers As Action(Of Form)())
        _sms.txtNumber.Text = number
        WithDialogs(Sub() _sms.cmdAdd.PerformClick(), handlers)
    End Sub

    ' ---------------------------------------------------------------- the jobs

    <Fact>
    Public Sub ComposeCountsCharactersAndRecipients()
        _sms.txtMessage.Text = "Meeting at 10"
        ' The label shows the characters left, not the characters used: the 13-character text
        ' leaves 160 − 13 = 147.
        Assert.Equal("147", _sms.lblCharCount.Text)
        AddNumber("0821234567")
        AddNumber("0835551234")
        Assert.Equal({"0821234567", "0835551234"}, Recipients())
        ' The message-count label follows the recipient count, so two added numbers give "2".
        Assert.Equal("2", _sms.lblNumberMessages.Text)
        ' Too short, and with the area digits left blank.
        For Each number As String In {"12345", "   5551234"}
            ' Each rejected number raises a single message box, which is answered OK. The
            ' recipient list is still checked afterwards to be sure neither number was added.
            _sms.txtNumber.Text = number
            Dim shown = WithDialogs(Sub() _sms.cmdAdd.PerformClick(), Answer(DialogResult.OK))
            Assert.Equal({"Number is not complete."}, shown)
        Next
        Assert.Equal(2, Recipients().Length)
        ' Clear empties the list and also resets the message count to "0".
        _sms.cmdClear.PerformClick()
        Assert.Empty(Recipients())
        Assert.Equal("0", _sms.lblNumberMessages.Text)
    End Sub

    <Fact>
    Public Sub MessageIsSavedToAndOpenedFromATextFile()
        Dim saved As String = Path.Combine(_folder, "saved.txt")
        _sms.txtMessage.Text = "Specials this week"
        WithDialogs(Sub() _sms.btnSave.PerformClick(), ChooseFile(saved))
        ' The file must hold exactly the message text, with no trailing line break, because
        ' File.ReadAllText is compared to it directly.
        Assert.Equal("Specials this week", File.ReadAllText(saved))

        ' The text is 200 characters: 150 'a' then 50 'b'. Opening it keeps only the first 160
        ' (all the 'a's and ten 'b's), so the label of characters left reads "0".
        Dim longText As String = New String("a"c, 150) & New String("b"c, 50)
        Dim opened As String = Path.Combine(_folder, "long.txt")
        File.WriteAllText(opened, longText)
        ' The handlers answer the dialogs in the order they appear: the clear warning with OK,
        ' then the file chooser.
        Dim shown = WithDialogs(Sub() _sms.btnOpen.PerformClick(), Answer(DialogResult.OK), ChooseFile(opened))
        Assert.StartsWith("Opening a text file will clear", shown(0))
        Assert.Equal(longText.Substring(0, 160), _sms.txtMessage.Text)
        Assert.Equal("0", _sms.lblCharCount.Text)
    End Sub

    ''' <summary>Picks a cell of the given sheet column in frmSMSExcel, as a click would, and presses OK.</summary>
    Private Shared Function PickColumn(ByVal sheetColumn As Integer) As Action(Of Form)
        ' The handler sets CurrentCell on the grid as a click would. The label must then show the
        ' 1-based column number, so sheet column 1 shows "2".
        Return Sub(f)
                   Dim view As DataGridView = AllControls(f).OfType(Of DataGridView)().Single()
                   view.CurrentCell = view.Rows(1).Cells(sheetColumn)
                   Dim excel As frmSMSExcel = CType(f, frmSMSExcel)
                   Assert.Equal(CStr(sheetColumn + 1), excel.lblColumn.Text)
                   excel.OK_Button.PerformClick()
               End Sub
    End Function

    <Theory>
    <InlineData(".xls")>
    <InlineData(".xlsx")>
    Public Sub RecipientsAreImportedFromAnExcelColumn(ByVal extension As String)
        Dim file As String = Path.Combine(_folder, "contacts" & extension)
        ' CType gives both branches of If the IWorkbook type: HSSF writes the binary .xls format
        ' and XSSF writes .xlsx.
        Dim book As IWorkbook = If(extension = ".xls", CType(New NPOI.HSSF.UserModel.HSSFWorkbook, IWorkbook), New NPOI.XSSF.UserModel.XSSFWorkbook)
        Dim sheet As ISheet = book.CreateSheet("Contacts")
        ' No header row is written. Per the expected result, only two rows survive: "27821234567"
        ' becomes "0821234567" and "(083) 555-1234" becomes "0835551234". "12345" and the 11-digit
        ' "084 111 22223" are dropped.
        Dim data = {({"Ann", "27821234567"}), ({"Bob", "(083) 555-1234"}), ({"Cy", "12345"}), ({"Dee", "084 111 22223"})}
        For r As Integer = 0 To data.Length - 1
            sheet.CreateRow(r).CreateCell(0).SetCellValue(data(r)(0))
            sheet.GetRow(r).CreateCell(1).SetCellValue(data(r)(1))
        Next
        ' The Using block closes the stream before the program opens the workbook.
        Using stream As New FileStream(file, FileMode.Create)
            book.Write(stream)
        End Using

        ' The file chooser comes first, then the column picker; column 1 holds the numbers.
        WithDialogs(Sub() _sms.btnExcel.PerformClick(), ChooseFile(file), PickColumn(1))

        Assert.Equal({"0821234567", "0835551234"}, Recipients())
        Assert.Equal("2", _sms.lblNumberMessages.Text)
    End Sub

    Private Sub UseOutlookContacts(ParamArray lines As String())
        Dim file As String = Path.Combine(_folder, "contacts.txt")
        ' Each line is tab-separated: name, company, then cellphone. A path with no file behind it
        ' produces the Outlook error, as OutlookMissingShowsTheProgramsOwnMessage shows.
        IO.File.WriteAllLines(file, lines)
        Environment.SetEnvironmentVariable("OUTLOOK_CONTACTS_FILE", file)
    End Sub

    <Fact>
    Public Sub RecipientsAreImportedFromTickedOutlookContacts()
        ' A distribution list first, which is not a contact.
        UseOutlookContacts("DistList" & vbTab & "Staff", "Ann" & vbTab & "Acme" & vbTab & "+27 82 123 4567", "Bob" & vbTab & "Beta" & vbTab & "083 555 1234",
                           "Cy" & vbTab & "Corp" & vbTab & "12345", "Dee" & vbTab & "Delta" & vbTab & "")
        ' okStates records whether OK is enabled at four points. The expected result shows OK is
        ' enabled only while at least one row is ticked.
        Dim okStates As New List(Of Boolean)
        Dim pick As Action(Of Form) =
            Sub(f)
                Dim dlg As frmSMSOutlook = CType(f, frmSMSOutlook)
                Assert.Equal(4, dlg.flxContacts.Rows.Count)       ' header + the three with a cellphone
                ' Column 0 holds the tick, columns 1 to 3 the name, company and cellphone. The
                ' number is normalised from "+27 82 123 4567" to "0821234567".
                Assert.Equal({"Ann", "Acme", "0821234567"}, {CStr(dlg.flxContacts(1, 1)), CStr(dlg.flxContacts(1, 2)), CStr(dlg.flxContacts(1, 3))})
                okStates.Add(dlg.cmdOk.Enabled)
                dlg.chkSelectAll.Checked = True
                ' The second recorded state is true only if Select All ticked every data row and
                ' OK became enabled.
                okStates.Add(Enumerable.Range(1, 3).All(Function(r) CBool(dlg.flxContacts(r, 0))) AndAlso dlg.cmdOk.Enabled)
                dlg.chkSelectAll.Checked = False
                okStates.Add(dlg.cmdOk.Enabled)
                ' The rows are ticked through the grid indexer rather than through Select All.
                ' Rows 1 and 3 are the first and third contacts with a cellphone.
                dlg.flxContacts(1, 0) = True
                dlg.flxContacts(3, 0) = True
                okStates.Add(dlg.cmdOk.Enabled)
                dlg.cmdOk.PerformClick()
            End Sub

        WithDialogs(Sub() _sms.btnOutlook.PerformClick(), pick)

        Assert.Equal({False, True, False, True}, okStates)
        Assert.Equal({"0821234567"}, Recipients())       ' Cy's 12345 is ticked but not 10 digits
    End Sub

    <Fact>
    Public Sub AboutShowsTheProgramAndLibraryVersions()
        ' This main window is separate from the SMS form. It is disposed in Finally, so a failed
        ' assertion inside the handler does not leave it open.
        Dim main As New frmMain
        Dim rows As New List(Of String)
        Dim version As String = ""
        main.Show()
        Try
            WithDialogs(Sub() main.btnAbout.PerformClick(),
                        Sub(f)
                            Dim about As frmSplashAbout = CType(f, frmSplashAbout)
                            version = about.lblVersion.Text
                            ' Only the second column of each library row is kept, which is the
                            ' version text the test compares.
                            rows.AddRange(about.lvwLib.Items.Cast(Of ListViewItem)().Select(Function(i) i.SubItems(1).Text))
                            ' Closing the About box ends its modal loop, so the About click can
                            ' return.
                            f.Close()
                        End Sub)
        Finally
            main.Dispose()
        End Try
        ' The label must show the assembly's full four-part version string.
        Assert.Equal(GetType(frmMain).Assembly.GetName().Version.ToString(), version)
        ' The libraries are read beside the running program (Application.StartupPath).
        Dim expected = {"PallComLibDB.dll", "PallComLibSt.dll", "ObberenUpdater.exe"}.Select(
            Function(name)
                Dim file As String = Path.Combine(Application.StartupPath, name)
                If Not IO.File.Exists(file) Then Return "Not Found"
                Dim info = System.Diagnostics.FileVersionInfo.GetVersionInfo(file)
                ' Library versions use three parts only, major.minor.build, or "Not Found" when
                ' the file is absent beside the program.
                Return info.FileMajorPart & "." & info.FileMinorPart & "." & info.FileBuildPart
            End Function)
        ' The rows must match the three names in this order.
        Assert.Equal(expected, rows)
    End Sub

    ''' <summary>Shows ex in the program's error dialog; returns its caption, title, message, advice and report button.</summary>
    Private Function ErrorDialogFor(ByVal ex As Exception) As Object()
        ' seen stays Nothing if no dialog is ever handled.
        Dim seen As Object() = Nothing
        Dim owner As Form = _sms
        WithDialogs(Sub() mSystemVariables.ErrorDialog.Show(ex, owner),
                    Sub(f)
                        Dim dlg As frmErrorDialog = CType(f, frmErrorDialog)
                        ' The order of this array is fixed: 0 caption, 1 title, 2 message, 3
                        ' advice, 4 report button visibility.
                        ' ErrorDialogPicksItsBranchByExceptionType indexes into it.
                        seen = {dlg.Text, dlg.lblErrorTitle.Text, dlg.lblErrorMessage.Text, dlg.txtErrorResolve.Text, dlg.cmdReport.Visible}
                        ' Cancel closes the dialog so that ErrorDialog.Show returns.
                        dlg.Cancel_Button.PerformClick()
                    End Sub)
        Return seen
    End Function

    <Fact>
    Public Sub ErrorReportStartsFromAndSavesTheReportChoices()
        Dim choices As New clGlobalSet(clGlobalSet.ObberenApplication.SMS2012)
        choices.ErrorSendProductKey = True
        choices.ErrorContactEmail = "old@example.com"
        ' The choices are saved before the error is shown, so the report form has to start from
        ' these stored values.
        choices.SaveSettings()
        Dim shownWith As Object() = Nothing
        Dim owner As Form = _sms
        Dim fillIn As Action(Of Form) =
            Sub(f)
                Dim report As frmErrorReport = CType(f, frmErrorReport)
                shownWith = {report.chkSendKey.Checked, report.txtEmail.Text}
                report.chkSendKey.Checked = False
                report.txtEmail.Text = "new@example.com"
                report.OK_Button.PerformClick()
            End Sub
        WithDialogs(Sub() mSystemVariables.ErrorDialog.Show(New Exception("Something else"), owner),
                    Sub(f)
                        ' The error dialog may or may not close itself after Report. If it is
                        ' still visible, it is cancelled so the call can return. The handlers
                        ' cover the dialogs in order: error dialog, report form, then the final
                        ' message box.
                        CType(f, frmErrorDialog).cmdReport.PerformClick()
                        If f.Visible Then CType(f, frmErrorDialog).Cancel_Button.PerformClick()
                    End Sub,
                    fillIn,
                    Answer(DialogResult.OK))            ' sent, or could not be sent
        Assert.Equal({True, "old@example.com"}, shownWith)
        Dim saved As New clGlobalSet(clGlobalSet.ObberenApplication.SMS2012)
        ' ErrorContactMe is never set by the test, yet it is expected True after the report was
        ' sent with a contact address.
        Assert.Equal({False, True, "new@example.com"}, {saved.ErrorSendProductKey, saved.ErrorContactMe, saved.ErrorContactEmail})
    End Sub

    <Fact>
    Public Sub MainWindowRestoresAndSavesItsSizeAndState()
        Dim saved As New clGlobalSet(clGlobalSet.ObberenApplication.SMS2012)
        saved.MainWidth = 700
        saved.MainHeight = 500
        saved.MainState = 0       ' (a window manager is needed for the other states; Xvfb has none)
        ' The settings are saved before frmMain is built, so that showing it restores them.
        saved.SaveSettings()
        Dim main As New frmMain
        main.Show()
        Assert.Equal(New System.Drawing.Size(700, 500), main.Size)
        main.Size = New System.Drawing.Size(820, 610)
        ' Closing the window stores its new size. A fresh settings object then reads the stored
        ' values back.
        main.Close()
        main.Dispose()
        Dim read As New clGlobalSet(clGlobalSet.ObberenApplication.SMS2012)
        Assert.Equal({820, 610, 0}, {read.MainWidth, read.MainHeight, read.MainState})
    End Sub

    ' ------------------------------------------------------- the rules they rest on

    <Fact>
    Public Sub OutlookMissingShowsTheProgramsOwnMessage()
        ' The path points inside the test folder to a file that is never created.
        Environment.SetEnvironmentVariable("OUTLOOK_CONTACTS_FILE", Path.Combine(_folder, "none.txt"))
        Dim shown = WithDialogs(Sub() _sms.btnOutlook.PerformClick(), Answer(DialogResult.OK))
        Assert.StartsWith("Error connecting to Outlook.", shown(0))
        Assert.Empty(Recipients())
    End Sub

    <Fact>
    Public Sub OpeningIsCancelledWhenTheUserKeepsTheMessage()
        _sms.txtMessage.Text = "keep me"
        ' Only the clear warning is answered. With Cancel no file chooser is expected, and the
        ' text is kept.
        WithDialogs(Sub() _sms.btnOpen.PerformClick(), Answer(DialogResult.Cancel))
        Assert.Equal("keep me", _sms.txtMessage.Text)
    End Sub

    <Fact>
    Public Sub SavingNeedsAMessageAndAsksBeforeOverwriting()
        ' With an empty message, Save shows only the refusal; no file chooser follows.
        Dim shown = WithDialogs(Sub() _sms.btnSave.PerformClick(), Answer(DialogResult.OK))
        Assert.Equal({"Cannot save, no message is present."}, shown)

        Dim file As String = Path.Combine(_folder, "old.txt")
        IO.File.WriteAllText(file, "old text")
        _sms.txtMessage.Text = "new text"
        shown = WithDialogs(Sub() _sms.btnSave.PerformClick(), ChooseFile(file), Answer(DialogResult.No))
        ' The overwrite question is the second entry shown, after the file chooser step.
        Assert.Equal("File exists. Would you like to overwrite it?", shown(1))
        Assert.Equal("old text", IO.File.ReadAllText(file))
        ' Saving to the same file again and answering Yes replaces the old text.
        WithDialogs(Sub() _sms.btnSave.PerformClick(), ChooseFile(file), Answer(DialogResult.Yes))
        Assert.Equal("new text", IO.File.ReadAllText(file))
    End Sub

    <Theory>
    <InlineData("InvalidUserOperation", "Operation Could Not be Completed", "Invalid Operation", False)>
    <InlineData("FileNotFound", "An Error has been Detected", "File Not Found", False)>
    <InlineData("Web", "An Error has been Detected", "Server Error", False)>
    <InlineData("Other", "An Error has been Detected", "General Error", True)>
    Public Sub ErrorDialogPicksItsBranchByExceptionType(ByVal kind As String, ByVal caption As String, ByVal title As String, ByVal canReport As Boolean)
        Dim ex As Exception
        Select Case kind
            Case "InvalidUserOperation" : ex = New InvalidUserOperationException("Please select a NAME field.")
            Case "FileNotFound" : ex = New FileNotFoundException("Could not find the file.")
            Case "Web" : ex = New Net.WebException("Unable to connect to the remote server")
            Case Else : ex = New Exception("Something else")
        End Select
        Dim seen As Object() = ErrorDialogFor(ex)
        ' The message is the exception's own text, unchanged. Per the cases, only the general
        ' branch leaves the report button visible.
        Assert.Equal({caption, title, ex.Message, canReport}, {seen(0), seen(1), seen(2), seen(4)})
        ' Every branch gives some advice text, whatever it says.
        Assert.NotEmpty(CStr(seen(3)))
    End Sub

End Class

''' <summary>
''' The SMS program started as a user starts it, mono bin/ObberenSMS.exe on the tests' display;
''' its windows are seen and clicked through xdotool.
''' </summary>
Public Class SmsProgramStartTests
    Implements IDisposable

    ''' <summary>
    ''' Tests run from a folder below bin, so the program is looked for one level up.
    ''' </summary>
    Private ReadOnly _bin As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ".."))
    ''' <summary>
    ''' Field initialisers run in declaration order, so the window list is taken before the program
    ''' starts, and only later windows count as new.
    ''' </summary>
    Private ReadOnly _before As String() = XDoTool("search --onlyvisible --maxdepth 1 --name .*")
    ''' <summary>
    ''' The path is quoted for mono so that a folder with spaces stays one argument. UseShellExecute
    ''' False starts mono directly.
    ''' </summary>
    Private ReadOnly _program As Diagnostics.Process = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("mono", """" & Path.Combine(_bin, "ObberenSMS.exe") & """") With {.UseShellExecute = False})

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The program is killed because the tests never close its windows themselves.
        _program.Kill()
        _program.Dispose()
    End Sub

    ''' <summary>Runs xdotool; returns the lines it prints.</summary>
    Private Shared Function XDoTool(ByVal args As String) As String()
        ' Standard output can be redirected only with UseShellExecute False. Reading it all before
        ' WaitForExit keeps a full pipe from blocking both processes.
        Using p As Diagnostics.Process = Diagnostics.Process.Start(New Diagnostics.ProcessStartInfo("xdotool", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            ' With no output, this gives an empty array, because empty pieces are dropped.
            Dim lines As String() = p.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            p.WaitForExit()
            Return lines
        End Using
    End Function

    <Fact>
    Public Sub ProgramShowsTheSplashThenTheMainWindow()
        ' Each new window on show, by its title, or by its size when it has none.
        Dim seen As New List(Of String)
        ' The expected title comes from a new, never-shown main form.
        Dim main As String = New frmMain().Text
        ' The loop polls up to 100 times at 100 ms intervals, stopping once the main window's
        ' title is seen.
        For i As Integer = 1 To 100
            For Each id As String In XDoTool("search --onlyvisible --maxdepth 1 --name .*").Except(_before)
                ' FirstOrDefault gives Nothing when xdotool prints no name for the window.
                Dim name As String = XDoTool("getwindowname " & id).FirstOrDefault()
                ' An untitled window is named by its size: the WIDTH and HEIGHT lines joined by
                ' "x", for example "400x300".
                If name Is Nothing Then name = String.Join("x", XDoTool("getwindowgeometry --shell " & id).Where(Function(l) l.StartsWith("WIDTH=") OrElse l.StartsWith("HEIGHT=")).Select(Function(l) l.Split("="c)(1)))
                ' (a window that closed in between has neither)
                If name <> "" AndAlso Not seen.Contains(name) Then seen.Add(name)
            Next
            If seen.Contains(main) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        ' The splash screen is matched by its client size. The list must hold exactly the splash,
        ' then the main window, and nothing else.
        Dim splash As System.Drawing.Size = New frmSplash().ClientSize
        Assert.Equal({splash.Width & "x" & splash.Height, main}, seen)
    End Sub

    <Fact>
    Public Sub CheckForUpdatesStartsTheUpdaterBesideTheProgram()
        ' The probe form is used only to work out the button's centre and the window title. The
        ' click is placed relative to window %1, the first match of the search that comes before
        ' it in the same xdotool call.
        Dim probe As New frmMain
        probe.Show()
        Dim button As System.Drawing.Rectangle = probe.btnUpdates.Bounds
        Dim click As String = " mousemove --window %1 " & (probe.ToolStrip1.Left + button.Left + button.Width \ 2) & " " & (probe.ToolStrip1.Top + button.Top + button.Height \ 2) & " click 1"
        ' The anchors make the title match whole, so windows whose titles merely contain it are
        ' not picked.
        Dim search As String = "search --onlyvisible --name ""^" & probe.Text & "$"""
        probe.Dispose()
        ' Until its queue runs, the probe's window stays on screen over the program's and takes the clicks.
        Application.DoEvents()
        Dim updater As String = Nothing
        Dim updaterIds As New List(Of Integer)
        Dim findUpdaters = Sub()
                               ' Every process listed in /proc is checked. cmdline separates
                               ' arguments with NUL characters, which are turned into spaces here,
                               ' and an IOException is ignored because a process can end mid-scan.
                               For Each d As String In Directory.GetDirectories("/proc")
                                   Dim line As String = ""
                                   Try
                                       line = File.ReadAllText(Path.Combine(d, "cmdline")).Replace(ChrW(0), " ").Trim()
                                   Catch ex As IOException
                                   End Try
                                   ' Each updater process id is recorded once. updater keeps the
                                   ' command line of the last new one found.
                                   If line.Contains("ObberenUpdater.exe") AndAlso Not updaterIds.Contains(CInt(Path.GetFileName(d))) Then updater = line : updaterIds.Add(CInt(Path.GetFileName(d)))
                               Next
                           End Sub
        ' The click finds no button until the main window is up.
        For i As Integer = 1 To 100
            XDoTool(search & click)
            Threading.Thread.Sleep(200)
            findUpdaters()
            If updater IsNot Nothing Then Exit For
        Next
        ' A click just before the updater showed may have started a second one; each is stopped, as one left holds the run's output open.
        Threading.Thread.Sleep(1500)
        findUpdaters()
        For Each id As Integer In updaterIds
            Diagnostics.Process.GetProcessById(id).Kill()
        Next
        ' The updater must be started from the program's folder, with the arguments 5, the
        ' assembly's build number and 20.
        Assert.EndsWith(Path.Combine(_bin, "ObberenUpdater.exe") & " 5 " & GetType(frmMain).Assembly.GetName().Version.Build & " 20", updater)
    End Sub

End Class

Imports System.Windows.Forms
Imports NorreLio.ObberenUpdater

''' <summary>
''' The updater's jobs: ObberenUpdater.exe's start (mMain.Main with its command line "product build
''' dbVersion") against the web service stand-in that run-tests.sh starts on 127.0.0.1:8731 with a
''' fresh copy of its data folder (OBBEREN_WEBSERVICES_DATA). Its windows are answered
''' through UiHelpers.WithDialogs.
''' </summary>
Public Class UpdaterTests

    ''' <summary>
    ''' The variable is read again on each use, so any test that reaches the data folder stops with
    ''' this message when the tests were not started through run-tests.sh.
    ''' </summary>
    Private Shared ReadOnly Property DataFolder As String
        Get
            Dim folder As String = Environment.GetEnvironmentVariable("OBBEREN_WEBSERVICES_DATA")
            Assert.False(String.IsNullOrEmpty(folder), "OBBEREN_WEBSERVICES_DATA names no data folder; start the tests with run-tests.sh")
            Return folder
        End Get
    End Property

    ''' <summary>The newest 2012 release of the product in the stand-in's releases.xml.</summary>
    Private Shared Function Release(ByVal product As Integer) As DataRow
        Dim ds As New DataSet
        ds.ReadXml(Path.Combine(DataFolder, "releases.xml"))
        ' The filter compares both columns as quoted text, e.g. "Product = '1' AND YearRelease =
        ' '2012'". Builds are sorted as integers, so 100 ranks above 99 where a text sort would
        ' not, and Last throws when no row matches.
        Return ds.Tables(0).Select("Product = '" & product & "' AND YearRelease = '2012'").OrderBy(Function(r) CInt(r("Build"))).Last()
    End Function

    Private Shared Function Ctl(ByVal f As Form, ByVal name As String) As Control
        ' Find with True also searches nested containers such as tab pages; index 0 throws when no
        ' control has the name, which fails the test.
        Return f.Controls.Find(name, True)(0)
    End Function

    ''' <summary>Runs the updater with this command line; each window it shows goes to the next handler.</summary>
    Private Shared Function RunUpdater(ByVal commandLine As String, ParamArray handlers As Action(Of Form)()) As List(Of String)
        ' The command line is split on single spaces, so "1 30 120" becomes the arguments "1",
        ' "30" and "30"'s database version "120", and Main runs inside WithDialogs so every window
        ' it shows reaches the handlers in order.
        Return WithDialogs(Sub() mMain.Main(commandLine.Split(" "c)), handlers)
    End Function

    <Fact>
    Public Sub OlderBuildShowsTheRelease()
        Dim r As DataRow = Release(1)
        Dim shown As New Dictionary(Of String, Object)
        ' Values are stored while the window is still open, because the assertions can only run
        ' after Cancel closes it and Main returns. A single handler means WithDialogs fails if any
        ' further window appears.
        RunUpdater("1 30 120", Sub(f)
                                   shown("warning") = Ctl(f, "lblDBUpWarning").Visible
                                   shown("automatic") = CType(Ctl(f, "optAutomatic"), RadioButton).Checked
                                   CType(Ctl(f, "TabControl1"), TabControl).SelectedIndex = 2
                                   For Each name As String In {"lblYourSoftware", "lblCurrentSoftware", "lblSoftUpReg", "lblCurrentDatabase", "lblDBUpReg", "lblDatePublished", "txtNotes", "rtfAllHistory"}
                                       shown(name) = Ctl(f, name).Text
                                   Next
                                   CType(Ctl(f, "Cancel_Button"), Button).PerformClick()
                               End Sub)
        ' The build typed on the command line is echoed back, while the other labels must match
        ' the newest release row.
        Assert.Equal("30", shown("lblYourSoftware"))
        Assert.Equal(r("Build") & " (" & r("BuildString") & ")", shown("lblCurrentSoftware"))
        Assert.Equal("Yes", shown("lblSoftUpReg"))
        Assert.Equal(r("DBVersion"), shown("lblCurrentDatabase"))
        Assert.Equal("Yes", shown("lblDBUpReg"))
        Assert.True(CBool(shown("warning")))
        Assert.Equal(CDate(r("DatePublished")).ToLongDateString(), shown("lblDatePublished"))
        Assert.Equal(r("Notes"), shown("txtNotes"))
        Assert.Contains(CStr(r("BuildString")), CStr(shown("rtfAllHistory")))
        Assert.True(CBool(shown("automatic")))
    End Sub

    <Fact>
    Public Sub NewestBuildGetsNoUpdate()
        Dim r As DataRow = Release(1)
        ' Passing the newest build with its own database version leaves a single message box to
        ' answer, and Single fails if there are more or fewer.
        Dim texts = RunUpdater("1 " & CStr(r("Build")) & " " & CStr(r("DBVersion")), Answer(DialogResult.OK))
        Assert.Equal("No update is available: you have the latest version.", texts.Single())
    End Sub

    <Fact>
    Public Sub UnreachableServiceGivesAnErrorMessage()
        ' The settings instance is reached by reflection through the assembly that defines
        ' SyreRex2012, and it is cast to ApplicationSettingsBase so that its indexer can write the
        ' address.
        Dim settings = CType(GetType(NorreLio.Obberen.Common.Settings.MelleMex.SyreRex2012).Assembly.GetType("NorreLio.Obberen.Common.Settings.My.MySettings").GetProperty("Default").GetValue(Nothing), Configuration.ApplicationSettingsBase)
        Dim url As String = CStr(settings("PallComLibSt_MelleMex_SyreRex2012"))
        settings("PallComLibSt_MelleMex_SyreRex2012") = "http://127.0.0.1:1/LedgerWeb2012_V21/LedgerWeb2012.asmx"
        Try
            ' Only the start of the message is fixed; the rest carries the error text.
            Assert.StartsWith("Error checking for updates. Error: ", RunUpdater("1 30 120", Answer(DialogResult.OK)).Single())
        Finally
            ' The saved address is put back even when the assertion fails, so later tests in the
            ' same process still reach the configured service.
            settings("PallComLibSt_MelleMex_SyreRex2012") = url
        End Try
    End Sub

    ''' <summary>
    ''' The desktop (XDG_DESKTOP_DIR under Mono), the place chosen in the save dialog, or the temp folder
    ''' for download-and-start; each ends with one message (under Mono a .zip does not start).
    ''' </summary>
    <Theory>
    <InlineData("optDownload")>
    <InlineData("optCustomDownload")>
    <InlineData("optAutomatic")>
    Public Sub EachDeliveryPutsTheFileWhereItSays(ByVal opt As String)
        Dim r As DataRow = Release(1)
        ' A GUID in "N" form gives each run its own empty folder. Pointing XDG_DESKTOP_DIR at it
        ' makes the desktop download land there.
        Dim folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "updater-" & Guid.NewGuid().ToString("N"))).FullName
        Environment.SetEnvironmentVariable("XDG_DESKTOP_DIR", folder)
        Dim expected As String = Path.Combine(folder, Path.GetFileName(CStr(r("FileLocation"))))
        ' Download-and-start keeps the release's file name but writes it to the temp folder, and
        ' the custom choice uses the name typed into the save dialog.
        If opt = "optAutomatic" Then expected = Path.Combine(Path.GetTempPath(), Path.GetFileName(expected))
        If opt = "optCustomDownload" Then expected = Path.Combine(folder, "chosen.zip")
        ' A file left by an earlier run is removed first so it cannot satisfy the comparison;
        ' File.Delete does nothing when the file is absent.
        File.Delete(expected)
        Dim choose As Action(Of Form) = Sub(f)
                                            CType(Ctl(f, opt), RadioButton).Checked = True
                                            CType(Ctl(f, "OK_Button"), Button).PerformClick()
                                        End Sub
        If opt = "optCustomDownload" Then
            ' With the custom choice there are three windows in turn: the updater window, the save
            ' dialog and the closing message.
            RunUpdater("1 30 120", choose, ChooseFile(expected), Answer(DialogResult.OK))
        Else
            RunUpdater("1 30 120", choose, Answer(DialogResult.OK))
        End If
        ' The comparison is made byte for byte against the release's file in the data folder.
        Assert.Equal(File.ReadAllBytes(Path.Combine(DataFolder, CStr(r("FileLocation")))), File.ReadAllBytes(expected))
    End Sub

    <Fact>
    Public Sub SaveToFileWritesTheHistoryAsRtf()
        Dim target As String = Path.Combine(Path.GetTempPath(), "history-" & Guid.NewGuid().ToString("N") & ".rtf")
        ' BeginInvoke lets the handler return before the link is clicked, so the save dialog that
        ' the click opens is caught on a later tick and handed to ChooseFile.
        RunUpdater("1 30 120", Sub(f) f.BeginInvoke(Sub()
                                                         Dim lnk As LinkLabel = CType(Ctl(f, "lnkSaveToFile"), LinkLabel)
                                                         ' OnLinkClicked is protected, so reflection raises
                                                         ' it with the first link, as a user's click would;
                                                         ' Links(0) throws when the label has no link.
                                                         GetType(LinkLabel).GetMethod("OnLinkClicked", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lnk, {New LinkLabelLinkClickedEventArgs(lnk.Links(0))})
                                                         CType(Ctl(f, "Cancel_Button"), Button).PerformClick()
                                                     End Sub), ChooseFile(target))
        Dim text As String = File.ReadAllText(target)
        ' Every RTF document begins with "{\rtf", so this shows the file is RTF and not plain
        ' text.
        Assert.StartsWith("{\rtf", text)
        Assert.Contains(CStr(Release(1)("BuildString")), text)
    End Sub

End Class

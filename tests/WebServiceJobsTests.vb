Imports System.Configuration
Imports System.Reflection
Imports System.Windows.Forms
Imports NorreLio.Obberen.Common.Settings
Imports NorreLio.RalsaLix
Imports NPOI.SS.UserModel

<Assembly: Tests.SettingsFromTestsConfig>

''' <summary>
''' Applies Tests.dll.config's applicationSettings (the web service addresses) to the libraries'
''' and programs' settings classes before the first test. Mono's settings provider reads them from
''' the entry assembly's .config, and xunit's test domain has no entry assembly, so without this
''' the clients would keep their defaults.
''' </summary>
<AttributeUsage(AttributeTargets.Assembly)>
Public Class SettingsFromTestsConfigAttribute
    Inherits Xunit.Sdk.BeforeAfterTestAttribute

    ''' <summary>
    ''' Shared across all tests. Because the attribute is applied to the whole assembly, Before runs
    ''' before every test, and this flag limits the work to the first call.
    ''' </summary>
    Private Shared _applied As Boolean

    Public Overrides Sub Before(ByVal methodUnderTest As MethodInfo)
        If _applied Then Return
        _applied = True
        ' The current domain's configuration file is opened as if it were an executable's own
        ' configuration.
        Dim map As New ExeConfigurationFileMap With {.ExeConfigFilename = AppDomain.CurrentDomain.SetupInformation.ConfigurationFile}
        Dim group As ConfigurationSectionGroup = ConfigurationManager.OpenMappedExeConfiguration(map, ConfigurationUserLevel.None).GetSectionGroup("applicationSettings")
        ' The flag is already set at this point, so a file without applicationSettings is not read
        ' again on later tests.
        If group Is Nothing Then Return
        For Each section As ClientSettingsSection In group.Sections.OfType(Of ClientSettingsSection)()
            Dim name As String = section.SectionInformation.Name
            ' Each section is named after a settings class's full type name. That type is searched
            ' for in every assembly this one references, and the first match is used; a section
            ' with no matching type is skipped.
            Dim settingsType As Type = GetType(SettingsFromTestsConfigAttribute).Assembly.GetReferencedAssemblies().Select(Function(a) Assembly.Load(a).GetType(name)).FirstOrDefault(Function(t) t IsNot Nothing)
            If settingsType Is Nothing Then Continue For
            Dim settings = CType(settingsType.GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
            For Each element As SettingElement In section.Settings
                ' The setting's text is taken from its value element and written through the
                ' indexer, by name.
                settings(element.Name) = element.Value.ValueXml.InnerText
            Next
        Next
    End Sub

End Class

''' <summary>
''' The jobs that use the vendor's web service and the SMS gateway, run against the web service
''' stand-in that run-tests.sh starts on 127.0.0.1:8731 (Tests.dll.config points the clients at it)
''' with a fresh copy of its data folder, named by OBBEREN_WEBSERVICES_DATA.
''' </summary>
Public Class WebServiceJobsTests

    Private Shared Function DataPath(ByVal name As String) As String
        Dim folder As String = Environment.GetEnvironmentVariable("OBBEREN_WEBSERVICES_DATA")
        Assert.False(String.IsNullOrEmpty(folder), "OBBEREN_WEBSERVICES_DATA names no data folder; start the tests with run-tests.sh")
        Return Path.Combine(folder, name)
    End Function

    ''' <summary>A data file of the stand-in, read as the stand-in keeps it.</summary>
    Private Shared Function DataFile(ByVal name As String) As DataTable
        Dim ds As New DataSet
        ds.ReadXml(DataPath(name))
        Return ds.Tables(0)
    End Function

    Private Shared Function Credits(ByVal userName As String) As Long
        ' The file is read afresh on each call, so the count reflects what the service has written
        ' so far. Index 0 throws if the account is missing.
        Return CLng(DataFile("accounts.xml").Select("UserName = '" & userName & "'")(0)("Credits"))
    End Function

    ''' <summary>The SMS program's gateway account, as its settings keep it.</summary>
    Private Shared Sub UseAccount(ByVal userName As String, ByVal password As String, Optional ByVal lastReplyID As Long = 0)
        ' The account is saved to the settings, where the forms read it when they act.
        Dim account As New clServerSetSMS
        account.UserName = userName
        account.Password = password
        account.LastReplyID = lastReplyID
        account.SaveSettings()
    End Sub

    ''' <summary>A phone's reply to a sent message, added to the stand-in's replies file; returns its ID.</summary>
    Private Shared Function AddReply(ByVal sentID As Long, ByVal text As String) As Long
        Dim ds As New DataSet
        ds.ReadXml(DataPath("replies.xml"))
        ' The new ID is one above the largest present, e.g. 6 when IDs 1 to 5 exist; Max throws on
        ' an empty table.
        Dim id As Long = ds.Tables(0).Rows.Cast(Of DataRow)().Max(Function(r) CLng(r("ID"))) + 1
        ' Values are added in column order: ID, sent message ID, text and time.
        ds.Tables(0).Rows.Add(id, sentID, text, "2012-12-05T09:30:00")
        ' The whole file is rewritten, which is where the service reads its replies.
        ds.WriteXml(DataPath("replies.xml"))
        Return id
    End Function

    ''' <summary>Points 004's vendor client at another address (its URL setting is read-only in code).</summary>
    Private Shared Sub SetVendorUrl(ByVal url As String)
        Dim settingsType As Type = GetType(clMelleMex).Assembly.GetType("NorreLio.Obberen.Common.Settings.My.MySettings")
        Dim settings = CType(settingsType.GetProperty("Default").GetValue(Nothing), ApplicationSettingsBase)
        ' This writes through the settings indexer, the same way the updater tests change this
        ' address.
        settings("PallComLibSt_MelleMex_SyreRex2012") = url
    End Sub

    ' ------------------------------------------------------------------ the vendor's service (004)

    <Fact>
    Public Sub DealersAndAccountantsComeFromTheVendor()
        Dim service As New clMelleMex
        Dim dealers As DataSet = service.uGetDealers()
        Dim accountants As DataSet = service.uGetAccountants()
        ' Only the second row's name and the row count are compared.
        Assert.Equal(DataFile("dealers.xml").Rows(1)("Name"), dealers.Tables(0).Rows(1)("Name"))
        Assert.Equal(DataFile("accountants.xml").Rows.Count, accountants.Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub ErrorReportArrivesAtTheVendor()
        Dim message As String = "Report " & Guid.NewGuid().ToString()
        Call New clMelleMex().uReportError("user@example.com", message, "at frmSMSMessages.btnSendNow_Click")
        ' The GUID makes the message unique, so Single finds exactly the report sent here.
        Dim report As DataRow = DataFile("errorreports.xml").Rows.Cast(Of DataRow)().Single(Function(r) CStr(r("Message")) = message)
        Assert.Equal("user@example.com", report("EmailAddress"))
        Assert.Equal("at frmSMSMessages.btnSendNow_Click", report("StackTrace"))
    End Sub

    <Fact>
    Public Sub LicensingIsRefusedAndNothingIsKept()
        ' Any stored registration is removed first, so an empty key cannot come from an earlier
        ' run.
        File.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Contoso", "IndProdSet12.xml"))
        Dim prod As New clProdSet(clProdSet.ObberenApplication.Individual2012)
        Assert.Throws(Of SoftwareActivationException)(Function() prod.uPerformRegistration(False, "4022-1111-2222", "WD-123456", "12.0", "", "Shop Ltd"))
        Assert.Throws(Of SoftwareActivationException)(Function() prod.uPerformRegistration(True, "4022-1111-2222", "WD-123456", "12.0", "pass"))
        Assert.Equal("", prod.GetInstallKey())
        ' A fresh instance is checked as well, so nothing may have been stored by the refused
        ' calls.
        Assert.Equal("", New clProdSet(clProdSet.ObberenApplication.Individual2012).GetInstallKey())
    End Sub

    ' ------------------------------------------------------------------ the SMS program's jobs (002)

    <Fact>
    Public Sub CheckCreditsShowsTheAccountsCreditsAndAWrongPasswordTheGatewayError()
        UseAccount("obberen", "sms2012")
        Using check As New frmSMSCreditsCheck
            ' The form is shown because Button.PerformClick raises Click only when the button can
            ' be selected, which requires it to be visible.
            check.Show()
            check.cmdCheckNow.PerformClick()
            Assert.Equal(CStr(Credits("obberen")), check.lblCredits.Text)

            UseAccount("obberen", "wrong")
            Dim title As String = Nothing
            ' With the wrong password, the click opens the error dialog. The handler reads the
            ' dialog's title and closes it, and that title must equal the default title of a
            ' gateway exception.
            WithDialogs(Sub() check.cmdCheckNow.PerformClick(),
                        Sub(f)
                            title = CType(f, frmErrorDialog).lblErrorTitle.Text
                            CType(f, frmErrorDialog).Cancel_Button.PerformClick()
                        End Sub)
            Assert.Equal(New SMSGatewayException().ErrorTitle, title)
        End Using
    End Sub

    ''' <summary>Puts the numbers in the list and the message in its box, presses Send Now; returns the message shown.</summary>
    Private Shared Function SendNow(ByVal sms As frmSMSMessages, ByVal message As String, ByVal ParamArray numbers() As String) As String
        For Each number As String In numbers
            sms.lstRecipients.Items.Add(number)
        Next
        sms.txtMessage.Text = message
        ' Items stay in the list between calls, so repeated calls on one form accumulate numbers.
        Return WithDialogs(Sub() sms.btnSendNow.PerformClick(), Answer(DialogResult.OK)).Single()
    End Function

    <Fact>
    Public Sub SendNowSendsToEveryRecipientAndTakesTheirCredits()
        UseAccount("obberen", "sms2012")
        Dim before As Long = Credits("obberen")
        Using sms As New frmSMSMessages
            sms.Show()
            Assert.Equal("Messages Sent!", SendNow(sms, "Statements are ready", "0821234567", "0835551234"))
        End Using
        ' Two recipients cost two credits.
        Assert.Equal(before - 2, Credits("obberen"))
        ' The last two rows are reversed, so the newest comes first, which is why the second
        ' number is expected before the first.
        Dim sent = DataFile("sent.xml").Rows.Cast(Of DataRow)().Reverse().Take(2).Select(Function(r) r("Number") & ":" & r("Message"))
        Assert.Equal({"0835551234:Statements are ready", "0821234567:Statements are ready"}, sent)
    End Sub

    <Fact>
    Public Sub SendNowRefusesAnEmptyListOrMessageAndWarnsOfTooFewCredits()
        UseAccount("lowcredit", "sms2012")
        Dim sentBefore As Integer = DataFile("sent.xml").Rows.Count
        Using sms As New frmSMSMessages
            sms.Show()
            Assert.Equal("Please enter cell numbers to send to.", SendNow(sms, "Hello"))
            Assert.Equal("Please enter a message to send.", SendNow(sms, "", "0821234567"))
            ' Numbers from the previous call are still listed, so this sends to two recipients
            ' with only 1 credit available.
            Assert.Equal("Insufficient SMS Credits!  Credits Available: 1", SendNow(sms, "Hello", "0835551234"))
        End Using
        ' None of the refused sends wrote a row or took a credit.
        Assert.Equal(sentBefore, DataFile("sent.xml").Rows.Count)
        Assert.Equal(1L, Credits("lowcredit"))
    End Sub

    <Fact>
    Public Sub SendNowCountsTheNumbersTheGatewayRejects()
        UseAccount("obberen", "sms2012")
        Dim before As Long = Credits("obberen")
        Using sms As New frmSMSMessages
            sms.Show()
            ' One of the two numbers fails, so only one credit is taken.
            Assert.Equal("The following number of Messages Failed: 1", SendNow(sms, "Specials", "0821234567", "27821234567"))
        End Using
        Assert.Equal(before - 1, Credits("obberen"))
    End Sub

    ''' <summary>The grid's rows as "cell number:reply".</summary>
    Private Shared Function ShownReplies(ByVal replies As frmSMSReplies) As String()
        ' The range starts at 1 to skip row 0, e.g. 3 grid rows give rows 1 and 2; column 1 is the
        ' number and column 3 the reply.
        Return Enumerable.Range(1, replies.flxReplies.Rows.Count - 1).Select(Function(i) CStr(replies.flxReplies.Item(i, 1)) & ":" & CStr(replies.flxReplies.Item(i, 3))).ToArray()
    End Function

    <Fact>
    Public Sub NewRepliesShowOnlyThoseAboveTheLastAndStoreTheLargest()
        Dim lastID As Long = AddReply(1, "An older reply")
        Dim newID As Long = AddReply(2, "Paid today, thanks.")
        ' The last seen ID is set to the first added reply, so only the second is newer.
        UseAccount("obberen", "sms2012", lastID)
        Using replies As New frmSMSReplies
            replies.Show()
            replies.btnGetNow.PerformClick()
            Assert.Equal({"0837654321:Paid today, thanks."}, ShownReplies(replies))
        End Using
        ' A new instance reads the saved settings, so this checks that the largest ID fetched was
        ' stored.
        Assert.Equal(newID, New clServerSetSMS().LastReplyID)
    End Sub

    <Fact>
    Public Sub AllRepliesShowEveryReplyOfTheAccount()
        ' A last ID of 1000 would hide every reply if it applied, so this shows that choice 1
        ' ignores it.
        UseAccount("obberen", "sms2012", 1000)
        ' Sent message 3 belongs to the other account.
        Dim expected = DataFile("replies.xml").Rows.Cast(Of DataRow)().Where(Function(r) CStr(r("SentID")) <> "3").Select(Function(r) CStr(r("Text")))
        Using replies As New frmSMSReplies
            replies.Show()
            replies.cboFindReplies.SelectedIndex = 1
            replies.btnGetNow.PerformClick()
            ' Only the text after the first colon is compared.
            Assert.Equal(expected, ShownReplies(replies).Select(Function(s) s.Substring(s.IndexOf(":"c) + 1)))
        End Using
    End Sub

    <Fact>
    Public Sub ReplyOpensANewMessageToTheSelectedNumberAndExportWritesASpreadsheet()
        UseAccount("obberen", "sms2012")
        Dim sheet As String = Path.Combine(Path.GetTempPath(), "replies-" & Guid.NewGuid().ToString("N") & ".xls")
        Using replies As New frmSMSReplies
            replies.Show()
            replies.cboFindReplies.SelectedIndex = 1
            replies.btnGetNow.PerformClick()
            Dim view As DataGridView = replies.flxReplies.Controls.OfType(Of DataGridView)().Single()
            ' The test pairs view row 1 with grid row 2, the one that is read below.
            view.CurrentCell = view.Rows(1).Cells(0)
            replies.btnSendReply.PerformClick()
            Dim reply As frmSMSMessages = Application.OpenForms.OfType(Of frmSMSMessages)().Single()
            Assert.Equal({CStr(replies.flxReplies.Item(2, 1))}, reply.lstRecipients.Items.Cast(Of String)())
            ' The reply form is disposed so it cannot be found by later lookups of open message
            ' forms.
            reply.Dispose()

            WithDialogs(Sub() replies.btnExportToExcel.PerformClick(), ChooseFile(sheet))
            Using stream As New FileStream(sheet, FileMode.Open, FileAccess.Read)
                Dim rows As ISheet = WorkbookFactory.Create(stream).GetSheetAt(0)
                ' LastRowNum is zero-based, so a header row plus three reply rows gives 3, which
                ' matches the grid's row count of 4 minus one.
                Assert.Equal(replies.flxReplies.Rows.Count - 1, rows.LastRowNum)
                Assert.Equal(CStr(replies.flxReplies.Item(2, 3)), rows.GetRow(2).GetCell(3).StringCellValue)
            End Using
        End Using
        File.Delete(sheet)
    End Sub

    ''' <summary>
    ''' Shows an error in the program's error dialog, presses Report and fills in the report form;
    ''' returns the message that follows.
    ''' </summary>
    Private Shared Function ReportError(ByVal ex As Exception) As String
        Dim dlg As frmErrorDialog = mSystemVariables.ErrorDialog
        Dim owner As New Form
        ' Three windows come in turn: the error dialog, whose handler posts the Report click so it
        ' runs after the handler returns; the report form, filled in and confirmed; and the
        ' resulting message, closed with OK. That last handler also posts Cancel to the error
        ' dialog if it is still visible, so Show returns.
        Dim shown = WithDialogs(Sub() dlg.Show(ex, owner),
                                Sub(f) f.BeginInvoke(New Action(Sub() dlg.cmdReport.PerformClick())),
                                Sub(f)
                                    CType(f, frmErrorReport).txtEmail.Text = "clerk@example.com"
                                    CType(f, frmErrorReport).OK_Button.PerformClick()
                                End Sub,
                                Sub(f)
                                    f.DialogResult = DialogResult.OK
                                    dlg.BeginInvoke(New Action(Sub() If dlg.Visible Then dlg.Cancel_Button.PerformClick()))
                                End Sub)
        owner.Dispose()
        ' Index 2 is the text of the third window, the message that follows the report.
        Return shown(2)
    End Function

    <Fact>
    Public Sub ErrorDialogReportReachesTheVendorOrSaysItCouldNotBeSent()
        Dim message As String = "Report " & Guid.NewGuid().ToString()
        Assert.StartsWith("Your report was sent successfully.", ReportError(New Exception(message)))
        ' The report is matched by its ending, with the GUID keeping the match to one report.
        Dim report As DataRow = DataFile("errorreports.xml").Rows.Cast(Of DataRow)().Single(Function(r) CStr(r("Message")).EndsWith(message))
        Assert.Equal("clerk@example.com", report("EmailAddress"))

        ' An address where the test expects sending to fail; the Finally sets the local service's
        ' address again afterwards.
        SetVendorUrl("http://127.0.0.1:1/LedgerWeb2012_V21/LedgerWeb2012.asmx")
        Try
            Assert.Equal("Error sending report. Please try again later.", ReportError(New Exception("Not sent")))
        Finally
            SetVendorUrl("http://127.0.0.1:8731/LedgerWeb2012_V21/LedgerWeb2012.asmx")
        End Try
    End Sub

End Class

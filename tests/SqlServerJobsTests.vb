Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Mono.Data.Sqlite
Imports NorreLio.Obberen.Common.Settings
Imports NorreLio.Obberen.Common.Settings.mEnums
Imports NorreLio.RalsaLix

''' <summary>
''' The jobs that run on SQL Server, against the SQL Server stand-in that run-tests.sh starts on
''' 127.0.0.1:1433 with a fresh data folder (login sa, password from the stand-in's logins.txt):
''' 004's per-user settings (clUserSet) on a company database's tblUsersSets.
''' </summary>
Public Class SqlServerJobsTests

    ''' <summary>
    ''' The prefix ends in "Initial Catalog=" so that callers append a database name. With Pooling
    ''' off, closing a connection really ends it, which keeps the state checks on real connections.
    ''' </summary>
    Private Const Server As String = "Data Source=127.0.0.1,1433;User ID=sa;Password=StandIn.sa1;Pooling=False;Initial Catalog="
    ''' <summary>
    ''' Whole seconds, modulo one million, name this run: 638000000123456789 ticks → 63800000012 s →
    ''' "12". Runs at different seconds therefore get different database names.
    ''' </summary>
    Private Shared ReadOnly Run As String = (DateTime.UtcNow.Ticks \ 10000000 Mod 1000000).ToString

    ''' <summary>The table as 001's new-company script makes it, in the column order clUserSet reads.</summary>
    Private Const UsersSets As String = "CREATE TABLE [dbo].[tblUsersSets] ([strUserName] [nvarchar](50) NULL, [strKey] [nvarchar](50) NOT NULL, [strSetting] [nvarchar](255) NULL, [intSetting] [int] NULL, [decSetting] [decimal](18, 4) NULL, [dteSetting] [datetime] NULL, [bitSetting] [bit] NULL"

    ''' <summary>A new database holding tblUsersSets (with an extra clause, if given); returns its name.</summary>
    Private Shared Function NewCompany(ByVal name As String, Optional ByVal extra As String = "") As String
        ' The name is "paldb", then the given name, then the run suffix, so each test gets its own
        ' database.
        Dim db As String = "paldb" & name & Run
        Using cn As New SqlConnection(Server & "master")
            cn.Open()
            Call New SqlCommand("CREATE DATABASE [" & db & "]", cn).ExecuteNonQuery()
            cn.ChangeDatabase(db)
            ' Passing Nothing makes a database with no table. An empty string gives the plain
            ' table.
            If extra IsNot Nothing Then Call New SqlCommand(UsersSets & extra & ")", cn).ExecuteNonQuery()
        End Using
        Return db
    End Function

    ''' <summary>
    ''' Each number gets its own offset, 1 to 15 above n, so a value read back from the wrong key
    ''' shows up. Together with the two modes and three flags, this sets 20 keys.
    ''' </summary>
    Private Shared Sub SetAll(ByVal s As clUserSet, ByVal n As Integer)
        s.SalesDocFormAll = True
        s.DaysAPBRS = n + 1 : s.DaysARBRS = n + 2 : s.DaysVendAged = n + 3 : s.DaysCustAged = n + 4
        s.DaysCustStat = n + 5 : s.NoPurchCopies = n + 6 : s.NoSalesCopies = n + 7
        s.PurchVendSearch = n + 8 : s.PurchPayVia = n + 9 : s.PurchTrans = n + 10
        s.SalesDocForm = n + 11 : s.SalesCustSearch = n + 12 : s.SalesPayVia = n + 13 : s.SalesTrans = n + 14
        s.QuoteSystemForm = n + 15
        s.PurchEntryMode = PL_PurchSalesModeType.Services : s.SalesEntryMode = PL_PurchSalesModeType.Journal
        s.CustomerSortName = True : s.VendorSortName = True
    End Sub

    Private Shared Sub AssertAll(ByVal s As clUserSet, ByVal n As Integer)
        Assert.True(s.SalesDocFormAll)
        Assert.Equal({n + 1, n + 2, n + 3, n + 4, n + 5, n + 6, n + 7}, {s.DaysAPBRS, s.DaysARBRS, s.DaysVendAged, s.DaysCustAged, s.DaysCustStat, s.NoPurchCopies, s.NoSalesCopies})
        Assert.Equal({n + 8, n + 9, n + 10, n + 11, n + 12, n + 13, n + 14, n + 15}, {s.PurchVendSearch, s.PurchPayVia, s.PurchTrans, s.SalesDocForm, s.SalesCustSearch, s.SalesPayVia, s.SalesTrans, s.QuoteSystemForm})
        Assert.Equal(PL_PurchSalesModeType.Services, s.PurchEntryMode)
        Assert.Equal(PL_PurchSalesModeType.Journal, s.SalesEntryMode)
        Assert.True(s.CustomerSortName AndAlso s.VendorSortName)
    End Sub

    ' ---- the job ----

    <Fact>
    Public Sub SavedUserSettingsComeBackInANewInstance()
        Dim cn As New SqlConnection(Server & NewCompany("UsrSet"))
        Dim saved As New clUserSet(cn, False, "anna")
        SetAll(saved, 100)
        ' A new instance reads the rows back from the database, not from the saving object's
        ' memory.
        saved.SaveSettingsOnAppClose()
        AssertAll(New clUserSet(cn, False, "anna"), 100)
    End Sub

    ' ---- the rules it rests on ----

    <Fact>
    Public Sub DefaultUserAndNamedUserKeepTheirOwnRows()
        Dim cn As New SqlConnection(Server & NewCompany("UsrDef"))
        Dim user As New clUserSet(cn, False, "anna")
        SetAll(user, 10)
        user.SaveSettingsOnAppClose()
        Dim byDefault As New clUserSet(cn, True)
        ' The default user does not pick up the named user's 11: it still gets 365 when it has no
        ' rows of its own.
        Assert.Equal(365, byDefault.DaysAPBRS)
        SetAll(byDefault, 50)
        byDefault.SaveSettingsOnAppClose()
        ' Saving twice still leaves 20 rows, one per key, so a save replaces the user's rows
        ' instead of adding to them.
        byDefault.SaveSettingsOnAppClose()
        AssertAll(New clUserSet(cn, True), 50)
        AssertAll(New clUserSet(cn, False, "anna"), 10)
        cn.Open()
        Assert.Equal(20, CInt(New SqlCommand("SELECT COUNT(*) FROM tblUsersSets WHERE strUserName IS NULL", cn).ExecuteScalar()))
        cn.Close()
    End Sub

    <Fact>
    Public Sub FailurePartWayLeavesTheEarlierRows()
        ' The last key's insert breaks the table's rule, after the delete and 19 inserts ran.
        Dim cn As New SqlConnection(Server & NewCompany("UsrFail", ", CONSTRAINT [CK_QuoteForm] CHECK ([strKey] <> 'QuoteSystemForm' OR [intSetting] < 100)"))
        Dim s As New clUserSet(cn, False, "anna")
        SetAll(s, 10)
        s.SaveSettingsOnAppClose()
        SetAll(s, 200)
        Dim ex As SqlException = Assert.Throws(Of SqlException)(Sub() s.SaveSettingsOnAppClose())
        Assert.Equal(547, ex.Number)
        ' The connection is closed again even though the save threw.
        Assert.Equal(ConnectionState.Closed, cn.State)
        ' The values from the first save are still there, so the delete and inserts that ran
        ' before the failure do not remain.
        AssertAll(New clUserSet(cn, False, "anna"), 10)
    End Sub

    <Fact>
    Public Sub NoUserNameWithoutTheDefaultUserIsRefused()
        Dim cn As New SqlConnection(Server & "master")
        ' Without a user name, and not as the default user, the constructor refuses, with or
        ' without Nothing passed, and it never opens the connection.
        Assert.Throws(Of ArgumentException)(Function() New clUserSet(cn, False))
        Assert.Throws(Of ArgumentException)(Function() New clUserSet(cn, False, Nothing))
        Assert.Equal(ConnectionState.Closed, cn.State)
    End Sub

    <Fact>
    Public Sub ConnectionOpenedByTheCallerStaysOpenAndItsOwnIsClosed()
        Dim db As String = NewCompany("UsrConn")
        Dim closed As New SqlConnection(Server & db)
        ' A closed connection passed in is opened only for the work and left closed afterwards.
        Dim s As New clUserSet(closed, False, "anna")
        Assert.Equal(ConnectionState.Closed, closed.State)
        s.SaveSettingsOnAppClose()
        Assert.Equal(ConnectionState.Closed, closed.State)

        Using opened As New SqlConnection(Server & db)
            opened.Open()
            ' A connection the caller opened stays open through save and reload. The value 45 can
            ' be read back through another instance.
            Dim t As New clUserSet(opened, False, "anna")
            t.DaysCustStat = 45
            t.SaveSettingsOnAppClose()
            t.ReLoadSettings()
            Assert.Equal(ConnectionState.Open, opened.State)
            Assert.Equal(45, New clUserSet(closed, False, "anna").DaysCustStat)
        End Using
    End Sub

    <Fact>
    Public Sub AMissingTableGives208AndTheConnectionIsClosedAgain()
        ' No tblUsersSets: 208 (Invalid Object Name in the error dialog).
        Dim noTable As New SqlConnection(Server & NewCompany("UsrNoTbl", Nothing))
        ' The missing table surfaces from the constructor as error 208, and the connection is
        ' still closed afterwards.
        Assert.Equal(208, Assert.Throws(Of SqlException)(Function() New clUserSet(noTable, False, "anna")).Number)
        Assert.Equal(ConnectionState.Closed, noTable.State)
    End Sub

    <Fact>
    Public Sub AUserWithNoLocationGetsAnEmptyDefaultLocation()
        Dim db As String = NewCompany("UsrLoc", Nothing)
        Using cn As New SqlConnection(Server & db)
            cn.Open()
            ' The user's location column is NULL.
            DatabaseLibraryTests.Exec(cn, "CREATE TABLE tblUsers (strUserName nvarchar(50) NOT NULL, strLocName nvarchar(50) NULL)")
            DatabaseLibraryTests.Exec(cn, "INSERT INTO tblUsers VALUES (@p0, @p1)", "anna", DBNull.Value)
        End Using
        ' cUser reads through the shared mSystemVariables.cn, so its connection string is pointed
        ' at this database. It stays that way for any later test.
        mSystemVariables.cn.ConnectionString = Server & db
        Dim anna As New cUser With {.UserName = "anna", .DefaultInvLocation = "Main"}
        anna.UpdateDefaultLocation()
        ' The starting "Main" is replaced by an empty string because the stored location is NULL.
        Assert.Equal("", anna.DefaultInvLocation)
    End Sub

End Class

''' <summary>
''' 002's import of recipients from a table of a SQL database (frmSMSMessagesDB), opened from the
''' SMS program's message window as a user does, on a contacts table in the SQL Server stand-in.
''' </summary>
Public Class SmsDatabaseImportTests
    Implements IDisposable

    Private Const Server As String = "Data Source=127.0.0.1,1433;User ID=sa;Password=StandIn.sa1;Pooling=False;Initial Catalog="
    ''' <summary>
    ''' The database name is fixed for the whole run, so every test instance in this class uses the
    ''' same contacts table.
    ''' </summary>
    Private Shared ReadOnly Contacts As String = "Contacts" & (DateTime.UtcNow.Ticks \ 10000000 Mod 1000000).ToString
    Private ReadOnly _sms As New frmSMSMessages
    ' The databases the tests share, made by the first test that needs each.
    Private Shared _contactsMade, _keysMade As Boolean

    Public Sub New()
        If Not _contactsMade Then
            Using cn As New SqlConnection(Server & "master")
                cn.Open()
                DatabaseLibraryTests.Exec(cn, "CREATE DATABASE [" & Contacts & "]")
                cn.ChangeDatabase(Contacts)
                DatabaseLibraryTests.Exec(cn, "CREATE TABLE tblContacts (ID int NOT NULL PRIMARY KEY, Name nvarchar(50) NULL, Company nvarchar(50) NULL, Cell nvarchar(20) NULL, Town nvarchar(30) NULL, Age int NULL)")
                ' There are five rows. The last has a NULL company and a NULL age, which the
                ' filter and grid tests depend on.
                For Each row As Object() In {New Object() {1, "Dee", "Delta", "0841112222", "Paarl", 20}, New Object() {2, "Ann", "Acme", "+27 82 123 4567", "Cape Town", 30},
                                             New Object() {3, "Cy", "Corp", "12345", "Cape Town", 50}, New Object() {4, "Bob", "Beta", "083 555 1234", "Durban", 40},
                                             New Object() {5, "Bea", DBNull.Value, "082 999 0000", "Cape Town", DBNull.Value}}
                    DatabaseLibraryTests.Exec(cn, "INSERT INTO tblContacts VALUES (@p0, @p1, @p2, @p3, @p4, @p5)", row)
                Next
            End Using
            _contactsMade = True
        End If
        ' Every test rewrites the entry with the right password. This undoes the wrong-password
        ' test and any choices an earlier test left remembered.
        SaveEntry("StandIn.sa1")
        _sms.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _sms.Dispose()
    End Sub

    ''' <summary>The connection entry "Contacts", as clServerSetDBSMS saves it.</summary>
    Private Shared Sub SaveEntry(ByVal password As String)
        ' The program's settings file is deleted first, so the saved list holds only this one
        ' entry.
        File.Delete(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "Obberen", "SMSDBServSet12.xml"))
        Dim entries As New clServerSetDBSMS(clServerSetDBSMS.ObberenApplication.SMSTerminal)
        entries.Add(New clServerSetDB With {.ServerName = "Contacts", .ServerLocation = "127.0.0.1", .UserName = "sa", .Password = password, .DatabaseName = Contacts, .TableName = "tblContacts"})
        entries.SaveSettings()
    End Sub

    Private Shared Sub Pick(ByVal box As ComboBox, ByVal text As String)
        ' FindStringExact returns -1 when no item matches, which leaves nothing selected.
        box.SelectedIndex = box.FindStringExact(text)
    End Sub

    ''' <summary>Chooses the entry and presses Select.</summary>
    Private Shared Sub SelectContacts(ByVal dlg As frmSMSMessagesDB)
        Pick(dlg.cboDatabase, "Contacts")
        dlg.cmdSelectDB.PerformClick()
    End Sub

    ''' <summary>Sets filter 1 and the name, company, cellphone and sort fields, then presses Get Data.</summary>
    Private Shared Sub GetData(ByVal dlg As frmSMSMessagesDB, ByVal field As String, ByVal op As Integer, ByVal value As String, ByVal sortBy As String)
        dlg.chkFilter1.Checked = True
        Pick(dlg.cboFilter1, field)
        dlg.cboOperator1.SelectedIndex = op
        dlg.txtFilter1.Text = value
        Pick(dlg.cboFieldName, "Name")
        Pick(dlg.cboFieldCompany, "Company")
        Pick(dlg.cboFieldCellphone, "Cell")
        Pick(dlg.cboSortBy, sortBy)
        dlg.cmdGetData.PerformClick()
    End Sub

    Private Shared Function Grid(ByVal dlg As frmSMSMessagesDB) As String()
        ' Grid row 0 is the header and is skipped. Each data row becomes "name|company|cellphone".
        Return Enumerable.Range(1, dlg.flxContacts.Rows.Count - 1).Select(Function(r) CStr(dlg.flxContacts(r, 1)) & "|" & CStr(dlg.flxContacts(r, 2)) & "|" & CStr(dlg.flxContacts(r, 3))).ToArray()
    End Function

    Private Function Recipients() As String()
        Return _sms.lstRecipients.Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray()
    End Function

    ' ---- the job ----

    <Fact>
    Public Sub TickedTenDigitNumbersOfTheTableBecomeRecipients()
        Dim columns As String() = Nothing
        Dim rows As String() = Nothing
        Dim ticks As Boolean() = Nothing
        WithDialogs(Sub() _sms.btnDatabase.PerformClick(),
                    Sub(f)
                        Dim dlg As frmSMSMessagesDB = CType(f, frmSMSMessagesDB)
                        SelectContacts(dlg)
                        ' The field lists are read right after Select, and they hold the table's
                        ' columns in alphabetical order.
                        columns = dlg.cboFieldName.Items.Cast(Of Object)().Select(Function(o) CStr(o)).ToArray()
                        GetData(dlg, "Town", 0, "Cape Town", "Name")
                        rows = Grid(dlg)
                        dlg.chkSelectAll.Checked = True
                        ticks = Enumerable.Range(1, rows.Length).Select(Function(r) CBool(dlg.flxContacts(r, 0))).ToArray()
                        dlg.OK_Button.PerformClick()
                    End Sub)
        Assert.Equal({"Age", "Cell", "Company", "ID", "Name", "Town"}, columns)
        ' The Town filter with operator 0 and "Cape Town" returns the three Cape Town rows, sorted
        ' by name. The NULL company shows as empty, and cellphones are cut to digits with 27
        ' replaced by 0.
        Assert.Equal({"Ann|Acme|0821234567", "Bea||0829990000", "Cy|Corp|12345"}, rows)
        ' Select All leaves the five-digit "12345" unticked, so only ten-digit numbers are ticked.
        Assert.Equal({True, True, False}, ticks)
        Assert.Equal({"0821234567", "0829990000"}, Recipients())
    End Sub

    ' ---- the rules it rests on ----

    <Theory>
    <InlineData(0, "30", "Ann")>
    <InlineData(1, "30", "Bob,Cy,Dee")>
    <InlineData(2, "35", "Ann,Dee")>
    <InlineData(3, "35", "Cy,Bob")>
    Public Sub EachOperatorFiltersAndTheSortFieldOrders(ByVal op As Integer, ByVal value As String, ByVal names As String)
        Dim rows As String() = Nothing
        WithDialogs(Sub() _sms.btnDatabase.PerformClick(),
                    Sub(f)
                        Dim dlg As frmSMSMessagesDB = CType(f, frmSMSMessagesDB)
                        SelectContacts(dlg)
                        ' Ages are 20, 30, 50, 40 and NULL. Per the cases, operator 0 is equals, 1
                        ' not equal, 2 less than and 3 greater than, and the NULL age matches none
                        ' of them. Case 3 sorts by town, so Cape Town comes before Durban.
                        GetData(dlg, "Age", op, value, If(op = 3, "Town", "Name"))
                        rows = Grid(dlg).Select(Function(r) r.Split("|"c)(0)).ToArray()
                        ' Cancel closes the dialog without adding recipients.
                        dlg.Cancel_Button.PerformClick()
                    End Sub)
        Assert.Equal(names.Split(","c), rows)
    End Sub

    <Fact>
    Public Sub FilterAndFieldChoicesAreRememberedForTheNextTime()
        Dim recalled As Object() = Nothing
        WithDialogs(Sub() _sms.btnDatabase.PerformClick(),
                    Sub(f)
                        Dim dlg As frmSMSMessagesDB = CType(f, frmSMSMessagesDB)
                        SelectContacts(dlg)
                        GetData(dlg, "Town", 1, "Durban", "Cell")
                        dlg.chkSelectAll.Checked = True
                        dlg.Cancel_Button.PerformClick()
                    End Sub)
        WithDialogs(Sub() _sms.btnDatabase.PerformClick(),
                    Sub(f)
                        Dim dlg As frmSMSMessagesDB = CType(f, frmSMSMessagesDB)
                        SelectContacts(dlg)
                        recalled = {dlg.chkFilter1.Checked, dlg.cboFilter1.Text, dlg.cboOperator1.SelectedIndex, dlg.txtFilter1.Text, dlg.cboFieldName.Text, dlg.cboFieldCompany.Text, dlg.cboFieldCellphone.Text, dlg.cboSortBy.Text, dlg.chkFilter2.Checked}
                        dlg.Cancel_Button.PerformClick()
                    End Sub)
        ' The second opening restores filter 1, its operator and value, all three field choices
        ' and the "Cell" sort, while filter 2 stays off.
        Assert.Equal(New Object() {True, "Town", 1, "Durban", "Name", "Company", "Cell", "Cell", False}, recalled)
        ' Nothing was added even though every row was ticked, because the dialog was cancelled.
        Assert.Empty(Recipients())
    End Sub

    ''' <summary>Reads the error dialog's title and message, then closes it.</summary>
    Private Shared Function ReadErrorDialog(ByVal seen As List(Of String)) As Action(Of Form)
        Return Sub(f)
                   Dim dlg As frmErrorDialog = CType(f, frmErrorDialog)
                   seen.Add(dlg.lblErrorTitle.Text)
                   seen.Add(dlg.lblErrorMessage.Text)
                   dlg.Cancel_Button.PerformClick()
               End Sub
    End Function

    <Fact>
    Public Sub AMissingChoiceIsAWarningAndNothingIsQueried()
        Dim seen As New List(Of String)
        ' rowCount starts at -1 so that a handler that never ran is caught. The expected 1 is the
        ' header row alone, so no query was made.
        Dim rowCount As Integer = -1
        WithDialogs(Sub() _sms.btnDatabase.PerformClick(),
                    Sub(f)
                        Dim dlg As frmSMSMessagesDB = CType(f, frmSMSMessagesDB)
                        SelectContacts(dlg)
                        Pick(dlg.cboFieldName, "Name")
                        Pick(dlg.cboFieldCompany, "Company")
                        dlg.cmdGetData.PerformClick()
                        rowCount = dlg.flxContacts.Rows.Count
                        dlg.Cancel_Button.PerformClick()
                    End Sub,
                    ReadErrorDialog(seen))
        ' The expected title comes from a fresh exception of the warning's type.
        Dim warning As New InvalidUserOperationException("")
        Assert.Equal(New String() {warning.ErrorTitle, "Please select a CELLPHONE field."}, seen)
        Assert.Equal(1, rowCount)
        Dim entries As New clServerSetDBSMS(clServerSetDBSMS.ObberenApplication.SMSTerminal)
        ' The refused Get Data did not store the name field, so the entry still has an empty one.
        Assert.Equal("", entries("Contacts").mNameField)
    End Sub

    <Fact>
    Public Sub AWrongPasswordShowsTheSqlErrorDialog()
        SaveEntry("wrong")
        Dim seen As New List(Of String)
        ' enabled starts True, so the False asserted later must have come from the handler.
        Dim enabled As Boolean = True
        WithDialogs(Sub() _sms.btnDatabase.PerformClick(),
                    Sub(f)
                        Dim dlg As frmSMSMessagesDB = CType(f, frmSMSMessagesDB)
                        SelectContacts(dlg)
                        enabled = dlg.gbxData.Enabled
                        dlg.Cancel_Button.PerformClick()
                    End Sub,
                    ReadErrorDialog(seen))
        Assert.Equal("General SQL Error", seen(0))
        Assert.StartsWith("Login failed for user 'sa'.", seen(1))
        ' After a failed login, the data group stays disabled.
        Assert.False(enabled)
    End Sub

    <Theory>
    <InlineData("INSERT INTO tblKeys VALUES (1, 'b')", "Item Already Exists")>
    <InlineData("INSERT INTO tblKeys VALUES (2, 'A')", "Item / Account / Invoice Number Already Exists")>
    <InlineData("DELETE FROM tblKeys", "Invalid Delete Operation has Occurred")>
    <InlineData("SELECT * FROM tblNotThere", "Invalid Object Name")>
    <InlineData("INSERT INTO tblKeys VALUES (3, 'abcdefghijk')", "Text Exceeds Maximum Length")>
    <InlineData("RESTORE HEADERONLY FROM DISK = 'C:\NotThere.palbk'", "Cannot Access Backup / Restore Device")>
    Public Sub ServerErrorsGetTheirOwnAdviceInTheErrorDialog(ByVal sql As String, ByVal title As String)
        ' The error cases use their own database, created once under _keysMade, so the contacts
        ' database is not changed.
        Dim db As String = Contacts & "Err"
        Dim failure As SqlException
        If Not _keysMade Then
            Using cn As New SqlConnection(Server & "master")
                cn.Open()
                DatabaseLibraryTests.Exec(cn, "CREATE DATABASE [" & db & "]")
                cn.ChangeDatabase(db)
                ' A line references key 1, so deleting the keys breaks the foreign key.
                DatabaseLibraryTests.Exec(cn, "CREATE TABLE tblKeys (intID int NOT NULL PRIMARY KEY, strCode nvarchar(10) NOT NULL) " &
                         "CREATE TABLE tblLines (intKey int NOT NULL, CONSTRAINT [FK_tblLines_tblKeys] FOREIGN KEY (intKey) REFERENCES tblKeys (intID))")
                DatabaseLibraryTests.Exec(cn, "INSERT INTO tblKeys VALUES (@p0, @p1)", 1, "a")
                DatabaseLibraryTests.Exec(cn, "INSERT INTO tblLines VALUES (@p0)", 1)
            End Using
            ' A unique index (for 2601) is made in the database's SQLite file: the project's SQL makes none.
            Using lite As New SqliteConnection("Data Source=" & Path.Combine(Environment.GetEnvironmentVariable("OBBEREN_SQL_DATA"), db & ".mdf"))
                lite.Open()
                Call New SqliteCommand("CREATE UNIQUE INDEX IX_tblKeys_Code ON tblKeys (strCode)", lite).ExecuteNonQuery()
            End Using
            _keysMade = True
        End If
        Using cn As New SqlConnection(Server & db)
            cn.Open()
            ' The exception is captured here and the connection is closed before the dialog shows
            ' it.
            failure = Assert.Throws(Of SqlException)(Function() New SqlCommand(sql, cn).ExecuteNonQuery())
        End Using
        Dim seen As New List(Of String)
        Dim owner As Form = _sms
        WithDialogs(Sub() mSystemVariables.ErrorDialog.Show(failure, owner), ReadErrorDialog(seen))
        Assert.Equal(title, seen(0))
        ' The shared dialog keeps its advice text after it closes, so the advice can be read here;
        ' it must contain no double spaces.
        Assert.DoesNotContain("  ", mSystemVariables.ErrorDialog.txtErrorResolve.Text)
    End Sub

End Class

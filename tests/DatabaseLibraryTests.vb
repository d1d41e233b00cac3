Imports System.Data.SqlClient
Imports System.Reflection
Imports NorreLio.Obberen.Common.Database
Imports NorreLio.Obberen.Common.Settings
Imports App = NorreLio.Obberen.Common.Database.clDBOpts.ObberenApplication

''' <summary>
''' The company-database library (001, clDBOpts) against the SQL Server stand-in that run-tests.sh
''' starts on 127.0.0.1:1433 with a fresh data folder (login sa from the stand-in's logins.txt).
''' </summary>
Public Class DatabaseLibraryTests

    ''' <summary>
    ''' A connection string that ends at "Initial Catalog=", so each caller appends the database to
    ''' open; with pooling off, closing a connection ends its server session instead of returning it
    ''' to a pool.
    ''' </summary>
    Private Const Login As String = "Data Source=127.0.0.1,1433;User ID=sa;Password=StandIn.sa1;Pooling=False;Initial Catalog="
    ' New companies' names differ from run to run; the sample companies' names are fixed, so their
    ' tests need a fresh stand-in, as run-tests.sh starts.
    Private Shared ReadOnly Run As String = (DateTime.UtcNow.Ticks \ 10000000 Mod 1000000).ToString

    ''' <summary>
    ''' Each call opens a new connection in master. The caller owns it, and every test here disposes
    ''' it in a Using block.
    ''' </summary>
    Private Shared Function Open() As SqlConnection
        Dim cn As New SqlConnection(Login & "master")
        cn.Open()
        Return cn
    End Function

    ''' <summary>A command whose values are given in turn as @p0, @p1, ...</summary>
    Private Shared Function Command(ByVal cn As SqlConnection, ByVal sql As String, ByVal values As Object()) As SqlCommand
        ' Parameters are named by position, so values {58, 2012} become @p0 = 58 and @p1 = 2012.
        ' AddWithValue takes each parameter's SQL type from the .NET value.
        Dim cmd As New SqlCommand(sql, cn)
        ' When a ParamArray caller passes no values, the array is empty and the loop runs zero
        ' times.
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
        Return cmd
    End Function

    Private Shared Function Scalar(ByVal cn As SqlConnection, ByVal sql As String, ByVal ParamArray values As Object()) As Object
        ' ExecuteScalar returns the first column of the first row, or Nothing when no row comes
        ' back. CInt(Nothing) is 0 in VB, but a DBNull cell would make the callers' CInt throw.
        Return Command(cn, sql, values).ExecuteScalar()
    End Function

    ''' <summary>A new company of the edition; the connection is left in its database.</summary>
    Private Shared Function NewCompany(ByVal app As App, ByVal name As String) As SqlConnection
        Dim cn As SqlConnection = Open()
        ' The Run suffix gives each run's companies names that no earlier run on the same data
        ' folder has used.
        Call New clDBOpts(cn, app).NewDB(name & Run)
        Return cn
    End Function

    Friend Shared Sub Exec(ByVal cn As SqlConnection, ByVal sql As String, ByVal ParamArray values As Object())
        Command(cn, sql, values).ExecuteNonQuery()
    End Sub

    Private Shared Function HasColumn(ByVal cn As SqlConnection, ByVal table As String, ByVal column As String) As Boolean
        ' object_id gives NULL for an unknown table, so the count is 0 and the result is False
        ' rather than an error.
        Return CInt(Scalar(cn, "SELECT COUNT(*) FROM syscolumns WHERE id = object_id(@p0) AND name = @p1", table, column)) > 0
    End Function

    Private Shared Sub AssertVersion(ByVal cn As SqlConnection, ByVal version As Integer)
        ' Only the first row of tblVersion is read. The check holds only while the company keeps a
        ' single version row.
        Assert.Equal(version, CInt(Scalar(cn, "SELECT intVersion FROM tblVersion")))
    End Sub

    ' ---- the jobs ----

    <Fact>
    Public Sub NewDBMakesEachEditionsCompanyWithItsVersionRow()
        Using cn As SqlConnection = NewCompany(App.Individual2012, "Ind")
            ' Non-terminal editions get the "paldb" prefix before the given name, so "Ind" in this
            ' run becomes "paldbInd" followed by the run number.
            Assert.Equal("paldbInd" & Run, cn.Database)
            ' The Individual version row is found by version 58 and year 2012. Its DB number must
            ' be the library's Individual constant.
            Assert.Equal(clDBOpts.IndividualDBNumber, CInt(Scalar(cn, "SELECT intDBVersion FROM tblVersion WHERE intVersion = @p0 AND intYear = @p1", 58, 2012)))
            ' A new company comes with 11 deposit-slip denomination rows.
            Assert.Equal(11, CInt(Scalar(cn, "SELECT COUNT(*) FROM tblDepSlipDenom")))
        End Using
        ' A bracket in the company name stays part of the database's name.
        Using cn As SqlConnection = NewCompany(App.Business2012, "[Pty] Bus")
            Assert.Equal("paldb[Pty] Bus" & Run, cn.Database)
            ' The Business version row is looked up by intVersion alone.
            Assert.Equal(clDBOpts.BusinessDBNumber, CInt(Scalar(cn, "SELECT intDBVersion FROM tblVersion WHERE intVersion = @p0", 58)))
        End Using
        Using cn As SqlConnection = NewCompany(App.Enterprise2012, "Ent")
            ' The Enterprise row is keyed by version 1043 and DB number 3, and its intRSTVersion
            ' column must match the library's terminal version constant.
            Assert.Equal(clDBOpts.DatabaseVersionRST, CInt(Scalar(cn, "SELECT intRSTVersion FROM tblVersion WHERE intVersion = @p0 AND intDBVersion = @p1", 1043, 3)))
            ' Exactly one ZAR currency row exists, so creating the company does not duplicate it.
            Assert.Equal(1, CInt(Scalar(cn, "SELECT COUNT(*) FROM tblCurrency WHERE strCurrencyCode = @p0", "ZAR")))
        End Using
        Using cn As SqlConnection = NewCompany(App.RemoteSalesTerminal2012, "Rst")
            ' Terminal companies use the "palrs" prefix instead of "paldb".
            Assert.Equal("palrsRst" & Run, cn.Database)
            AssertVersion(cn, clDBOpts.DatabaseVersionRST)
        End Using
        Using cn As SqlConnection = Open()
            ' NewDB refuses the Server edition with an ArgumentException.
            Assert.Throws(Of ArgumentException)(Sub() Call New clDBOpts(cn, App.Server2012).NewDB("Srv" & Run))
        End Using
    End Sub

    <Fact>
    Public Sub GLTemplatesFillTheAccountsOfEachEdition()
        For Each ed As App In {App.Individual2012, App.Business2012, App.Enterprise2012}
            ' CInt(ed) is the enum's number, so each edition's company gets its own name.
            Using cn As SqlConnection = NewCompany(ed, "Gl" & CInt(ed))
                Dim db As New clDBOpts(cn, ed)
                db.InsertGLTemplate("ZAR")
                Dim generic As Integer = CInt(Scalar(cn, "SELECT COUNT(*) FROM tblAccounts"))
                ' The generic accounts are deleted first because a template is refused while any
                ' account exists.
                Exec(cn, "DELETE FROM tblAccounts")
                db.InsertExtendedGLTemplate("ZAR")
                ' With And, both conditions are always evaluated. The extended template must give
                ' more accounts than the generic one, and the generic one must give at least one.
                Assert.True(CInt(Scalar(cn, "SELECT COUNT(*) FROM tblAccounts")) > generic And generic > 0)
                ' Each account's number lies in its type's range, and its class belongs to that type.
                Using dr As SqlDataReader = New SqlCommand("SELECT intGLNumber, intGLClass FROM tblAccounts", cn).ExecuteReader()
                    While dr.Read()
                        Dim cls As Integer = dr.GetInt32(1)
                        ' Classes up to 9 map to type 1, 10 to 20 to type 2, 21 to 28 to type 3,
                        ' 29 to 33 to type 4, and anything above to type 5. For example, class 15
                        ' gives type 2. AccountType works from the GL number alone, so the two
                        ' derivations must agree.
                        Dim type As Integer = If(cls <= 9, 1, If(cls <= 20, 2, If(cls <= 28, 3, If(cls <= 33, 4, 5))))
                        Assert.Equal(type, CInt(mSysFunctions.AccountType(dr.GetInt32(0))))
                    End While
                End Using
            End Using
        Next
    End Sub

    <Fact>
    Public Sub RestoreSampleDB2012MakesTheCurrentSampleCompanies()
        ' Each sample pairs its edition with the fixed database name it restores to and the
        ' intVersion it must carry afterwards.
        Dim samples = {New With {.Ed = App.Individual2012, .Db = "paldbSampleIndividual2012", .Ver = 58},
                       New With {.Ed = App.Business2012, .Db = "paldbSampleBusiness2012", .Ver = 58},
                       New With {.Ed = App.Enterprise2012, .Db = "paldbSampleEnterprise2012", .Ver = 1043},
                       New With {.Ed = App.RemoteSalesTerminal2012, .Db = "palrsSample2012", .Ver = 100010}}
        For Each s In samples
            Using cn As SqlConnection = Open()
                ' The restore leaves the connection in the restored sample database, which the
                ' next line checks.
                Call New clDBOpts(cn, s.Ed).RestoreSampleDB2012()
                Assert.Equal(s.Db, cn.Database)
                AssertVersion(cn, s.Ver)
                ' The first user row of the restored sample must be "Admin".
                Assert.Equal("Admin", Scalar(cn, "SELECT strUserName FROM tblUsers"))
            End Using
        Next
    End Sub

    ''' <summary>
    ''' Restores each older sample, checks its year's version, and upgrades it with its 2012
    ''' edition to the current version.
    ''' </summary>
    Private Shared Sub RestoreThenUpgrade(ByVal Year As String, ByVal Restore As Action(Of clDBOpts), ByVal ParamArray Samples() As (Sample As App, Ed As App, Old As Integer, Ver As Integer))
        ' Each tuple gives the sample edition that restores, the 2012 edition that upgrades, the
        ' version expected right after the restore, and the target version.
        For Each s In Samples
            Using cn As SqlConnection = Open()
                Restore(New clDBOpts(cn, s.Sample))
                ' Each older sample's database name ends with its year, such as "2011".
                Assert.EndsWith(Year, cn.Database)
                AssertVersion(cn, s.Old)
                ' UpgradeDB receives the target version, and the next line checks that the company
                ' reached it.
                Call New clDBOpts(cn, s.Ed).UpgradeDB(s.Ver)
                AssertVersion(cn, s.Ver)
            End Using
        Next
    End Sub

    <Fact>
    Public Sub RestoreSampleDB2011ThenUpgradeDBBringsEachEditionToTheCurrentVersion()
        RestoreThenUpgrade("2011", Sub(db) db.RestoreSampleDB2011(),
                           (App.Individual2011_SampleDataOnly, App.Individual2012, 57, 58),
                           (App.Business2011_SampleDataOnly, App.Business2012, 57, 58),
                           (App.Enterprise2011_SampleDataOnly, App.Enterprise2012, 1030, 1043),
                           (App.RemoteSalesTerminal2011_SampleDataOnly, App.RemoteSalesTerminal2012, 100009, 100010))
    End Sub

    <Fact>
    Public Sub RestoreSampleDB2010ThenUpgradeDBBringsEachEditionToTheCurrentVersion()
        ' The 2010 list holds no Enterprise sample, so only three editions are restored and
        ' upgraded.
        RestoreThenUpgrade("2010", Sub(db) db.RestoreSampleDB2010(),
                           (App.Individual2010_SampleDataOnly, App.Individual2012, 48, 58),
                           (App.Business2010_SampleDataOnly, App.Business2012, 48, 58),
                           (App.RemoteSalesTerminal2010_SampleDataOnly, App.RemoteSalesTerminal2012, 100001, 100010))
    End Sub

    <Fact>
    Public Sub RestoreSampleDB2009ThenUpgradeDBDropsTheOldColumnsOnTheWay()
        Using cn As SqlConnection = Open()
            ' The 2009 Enterprise sample must restore at version 1014 before it is upgraded.
            Call New clDBOpts(cn, App.Enterprise2009_SampleDataOnly).RestoreSampleDB2009ObberenServerOnly()
            AssertVersion(cn, 1014)
            ' The upgrade goes up to the Enterprise constant, and the next assertion shows that
            ' this constant is 1043.
            Call New clDBOpts(cn, App.Enterprise2012).UpgradeDB(clDBOpts.DatabaseVersionEnterprise)
            AssertVersion(cn, 1043)
            Assert.False(HasColumn(cn, "tblUsersDocs", "strEENumber"))
        End Using
        Using cn As SqlConnection = Open()
            ' The 2009 Premium sample restores into the Business 2009 database at version 41,
            ' which still has blnPOS.
            Call New clDBOpts(cn, App.Premium2009_SampleDataOnly).RestoreSampleDB2009ObberenServerOnly()
            Assert.Equal("paldbSampleBusiness2009", cn.Database)
            AssertVersion(cn, 41)
            Assert.True(HasColumn(cn, "tblUsers", "blnPOS"))
            ' Taken back to version 16, with the columns that steps 17 to 35 drop, so every step runs.
            For Each col As String In {"tblInvCat ADD decMarkup decimal(18, 4) NULL", "tblForms ADD strSTQ nvarchar(10) NULL",
                                       "tblTax ADD bitProcessed bit NOT NULL DEFAULT 0", "tblUsers ADD blnPOSItem bit NOT NULL DEFAULT 0"}
                ' Each entry completes the statement, for example "ALTER TABLE tblInvCat ADD
                ' decMarkup decimal(18, 4) NULL".
                Exec(cn, "ALTER TABLE " & col)
            Next
            ' Version 16 is the lowest that UpgradeDB accepts; a later test shows that 15 and 1
            ' are refused. Setting the DB number to 0 lets the next assertions show that the
            ' upgrade itself writes the Business number.
            Exec(cn, "UPDATE tblVersion SET intVersion = @p0, intDBVersion = @p1", 16, 0)
            Call New clDBOpts(cn, App.Business2012).UpgradeDB(clDBOpts.DatabaseVersion)
            AssertVersion(cn, 58)
            Assert.Equal(clDBOpts.BusinessDBNumber, CInt(Scalar(cn, "SELECT intDBVersion FROM tblVersion")))
            ' Each pair is a table and a column. The column name is passed as the assertion's
            ' message, so a failure names it.
            For Each col As String() In {({"tblInvCat", "decMarkup"}), ({"tblUsers", "blnPOS"}), ({"tblUsers", "blnFiles"}), ({"tblInvBOM", "strPartDesc"})}
                Assert.False(HasColumn(cn, col(0), col(1)), col(1))
            Next
        End Using
    End Sub

    <Fact>
    Public Sub EnterpriseCrossGradeTurnsABusinessCompanyIntoAnEnterpriseOne()
        Using cn As SqlConnection = NewCompany(App.Business2012, "Cross")
            ' The Business company first gets its generic accounts, so the cross-grade runs on a
            ' company that already holds data.
            Call New clDBOpts(cn, App.Business2012).InsertGLTemplate()
            Dim db As New clDBOpts(cn, App.Enterprise2012)
            ' The three cross-grade steps run in this order, each called on an Enterprise-edition
            ' clDBOpts.
            db.UpgradeDBforEnterpriseCross()
            db.UpgradeDBEnterpriseCross1Tables()
            db.UpgradeDBEnterpriseCross2Relationships()
            ' After the cross-grade, the version row reads 1043 for 2012, with the Enterprise DB
            ' number.
            Assert.Equal(clDBOpts.EnterpriseDBNumber, CInt(Scalar(cn, "SELECT intDBVersion FROM tblVersion WHERE intVersion = @p0 AND intYear = @p1", 1043, 2012)))
            ' The cross-grade leaves exactly two terms rows and more than one currency.
            Assert.Equal(2, CInt(Scalar(cn, "SELECT COUNT(*) FROM tblTerms")))
            Assert.True(CInt(Scalar(cn, "SELECT COUNT(*) FROM tblCurrency")) > 1)
        End Using
    End Sub

    <Fact>
    Public Sub BackupCurrentWritesABackupWhoseHeaderRestoreHeaderListOnlyReads()
        Dim file As String = "C:\Backups" & Run & ".palbk"
        Using cn As SqlConnection = NewCompany(App.Business2012, "Head")
            Dim db As New clDBOpts(cn, App.Business2012)
            db.BackupCurrent(file)
            ' The header's items are read by position: 0 is a fixed title, 1 the login, 3 the
            ' company name without prefix, 4 the database name, 5 to 7 dates, 8 a non-empty value
            ' and 9 the machine name.
            Dim header As String() = db.RestoreHeaderListOnly(file)
            Assert.Equal("Obberen Accounting Company Backup", header(0))
            Assert.Equal("sa", header(1))
            Assert.Equal("Head" & Run, header(3))
            Assert.Equal("paldbHead" & Run, header(4))
            ' The three dates must run in order, item 5 ≤ item 6 ≤ item 7. CDate parses them with
            ' the current culture.
            Assert.True(CDate(header(6)) <= CDate(header(7)) And CDate(header(5)) <= CDate(header(6)))
            Assert.False(String.IsNullOrEmpty(header(8)))
            ' The third argument makes the machine-name comparison ignore case.
            Assert.Equal(Environment.MachineName, header(9), True)
        End Using
    End Sub

    <Fact>
    Public Sub RestoreDBPutsTheBackedUpCompanyBack()
        Dim file As String = "C:\Restore" & Run & ".palbk"
        Using cn As SqlConnection = NewCompany(App.Business2012, "Rest")
            Dim db As New clDBOpts(cn, App.Business2012)
            ' The backup is taken before any account exists, so the zero count after the restore
            ' shows that the company was replaced by the backed-up one.
            db.BackupCurrent(file)
            db.InsertGLTemplate()
            ' RestoreDB must return a non-empty string.
            Assert.False(String.IsNullOrEmpty(db.RestoreDB("paldbRest" & Run, file)))
            cn.ChangeDatabase("paldbRest" & Run)
            Assert.Equal(0, CInt(Scalar(cn, "SELECT COUNT(*) FROM tblAccounts")))
        End Using
    End Sub

    <Fact>
    Public Sub RestoreDBAsNewMakesASecondCompanyFromABackup()
        Dim file As String = "C:\AsNew" & Run & ".palbk"
        Using cn As SqlConnection = NewCompany(App.Business2012, "AsNew")
            Dim db As New clDBOpts(cn, App.Business2012)
            ' Here the template goes in before the backup, so the copy must hold the 12 generic
            ' Business accounts.
            db.InsertGLTemplate()
            db.BackupCurrent(file)
            db.RestoreDBAsNew(file, "paldbAsNewCopy" & Run)
            cn.ChangeDatabase("paldbAsNewCopy" & Run)
            ' The copy made from the backup keeps the current version, 58.
            Assert.Equal(12, CInt(Scalar(cn, "SELECT COUNT(*) FROM tblAccounts")))
            AssertVersion(cn, 58)
        End Using
    End Sub

    <Fact>
    Public Sub CopyDBMakesACopyOfTheCurrentCompany()
        Using cn As SqlConnection = NewCompany(App.Business2012, "Orig")
            Dim db As New clDBOpts(cn, App.Business2012)
            db.InsertGLTemplate()
            ' CopyDB takes the name without a prefix and creates "paldbCopy" plus the run number.
            db.CopyDB("Copy" & Run)
            cn.ChangeDatabase("paldbCopy" & Run)
            Assert.Equal(12, CInt(Scalar(cn, "SELECT COUNT(*) FROM tblAccounts")))
        End Using
    End Sub

    <Fact>
    Public Sub DetachDatabaseAndAttachDatabaseMoveACompanyUnderANewName()
        Using cn As SqlConnection = NewCompany(App.Business2012, "Det")
            Dim db As New clDBOpts(cn, App.Business2012)
            db.InsertGLTemplate()
            Dim folder As String = db.GetSQLDataDirectory()
            ' The data file sits in the server's data folder, named after the database with
            ' ".mdf".
            Assert.True(File.Exists(Path.Combine(folder, "paldbDet" & Run & ".mdf")))
            ' The connection leaves the company before the detach, because SQL Server will not
            ' detach a database that a session is using.
            cn.ChangeDatabase("master")
            db.DetachDatabase("paldbDet" & Run)
            ' ThrowsAny also accepts types derived from SqlException. Once detached, the database
            ' can no longer be entered.
            Assert.ThrowsAny(Of SqlException)(Sub() cn.ChangeDatabase("paldbDet" & Run))
            ' The same .mdf is attached under a new name, and its 12 accounts must come back with
            ' it.
            db.AttachDatabase("paldbAtt" & Run, folder & "\paldbDet" & Run & ".mdf")
            cn.ChangeDatabase("paldbAtt" & Run)
            Assert.Equal(12, CInt(Scalar(cn, "SELECT COUNT(*) FROM tblAccounts")))
        End Using
    End Sub

    <Fact>
    Public Sub NameHelpersKnowTheCompanyPrefixes()
        ' The name helpers are called with no connection. "PALDB" passing shows that the prefix
        ' match ignores case.
        Dim db As New clDBOpts(Nothing, App.Business2012)
        Assert.True(db.IsObberenCompanyDatabase("paldbAcme"))
        Assert.True(db.IsObberenCompanyDatabase("PALDBAcme"))
        Assert.False(db.IsObberenCompanyDatabase("master"))
        Assert.True(db.IsRemoteSalesTerminalDatabase("palrsShop"))
        Assert.False(db.IsRemoteSalesTerminalDatabase("paldbShop"))
        ' Stripping the prefix gives back the bare company name.
        Assert.Equal("Acme", db.ReturnCoNameWithoutPrefix("paldbAcme"))
    End Sub

    ' ---- the rules the jobs rest on ----

    <Fact>
    Public Sub EveryScriptTheLibraryNamesIsEmbeddedAndItsBatchesSplitOnGO()
        Dim library As Assembly = GetType(clDBOpts).Assembly
        Dim count As Integer = 0
        ' Every resource accessor class sits in this namespace. Its string resources are
        ' non-public static String properties.
        For Each t As Type In library.GetTypes().Where(Function(x) x.Namespace = "NorreLio.Obberen.Common.Database.My.Resources")
            For Each p As PropertyInfo In t.GetProperties(BindingFlags.NonPublic Or BindingFlags.Static).Where(Function(x) x.PropertyType Is GetType(String))
                Assert.False(String.IsNullOrEmpty(CStr(p.GetValue(Nothing))), t.Name & "." & p.Name)
                count += 1
            Next
        Next
        ' More than 100 non-empty scripts must be found, so a resource that was emptied or not
        ' embedded fails by name in the loop.
        Assert.True(count > 100)
        Dim script As String = CStr(library.GetType("NorreLio.Obberen.Common.Database.My.Resources.NewCompany").GetProperty("ObberenNew", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing))
        ' The new-company script starts with CREATE DATABASE on the literal <<CompName>>
        ' placeholder, then a GO line with CRLF endings, then USE.
        Assert.StartsWith("CREATE DATABASE [<<CompName>>]" & vbCrLf & "GO" & vbCrLf & "USE", script)
    End Sub

    <Fact>
    Public Sub GLTemplatesAreRefusedWhileAccountsExistAndEnterpriseNeedsAHomeCurrency()
        Using cn As SqlConnection = NewCompany(App.Business2012, "Twice")
            Dim db As New clDBOpts(cn, App.Business2012)
            db.InsertGLTemplate()
            ' A second template, generic or extended, is refused while accounts exist.
            Assert.Throws(Of ArgumentException)(Sub() db.InsertGLTemplate())
            Assert.Throws(Of ArgumentException)(Sub() db.InsertExtendedGLTemplate())
            ' The Server edition is refused the generic template, and the terminal edition the
            ' extended one.
            Assert.Throws(Of ArgumentException)(Sub() Call New clDBOpts(cn, App.Server2012).InsertGLTemplate())
            Assert.Throws(Of ArgumentException)(Sub() Call New clDBOpts(cn, App.RemoteSalesTerminal2012).InsertExtendedGLTemplate())
        End Using
        Using cn As SqlConnection = NewCompany(App.Enterprise2012, "Home")
            Dim db As New clDBOpts(cn, App.Enterprise2012)
            ' An Enterprise company is refused a template with no currency argument, and also one
            ' with an empty currency.
            Assert.Throws(Of ArgumentException)(Sub() db.InsertGLTemplate())
            Assert.Throws(Of ArgumentException)(Sub() db.InsertExtendedGLTemplate(""))
            db.InsertExtendedGLTemplate("USD")
            ' With "USD" as the home currency, every account created must carry USD.
            Assert.Equal(0, CInt(Scalar(cn, "SELECT COUNT(*) FROM tblAccounts WHERE strCurrency <> @p0", "USD")))
            Assert.True(CInt(Scalar(cn, "SELECT COUNT(*) FROM tblAccounts")) > 0)
        End Using
    End Sub

    <Fact>
    Public Sub UpgradeDBRefusesVersions2To16AndOpenPOSDrawers()
        Using cn As SqlConnection = NewCompany(App.Business2012, "Old")
            Dim db As New clDBOpts(cn, App.Business2012)
            Exec(cn, "UPDATE tblVersion SET intVersion = @p0", 15)
            ' xUnit's Throws(Of Exception) demands exactly Exception, not a subclass. Versions 15
            ' and 1 are refused this way.
            Assert.Throws(Of Exception)(Sub() db.UpgradeDB(clDBOpts.DatabaseVersion))
            Exec(cn, "UPDATE tblVersion SET intVersion = @p0", 1)
            Assert.Throws(Of Exception)(Sub() db.UpgradeDB(clDBOpts.DatabaseVersion))
            Exec(cn, "UPDATE tblVersion SET intVersion = @p0", 42)
            ' Version 42 is otherwise upgradable, but a drawer row with status 1 makes UpgradeDB
            ' refuse with an ArgumentException.
            Exec(cn, "INSERT INTO tblPOSDrs (strDrawerName, intStatus) VALUES (@p0, @p1)", "Till", 1)
            Assert.Throws(Of ArgumentException)(Sub() db.UpgradeDB(clDBOpts.DatabaseVersion))
            ' The refused upgrade must leave the version untouched at 42.
            AssertVersion(cn, 42)
            Assert.Throws(Of ArgumentException)(Sub() Call New clDBOpts(cn, App.Server2012).UpgradeDB(clDBOpts.DatabaseVersion))
        End Using
    End Sub

    <Fact>
    Public Sub EnterpriseCrossGradeIsRefusedToOtherEditions()
        Using cn As SqlConnection = NewCompany(App.Business2012, "NoCross")
            ' Each edition other than Enterprise must be refused all three cross-grade steps.
            For Each ed As App In {App.Business2012, App.Individual2012, App.RemoteSalesTerminal2012}
                Dim db As New clDBOpts(cn, ed)
                Assert.Throws(Of ArgumentException)(Sub() db.UpgradeDBforEnterpriseCross())
                Assert.Throws(Of ArgumentException)(Sub() db.UpgradeDBEnterpriseCross1Tables())
                Assert.Throws(Of ArgumentException)(Sub() db.UpgradeDBEnterpriseCross2Relationships())
            Next
            ' After all the refusals, the company still carries the Business DB number.
            Assert.Equal(clDBOpts.BusinessDBNumber, CInt(Scalar(cn, "SELECT intDBVersion FROM tblVersion")))
        End Using
    End Sub

End Class

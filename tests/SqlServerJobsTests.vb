Imports System.Data.SqlClient
Imports NorreLio.Obberen.Common.Settings
Imports NorreLio.Obberen.Common.Settings.mEnums

''' <summary>
''' The jobs that run on SQL Server, against the SQL Server stand-in that run-tests.sh starts on
''' 127.0.0.1:1433 with a fresh data folder (login sa, password from the stand-in's logins.txt):
''' 004's per-user settings (clUserSet) on a company database's tblUsersSets.
''' </summary>
Public Class SqlServerJobsTests

    Private Const Server As String = "Data Source=127.0.0.1,1433;User ID=sa;Password=StandIn.sa1;Pooling=False;Initial Catalog="
    Private Shared ReadOnly Run As String = (DateTime.UtcNow.Ticks \ 10000000 Mod 1000000).ToString

    ''' <summary>The table as 001's new-company script makes it, in the column order clUserSet reads.</summary>
    Private Const UsersSets As String = "CREATE TABLE [dbo].[tblUsersSets] ([strUserName] [nvarchar](50) NULL, [strKey] [nvarchar](50) NOT NULL, [strSetting] [nvarchar](255) NULL, [intSetting] [int] NULL, [decSetting] [decimal](18, 4) NULL, [dteSetting] [datetime] NULL, [bitSetting] [bit] NULL"

    ''' <summary>A new database holding tblUsersSets (with an extra clause, if given); returns its name.</summary>
    Private Shared Function NewCompany(ByVal name As String, Optional ByVal extra As String = "") As String
        Dim db As String = "paldb" & name & Run
        Using cn As New SqlConnection(Server & "master")
            cn.Open()
            Call New SqlCommand("CREATE DATABASE [" & db & "]", cn).ExecuteNonQuery()
            cn.ChangeDatabase(db)
            If extra IsNot Nothing Then Call New SqlCommand(UsersSets & extra & ")", cn).ExecuteNonQuery()
        End Using
        Return db
    End Function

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
        Assert.Equal(365, byDefault.DaysAPBRS)
        SetAll(byDefault, 50)
        byDefault.SaveSettingsOnAppClose()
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
        Assert.Equal(ConnectionState.Closed, cn.State)
        AssertAll(New clUserSet(cn, False, "anna"), 10)
    End Sub

    <Fact>
    Public Sub NoUserNameWithoutTheDefaultUserIsRefused()
        Dim cn As New SqlConnection(Server & "master")
        Assert.Throws(Of ArgumentException)(Function() New clUserSet(cn, False))
        Assert.Throws(Of ArgumentException)(Function() New clUserSet(cn, False, Nothing))
        Assert.Equal(ConnectionState.Closed, cn.State)
    End Sub

    <Fact>
    Public Sub ConnectionOpenedByTheCallerStaysOpenAndItsOwnIsClosed()
        Dim db As String = NewCompany("UsrConn")
        Dim closed As New SqlConnection(Server & db)
        Dim s As New clUserSet(closed, False, "anna")
        Assert.Equal(ConnectionState.Closed, closed.State)
        s.SaveSettingsOnAppClose()
        Assert.Equal(ConnectionState.Closed, closed.State)

        Using opened As New SqlConnection(Server & db)
            opened.Open()
            Dim t As New clUserSet(opened, False, "anna")
            t.DaysCustStat = 45
            t.SaveSettingsOnAppClose()
            t.ReLoadSettings()
            Assert.Equal(ConnectionState.Open, opened.State)
            Assert.Equal(45, New clUserSet(closed, False, "anna").DaysCustStat)
        End Using
    End Sub

    <Fact>
    Public Sub ServerErrorsCarrySqlServerNumbers()
        ' No tblUsersSets: 208 (Invalid Object Name in the error dialog); the connection is closed again.
        Dim noTable As New SqlConnection(Server & NewCompany("UsrNoTbl", Nothing))
        Assert.Equal(208, Assert.Throws(Of SqlException)(Function() New clUserSet(noTable, False, "anna")).Number)
        Assert.Equal(ConnectionState.Closed, noTable.State)
        ' A database that is not there: 4060 (Company Not Ready); a wrong password: 18456.
        Dim noDb As New SqlConnection(Server & "paldbNothing" & Run)
        Assert.Equal(4060, Assert.Throws(Of SqlException)(Function() New clUserSet(noDb, True)).Number)
        Dim badLogin As New SqlConnection(Server.Replace("StandIn.sa1", "wrong") & "master")
        Assert.Equal(18456, Assert.Throws(Of SqlException)(Function() New clUserSet(badLogin, True)).Number)
    End Sub

End Class

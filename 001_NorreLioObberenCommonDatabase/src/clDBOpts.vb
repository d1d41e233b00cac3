Imports System.Data
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text.RegularExpressions


''' <summary>
''' Creates, copies, backs up, restores, attaches, detaches and upgrades the company databases of
''' one application edition, using a single SQL Server connection supplied by the caller. Each
''' public method sends its commands over that shared connection, and the edition passed to the
''' constructor decides which embedded script or template is used and which operations are refused.
''' Multi-batch scripts from the resources go through RunScript, which splits them on GO lines and
''' runs the pieces in order. UpgradeDB advances a database one version number at a time by reading
''' tblVersion, running that step's script, and reading tblVersion again. RestoreDB and
''' RestoreDBAsNew leave the connection switched to the master database after they return.
''' </summary>
Public Class clDBOpts

    ''' <summary>
    ''' Shared by every method and never opened, closed or disposed here, so the caller must pass an
    ''' open connection and keep it open. Its current database is the one that backups, template
    ''' inserts and upgrades act on.
    ''' </summary>
    Private cn As SqlConnection
    ''' <summary>
    ''' Fixed at construction. Most operations use it either to pick an embedded script or to reject
    ''' the Server2012 and RemoteSalesTerminal2012 editions.
    ''' </summary>
    Private CurrentObberenApplication As ObberenApplication

    ''' <summary>
    ''' The 2012 members select live-company behaviour. The members ending in _SampleDataOnly are
    ''' matched only by the RestoreSampleDB2009 to RestoreSampleDB2011 methods.
    ''' </summary>
    Public Enum ObberenApplication
        Business2012 = 0
        Individual2012 = 1
        Enterprise2012 = 3
        Server2012 = 4
        Premium2009_SampleDataOnly = 5
        Enterprise2009_SampleDataOnly = 6
        RemoteSalesTerminal2012 = 7
        Individual2010_SampleDataOnly = 8
        Business2010_SampleDataOnly = 9
        Enterprise2010_SampleDataOnly = 10
        RemoteSalesTerminal2010_SampleDataOnly = 11
        Individual2011_SampleDataOnly = 12
        Business2011_SampleDataOnly = 13
        Enterprise2011_SampleDataOnly = 14
        RemoteSalesTerminal2011_SampleDataOnly = 15
    End Enum


    ''' <summary>
    ''' Target intVersion values written to tblVersion by NewDB and used as upgrade targets. There
    ''' are three separate numbering ranges: the standard editions, Enterprise, and the remote sales
    ''' terminal. UpgradeDB's Select Case covers each range.
    ''' </summary>
    Public Const DatabaseVersion = 58
    Public Const DatabaseVersionEnterprise = 1043
    Public Const DatabaseVersionRST = 100010
    Public Const DatabaseVersionSMS = 20
    ''' <summary>
    ''' These equal DatabaseVersion and DatabaseVersionEnterprise. A standard database is first
    ''' upgraded to 58 and is then stamped as Enterprise 1043 by
    ''' UpgradeDBEnterpriseCross2Relationships.
    ''' </summary>
    Public Const CrossToEnterpriseDBNumber = 58
    Public Const CrossToEnterpriseDBNumberEnterprise = 1043
    Public Const ProductYearVersion As Integer = 2012
    ''' <summary>
    ''' Built at run time from the running assembly's version, so it cannot be a Const. For example,
    ''' version 4.2.x.x gives "4.2", which NewDB writes into tblVersion as a quoted string.
    ''' </summary>
    Public ProductSoftVersion As String = My.Application.Info.Version.Major.ToString & "." & My.Application.Info.Version.Minor.ToString
    ''' <summary>
    ''' Database names for RST companies start with "palrs" and all other companies start with
    ''' "paldb". Both prefixes are five characters long, and ReturnCoNameWithoutPrefix depends on
    ''' that.
    ''' </summary>
    Public Const DatabasePrefixRST As String = "palrs"
    Public Const DatabasePrefix As String = "paldb"
    ''' <summary>
    ''' Read once from the application settings when the type is first used.
    ''' </summary>
    Public Shared ReadOnly DefaultUserName As String = My.MySettings.Default.DefaultUserName
    Public Shared ReadOnly DefaultPassword As String = My.MySettings.Default.DefaultPassword
    ''' <summary>
    ''' Edition codes stored in the intDBVersion column of tblVersion by NewDB, by upgrade step 31
    ''' and by the Enterprise cross-upgrade.
    ''' </summary>
    Public Const IndividualDBNumber = 0
    Public Const BusinessDBNumber = 1
    Public Const ExpressDBNumber = 2
    Public Const EnterpriseDBNumber = 3

    ''' <summary>
    ''' Only keeps references to the connection and the edition. Nothing is validated or executed
    ''' until a method is called.
    ''' </summary>
    Public Sub New(ByRef OpenConnection As SqlConnection, CalneroApp As ObberenApplication)
        cn = OpenConnection
        CurrentObberenApplication = CalneroApp
    End Sub

    ''' <summary>
    ''' Loads the basic chart of accounts for the current edition into an empty company. It runs
    ''' only when tblAccounts has no rows, so a partial chart is never merged with a template.
    ''' </summary>
    Public Sub InsertGLTemplate(Optional HomeCurrencyEnterpriseOnly As String = "")
        If CurrentObberenApplication = ObberenApplication.Server2012 Then
            Throw New ArgumentException("Server Application Not Allowed in Database Library Functions.")
        End If
        If CurrentObberenApplication = ObberenApplication.RemoteSalesTerminal2012 Then
            Throw New ArgumentException("Remote Sales Terminal Not Allowed in Database Library Functions.")
        End If
        ' COUNT(intGLNumber) counts non-null account numbers, so any existing account blocks the
        ' insert before anything is written.
        Dim cmdCountAccts As New SqlCommand("SELECT COUNT(intGLNumber) FROM tblAccounts", cn)
        Dim NumOfAcct As Integer = cmdCountAccts.ExecuteScalar
        If NumOfAcct <> 0 Then
            Throw New ArgumentException("Cannot insert accounts template while accounts exist in company.")
        End If
        Dim cmdTemplate As New SqlCommand
        cmdTemplate.Connection = cn
        Select Case CurrentObberenApplication
            Case ObberenApplication.Individual2012
                cmdTemplate.CommandText = My.Resources.LedgerTemplates.GLIndGeneric
            Case ObberenApplication.Business2012
                cmdTemplate.CommandText = My.Resources.LedgerTemplates.GLBusinessGeneric
            Case ObberenApplication.Enterprise2012
                ' Enterprise templates need a currency code for their account rows, so an empty or
                ' omitted argument is rejected before the template is loaded.
                If Len(HomeCurrencyEnterpriseOnly) = 0 Then
                    Throw New ArgumentException("Cannot insert accounts without home currency code.")
                End If
                Dim EntTemplateString As String = My.Resources.LedgerTemplates.GLEntGeneric
                ' Replace is case-sensitive here and rewrites every N'ZAR literal in the template.
                ' For example, passing "USD" turns N'ZAR into N'USD throughout.
                EntTemplateString = Replace(EntTemplateString, "N'ZAR", "N'" & HomeCurrencyEnterpriseOnly)
                cmdTemplate.CommandText = EntTemplateString
        End Select
        ' The template is sent as one command and is not passed through RunScript, so it must not
        ' contain GO separators.
        cmdTemplate.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Same guards and currency handling as InsertGLTemplate, but it loads the extended account
    ''' templates instead of the generic ones.
    ''' </summary>
    Public Sub InsertExtendedGLTemplate(Optional HomeCurrencyEnterpriseOnly As String = "")
        If CurrentObberenApplication = ObberenApplication.Server2012 Then
            Throw New ArgumentException("Server Application Not Allowed in Database Library Functions.")
        End If
        If CurrentObberenApplication = ObberenApplication.RemoteSalesTerminal2012 Then
            Throw New ArgumentException("Remote Sales Terminal Not Allowed in Database Library Functions.")
        End If
        Dim cmdCountAccts As New SqlCommand("SELECT COUNT(intGLNumber) FROM tblAccounts", cn)
        Dim NumOfAcct As Integer = cmdCountAccts.ExecuteScalar
        If NumOfAcct <> 0 Then
            Throw New ArgumentException("Cannot insert accounts template while accounts exist in company.")
        End If
        Dim cmdTemplate As New SqlCommand
        cmdTemplate.Connection = cn
        Select Case CurrentObberenApplication
            Case ObberenApplication.Individual2012
                cmdTemplate.CommandText = My.Resources.LedgerTemplates.GLIndExtended
            Case ObberenApplication.Business2012
                cmdTemplate.CommandText = My.Resources.LedgerTemplates.GLBusinessExtended
            Case ObberenApplication.Enterprise2012
                If Len(HomeCurrencyEnterpriseOnly) = 0 Then
                    Throw New ArgumentException("Cannot insert accounts without home currency code.")
                End If
                Dim EntTemplateString As String = My.Resources.LedgerTemplates.GLEntExtended
                EntTemplateString = Replace(EntTemplateString, "N'ZAR", "N'" & HomeCurrencyEnterpriseOnly)
                cmdTemplate.CommandText = EntTemplateString
        End Select
        cmdTemplate.ExecuteNonQuery()
    End Sub


    ''' <summary>
    ''' Creates a new company database from the embedded creation script for the current edition. It
    ''' then stamps tblVersion and, for non-RST editions, loads the deposit slip denominations.
    ''' Enterprise also loads the currency dictionary.
    ''' </summary>
    Public Sub NewDB(ByVal CompanyName As String)
        If CurrentObberenApplication = ObberenApplication.Server2012 Then
            Throw New ArgumentException("Server Application Not Allowed in Database Library Functions.")
        End If
        Dim PalNewDB As String
        ' Enterprise and RST each have their own creation script. Every other edition that gets
        ' past the Server check uses the common one.
        If CurrentObberenApplication = ObberenApplication.Enterprise2012 Then
            PalNewDB = My.Resources.NewCompany.ObberenNewEnt
        ElseIf CurrentObberenApplication = ObberenApplication.RemoteSalesTerminal2012 Then
            PalNewDB = My.Resources.NewCompany.ObberenNewRST
        Else
            PalNewDB = My.Resources.NewCompany.ObberenNew
        End If
        If Not CurrentObberenApplication = ObberenApplication.RemoteSalesTerminal2012 Then
            ' The placeholder becomes the prefixed name with each ] doubled, so it can sit inside
            ' a bracketed identifier. For example, company "A]B" becomes paldbA]]B.
            PalNewDB = Replace(PalNewDB, "<<CompName>>", Replace(DatabasePrefix & CompanyName, "]", "]]"))
        Else
            PalNewDB = Replace(PalNewDB, "<<CompName>>", Replace(DatabasePrefixRST & CompanyName, "]", "]]"))
        End If
        ' The INSERT and the follow-up scripts below run on cn in whatever database the connection
        ' is using after the creation script completes.
        RunScript(PalNewDB)
        Dim cmdVersionToDB As SqlCommand
        cmdVersionToDB = New SqlCommand("", cn)
        Select Case CurrentObberenApplication
            Case ObberenApplication.Individual2012
                ' Positional values: intVersion twice, product year, the quoted
                ' ProductSoftVersion, the edition code, and a new GUID. For Business, this gives
                ' 58, 58, 2012, the soft version, 1 and NewID().
                cmdVersionToDB.CommandText = "INSERT INTO [dbo].[tblVersion] VALUES (" & DatabaseVersion & "," & DatabaseVersion & "," & ProductYearVersion & ",'" & ProductSoftVersion & "'," & IndividualDBNumber & ",NewID())"
                RunScript(My.Resources.LedgerTemplates.DepositSlipDenom)
            Case ObberenApplication.Business2012
                cmdVersionToDB.CommandText = "INSERT INTO [dbo].[tblVersion] VALUES (" & DatabaseVersion & "," & DatabaseVersion & "," & ProductYearVersion & ",'" & ProductSoftVersion & "'," & BusinessDBNumber & ",NewID())"
                RunScript(My.Resources.LedgerTemplates.DepositSlipDenom)
            Case ObberenApplication.Enterprise2012
                ' The Enterprise row has one more column than the standard row and records
                ' DatabaseVersionRST after the GUID.
                cmdVersionToDB.CommandText = "INSERT INTO [dbo].[tblVersion] VALUES (" & DatabaseVersionEnterprise & "," & DatabaseVersionEnterprise & "," & ProductYearVersion & ",'" & ProductSoftVersion & "'," & EnterpriseDBNumber & ",NewID()," & DatabaseVersionRST & ")"
                Dim currdictComm As SqlCommand = New SqlCommand
                currdictComm.Connection = cn
                ' Runs as a single command without GO splitting, just like the ledger templates.
                currdictComm.CommandText = My.Resources.LedgerTemplates.CurrencyDictionary
                currdictComm.ExecuteNonQuery()
                RunScript(My.Resources.LedgerTemplates.DepositSlipDenom)
            Case ObberenApplication.RemoteSalesTerminal2012
                ' The RST row has no edition-code column, and no deposit slip script runs for this
                ' edition.
                cmdVersionToDB.CommandText = "INSERT INTO [dbo].[tblVersion] VALUES (" & DatabaseVersionRST & "," & DatabaseVersionRST & "," & ProductYearVersion & ",'" & ProductSoftVersion & "',NewID())"
        End Select
        cmdVersionToDB.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Copies the current company into a new database named paldb plus NewCompanyName. It backs up
    ''' the current database to a password-protected file and then restores that file under the new
    ''' name, with new physical file names.
    ''' </summary>
    Public Sub CopyDB(NewCompanyName As String)
        Dim SQLDataDirectory As String
        Dim cmdFileList As SqlCommand
        Dim cmdBackup, cmdRestore As SqlCommand
        Dim DataFileName, LogFileName, CopyScript, CopyFileName As String

        ' Resolved first, while cn still points at the source company, so that sp_helpfile reports
        ' that company's files.
        SQLDataDirectory = GetSQLDataDirectory()

        cmdBackup = New SqlCommand
        cmdBackup.Connection = cn
        Const PartOne As String = "BACKUP DATABASE @SQDatabase"
        Const PartTwo As String = " TO DISK = @SQFileName"
        ' INIT overwrites any backup sets already in the file, and SKIP ignores expiration checks.
        ' The same password clause has to be repeated in the FILELISTONLY and RESTORE commands
        ' below, or they cannot read the file.
        Const PartThree As String = " WITH DESCRIPTION = 'Obberen', PASSWORD = '<BackupPassword>', INIT, SKIP"
        cmdBackup.CommandText = PartOne & PartTwo & PartThree
        cmdBackup.Parameters.AddWithValue("@SQDatabase", cn.Database)
        ' The backup file is written to the root of drive C on the server, named after the new
        ' company with a .palbk extension. It is not deleted afterwards.
        cmdBackup.Parameters.AddWithValue("@SQFileName", "C:\" & NewCompanyName & ".palbk")
        cmdBackup.CommandTimeout = 240
        cmdBackup.ExecuteNonQuery()

        CopyFileName = DatabasePrefix & NewCompanyName
        ' Lists the logical files inside the backup so that the restore can MOVE them away from
        ' the source company's physical files.
        cmdFileList = New SqlCommand("RESTORE FILELISTONLY FROM DISK = @SQFileName WITH PASSWORD = '<BackupPassword>'", cn)
        cmdFileList.Parameters.AddWithValue("@SQFileName", "C:\" & NewCompanyName & ".palbk")

        DataFileName = ""
        LogFileName = ""

        Using FileReader As SqlDataReader = cmdFileList.ExecuteReader
            While FileReader.Read
                ' Column 2 is the file type and column 0 is the logical name. If there are several
                ' data or log files, the last one read of each type is the one moved.
                If StrComp(Trim(FileReader(2)), "D") = 0 Then
                    DataFileName = Trim(FileReader(0))
                ElseIf StrComp(Trim(FileReader(2)), "L") = 0 Then
                    LogFileName = Trim(FileReader(0))
                End If
            End While
            FileReader.Close()
        End Using

        cmdRestore = New SqlCommand
        cmdRestore.Connection = cn
        ' No REPLACE option, so the restore fails if the target database name already exists.
        CopyScript = "RESTORE DATABASE @SQDatabase FROM DISK = @SQFileName WITH PASSWORD = '<BackupPassword>', MOVE @SQDataName TO @SQDataFile, MOVE @SQLogName TO @SQLogFile, RECOVERY"
        cmdRestore.CommandText = CopyScript
        cmdRestore.Parameters.AddWithValue("@SQDatabase", CopyFileName)
        cmdRestore.Parameters.AddWithValue("@SQFileName", "C:\" & NewCompanyName & ".palbk")
        cmdRestore.Parameters.AddWithValue("@SQDataName", DataFileName)
        ' Physical files go into the data directory found earlier as paldb<name>.mdf and
        ' paldb<name>.ldf. GetSQLDataDirectory returns a path without a trailing separator, so a
        ' backslash is added here.
        cmdRestore.Parameters.AddWithValue("@SQDataFile", SQLDataDirectory & "\paldb" & NewCompanyName & ".mdf")
        cmdRestore.Parameters.AddWithValue("@SQLogName", LogFileName)
        cmdRestore.Parameters.AddWithValue("@SQLogFile", SQLDataDirectory & "\paldb" & NewCompanyName & ".ldf")
        cmdRestore.CommandTimeout = 240
        cmdRestore.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Loads the 2012 sample data script matching the edition. The _SampleDataOnly editions match
    ''' no case and run nothing.
    ''' </summary>
    Public Sub RestoreSampleDB2012()
        If CurrentObberenApplication = ObberenApplication.Server2012 Then
            Throw New ArgumentException("Server Application Not Allowed in Database Library Functions.")
        End If
        Select Case CurrentObberenApplication
            Case ObberenApplication.Individual2012
                RunScript(My.Resources.Sample2012.SampleIndividual2012)
            Case ObberenApplication.Business2012
                RunScript(My.Resources.Sample2012.SampleBusiness2012)
            Case ObberenApplication.Enterprise2012
                RunScript(My.Resources.Sample2012.SampleEnterprise2012)
            Case ObberenApplication.RemoteSalesTerminal2012
                RunScript(My.Resources.Sample2012.SampleRST2012)
        End Select
    End Sub

    ''' <summary>
    ''' Only the four 2011 _SampleDataOnly editions run a script. Every other edition except
    ''' Server2012 returns without doing anything.
    ''' </summary>
    Public Sub RestoreSampleDB2011()
        If CurrentObberenApplication = ObberenApplication.Server2012 Then
            Throw New ArgumentException("Server Application Not Allowed in Database Library Functions.")
        End If
        Select Case CurrentObberenApplication
            Case ObberenApplication.Individual2011_SampleDataOnly
                RunScript(My.Resources.Sample2011.SampleIndividual2011)
            Case ObberenApplication.Business2011_SampleDataOnly
                RunScript(My.Resources.Sample2011.SampleBusiness2011)
            Case ObberenApplication.Enterprise2011_SampleDataOnly
                RunScript(My.Resources.Sample2011.SampleEnterprise2011)
            Case ObberenApplication.RemoteSalesTerminal2011_SampleDataOnly
                RunScript(My.Resources.Sample2011.SampleRST2011)
        End Select
    End Sub

    ''' <summary>
    ''' Runs a 2010 script for the Individual, Business and RST 2010 sample editions.
    ''' Enterprise2010_SampleDataOnly matches no case, so nothing is run for it.
    ''' </summary>
    Public Sub RestoreSampleDB2010()
        If CurrentObberenApplication = ObberenApplication.Server2012 Then
            Throw New ArgumentException("Server Application Not Allowed in Database Library Functions.")
        End If
        Select Case CurrentObberenApplication
            Case ObberenApplication.Individual2010_SampleDataOnly
                RunScript(My.Resources.Sample2010.SampleIndividual2010)
            Case ObberenApplication.Business2010_SampleDataOnly
                RunScript(My.Resources.Sample2010.SampleBusiness2010)
            Case ObberenApplication.RemoteSalesTerminal2010_SampleDataOnly
                RunScript(My.Resources.Sample2010.SampleRST2010)
        End Select
    End Sub

    ''' <summary>
    ''' Runs the 2009 Business script for Premium2009_SampleDataOnly and the 2009 Enterprise script
    ''' for Enterprise2009_SampleDataOnly. Any other edition does nothing.
    ''' </summary>
    Public Sub RestoreSampleDB2009ObberenServerOnly()
        If CurrentObberenApplication = ObberenApplication.Server2012 Then
            Throw New ArgumentException("Server Application Not Allowed in Database Library Functions.")
        End If
        Select Case CurrentObberenApplication
            Case ObberenApplication.Premium2009_SampleDataOnly
                RunScript(My.Resources.Sample2009.SampleBusiness2009)
            Case ObberenApplication.Enterprise2009_SampleDataOnly
                RunScript(My.Resources.Sample2009.SampleEnterprise2009)
        End Select
    End Sub

    ''' <summary>
    ''' Finds the server's data folder in two ways. First it uses the current database's primary
    ''' file. If that fails or gives nothing, it derives the folder from master's primary data file.
    ''' If neither works, it throws.
    ''' </summary>
    Public Function GetSQLDataDirectory() As String
        Dim SQLDataDirectory As String
        SQLDataDirectory = ""
        Try
            ' sp_helpfile returns one row per file of the current database, and column 2 holds the
            ' physical file path. Only the first row is read.
            Dim cmdGetDefault As New SqlCommand("sp_helpfile", cn)
            cmdGetDefault.CommandType = CommandType.StoredProcedure
            Using OpenReader As SqlDataReader = cmdGetDefault.ExecuteReader
                OpenReader.Read()
                SQLDataDirectory = OpenReader(2)
                OpenReader.Close()
            End Using
            SQLDataDirectory = Trim(SQLDataDirectory)
            If Len(SQLDataDirectory) > 0 Then
                Dim SQLDataDirectoryFileName As FileInfo = New FileInfo(SQLDataDirectory)
                ' DirectoryName removes the file part. For example, D:\Data\paldbAcme.mdf gives
                ' D:\Data, with no trailing backslash.
                SQLDataDirectory = SQLDataDirectoryFileName.DirectoryName
                Return SQLDataDirectory
            End If
        Catch ex As Exception
            SQLDataDirectory = ""
        End Try
        Try
            ' Database 1 file 1 is master's primary data file. The SUBSTRING keeps everything
            ' before master.mdf, so C:\SQL\DATA\master.mdf gives C:\SQL\DATA\, and DirectoryName
            ' then trims that to C:\SQL\DATA.
            Dim cmdGetDefault As New SqlCommand("SELECT SUBSTRING(physical_name, 1, CHARINDEX(N'master.mdf', LOWER(physical_name)) - 1) FROM master.sys.master_files WHERE database_id = 1 AND file_id = 1", cn)
            SQLDataDirectory = cmdGetDefault.ExecuteScalar()
            SQLDataDirectory = Trim(SQLDataDirectory)
            If Len(SQLDataDirectory) > 0 Then
                Dim SQLDataDirectoryFileName As FileInfo = New FileInfo(SQLDataDirectory)
                SQLDataDirectory = SQLDataDirectoryFileName.DirectoryName
                Return SQLDataDirectory
            Else
                ' Raised when the fallback path is empty. It is caught and rethrown by the handler
                ' below, so it reaches the caller.
                Throw New Exception("Default SQL data directory cannot be located.")
            End If
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Reads the header of the first backup set in a backup file and returns its main fields as
    ''' display strings. Callers read them by position from the array.
    ''' </summary>
    Public Function RestoreHeaderListOnly(ByVal FileToRestore As String) As String()
        Dim cmdHeaderList As New SqlCommand("RESTORE HEADERONLY FROM DISK = @SQFileName", cn)
        cmdHeaderList.Parameters.AddWithValue("@SQFileName", FileToRestore)
        ' Eleven slots, 0 to 10. Slots 0 to 9 are filled from the header and slot 10 is left as
        ' Nothing.
        Dim OutputString(10) As String
        Using dr As SqlDataReader = cmdHeaderList.ExecuteReader
            ' Only one Read is done, so a file that holds several backup sets reports only the
            ' first one.
            dr.Read()
            If Not dr.IsDBNull(1) Then
                OutputString(0) = dr(1)
            Else
                OutputString(0) = ""
            End If
            OutputString(1) = dr(7)
            OutputString(2) = dr(8)
            ' Slot 3 holds the database name with every occurrence of paldb removed, so paldbAcme
            ' gives Acme. Slot 4 keeps the full name.
            OutputString(3) = Replace(CStr(dr(9)), DatabasePrefix, "")
            OutputString(4) = dr(9)
            ' The creation date and the backup start and finish dates are formatted as general
            ' dates using the current culture.
            OutputString(5) = Format(CDate(dr(11)), "GENERAL DATE")
            OutputString(6) = Format(CDate(dr(17)), "GENERAL DATE")
            OutputString(7) = Format(CDate(dr(18)), "GENERAL DATE")
            Dim CompatLvl As String
            CompatLvl = dr(23)
            CompatLvl = Trim(CompatLvl)
            ' Compatibility levels 80, 90 and 100 are mapped to product names. Any other level is
            ' returned as its raw value.
            If StrComp(CompatLvl, "80", CompareMethod.Text) = 0 Then
                OutputString(8) = "SQL Server 2000"
            ElseIf StrComp(CompatLvl, "90", CompareMethod.Text) = 0 Then
                OutputString(8) = "SQL Server 2005"
            ElseIf StrComp(CompatLvl, "100", CompareMethod.Text) = 0 Then
                OutputString(8) = "SQL Server 2008"
            Else
                OutputString(8) = dr(23)
            End If
            OutputString(9) = dr(28)
            dr.Close()
        End Using
        Return OutputString
    End Function

    ''' <summary>
    ''' Restores a backup file over the named database and overwrites it if it exists. The data and
    ''' log files are placed in the server data folder under that database's name. Returns the
    ''' logical data file name read from the backup.
    ''' </summary>
    Public Function RestoreDB(ByVal DatabaseName As String, ByVal FileToRestore As String) As String
        Dim cmdFileList As SqlCommand
        Dim DataFileName, LogFileName, SQLDataDirectory As String
        Dim cmdRestoreScript As SqlCommand
        Dim RestoreScript As String

        DataFileName = ""
        LogFileName = ""

        ' This has to run before ChangeDatabase. Otherwise sp_helpfile would describe master's
        ' files instead of the company's.
        SQLDataDirectory = GetSQLDataDirectory()

        ' A database cannot be restored while this connection is using it, so the context is moved
        ' to master. The connection stays in master after the method returns.
        cn.ChangeDatabase("Master")

        cmdFileList = New SqlCommand("RESTORE FILELISTONLY FROM DISK = @SQFileName", cn)
        cmdFileList.Parameters.AddWithValue("@SQFileName", FileToRestore)
        Using FileReader As SqlDataReader = cmdFileList.ExecuteReader
            While FileReader.Read
                ' Column 2 is the type, D for data or L for log, and column 0 is the logical name
                ' used in the MOVE clauses below. Other file types are ignored.
                If StrComp(Trim(FileReader(2)), "D") = 0 Then
                    DataFileName = Trim(FileReader(0))
                ElseIf StrComp(Trim(FileReader(2)), "L") = 0 Then
                    LogFileName = Trim(FileReader(0))
                End If
            End While
            FileReader.Close()
        End Using

        cmdRestoreScript = New SqlCommand
        cmdRestoreScript.Connection = cn
        ' REPLACE lets the restore overwrite an existing database even if it has a different name
        ' from the one in the backup.
        RestoreScript = "RESTORE DATABASE @SQDatabase FROM DISK = @SQFileName WITH MOVE @SQDataName TO @SQDataFile, MOVE @SQLogName TO @SQLogFile, RECOVERY, REPLACE"
        cmdRestoreScript.CommandText = RestoreScript
        cmdRestoreScript.Parameters.AddWithValue("@SQDatabase", DatabaseName)
        cmdRestoreScript.Parameters.AddWithValue("@SQFileName", FileToRestore)
        cmdRestoreScript.Parameters.AddWithValue("@SQDataName", DataFileName)
        ' For example, restoring to paldbAcme with data folder D:\Data writes
        ' D:\Data\paldbAcme.mdf and D:\Data\paldbAcme.ldf.
        cmdRestoreScript.Parameters.AddWithValue("@SQDataFile", SQLDataDirectory & "\" & DatabaseName & ".mdf")
        cmdRestoreScript.Parameters.AddWithValue("@SQLogName", LogFileName)
        cmdRestoreScript.Parameters.AddWithValue("@SQLogFile", SQLDataDirectory & "\" & DatabaseName & ".ldf")
        cmdRestoreScript.CommandTimeout = 240
        cmdRestoreScript.ExecuteNonQuery()
        ' This is the logical name of the last data file listed in the backup. It is an empty
        ' string if the list had no D rows.
        Return DataFileName

    End Function

    ''' <summary>
    ''' Restores a backup file as a new database named exactly NewCoName, with no prefix added. Like
    ''' RestoreDB, it leaves the connection in master.
    ''' </summary>
    Public Sub RestoreDBAsNew(ByVal FileToRestore As String, ByVal NewCoName As String)
        Dim cmdFileList As SqlCommand
        Dim DataFileName, LogFileName, SQLDataDirectory As String
        Dim cmdRestoreScript As SqlCommand
        Dim RestoreScript As String

        DataFileName = ""
        LogFileName = ""

        SQLDataDirectory = GetSQLDataDirectory()

        cn.ChangeDatabase("Master")

        cmdFileList = New SqlCommand("RESTORE FILELISTONLY FROM DISK = @SQFileName", cn)
        cmdFileList.Parameters.AddWithValue("@SQFileName", FileToRestore)
        Using FileReader As SqlDataReader = cmdFileList.ExecuteReader
            While FileReader.Read
                If StrComp(Trim(FileReader(2)), "D") = 0 Then
                    DataFileName = Trim(FileReader(0))
                ElseIf StrComp(Trim(FileReader(2)), "L") = 0 Then
                    LogFileName = Trim(FileReader(0))
                End If
            End While
            FileReader.Close()
        End Using

        cmdRestoreScript = New SqlCommand
        cmdRestoreScript.Connection = cn
        ' Without REPLACE, SQL Server refuses the restore if NewCoName already exists, so an
        ' existing company cannot be overwritten this way.
        RestoreScript = "RESTORE DATABASE @SQDatabase FROM DISK = @SQFileName WITH MOVE @SQDataName TO @SQDataFile, MOVE @SQLogName TO @SQLogFile, RECOVERY"
        cmdRestoreScript.CommandText = RestoreScript
        cmdRestoreScript.Parameters.AddWithValue("@SQDatabase", NewCoName)
        cmdRestoreScript.Parameters.AddWithValue("@SQFileName", FileToRestore)
        cmdRestoreScript.Parameters.AddWithValue("@SQDataName", DataFileName)
        cmdRestoreScript.Parameters.AddWithValue("@SQDataFile", SQLDataDirectory & "\" & NewCoName & ".mdf")
        cmdRestoreScript.Parameters.AddWithValue("@SQLogName", LogFileName)
        cmdRestoreScript.Parameters.AddWithValue("@SQLogFile", SQLDataDirectory & "\" & NewCoName & ".ldf")
        cmdRestoreScript.CommandTimeout = 240
        cmdRestoreScript.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Backs up the connection's current database to the given path without a password.
    ''' RestoreHeaderListOnly can then read its description back.
    ''' </summary>
    Public Sub BackupCurrent(FileLocation As String)
        ' INIT replaces any backup sets already in the file at FileLocation, so each call leaves
        ' one backup set in it.
        Dim cmdBackupScript As New SqlCommand("BACKUP DATABASE @SQDataBase TO DISK = @SQFileName WITH DESCRIPTION = 'Obberen Accounting Company Backup', INIT, SKIP", cn)
        cmdBackupScript.Parameters.AddWithValue("@SQDatabase", cn.Database)
        cmdBackupScript.Parameters.AddWithValue("@SQFileName", FileLocation)
        cmdBackupScript.CommandTimeout = 240
        cmdBackupScript.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Attaches an existing data file as a new database. Any missing log file is rebuilt because of
    ''' FOR ATTACH_REBUILD_LOG.
    ''' </summary>
    Public Sub AttachDatabase(NewDatabaseName As String, DataFile As String)
        Dim cmdAttachFile As SqlCommand
        ' The name is escaped for a bracketed identifier and the path for a quoted literal. For
        ' example, the name a]b becomes [a]]b] and the path O'Neil becomes O''Neil.
        cmdAttachFile = New SqlCommand("CREATE DATABASE [" & Replace(NewDatabaseName, "]", "]]") & "] ON (FILENAME = '" & Replace(DataFile, "'", "''") & "') FOR ATTACH_REBUILD_LOG", cn)
        cmdAttachFile.CommandTimeout = 240
        cmdAttachFile.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Detaches the named database through sp_detach_db. A database that is in use, including one
    ''' this connection is using, cannot be detached.
    ''' </summary>
    Public Sub DetachDatabase(DatabaseName As String)
        Dim cmdDetachFile As New SqlCommand("sp_detach_db", cn)
        cmdDetachFile.CommandType = CommandType.StoredProcedure
        cmdDetachFile.Parameters.AddWithValue("@dbname", DatabaseName)
        ' Passing False means the statistics update before detaching is not skipped.
        cmdDetachFile.Parameters.AddWithValue("@skipchecks", "False")
        cmdDetachFile.CommandTimeout = 240
        cmdDetachFile.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' The comparison ignores case, so PALDBAcme counts as a company database. Names shorter than
    ''' the prefix cannot match, and an empty name returns False.
    ''' </summary>
    Public Function IsObberenCompanyDatabase(DatabaseName As String) As Boolean
        If StrComp(Mid(DatabaseName, 1, Len(DatabasePrefix)), DatabasePrefix, CompareMethod.Text) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Same test as IsObberenCompanyDatabase but against the palrs prefix. For example, palrsShop1
    ''' returns True.
    ''' </summary>
    Public Function IsRemoteSalesTerminalDatabase(DatabaseName As String) As Boolean
        If StrComp(Mid(DatabaseName, 1, Len(DatabasePrefixRST)), DatabasePrefixRST, CompareMethod.Text) = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Drops the first five characters without checking them, so paldbAcme gives Acme. Because the
    ''' RST prefix has the same length, palrsShop gives Shop as well.
    ''' </summary>
    Public Function ReturnCoNameWithoutPrefix(DatabaseName As String) As String
        Return Mid(DatabaseName, Len(DatabasePrefix) + 1)
    End Function

    ''' <summary>
    ''' First step of converting a standard database to Enterprise. It brings the database to
    ''' standard version 58 before the Enterprise tables are added.
    ''' </summary>
    Public Sub UpgradeDBforEnterpriseCross()
        If CurrentObberenApplication <> ObberenApplication.Enterprise2012 Then
            Throw New ArgumentException("Upgrade to Enterprise is only allowed to be performed by Enterprise application.")
        End If
        UpgradeDB(CrossToEnterpriseDBNumber)
    End Sub

    ''' <summary>
    ''' Second cross step. It runs the Enterprise table script, loads the currency dictionary as one
    ''' command, and adds two payment terms rows whose values are positional.
    ''' </summary>
    Public Sub UpgradeDBEnterpriseCross1Tables()
        If CurrentObberenApplication <> ObberenApplication.Enterprise2012 Then
            Throw New ArgumentException("Upgrade to Enterprise is only allowed to be performed by Enterprise application.")
        End If
        RunScript(My.Resources.EnterpriseCross.EnterpriseCross1)
        Dim currdictComm As SqlCommand = New SqlCommand
        currdictComm.Connection = cn
        currdictComm.CommandText = My.Resources.LedgerTemplates.CurrencyDictionary
        currdictComm.ExecuteNonQuery()
        ' The values follow tblTerms' column order. If a column is added or reordered, these
        ' inserts fail or put data in the wrong columns.
        Dim cmdIns30Inv As New SqlCommand("INSERT INTO [dbo].[tblTerms] VALUES ('30 Days From Invoice',2,30,0,0,10,0,0,0,1,1,0,1)", cn)
        cmdIns30Inv.ExecuteNonQuery()
        Dim cmdIns30Stmt As New SqlCommand("INSERT INTO [dbo].[tblTerms] VALUES ('30 Days From Statement',2,30,1,0,10,0,0,0,0,0,0,1)", cn)
        cmdIns30Stmt.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Final cross step. It runs the relationship script and then stamps the database as Enterprise
    ''' version 1043 with edition code 3. After this, UpgradeDB with DatabaseVersionEnterprise finds
    ''' nothing left to do.
    ''' </summary>
    Public Sub UpgradeDBEnterpriseCross2Relationships()
        If CurrentObberenApplication <> ObberenApplication.Enterprise2012 Then
            Throw New ArgumentException("Upgrade to Enterprise is only allowed to be performed by Enterprise application.")
        End If
        RunScript(My.Resources.EnterpriseCross.EnterpriseCross2)
        ' There is no WHERE clause, so every row in tblVersion is stamped.
        Dim cmdVersionToDB As New SqlCommand("UPDATE tblVersion SET intVersion = @SQVersion, intYear = @SQYear,intDBVersion = @SQDBVersion", cn)
        cmdVersionToDB.Parameters.AddWithValue("@SQVersion", CrossToEnterpriseDBNumberEnterprise)
        cmdVersionToDB.Parameters.AddWithValue("@SQYear", ProductYearVersion)
        cmdVersionToDB.Parameters.AddWithValue("@SQDBVersion", EnterpriseDBNumber)
        cmdVersionToDB.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Applies upgrade steps one version at a time until tblVersion.intVersion reaches
    ''' SoftwareDBVersion. A database that is already at or past the target is left unchanged.
    ''' </summary>
    Public Sub UpgradeDB(SoftwareDBVersion As Integer)
        If CurrentObberenApplication = ObberenApplication.Server2012 Then
            Throw New ArgumentException("Server Application Not Allowed in Database Library Functions.")
        End If
        Dim UpgradeScript As String
        Do
            ' The version is read again on every pass, so each step's script must raise intVersion
            ' itself. Otherwise the same step would be chosen again.
            Dim cmdGetDBVer As New SqlCommand("SELECT intVersion FROM tblVersion", cn)
            Dim DBVer As Integer
            DBVer = cmdGetDBVer.ExecuteScalar
            ' For example, from 56 with target 58, step 57 runs and then step 58 runs. When 58 is
            ' read back, the loop stops.
            If DBVer >= SoftwareDBVersion Then Exit Do
            ' Enterprise versions 1032 to 1035 are never requested. A database at 1031 goes
            ' straight to step 1036.
            If DBVer = 1031 Then
                DBVer = 1036
            Else
                DBVer = DBVer + 1
            End If
            ' Cleared so that a step without a script sends no command to RunScript.
            UpgradeScript = ""
            Select Case DBVer
                ' A stored version from 1 to 15 asks for a step in this range and is refused
                ' before anything changes.
                Case 2 To 16
                    Throw New Exception("Database Version earlier than 16 not supported.")
                Case 17
                    UpgradeScript = My.Resources.Upgrade2008.Database17
                    ' Column drops run here, inside the case, so they always happen before
                    ' RunScript executes this step's script.
                    UpgradeDBVersionDropDefaultColumn("tblInvCat", "decMarkup")
                Case 18
                    UpgradeScript = My.Resources.Upgrade2008.Database18
                    UpgradeDBVersionDropDefaultColumn("tblForms", "strSTQ")
                Case 19
                    UpgradeScript = My.Resources.Upgrade2008.Database19
                Case 20
                    UpgradeScript = My.Resources.Upgrade2008.Database20
                Case 21
                    UpgradeScript = My.Resources.Upgrade2008.Database21
                Case 22
                    UpgradeScript = My.Resources.Upgrade2008.Database22
                Case 23
                    UpgradeScript = My.Resources.Upgrade2008.Database23
                Case 24
                    UpgradeScript = My.Resources.Upgrade2008.Database24
                Case 25
                    UpgradeScript = My.Resources.Upgrade2008.Database25
                Case 26
                    UpgradeScript = My.Resources.Upgrade2008.Database26
                Case 27
                    UpgradeScript = My.Resources.Upgrade2008.Database27
                Case 28
                    UpgradeScript = My.Resources.Upgrade2008.Database28
                Case 29
                    UpgradeScript = My.Resources.Upgrade2008.Database29
                Case 30
                    UpgradeScript = My.Resources.Upgrade2008.Database30
                Case 31
                    UpgradeScript = My.Resources.Upgrade2008.Database31
                    ' Step 31 also records the edition code for Individual, Business and
                    ' Enterprise.
                    Dim cmdDB31 As New SqlCommand("UPDATE tblVersion SET intDBVersion = @SQDBVersion", cn)
                    Select Case CurrentObberenApplication
                        Case ObberenApplication.Individual2012
                            cmdDB31.Parameters.AddWithValue("@SQDBVersion", IndividualDBNumber).SqlDbType = SqlDbType.Int
                        Case ObberenApplication.Business2012
                            cmdDB31.Parameters.AddWithValue("@SQDBVersion", BusinessDBNumber).SqlDbType = SqlDbType.Int
                        Case ObberenApplication.Enterprise2012
                            cmdDB31.Parameters.AddWithValue("@SQDBVersion", EnterpriseDBNumber).SqlDbType = SqlDbType.Int
                    End Select
                    cmdDB31.ExecuteNonQuery()
                Case 32
                    UpgradeScript = My.Resources.Upgrade2008.Database32
                Case 33
                    UpgradeScript = My.Resources.Upgrade2008.Database33
                Case 34
                    UpgradeScript = My.Resources.Upgrade2008.Database34
                    UpgradeDBVersionDropDefaultColumn("tblTax", "bitProcessed")
                Case 35
                    UpgradeScript = My.Resources.Upgrade2008.Database35
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnPOSItem")
                Case 36
                    UpgradeScript = My.Resources.Upgrade2008.Database36
                Case 37
                    UpgradeScript = My.Resources.Upgrade2009.Database37
                Case 38
                    UpgradeScript = My.Resources.Upgrade2009.Database38
                Case 39
                    UpgradeScript = My.Resources.Upgrade2009.Database39
                Case 40
                    UpgradeScript = My.Resources.Upgrade2009.Database40
                Case 41
                    UpgradeScript = My.Resources.Upgrade2009.Database41
                Case 42
                    UpgradeScript = My.Resources.Upgrade2010.Database42
                Case 43
                    ' Counts drawers whose intStatus is not 3. If any exist, the upgrade stops at
                    ' version 42 before any part of step 43 runs.
                    Dim cmdPOSOpen As New SqlCommand("SELECT COUNT(strDrawerName) FROM tblPOSDrs WHERE intStatus <> 3", cn)
                    Dim NumOfPOSDrawers As Integer
                    NumOfPOSDrawers = cmdPOSOpen.ExecuteScalar
                    If NumOfPOSDrawers > 0 Then
                        Throw New ArgumentException("All POS drawers must be closed before upgrading data. POS is no longer supported in Premium beginning in 2010. Please upgrade to Enterprise Edition")
                    End If
                    UpgradeScript = My.Resources.Upgrade2010.Database43
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnPOS")
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnPOSCash")
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnPOSDrop")
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnPOSReports")
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnWHRec")
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnWHPick")
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnWHBatch")
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnWHReports")
                Case 44
                    UpgradeDBVersionDropDefaultColumn("tblInvoiceDocP", "bitExpenseEntry")
                    UpgradeDBVersionDropDefaultColumn("tblInvoiceDocP", "bitMakeOtherPayment")
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnAPExpEnt")
                    UpgradeDBVersionDropDefaultColumn("tblLastIDs", "lngEENumber")
                    UpgradeDBVersionDropDefaultColumn("tblCoOpts", "bitPCExp")
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnAPDirect")
                    UpgradeDBVersionDropDefaultColumn("tblLastIDs", "lngPDNumber")
                    UpgradeDBVersionDropDefaultColumn("tblCoOpts", "bitPCDirect")
                    UpgradeDBVersionDropDefaultColumn("tblForms", "strPOS")
                    UpgradeDBVersionDropDefaultColumn("tblFormsP", "strPOS")
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnGLExpense")
                    UpgradeScript = My.Resources.Upgrade2010.Database44
                Case 45
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnSMS")
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnReports")
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnBusMgr")
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnCashBook")
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnReminders")
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnMarketing")
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnCollection")
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnBusReports")
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnSMSCredits")
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnBulkSMS")
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnFiles")
                    UpgradeDBVersionDropDefaultColumn("tblCoOpts", "intCashStatus")
                    UpgradeDBVersionDropDefaultColumn("tblSMSControl", "bitDisableSMS")
                    UpgradeScript = My.Resources.Upgrade2010.Database45
                Case 46
                    UpgradeDBVersionDropDefaultColumn("tblInvBOM", "strPartDesc")
                    UpgradeScript = My.Resources.Upgrade2010.Database46
                Case 47
                    UpgradeScript = My.Resources.Upgrade2010.Database47
                Case 48
                    UpgradeScript = My.Resources.Upgrade2010.Database48
                Case 49
                    UpgradeScript = My.Resources.Upgrade2011.Database49
                Case 50
                    UpgradeScript = My.Resources.Upgrade2011.Database50
                Case 51
                    UpgradeScript = My.Resources.Upgrade2011.Database51
                Case 52
                    UpgradeScript = My.Resources.Upgrade2011.Database52
                Case 53
                    UpgradeScript = My.Resources.Upgrade2011.Database53
                Case 54
                    UpgradeScript = My.Resources.Upgrade2011.Database54
                Case 55
                    UpgradeScript = My.Resources.Upgrade2011.Database55
                Case 56
                    UpgradeScript = My.Resources.Upgrade2011.Database56
                Case 57
                    UpgradeScript = My.Resources.Upgrade2011.Database57
                Case 58
                    UpgradeScript = My.Resources.Upgrade2012.Database58
                ' Step 1000 has no script, so RunScript receives an empty string and executes
                ' nothing.
                Case 1000
                Case 1001
                    UpgradeScript = My.Resources.Upgrade2009.Database1001
                Case 1002
                    UpgradeScript = My.Resources.Upgrade2009.Database1002
                Case 1003
                    UpgradeScript = My.Resources.Upgrade2009.Database1003
                Case 1004
                    UpgradeScript = My.Resources.Upgrade2009.Database1004
                Case 1005
                    UpgradeScript = My.Resources.Upgrade2009.Database1005
                Case 1006
                    UpgradeScript = My.Resources.Upgrade2009.Database1006
                Case 1007
                    UpgradeScript = My.Resources.Upgrade2009.Database1007
                Case 1008
                    UpgradeScript = My.Resources.Upgrade2009.Database1008
                Case 1009
                    UpgradeScript = My.Resources.Upgrade2009.Database1009
                Case 1010
                    UpgradeScript = My.Resources.Upgrade2009.Database1010
                Case 1011
                    UpgradeScript = My.Resources.Upgrade2009.Database1011
                Case 1012
                    UpgradeScript = My.Resources.Upgrade2009.Database1012
                Case 1013
                    UpgradeScript = My.Resources.Upgrade2009.Database1013
                Case 1014
                    UpgradeScript = My.Resources.Upgrade2009.Database1014
                Case 1015
                    UpgradeDBVersionDropDefaultColumn("tblInvoiceDocP", "bitExpenseEntry")
                    UpgradeDBVersionDropDefaultColumn("tblUsers", "blnAPExpEnt")
                    UpgradeDBVersionDropDefaultColumn("tblUsersDocs", "strEENumber")
                    UpgradeDBVersionDropDefaultColumn("tblLastIDs", "lngEENumber")
                    UpgradeDBVersionDropDefaultColumn("tblCoOpts", "bitPCExp")
                    UpgradeScript = My.Resources.Upgrade2010.Database1015
                Case 1016
                    UpgradeDBVersionDropDefaultColumn("tblInvBOM", "strPartDesc")
                    UpgradeScript = My.Resources.Upgrade2010.Database1016
                Case 1017
                    UpgradeScript = My.Resources.Upgrade2010.Database1017
                Case 1018
                    UpgradeScript = My.Resources.Upgrade2010.Database1018
                Case 1019
                    UpgradeScript = My.Resources.Upgrade2010.Database1019
                Case 1020
                    UpgradeScript = My.Resources.Upgrade2010.Database1020
                Case 1021
                    UpgradeScript = My.Resources.Upgrade2010.Database1021
                Case 1022
                    UpgradeScript = My.Resources.Upgrade2011.Database1022
                Case 1023
                    UpgradeScript = My.Resources.Upgrade2011.Database1023
                Case 1024
                    UpgradeScript = My.Resources.Upgrade2011.Database1024
                Case 1025
                    UpgradeScript = My.Resources.Upgrade2011.Database1025
                Case 1026
                    UpgradeScript = My.Resources.Upgrade2011.Database1026
                Case 1027
                    UpgradeScript = My.Resources.Upgrade2011.Database1027
                Case 1028
                    UpgradeScript = My.Resources.Upgrade2011.Database1028
                Case 1029
                    UpgradeScript = My.Resources.Upgrade2011.Database1029
                Case 1030
                    UpgradeScript = My.Resources.Upgrade2011.Database1030
                Case 1031
                    UpgradeScript = My.Resources.Upgrade2012.Database1031
                Case 1036
                    UpgradeScript = My.Resources.Upgrade2012.Database1036
                Case 1037
                    UpgradeScript = My.Resources.Upgrade2012.Database1037
                Case 1038
                    UpgradeScript = My.Resources.Upgrade2012.Database1038
                Case 1039
                    UpgradeScript = My.Resources.Upgrade2012.Database1039
                Case 1040
                    UpgradeScript = My.Resources.Upgrade2012.Database1040
                Case 1041
                    UpgradeScript = My.Resources.Upgrade2012.Database1041
                Case 1042
                    UpgradeScript = My.Resources.Upgrade2012.Database1042
                Case 1043
                    UpgradeScript = My.Resources.Upgrade2012.Database1043
                Case 100002
                    UpgradeScript = My.Resources.Upgrade2011.Database100002
                Case 100003
                    UpgradeScript = My.Resources.Upgrade2011.Database100003
                Case 100004
                    UpgradeScript = My.Resources.Upgrade2011.Database100004
                Case 100005
                    UpgradeScript = My.Resources.Upgrade2011.Database100005
                Case 100006
                    UpgradeScript = My.Resources.Upgrade2011.Database100006
                Case 100007
                    UpgradeScript = My.Resources.Upgrade2011.Database100007
                Case 100008
                    UpgradeScript = My.Resources.Upgrade2011.Database100008
                Case 100009
                    UpgradeScript = My.Resources.Upgrade2011.Database100009
                ' DatabaseVersionRST is 100010, so this case is the last RST step.
                Case DatabaseVersionRST
                    UpgradeScript = My.Resources.Upgrade2012.Database100010
                ' A version that lands outside every listed step ends the loop quietly without
                ' running anything. This happens, for example, when a stored version of 0 asks for
                ' step 1.
                Case Else
                    Exit Do
            End Select
            ' The script runs after the case's other commands, so the version row it updates
            ' reflects a step whose column drops already succeeded.
            RunScript(UpgradeScript)
        Loop
    End Sub
    ''' <summary>
    ''' Drops a column after first removing any default constraint bound to it, because SQL Server
    ''' will not drop a column that still has a default.
    ''' </summary>
    Private Sub UpgradeDBVersionDropDefaultColumn(Table As String, Column As String)
        ' cdefault holds the object id of the column's default constraint, or 0 if there is none.
        ' If no matching column is found, the scalar is Nothing, which converts to 0.
        Dim cmdGetC As New SqlCommand("SELECT cdefault FROM syscolumns WHERE id = object_id('" & Table & "') AND name = '" & Column & "'", cn)
        Dim ColumnDefaultNumber As Int64
        ColumnDefaultNumber = cmdGetC.ExecuteScalar
        If ColumnDefaultNumber > 0 Then
            ' OBJECT_NAME resolves the id in the current database. The FROM and DISTINCT clauses
            ' only supply a row, which collapses to one name.
            Dim cmdGetDefault As New SqlCommand("SELECT DISTINCT OBJECT_NAME(" & ColumnDefaultNumber & ") FROM master.sys.objects", cn)
            Dim ColumnDefaultName As String = cmdGetDefault.ExecuteScalar
            Dim cmdDropDefaultConstraint As New SqlCommand("ALTER TABLE " & Table & " DROP CONSTRAINT " & ColumnDefaultName, cn)
            cmdDropDefaultConstraint.ExecuteNonQuery()
        End If
        ' If the column is missing, this statement raises a SQL error, and the upgrade stops at
        ' the current step.
        Dim cmdDropColumn As New SqlCommand("ALTER TABLE " & Table & " DROP COLUMN " & Column, cn)
        cmdDropColumn.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' SqlCommand cannot execute GO, so a script is cut into batches at each GO followed by CRLF,
    ''' in any letter case. For example, A CRLF GO CRLF B CRLF GO CRLF splits into A, B and a
    ''' trailing empty piece.
    ''' </summary>
    Private Function ParseScriptToCommands(Script As String) As String()
        Dim CmdStringBreak As String() = Regex.Split(Script, "GO\r\n", RegexOptions.IgnoreCase)
        Return CmdStringBreak
    End Function

    ''' <summary>
    ''' Runs each batch in order on the shared connection, with a 240-second timeout per batch.
    ''' There is no transaction, so if a batch fails, the batches before it stay applied.
    ''' </summary>
    Private Sub RunScript(ScriptFromFile As String)
        Dim PalCmds As String() = ParseScriptToCommands(ScriptFromFile)
        For Each PalCmd As String In PalCmds
            ' Skips the empty pieces left by a script that starts or ends with a GO line.
            If Len(PalCmd) > 0 Then
                Dim cmdPalsql As New SqlCommand(PalCmd, cn)
                cmdPalsql.CommandTimeout = 240
                cmdPalsql.ExecuteNonQuery()
            End If
        Next
    End Sub
End Class

' Loads and saves lists of database server connection settings kept as XML files under the common
' application data folder, with one class per product family. Each collection class picks its file
' from the enum value given to its constructor. It reads every row of the typed dataset into entry
' objects, decrypts the user name and password with the Ownership text for that year, and keeps
' the entries in the CollectionBase inner list. SaveSettings builds a fresh dataset from the list,
' encrypts the credentials with the 2012 text and overwrites the file, so changes made through
' Add, Remove or the entry fields reach disk only after it is called. clServerSetIndividual holds
' a single entry in its own fields instead of a list.
Imports System

Imports System.IO
Imports System.Environment

''' <summary>
''' Entries live in the inherited InnerList as clServerSetDT objects. Add does not check Contains,
''' so two entries can share a server name.
''' </summary>
Public Class clServerSet
    Inherits CollectionBase

    'Class containing server settings for Obberen Business or Enterprise
    'Each server entry is described using the clServerSetDT Class

    '================================================================================
    'Declarations and Properties
    '================================================================================

    'Enumerations
    Public Enum ObberenApplication
        Business2012 = 0
        Enterprise2012 = 3
        Enterprise2011 = 13
        Enterprise2010 = 23
    End Enum

    'Private Declarations
    Private oEnc As New clEncryption
    ''' <summary>
    ''' Set once by the constructor; it chooses the file to read, the decryption text, and later the
    ''' file SaveSettings writes.
    ''' </summary>
    Private AppSettingFor As ObberenApplication
    ''' <summary>
    ''' Passed as the second argument to uDecryptString and uEncryptString; 2012 files are read with
    ''' it and every save here encrypts with it.
    ''' </summary>
    Private Const Ownership As String = "Obberen Accounting (c) 2012 NorreLio - All Rights Reserved"
    ''' <summary>
    ''' Used only to read the EntServSet11 file; nothing in this class encrypts with it.
    ''' </summary>
    Private Const Ownership2011 As String = "Obberen Accounting (c) 2011 NorreLio - All Rights Reserved"
    ''' <summary>
    ''' SaveSettings creates this folder when it is missing; all the file paths below sit inside it.
    ''' </summary>
    Private FolderLocation As String = GetFolderPath(SpecialFolder.CommonApplicationData) & "\Obberen\"
    Private BusinessServerSet As String = GetFolderPath(SpecialFolder.CommonApplicationData) & "\Obberen\BusServSet12.xml"
    Private EnterpriseServerSet As String = GetFolderPath(SpecialFolder.CommonApplicationData) & "\Obberen\EntServSet12.xml"
    Private EnterpriseServerSet2011 As String = GetFolderPath(SpecialFolder.CommonApplicationData) & "\Obberen\EntServSet11.xml"

    '================================================================================
    'Methods
    '================================================================================

    Public Sub New(ByVal CalneroApp As ObberenApplication)

        'This class relates to Obberen Business or Enterprise not DB or Individual
        AppSettingFor = CalneroApp
        ' Stays empty for Enterprise2010, which no Case handles; FileInfo then throws on the empty
        ' path, the outer Catch swallows it, and the list starts empty.
        Dim oServerSet As String = ""
        Select Case AppSettingFor
            Case ObberenApplication.Business2012
                oServerSet = BusinessServerSet
            Case ObberenApplication.Enterprise2012
                oServerSet = EnterpriseServerSet
            Case ObberenApplication.Enterprise2011
                oServerSet = EnterpriseServerSet2011
        End Select

        ' Any failure while opening or parsing the file keeps the rows already added and returns
        ' quietly, so a malformed file gives a partial or empty list rather than an error.
        Try
            Dim oFileInfo As FileInfo = New FileInfo(oServerSet)
            If oFileInfo.Exists Then
                Dim ds As dsServerSet = New dsServerSet
                ' IgnoreSchema ignores any inline schema and reads the data into the typed
                ' dataset's own tables, so elements that match no tblServers column are dropped.
                ds.ReadXml(oServerSet, XmlReadMode.IgnoreSchema)
                If ds.tblServers.Rows.Count > 0 Then
                    Dim i As Integer
                    For i = 0 To ds.tblServers.Rows.Count - 1
                        Dim dr As dsServerSet.tblServersRow = ds.tblServers.Rows(i)
                        Dim oServer As New clServerSetDT
                        ' A column that is null in the file leaves the clServerSetDT default in
                        ' place; for example, a row without Port keeps 1433 and one without
                        ' ActiveServer stays False.
                        If Not dr.IsServerNameNull Then oServer.ServerName = dr.ServerName
                        If Not dr.IsServerLocationNull Then oServer.ServerLocation = dr.ServerLocation
                        If Not dr.IsUserNameNull Then
                            Try
                                ' The key text has to match the year the file was written for:
                                ' Business2012 and Enterprise2012 use Ownership, and
                                ' Enterprise2011 uses Ownership2011.
                                Select Case AppSettingFor
                                    Case ObberenApplication.Business2012, ObberenApplication.Enterprise2012
                                        oServer.UserName = oEnc.uDecryptString(dr.UserName, Ownership)
                                    Case ObberenApplication.Enterprise2011
                                        oServer.UserName = oEnc.uDecryptString(dr.UserName, Ownership2011)
                                End Select
                            Catch ex As Exception
                                ' A value that fails to decrypt becomes an empty string instead of
                                ' ending the load, so one bad field does not drop the whole entry
                                ' or the rows after it.
                                oServer.UserName = ""
                            End Try
                        End If
                        If Not dr.IsPasswordNull Then
                            Try
                                Select Case AppSettingFor
                                    Case ObberenApplication.Business2012, ObberenApplication.Enterprise2012
                                        oServer.Password = oEnc.uDecryptString(dr.Password, Ownership)
                                    Case ObberenApplication.Enterprise2011
                                        oServer.Password = oEnc.uDecryptString(dr.Password, Ownership2011)
                                End Select

                            Catch ex As Exception
                                oServer.Password = ""
                            End Try
                        End If
                        If Not dr.IsPortNull Then oServer.Port = dr.Port
                        If Not dr.IsActiveServerNull Then oServer.ActiveServer = dr.ActiveServer
                        If Not dr.IsVPNModeNull Then oServer.VPNMode = dr.VPNMode

                        ' Goes through the typed Add below, so every item in the inner list is a
                        ' clServerSetDT and the CType casts elsewhere hold.
                        Me.Add(oServer)
                    Next
                End If
            End If
        Catch ex As Exception
            'Ignore errors
        End Try
    End Sub 'New

    ''' <summary>
    ''' Rebuilds the file from scratch, so entries removed from the list disappear from disk. Errors
    ''' from creating the folder or writing the file are not caught and reach the caller.
    ''' </summary>
    Public Sub SaveSettings()

        Dim ds As dsServerSet = New dsServerSet
        Dim i As Integer

        For i = 0 To Me.InnerList.Count - 1
            Dim oServer As clServerSetDT = CType(Me.InnerList(i), clServerSetDT)
            ' Every column is assigned, so no saved row has a null field, and the next load takes
            ' each value from the file rather than from the defaults.
            Dim dr As dsServerSet.tblServersRow = ds.tblServers.NewtblServersRow
            dr.ServerName = oServer.ServerName
            dr.ServerLocation = oServer.ServerLocation
            Try
                ' If encryption throws, an empty string is stored for that field; the rest of the
                ' row is still saved.
                dr.UserName = oEnc.uEncryptString(oServer.UserName, Ownership)
            Catch ex As Exception
                dr.UserName = ""
            End Try
            Try
                dr.Password = oEnc.uEncryptString(oServer.Password, Ownership)
            Catch ex As Exception
                dr.Password = ""
            End Try
            dr.Port = oServer.Port
            dr.ActiveServer = oServer.ActiveServer
            dr.VPNMode = oServer.VPNMode
            ds.tblServers.AddtblServersRow(dr)
        Next

        ' Values are encrypted with the 2012 text, so an Enterprise2011 list is written to the 2012
        ' file, as clServerSetIndividual writes its 2011 settings.
        Dim oServerSet As String = ""
        Select Case AppSettingFor
            Case ObberenApplication.Business2012
                oServerSet = BusinessServerSet
            Case ObberenApplication.Enterprise2012, ObberenApplication.Enterprise2011
                oServerSet = EnterpriseServerSet
        End Select

        If Not Directory.Exists(FolderLocation) Then
            Directory.CreateDirectory(FolderLocation)
        End If
        ' Overwrites the whole file with the rows built above and no inline schema, matching the
        ' IgnoreSchema read in the constructor.
        ds.WriteXml(oServerSet, System.Data.XmlWriteMode.IgnoreSchema)
    End Sub

    ''' <summary>
    ''' Appends without checking names; with duplicates, Server(name) and Contains see the first
    ''' match and Remove drops the last.
    ''' </summary>
    Public Sub Add(ByVal Entry As clServerSetDT)
        Me.InnerList.Add(Entry)
    End Sub

    ''' <summary>
    ''' The inner ArrayList throws ArgumentOutOfRangeException when Index is outside 0 to Count - 1.
    ''' </summary>
    Default Public ReadOnly Property Server(ByVal Index As Integer) As clServerSetDT
        Get
            Return CType(InnerList.Item(Index), clServerSetDT)
        End Get
    End Property

    ''' <summary>
    ''' Compares names ignoring case through CompareMethod.Text and returns the first match. When
    ''' nothing matches it returns a new default entry that is not in the list, so edits made to it
    ''' are lost; call Contains first to tell the two cases apart.
    ''' </summary>
    Default Public ReadOnly Property Server(ByVal [ServerName] As String) As clServerSetDT
        Get
            Dim i As Integer
            For i = 0 To Me.InnerList.Count - 1
                Dim oServer As clServerSetDT = CType(Me.InnerList(i), clServerSetDT)
                If StrComp(oServer.ServerName, [ServerName], CompareMethod.Text) = 0 Then
                    Return oServer
                End If
            Next
            Return New clServerSetDT
        End Get
    End Property

    ''' <summary>
    ''' Returns the first entry whose ActiveServer flag is True. If several are flagged the later
    ''' ones are never returned, and if none is flagged a new default entry comes back that is not
    ''' in the list.
    ''' </summary>
    Public ReadOnly Property ActiveServer() As clServerSetDT
        Get
            Dim i As Integer
            For i = 0 To Me.InnerList.Count - 1
                Dim oServer As clServerSetDT
                oServer = CType(Me.InnerList(i), clServerSetDT)
                If oServer.ActiveServer Then
                    Return oServer
                End If
            Next
            Return New clServerSetDT
        End Get
    End Property

    ''' <summary>
    ''' Uses the same case-insensitive comparison as Server(name), so "Main" and "MAIN" count as the
    ''' same server.
    ''' </summary>
    Public Overloads Function Contains(ByVal ServerName As String) As Boolean
        Dim i As Integer
        For i = 0 To Me.InnerList.Count - 1
            Dim oServer As clServerSetDT = CType(Me.InnerList(i), clServerSetDT)
            If StrComp(oServer.ServerName, ServerName, CompareMethod.Text) = 0 Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Overloads Sub Remove(ByVal ServerName As String)
        Dim i As Integer
        ' Walks from the end and stops at the first hit, so with duplicate names only the last one
        ' added is removed; when no name matches, the list is left unchanged.
        For i = Me.InnerList.Count - 1 To 0 Step -1
            Dim oServer As clServerSetDT = CType(Me.InnerList(i), clServerSetDT)
            If StrComp(oServer.ServerName, ServerName, CompareMethod.Text) = 0 Then
                Me.InnerList.RemoveAt(i)
                Exit Sub
            End If
        Next
    End Sub

End Class

''' <summary>
''' One server entry. Callers and the collection read and write the public fields directly, and the
''' field defaults stand in for any value missing from the file.
''' </summary>
Public Class clServerSetDT

    '================================================================================
    'Declarations and Properties
    '================================================================================
    Public ServerName As String = ""
    Public ServerLocation As String = ""
    Public UserName As String = ""
    Public Password As String = ""
    Public Port As Integer = 1433
    Public ActiveServer As Boolean = False
    Public VPNMode As Boolean = False

    ''' <summary>
    ''' Gives the suffix to append to a server name: Port 1433 yields an empty string and Port 1500
    ''' yields ",1500". StrComp turns Port into text, so the test is an exact text match.
    ''' </summary>
    Public ReadOnly Property PortString() As String
        Get
            If StrComp(Port, "1433", CompareMethod.Binary) = 0 Then
                Return ""
            Else
                Return "," & Port
            End If
        End Get
    End Property

End Class


''' <summary>
''' Follows the same load and save cycle as clServerSet, but its entries are clServerSetDB objects
''' with database, table, filter and field-mapping columns, and it reads and writes with the 2012
''' text only.
''' </summary>
Public Class clServerSetDBSMS
    Inherits CollectionBase

    'Class containing server settings for Obberen DB and SMS
    'Each server entry is described using the clServerSetDB Class

    '================================================================================
    'Declarations and Properties
    '================================================================================

    'Enumerations
    Public Enum ObberenApplication
        SMS2012 = 5
        ''' <summary>
        ''' An alias with the same value as SMS2012, so both names select the SMSDBServSet12 file.
        ''' </summary>
        SMSTerminal = SMS2012
    End Enum

    'Private Declarations
    Private oEnc As New clEncryption
    Private AppSettingFor As ObberenApplication
    Private Const Ownership As String = "Obberen Accounting (c) 2012 NorreLio - All Rights Reserved"
    Private FolderLocation As String = GetFolderPath(SpecialFolder.CommonApplicationData) & "\Obberen\"
    Private SMSDBServerSet As String = GetFolderPath(SpecialFolder.CommonApplicationData) & "\Obberen\SMSDBServSet12.xml"

    '================================================================================
    'Methods
    '================================================================================

    Public Sub New(ByVal ObberenApplication As Object)

        'This class relates to Obberen DB or SMS not Business or Enterprise or Individual
        AppSettingFor = CType(ObberenApplication, ObberenApplication)
        ' Any value other than SMS2012 leaves the path empty; FileInfo then throws inside the Try,
        ' and the list starts empty.
        Dim oServerSet As String = ""
        Select Case AppSettingFor
            Case ObberenApplication.SMS2012
                oServerSet = SMSDBServerSet
        End Select

        ' As in clServerSet, a read or parse failure is swallowed and keeps whatever rows were
        ' loaded before it.
        Try
            Dim oFileInfo As FileInfo = New FileInfo(oServerSet)
            If oFileInfo.Exists Then
                Dim ds As dsServerSet = New dsServerSet
                ds.ReadXml(oServerSet, XmlReadMode.IgnoreSchema)
                If ds.tblServers.Rows.Count > 0 Then
                    Dim i As Integer
                    For i = 0 To ds.tblServers.Rows.Count - 1
                        Dim dr As dsServerSet.tblServersRow = ds.tblServers.Rows(i)
                        Dim oServer As New clServerSetDB
                        If Not dr.IsServerNameNull Then oServer.ServerName = dr.ServerName
                        If Not dr.IsServerLocationNull Then oServer.ServerLocation = dr.ServerLocation
                        If Not dr.IsUserNameNull Then
                            Try
                                ' Only the 2012 Ownership text is used here, matching what
                                ' SaveSettings writes.
                                oServer.UserName = oEnc.uDecryptString(dr.UserName, Ownership)
                            Catch ex As Exception
                                oServer.UserName = ""
                            End Try
                        End If
                        If Not dr.IsPasswordNull Then
                            Try
                                oServer.Password = oEnc.uDecryptString(dr.Password, Ownership)
                            Catch ex As Exception
                                oServer.Password = ""
                            End Try
                        End If
                        If Not dr.IsPortNull Then oServer.Port = dr.Port
                        ' Each optional column keeps its clServerSetDB default when null; for
                        ' example, mOperator1 stays 0 and mField1 stays empty.
                        If Not dr.IsDatabaseNameNull Then oServer.DatabaseName = dr.DatabaseName
                        If Not dr.IsTableNameNull Then oServer.TableName = dr.TableName
                        ' The four filter slots are loaded one by one as parallel groups of flag,
                        ' field, operator and text, with slot n of each group read from the
                        ' columns numbered n.
                        If Not dr.IsFilter1Null Then oServer.mFilter1Checked = dr.Filter1
                        If Not dr.IsFilter2Null Then oServer.mFilter2Checked = dr.Filter2
                        If Not dr.IsFilter3Null Then oServer.mFilter3Checked = dr.Filter3
                        If Not dr.IsFilter4Null Then oServer.mFilter4Checked = dr.Filter4
                        If Not dr.IsField1Null Then oServer.mField1 = dr.Field1
                        If Not dr.IsField2Null Then oServer.mField2 = dr.Field2
                        If Not dr.IsField3Null Then oServer.mField3 = dr.Field3
                        If Not dr.IsField4Null Then oServer.mField4 = dr.Field4
                        If Not dr.IsOperator1Null Then oServer.mOperator1 = dr.Operator1
                        If Not dr.IsOperator2Null Then oServer.mOperator2 = dr.Operator2
                        If Not dr.IsOperator3Null Then oServer.mOperator3 = dr.Operator3
                        If Not dr.IsOperator4Null Then oServer.mOperator4 = dr.Operator4
                        If Not dr.IsFiltText1Null Then oServer.mFiltText1 = dr.FiltText1
                        If Not dr.IsFiltText2Null Then oServer.mFiltText2 = dr.FiltText2
                        If Not dr.IsFiltText3Null Then oServer.mFiltText3 = dr.FiltText3
                        If Not dr.IsFiltText4Null Then oServer.mFiltText4 = dr.FiltText4
                        If Not dr.IsNameFieldNull Then oServer.mNameField = dr.NameField
                        If Not dr.IsCellFieldNull Then oServer.mCellField = dr.CellField
                        If Not dr.IsCompanyFieldNull Then oServer.mCompanyField = dr.CompanyField
                        If Not dr.IsSortFieldNull Then oServer.mSortField = dr.SortField
                        Me.Add(oServer)
                    Next
                End If
            End If
        Catch ex As Exception
            'Ignore errors
        End Try
    End Sub 'New

    ''' <summary>
    ''' Rebuilds SMSDBServSet12 from the current list. Folder and write errors reach the caller,
    ''' while a failed encryption stores an empty string for that field.
    ''' </summary>
    Public Sub SaveSettings()

        Dim ds As dsServerSet = New dsServerSet
        Dim i As Integer

        For i = 0 To Me.InnerList.Count - 1
            Dim oServerDB As clServerSetDB = CType(Me.InnerList(i), clServerSetDB)
            Dim dr As dsServerSet.tblServersRow = ds.tblServers.NewtblServersRow
            dr.ServerName = oServerDB.ServerName
            dr.ServerLocation = oServerDB.ServerLocation
            Try
                dr.UserName = oEnc.uEncryptString(oServerDB.UserName, Ownership)
            Catch ex As Exception
                dr.UserName = ""
            End Try
            Try
                dr.Password = oEnc.uEncryptString(oServerDB.Password, Ownership)
            Catch ex As Exception
                dr.Password = ""
            End Try
            dr.Port = oServerDB.Port
            dr.DatabaseName = oServerDB.DatabaseName
            dr.TableName = oServerDB.TableName
            ' The four filter groups are written back slot by slot, in the same pairing of fields
            ' and columns that the constructor reads.
            dr.Filter1 = oServerDB.mFilter1Checked
            dr.Filter2 = oServerDB.mFilter2Checked
            dr.Filter3 = oServerDB.mFilter3Checked
            dr.Filter4 = oServerDB.mFilter4Checked
            dr.Field1 = oServerDB.mField1
            dr.Field2 = oServerDB.mField2
            dr.Field3 = oServerDB.mField3
            dr.Field4 = oServerDB.mField4
            dr.Operator1 = oServerDB.mOperator1
            dr.Operator2 = oServerDB.mOperator2
            dr.Operator3 = oServerDB.mOperator3
            dr.Operator4 = oServerDB.mOperator4
            dr.FiltText1 = oServerDB.mFiltText1
            dr.FiltText2 = oServerDB.mFiltText2
            dr.FiltText3 = oServerDB.mFiltText3
            dr.FiltText4 = oServerDB.mFiltText4
            dr.NameField = oServerDB.mNameField
            dr.CellField = oServerDB.mCellField
            dr.CompanyField = oServerDB.mCompanyField
            dr.SortField = oServerDB.mSortField
            ds.tblServers.AddtblServersRow(dr)
        Next

        Dim oServerSet As String = ""
        Select Case AppSettingFor
            Case ObberenApplication.SMS2012
                oServerSet = SMSDBServerSet
        End Select

        If Not Directory.Exists(FolderLocation) Then
            Directory.CreateDirectory(FolderLocation)
        End If
        ' Overwrites the file without an inline schema, matching the IgnoreSchema read in the
        ' constructor.
        ds.WriteXml(oServerSet, System.Data.XmlWriteMode.IgnoreSchema)
    End Sub

    Public Sub Add(ByVal Entry As clServerSetDB)
        Me.InnerList.Add(Entry)
    End Sub

    ''' <summary>
    ''' The inner ArrayList throws ArgumentOutOfRangeException when Index is out of range.
    ''' </summary>
    Default Public ReadOnly Property Server(ByVal Index As Integer) As clServerSetDB
        Get
            Return CType(Me.InnerList.Item(Index), clServerSetDB)
        End Get
    End Property

    ''' <summary>
    ''' Case-insensitive lookup that returns the first match, or a new default entry that is not in
    ''' the list when nothing matches.
    ''' </summary>
    Default Public ReadOnly Property Server(ByVal [ServerName] As String) As clServerSetDB
        Get
            Dim i As Integer
            For i = 0 To Me.InnerList.Count - 1
                Dim oServer As clServerSetDB = CType(Me.InnerList(i), clServerSetDB)
                If StrComp(oServer.ServerName, [ServerName], CompareMethod.Text) = 0 Then
                    Return oServer
                End If
            Next
            Return New clServerSetDB
        End Get
    End Property

    Public ReadOnly Property ActiveServer() As clServerSetDB
        Get
            Dim i As Integer
            For i = 0 To Me.InnerList.Count - 1
                Dim oServer As clServerSetDB
                oServer = CType(Me.InnerList(i), clServerSetDB)
                Return oServer
            Next
            Return New clServerSetDB
        End Get
    End Property

    ''' <summary>
    ''' Uses the same case-insensitive comparison as Server(name).
    ''' </summary>
    Public Overloads Function Contains(ByVal ServerName As String) As Boolean
        Dim i As Integer
        For i = 0 To Me.InnerList.Count - 1
            Dim oServer As clServerSetDB = CType(Me.InnerList(i), clServerSetDB)
            If StrComp(oServer.ServerName, ServerName, CompareMethod.Text) = 0 Then
                Return True
            End If
        Next
        Return False
    End Function

    Public Overloads Sub Remove(ByVal ServerName As String)
        Dim i As Integer
        ' Searches backwards and removes only the last entry with a matching name; it does nothing
        ' when no name matches.
        For i = Me.InnerList.Count - 1 To 0 Step -1
            Dim oServer As clServerSetDB = CType(Me.InnerList(i), clServerSetDB)
            If StrComp(oServer.ServerName, ServerName, CompareMethod.Text) = 0 Then
                Me.InnerList.RemoveAt(i)
                Exit Sub
            End If
        Next
    End Sub

End Class

''' <summary>
''' An entry for one DB or SMS server. The numbered filter fields form four parallel slots that the
''' collection loads and saves slot by slot.
''' </summary>
Public Class clServerSetDB

    '================================================================================
    'Declarations and Properties
    '================================================================================
    Public ServerName As String = ""
    Public ServerLocation As String = ""
    Public UserName As String = ""
    Public Password As String = ""
    Public DatabaseName As String = ""
    Public TableName As String = ""
    Public Port As Integer = 1433
    Public ActiveServer As Boolean = False
    Public VPNMode As Boolean = False
    Public mFilter1Checked As Boolean = False
    Public mFilter2Checked As Boolean = False
    Public mFilter3Checked As Boolean = False
    Public mFilter4Checked As Boolean = False
    Public mField1 As String = ""
    Public mField2 As String = ""
    Public mField3 As String = ""
    Public mField4 As String = ""
    Public mOperator1 As Integer = 0
    Public mOperator2 As Integer = 0
    Public mOperator3 As Integer = 0
    Public mOperator4 As Integer = 0
    Public mFiltText1 As String = ""
    Public mFiltText2 As String = ""
    Public mFiltText3 As String = ""
    Public mFiltText4 As String = ""
    Public mNameField As String = ""
    Public mCellField As String = ""
    Public mCompanyField As String = ""
    Public mSortField As String = ""

    ''' <summary>
    ''' Port 1433 gives an empty string and any other port gives a comma and the number; for
    ''' example, 2000 gives ",2000".
    ''' </summary>
    Public ReadOnly Property PortString() As String
        Get
            If StrComp(Port, "1433", CompareMethod.Binary) = 0 Then
                Return ""
            Else
                Return "," & Port
            End If
        End Get
    End Property

End Class


''' <summary>
''' Holds a single instance's settings in public fields instead of a list, and reads only the first
''' row of its file.
''' </summary>
Public Class clServerSetIndividual


    '================================================================================
    'Declarations and Properties
    '================================================================================

    'Enumerations
    Public Enum ObberenApplication
        Individual2012 = 1
        Individual2011 = 11
    End Enum

    'Private Declarations
    Private AppSettingFor As ObberenApplication
    ''' <summary>
    ''' Encryption text used to read the 2012 file and for every save.
    ''' </summary>
    Private Const Ownership As String = "Obberen Accounting (c) 2012 NorreLio - All Rights Reserved"
    ''' <summary>
    ''' Used only to read IndServSet11.
    ''' </summary>
    Private Const Ownership2011 As String = "Obberen Accounting (c) 2011 NorreLio - All Rights Reserved"
    Private FolderLocation As String = GetFolderPath(SpecialFolder.CommonApplicationData) & "\Obberen\"
    Private IndividualServerSet As String = GetFolderPath(SpecialFolder.CommonApplicationData) & "\Obberen\IndServSet12.xml"
    Private IndividualServerSet2011 As String = GetFolderPath(SpecialFolder.CommonApplicationData) & "\Obberen\IndServSet11.xml"

    ''' <summary>
    ''' True only when the file existed and had at least one row; a file whose credentials failed to
    ''' decrypt still counts as set up.
    ''' </summary>
    Public IsSetup As Boolean = False
    Public InstanceName As String = ""
    Public UserName As String = ""
    Public Password As String = ""

    '================================================================================
    'Methods
    '================================================================================
    Public Sub New(ByVal CalneroApp As ObberenApplication)
        'This is for Obberen Individual only not Business or Enterprise
        AppSettingFor = CalneroApp
        ' Every enum value has a Case, so the path is not left empty here.
        Dim oServerSet As String = ""
        Select Case AppSettingFor
            Case ObberenApplication.Individual2012
                oServerSet = IndividualServerSet
            Case ObberenApplication.Individual2011
                oServerSet = IndividualServerSet2011
        End Select

        'Get Individual Server Set info. if it exists
        Dim oFileInfo As FileInfo = New FileInfo(oServerSet)
        If oFileInfo.Exists Then
            Dim oEnc As New clEncryption
            Dim ds As New dsServerSetBasic
            ds.ReadXml(oServerSet, XmlReadMode.IgnoreSchema)
            If ds.tblServerSet.Rows.Count > 0 Then
                ' Only row 0 is read; any further rows in the file are ignored.
                Dim dr As dsServerSetBasic.tblServerSetRow = ds.tblServerSet.Rows(0)
                If Not dr.IsInstanceNameNull Then InstanceName = dr.InstanceName
                If Not dr.IsUserNameNull Then
                    Try
                        Select Case AppSettingFor
                            Case ObberenApplication.Individual2012
                                ' A decryption failure empties just that field, and the
                                ' constructor goes on to set IsSetup True.
                                UserName = oEnc.uDecryptString(dr.UserName, Ownership)
                            Case ObberenApplication.Individual2011
                                UserName = oEnc.uDecryptString(dr.UserName, Ownership2011)
                        End Select
                    Catch ex As Exception
                        UserName = ""
                    End Try

                End If
                If Not dr.IsPasswordNull Then
                    Try
                        Select Case AppSettingFor
                            Case ObberenApplication.Individual2012
                                Password = oEnc.uDecryptString(dr.Password, Ownership)
                            Case ObberenApplication.Individual2011
                                Password = oEnc.uDecryptString(dr.Password, Ownership2011)
                        End Select
                    Catch ex As Exception
                        Password = ""
                    End Try
                End If
                IsSetup = True
            Else
                'File exists but is empty
                IsSetup = False
            End If
        Else
            'File does not exist
            IsSetup = False
        End If
    End Sub

    ''' <summary>
    ''' Always writes a single row to IndServSet12 encrypted with the 2012 text, whatever year the
    ''' object was loaded from. Unlike the collection classes, encryption errors are not caught here
    ''' and reach the caller.
    ''' </summary>
    Public Sub SaveSettings()

        Dim ds As New dsServerSetBasic
        Dim oEnc As New clEncryption
        Dim dr As dsServerSetBasic.tblServerSetRow = ds.tblServerSet.NewtblServerSetRow
        dr.InstanceName = Me.InstanceName
        dr.UserName = oEnc.uEncryptString(UserName, Ownership)
        dr.Password = oEnc.uEncryptString(Password, Ownership)
        ds.tblServerSet.AddtblServerSetRow(dr)
        If Not Directory.Exists(FolderLocation) Then
            Directory.CreateDirectory(FolderLocation)
        End If
        ' Overwrites any earlier file with this one row, so a later load finds exactly these
        ' values in row 0.
        ds.WriteXml(IndividualServerSet, System.Data.XmlWriteMode.IgnoreSchema)

    End Sub

End Class

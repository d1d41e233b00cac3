' Keeps one set of accounting user preferences in memory and persists them as key/value rows in
' tblUsersSets, either for a named user or for a shared default row set whose strUserName is NULL.
' The constructor loads the stored values through ReLoadSettings, callers read or change the
' public fields and properties, and SaveSettingsOnAppClose writes them all back. Both database
' methods use the same connection object handed in by the caller. Each opens that connection only
' if it is not already open, and closes it only in that case. Rows are matched by key name, so the
' key strings in the load switch and the save calls must stay identical.
Option Strict On

Imports System
Imports System.Xml.Serialization
Imports System.Data.SqlClient
Imports NorreLio.Obberen.Common.Settings.mEnums

''' <summary>
''' Used to store all user settings in the SQL database.
''' </summary>
Public Class clUserSet
  ''' <summary>
  ''' Connection supplied by the caller and shared with it; both database methods leave it in
  ''' whatever open or closed state they found it.
  ''' </summary>
  Private cn As SqlClient.SqlConnection
  ''' <summary>
  ''' Used only when blnDefaultUser is False; for the default user the queries match NULL and never
  ''' read this value.
  ''' </summary>
  Private strUserName As String
  ''' <summary>
  ''' Chooses between the default row set (strUserName IS NULL) and the rows of strUserName; with
  ''' False, an empty or missing name makes both database methods throw ArgumentException.
  ''' </summary>
  Private blnDefaultUser As Boolean

  ''' <summary>
  ''' Loads from the database straight away, so construction fails with the same exceptions
  ''' ReLoadSettings raises, for example a missing name with DefaultUser False.
  ''' </summary>
  Sub New(ByRef Connection As SqlClient.SqlConnection, ByVal DefaultUser As Boolean, Optional ByVal UserName As String = "")
    cn = Connection
    strUserName = UserName
    blnDefaultUser = DefaultUser
    ReLoadSettings()
  End Sub

  ''' <summary>
  ''' Reads every row for the selected user and copies each recognised key into its member; members
  ''' whose key has no row keep their current value, which is the declared default on the first
  ''' load.
  ''' </summary>
  Public Sub ReLoadSettings()
    Dim HadToOpen As Boolean = False

    ' Len returns 0 for Nothing as well as for an empty string, so both count as a missing name.
    If Not blnDefaultUser And Len(strUserName) = 0 Then
      Throw New ArgumentException("User Settings - User Name not provided and default user not selected.")
    End If

    Try
      ' Remembers whether the connection was opened here, so the Finally block closes only a
      ' connection this method opened and a caller's open connection stays open.
      If cn.State <> ConnectionState.Open Then
        cn.Open()
        HadToOpen = True
      End If

      Dim cm As New SqlClient.SqlCommand
      cm.Connection = cn

      ' The user name is passed as a parameter instead of being joined into the SQL text.
      If Not blnDefaultUser Then
        cm.CommandText = "SELECT * FROM tblUsersSets WHERE strUserName = @SQUserID"
        cm.Parameters.AddWithValue("@SQUserID", strUserName)
      Else
        ' Default settings are stored with a NULL user name, and NULL has to be matched with IS
        ' NULL because = never matches it.
        cm.CommandText = "SELECT * FROM tblUsersSets WHERE strUserName IS NULL"
      End If

      ' Each row is read by column position, following the insert order in SaveSettingsOnAppClose:
      ' 1 is the key, 3 the integer value and 6 the bit value; columns 2, 4 and 5 are never read.
      Using dr As SqlClient.SqlDataReader = cm.ExecuteReader
        While dr.Read
          ' Keys not listed below are skipped silently, and a duplicate key simply overwrites the
          ' value read earlier.
          Dim strKey As String = CStr(dr(1))
          Select Case strKey
            Case "SalesDocFormAll"
              ' Flag keys read the bit column; if that column is NULL the conversion throws and
              ' the whole load fails.
              Me.SalesDocFormAll = CBool(dr(6))
            Case "DaysAPBRS"
              Me.DaysAPBRS = CInt(dr(3))
            Case "DaysARBRS"
              Me.DaysARBRS = CInt(dr(3))
            Case "DaysVendAged"
              Me.DaysVendAged = CInt(dr(3))
            Case "DaysCustAged"
              Me.DaysCustAged = CInt(dr(3))
            Case "DaysCustStat"
              Me.DaysCustStat = CInt(dr(3))
            Case "NoPurchCopies"
              Me.NoPurchCopies = CInt(dr(3))
            Case "NoSalesCopies"
              Me.NoSalesCopies = CInt(dr(3))
            Case "m_PurchVendSearch"
              ' Integer keys named after backing fields are written straight to those fields,
              ' which bypasses the property clamp; a stored -3 stays -3 in the field but reads as
              ' 0 through PurchVendSearch.
              Me.m_PurchVendSearch = CInt(dr(3))
            Case "m_PurchPayVia"
              Me.m_PurchPayVia = CInt(dr(3))
            Case "m_PurchTrans"
              Me.m_PurchTrans = CInt(dr(3))
            Case "m_SalesDocForm"
              Me.m_SalesDocForm = CInt(dr(3))
            Case "m_SalesCustSearch"
              Me.m_SalesCustSearch = CInt(dr(3))
            Case "m_SalesPayVia"
              Me.m_SalesPayVia = CInt(dr(3))
            Case "m_SalesTrans"
              Me.m_SalesTrans = CInt(dr(3))
            Case "PurchEntryMode"
              ' Converts the stored integer to the enum without checking it against the defined
              ' members.
              Me.PurchEntryMode = CType(dr(3), PL_PurchSalesModeType)
            Case "SalesEntryMode"
              Me.SalesEntryMode = CType(dr(3), PL_PurchSalesModeType)
            Case "CustomerSortName"
              Me.CustomerSortName = CBool(dr(6))
            Case "VendorSortName"
              Me.VendorSortName = CBool(dr(6))
            Case "QuoteSystemForm"
              ' Unlike the other integer keys, this one goes through the property setter, so a
              ' negative stored value becomes 0 on load.
              Me.QuoteSystemForm = CInt(dr(3))

          End Select
        End While
        dr.Close()
      End Using

    Catch ex As Exception
      Throw ex
    Finally
      ' Errors while closing are swallowed so they cannot replace an exception already leaving the
      ' Try block.
      If HadToOpen Then
        Try
          If cn.State <> ConnectionState.Closed Then cn.Close()
        Catch
        End Try
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Replaces all stored rows for the selected user by deleting them and inserting one row per
  ''' setting, 20 rows in all, inside a single transaction so a failure leaves the previous rows in
  ''' place.
  ''' </summary>
  Public Sub SaveSettingsOnAppClose()
    Dim HadToOpen As Boolean = False
    ' Starts as Nothing so the Catch block can tell whether a transaction was begun before the
    ' failure.
    Dim tr As SqlClient.SqlTransaction = Nothing

    ' Same precondition as ReLoadSettings, checked before the connection is touched.
    If Not blnDefaultUser And Len(strUserName) = 0 Then
      Throw New ArgumentException("User Settings - User Name not provided and default user not selected.")
    End If

    Try
      If cn.State <> ConnectionState.Open Then
        cn.Open()
        HadToOpen = True
      End If

      'Begin the transaction
      tr = cn.BeginTransaction

      ' Every command must be enlisted in the transaction, since SqlClient refuses to run a
      ' command on a connection that has a pending transaction unless the command carries it.
      Dim cm As New SqlClient.SqlCommand
      cm.Connection = cn
      cm.Transaction = tr

      ' Deleting first means keys no longer saved by this method are also removed from the table.
      If Not blnDefaultUser Then
        cm.CommandText = "DELETE FROM tblUsersSets WHERE strUserName = @SQUserID"
        cm.Parameters.AddWithValue("@SQUserID", strUserName)
      Else
        cm.CommandText = "DELETE FROM tblUsersSets WHERE strUserName IS NULL"
      End If
      cm.ExecuteNonQuery()

      Dim cm2 As New SqlClient.SqlCommand
      cm2.Connection = cn
      cm2.Transaction = tr

      ' The INSERT lists no column names, so the values must stay in the table's column order:
      ' user, key, string, integer, decimal, date, bit.
      If Not blnDefaultUser Then
        cm2.CommandText = "INSERT INTO tblUsersSets VALUES (@SQstrUserName,@SQstrKey,@SQstrSetting,@SQintSetting,@SQdecSetting,@SQdteSetting,@SQbitSetting)"
      Else
        ' In default mode the user column is a literal NULL, so no @SQstrUserName parameter is
        ' added below.
        cm2.CommandText = "INSERT INTO tblUsersSets VALUES (NULL,@SQstrKey,@SQstrSetting,@SQintSetting,@SQdecSetting,@SQdteSetting,@SQbitSetting)"
      End If

      ' Each row fills exactly one typed value column and sends DBNull for the others; this flag
      ' goes into the bit column, position 6, which ReLoadSettings reads back.
      If Not blnDefaultUser Then cm2.Parameters.AddWithValue("@SQstrUserName", strUserName)
      cm2.Parameters.AddWithValue("@SQstrKey", "SalesDocFormAll")
      cm2.Parameters.AddWithValue("@SQstrSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQintSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdecSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdteSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQbitSetting", Me.SalesDocFormAll)
      cm2.ExecuteNonQuery()

      ' The parameters are cleared before each row so that a name is never added twice to the same
      ' command.
      cm2.Parameters.Clear()
      If Not blnDefaultUser Then cm2.Parameters.AddWithValue("@SQstrUserName", strUserName)
      cm2.Parameters.AddWithValue("@SQstrKey", "DaysAPBRS")
      cm2.Parameters.AddWithValue("@SQstrSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQintSetting", Me.DaysAPBRS)
      cm2.Parameters.AddWithValue("@SQdecSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdteSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQbitSetting", DBNull.Value)
      cm2.ExecuteNonQuery()

      cm2.Parameters.Clear()
      If Not blnDefaultUser Then cm2.Parameters.AddWithValue("@SQstrUserName", strUserName)
      cm2.Parameters.AddWithValue("@SQstrKey", "DaysARBRS")
      cm2.Parameters.AddWithValue("@SQstrSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQintSetting", Me.DaysARBRS)
      cm2.Parameters.AddWithValue("@SQdecSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdteSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQbitSetting", DBNull.Value)
      cm2.ExecuteNonQuery()

      cm2.Parameters.Clear()
      If Not blnDefaultUser Then cm2.Parameters.AddWithValue("@SQstrUserName", strUserName)
      cm2.Parameters.AddWithValue("@SQstrKey", "DaysVendAged")
      cm2.Parameters.AddWithValue("@SQstrSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQintSetting", Me.DaysVendAged)
      cm2.Parameters.AddWithValue("@SQdecSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdteSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQbitSetting", DBNull.Value)
      cm2.ExecuteNonQuery()

      cm2.Parameters.Clear()
      If Not blnDefaultUser Then cm2.Parameters.AddWithValue("@SQstrUserName", strUserName)
      cm2.Parameters.AddWithValue("@SQstrKey", "DaysCustAged")
      cm2.Parameters.AddWithValue("@SQstrSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQintSetting", Me.DaysCustAged)
      cm2.Parameters.AddWithValue("@SQdecSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdteSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQbitSetting", DBNull.Value)
      cm2.ExecuteNonQuery()

      cm2.Parameters.Clear()
      If Not blnDefaultUser Then cm2.Parameters.AddWithValue("@SQstrUserName", strUserName)
      cm2.Parameters.AddWithValue("@SQstrKey", "DaysCustStat")
      cm2.Parameters.AddWithValue("@SQstrSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQintSetting", Me.DaysCustStat)
      cm2.Parameters.AddWithValue("@SQdecSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdteSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQbitSetting", DBNull.Value)
      cm2.ExecuteNonQuery()

      cm2.Parameters.Clear()
      If Not blnDefaultUser Then cm2.Parameters.AddWithValue("@SQstrUserName", strUserName)
      cm2.Parameters.AddWithValue("@SQstrKey", "NoPurchCopies")
      cm2.Parameters.AddWithValue("@SQstrSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQintSetting", Me.NoPurchCopies)
      cm2.Parameters.AddWithValue("@SQdecSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdteSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQbitSetting", DBNull.Value)
      cm2.ExecuteNonQuery()

      cm2.Parameters.Clear()
      If Not blnDefaultUser Then cm2.Parameters.AddWithValue("@SQstrUserName", strUserName)
      cm2.Parameters.AddWithValue("@SQstrKey", "NoSalesCopies")
      cm2.Parameters.AddWithValue("@SQstrSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQintSetting", Me.NoSalesCopies)
      cm2.Parameters.AddWithValue("@SQdecSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdteSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQbitSetting", DBNull.Value)
      cm2.ExecuteNonQuery()

      cm2.Parameters.Clear()
      If Not blnDefaultUser Then cm2.Parameters.AddWithValue("@SQstrUserName", strUserName)
      cm2.Parameters.AddWithValue("@SQstrKey", "m_PurchVendSearch")
      cm2.Parameters.AddWithValue("@SQstrSetting", DBNull.Value)
      ' Saves the raw backing field rather than the clamped property, so a negative value loaded
      ' earlier is written back unchanged.
      cm2.Parameters.AddWithValue("@SQintSetting", Me.m_PurchVendSearch)
      cm2.Parameters.AddWithValue("@SQdecSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdteSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQbitSetting", DBNull.Value)
      cm2.ExecuteNonQuery()

      cm2.Parameters.Clear()
      If Not blnDefaultUser Then cm2.Parameters.AddWithValue("@SQstrUserName", strUserName)
      cm2.Parameters.AddWithValue("@SQstrKey", "m_PurchPayVia")
      cm2.Parameters.AddWithValue("@SQstrSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQintSetting", Me.m_PurchPayVia)
      cm2.Parameters.AddWithValue("@SQdecSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdteSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQbitSetting", DBNull.Value)
      cm2.ExecuteNonQuery()

      cm2.Parameters.Clear()
      If Not blnDefaultUser Then cm2.Parameters.AddWithValue("@SQstrUserName", strUserName)
      cm2.Parameters.AddWithValue("@SQstrKey", "m_PurchTrans")
      cm2.Parameters.AddWithValue("@SQstrSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQintSetting", Me.m_PurchTrans)
      cm2.Parameters.AddWithValue("@SQdecSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdteSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQbitSetting", DBNull.Value)
      cm2.ExecuteNonQuery()

      cm2.Parameters.Clear()
      If Not blnDefaultUser Then cm2.Parameters.AddWithValue("@SQstrUserName", strUserName)
      cm2.Parameters.AddWithValue("@SQstrKey", "m_SalesDocForm")
      cm2.Parameters.AddWithValue("@SQstrSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQintSetting", Me.m_SalesDocForm)
      cm2.Parameters.AddWithValue("@SQdecSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdteSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQbitSetting", DBNull.Value)
      cm2.ExecuteNonQuery()

      cm2.Parameters.Clear()
      If Not blnDefaultUser Then cm2.Parameters.AddWithValue("@SQstrUserName", strUserName)
      cm2.Parameters.AddWithValue("@SQstrKey", "m_SalesCustSearch")
      cm2.Parameters.AddWithValue("@SQstrSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQintSetting", Me.m_SalesCustSearch)
      cm2.Parameters.AddWithValue("@SQdecSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdteSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQbitSetting", DBNull.Value)
      cm2.ExecuteNonQuery()

      cm2.Parameters.Clear()
      If Not blnDefaultUser Then cm2.Parameters.AddWithValue("@SQstrUserName", strUserName)
      cm2.Parameters.AddWithValue("@SQstrKey", "m_SalesPayVia")
      cm2.Parameters.AddWithValue("@SQstrSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQintSetting", Me.m_SalesPayVia)
      cm2.Parameters.AddWithValue("@SQdecSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdteSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQbitSetting", DBNull.Value)
      cm2.ExecuteNonQuery()

      cm2.Parameters.Clear()
      If Not blnDefaultUser Then cm2.Parameters.AddWithValue("@SQstrUserName", strUserName)
      cm2.Parameters.AddWithValue("@SQstrKey", "m_SalesTrans")
      cm2.Parameters.AddWithValue("@SQstrSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQintSetting", Me.m_SalesTrans)
      cm2.Parameters.AddWithValue("@SQdecSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdteSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQbitSetting", DBNull.Value)
      cm2.ExecuteNonQuery()

      cm2.Parameters.Clear()
      If Not blnDefaultUser Then cm2.Parameters.AddWithValue("@SQstrUserName", strUserName)
      cm2.Parameters.AddWithValue("@SQstrKey", "PurchEntryMode")
      cm2.Parameters.AddWithValue("@SQstrSetting", DBNull.Value)
      ' The enum value goes into the integer column, which ReLoadSettings converts back with
      ' CType.
      cm2.Parameters.AddWithValue("@SQintSetting", Me.PurchEntryMode)
      cm2.Parameters.AddWithValue("@SQdecSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdteSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQbitSetting", DBNull.Value)
      cm2.ExecuteNonQuery()

      cm2.Parameters.Clear()
      If Not blnDefaultUser Then cm2.Parameters.AddWithValue("@SQstrUserName", strUserName)
      cm2.Parameters.AddWithValue("@SQstrKey", "SalesEntryMode")
      cm2.Parameters.AddWithValue("@SQstrSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQintSetting", Me.SalesEntryMode)
      cm2.Parameters.AddWithValue("@SQdecSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdteSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQbitSetting", DBNull.Value)
      cm2.ExecuteNonQuery()

      cm2.Parameters.Clear()
      If Not blnDefaultUser Then cm2.Parameters.AddWithValue("@SQstrUserName", strUserName)
      cm2.Parameters.AddWithValue("@SQstrKey", "CustomerSortName")
      cm2.Parameters.AddWithValue("@SQstrSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQintSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdecSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdteSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQbitSetting", Me.CustomerSortName)
      cm2.ExecuteNonQuery()

      cm2.Parameters.Clear()
      If Not blnDefaultUser Then cm2.Parameters.AddWithValue("@SQstrUserName", strUserName)
      cm2.Parameters.AddWithValue("@SQstrKey", "VendorSortName")
      cm2.Parameters.AddWithValue("@SQstrSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQintSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdecSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdteSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQbitSetting", Me.VendorSortName)
      cm2.ExecuteNonQuery()

      cm2.Parameters.Clear()
      If Not blnDefaultUser Then cm2.Parameters.AddWithValue("@SQstrUserName", strUserName)
      cm2.Parameters.AddWithValue("@SQstrKey", "QuoteSystemForm")
      cm2.Parameters.AddWithValue("@SQstrSetting", DBNull.Value)
      ' Saved through the property getter, so a negative value would be stored as 0; on load the
      ' setter applies the same clamp.
      cm2.Parameters.AddWithValue("@SQintSetting", Me.QuoteSystemForm)
      cm2.Parameters.AddWithValue("@SQdecSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQdteSetting", DBNull.Value)
      cm2.Parameters.AddWithValue("@SQbitSetting", DBNull.Value)
      cm2.ExecuteNonQuery()

      'If we get this far commit the transaction
      tr.Commit()
    Catch ex As Exception
      ' Rollback is attempted only if BeginTransaction succeeded, and any error it raises is
      ' ignored so the original exception is the one rethrown.
      Try
        If Not (tr Is Nothing) Then tr.Rollback()
      Catch
      End Try
      Throw ex
    Finally
      ' As in ReLoadSettings, the connection is closed only when this method opened it.
      If HadToOpen Then
        Try
          If cn.State <> ConnectionState.Closed Then cn.Close()
        Catch
        End Try
      End If
    End Try
  End Sub

  ''' <summary>
  ''' Raw value shared by the property below and both database methods; it may hold a negative
  ''' value, because the loader writes it directly.
  ''' </summary>
  Private m_PurchVendSearch As Integer = 0
  ''' <summary>
  ''' Negative values are clamped to 0 on both read and write; for example, setting -5 stores 0, and
  ''' a stored -5 reads as 0.
  ''' </summary>
  Public Property PurchVendSearch() As Integer
    Get
      Dim pvs As Integer = Me.m_PurchVendSearch
      If pvs < 0 Then pvs = 0
      Return pvs
    End Get
    Set(ByVal value As Integer)
      Dim pvs As Integer = value
      If pvs < 0 Then pvs = 0
      Me.m_PurchVendSearch = pvs
    End Set
  End Property

  Private m_PurchPayVia As Integer = 0
  Public Property PurchPayVia() As Integer
    Get
      Dim ppv As Integer = Me.m_PurchPayVia
      If ppv < 0 Then ppv = 0
      Return ppv
    End Get
    Set(ByVal value As Integer)
      Dim ppv As Integer = value
      If ppv < 0 Then ppv = 0
      Me.m_PurchPayVia = ppv
    End Set
  End Property

  Private m_PurchTrans As Integer = 0
  Public Property PurchTrans() As Integer
    Get
      Dim pt As Integer = Me.m_PurchTrans
      If pt < 0 Then pt = 0
      Return pt
    End Get
    Set(ByVal value As Integer)
      Dim pt As Integer = value
      If pt < 0 Then pt = 0
      Me.m_PurchTrans = pt
    End Set
  End Property

  ''' <summary>
  ''' Public fields carry no range checks, so any integer the caller assigns is saved as is.
  ''' </summary>
  Public SalesDocFormAll As Boolean = False
  ''' <summary>
  ''' The defaults 365, 0, 30 and 1 apply only when no stored row exists for a key, because a loaded
  ''' row overwrites them.
  ''' </summary>
  Public DaysAPBRS As Integer = 365
  Public DaysARBRS As Integer = 365
  Public DaysVendAged As Integer = 0
  Public DaysCustAged As Integer = 0
  Public DaysCustStat As Integer = 30
  Public NoPurchCopies As Integer = 1
  Public NoSalesCopies As Integer = 1

  Private m_SalesDocForm As Integer = 0
  Public Property SalesDocForm() As Integer
    Get
      Dim sdf As Integer = Me.m_SalesDocForm
      If sdf < 0 Then sdf = 0
      Return sdf
    End Get
    Set(ByVal value As Integer)
      Dim sdf As Integer = value
      If sdf < 0 Then sdf = 0
      Me.m_SalesDocForm = sdf
    End Set
  End Property

  ''' <summary>
  ''' Its backing field name differs from the database key QuoteSystemForm; the database methods
  ''' reach it only through the property.
  ''' </summary>
  Private m_QuoteSystemDocForm As Integer = 0
  Public Property QuoteSystemForm() As Integer
    Get
      Dim qsdf As Integer = Me.m_QuoteSystemDocForm
      If qsdf < 0 Then qsdf = 0
      Return qsdf
    End Get
    Set(ByVal value As Integer)
      Dim qsdf As Integer = value
      If qsdf < 0 Then qsdf = 0
      Me.m_QuoteSystemDocForm = qsdf
    End Set
  End Property

  Private m_SalesCustSearch As Integer = 0
  Public Property SalesCustSearch() As Integer
    Get
      Dim scs As Integer = Me.m_SalesCustSearch
      If scs < 0 Then scs = 0
      Return scs
    End Get
    Set(ByVal value As Integer)
      Dim scs As Integer = value
      If scs < 0 Then scs = 0
      Me.m_SalesCustSearch = scs
    End Set
  End Property

  Private m_SalesPayVia As Integer = 0
  Public Property SalesPayVia() As Integer
    Get
      Dim spv As Integer = Me.m_SalesPayVia
      If spv < 0 Then spv = 0
      Return spv
    End Get
    Set(ByVal value As Integer)
      Dim spv As Integer = value
      If spv < 0 Then spv = 0
      Me.m_SalesPayVia = spv
    End Set
  End Property

  ''' <summary>
  ''' Starts at 1, while the other clamped fields start at 0.
  ''' </summary>
  Private m_SalesTrans As Integer = 1
  Public Property SalesTrans() As Integer
    Get
      Dim st As Integer = Me.m_SalesTrans
      If st < 0 Then st = 0
      Return st
    End Get
    Set(ByVal value As Integer)
      Dim st As Integer = value
      If st < 0 Then st = 0
      Me.m_SalesTrans = st
    End Set
  End Property

  ''' <summary>
  ''' Both entry modes default to Combined until a stored row replaces them.
  ''' </summary>
  Public PurchEntryMode As PL_PurchSalesModeType = PL_PurchSalesModeType.Combined
  Public SalesEntryMode As PL_PurchSalesModeType = PL_PurchSalesModeType.Combined

  ''' <summary>
  ''' Saved and loaded through the bit column, like SalesDocFormAll.
  ''' </summary>
  Public CustomerSortName As Boolean = False
  Public VendorSortName As Boolean = False

End Class

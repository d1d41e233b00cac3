' Holds per-application user settings for the suite and stores them as a one-row XML dataset under
' the common application data folder. The constructor picks a file from the enum value. If that
' file exists, it reads row zero and copies each non-null column over the field defaults. Callers
' then read or change the public fields and call SaveSettings, which writes every field back to
' the same file. The chosen application is kept in AppSettingFor so that loading and saving
' resolve the same path.
Imports System.IO

''' <summary>
''' The Global Settings Class for the Obberen Suite of Applications
''' </summary>
Public Class clGlobalSet
    ''' <summary>
    ''' The values are not contiguous: Individual2012 is 1, and Enterprise2012 is 3 with no member
    ''' at 2. Any code that stores or casts these values must use the numbers as declared.
    ''' </summary>
    Public Enum ObberenApplication As Integer
        Business2012 = 0
        Individual2012 = 1
        Enterprise2012 = 3
        RST2012 = 4
        SMS2012 = 5
    End Enum
    'Declare Module Level Variables
    Private AppSettingFor As ObberenApplication
    Private Const Ownership As String = "Obberen Accounting (c) 2012 NorreLio - All Rights Reserved"
    ''' <summary>
    ''' The folder path ends with a backslash, and SaveSettings creates this folder before writing.
    ''' </summary>
    Private FolderLocation As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) _
        & "\Obberen\"
    ''' <summary>
    ''' Each application has its own file in the shared folder, so RST2012 maps to
    ''' RSTGlobalSet12.xml. The paths are built from CommonApplicationData, so every user on the
    ''' machine shares one file per application.
    ''' </summary>
    Private IndividualUserSet As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) _
    & "\Obberen\IndGlobalSet12.xml"
    Private BusinessUserSet As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) _
    & "\Obberen\BusGlobalSet12.xml"
    Private EnterpriseUserSet As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) _
    & "\Obberen\EntGlobalSet12.xml"
    Private RSTUserSet As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) _
    & "\Obberen\RSTGlobalSet12.xml"
    Private SMSUserSet As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) _
    & "\Obberen\SMSGlobalSet12.xml"

    ''' <summary>
    ''' This field is private and nothing outside can set it, so it only carries over whatever value
    ''' the file held into the next save.
    ''' </summary>
    Private ShowOptsDoc As Boolean = False
    ''' <summary>
    ''' When the file has no value for this column, it keeps the date the instance was created.
    ''' </summary>
    Public LastUpdateReminder As Date = System.DateTime.Today
    Public LastUsedDatabase As String = ""
    Public LastUsedUserName As String = ""
    Public ErrorSendProductKey As Boolean = False
    Public ErrorContactMe As Boolean = False
    Public ErrorContactEmail As String = ""

    ' VARIABLES FOR SAVING FORM HEIGHT, WIDTH AND LOCATION
    Public MainHeight As Integer = 768
    Public MainWidth As Integer = 1024
    Public MainState As Integer = 0
    ' make sure main screen comes up in the default state
    ' Default = 0 Normal State; 1 = Minimized State = 1; 2 = Maximized State
    Public MainDisplayCriteriaAP As Integer = 0
    Public MainDisplayCriteriaAR As Integer = 0
    ' Default = 0 = HISTORICAL (for Transactions), 1 = SUMMARY (for Transactions), 2 = RECENT (for Transactions),
    ' 3 = TOTAL BALANCES (for AR/AP Accounts)
    Public MainPanelLeftWidth As Integer = 208 ' Left Panel width
    Public MainPanelRigthWidth As Integer = 253 ' Right Panel width
    Public MainPanelBottomHeight As Integer = 176 ' Bottom Panel Height
    Public MainSplitContainRightDistance As Integer = 298 ' Split Container Right Panes Distance

    ''' <summary>
    ''' Creates an instance of the global settings for the current application
    ''' </summary>
    Public Sub New(ByVal CalneroApp As ObberenApplication)
        ' The application is kept so that SaveSettings later resolves the same file as the
        ' constructor.
        AppSettingFor = CalneroApp
        Dim CurrGlobalSet As String = ""
        ' An enum value outside these five cases leaves the path as an empty string.
        Select Case AppSettingFor
            Case ObberenApplication.Individual2012
                CurrGlobalSet = IndividualUserSet
            Case ObberenApplication.Business2012
                CurrGlobalSet = BusinessUserSet
            Case ObberenApplication.Enterprise2012
                CurrGlobalSet = EnterpriseUserSet
            Case ObberenApplication.RST2012
                CurrGlobalSet = RSTUserSet
            Case ObberenApplication.SMS2012
                CurrGlobalSet = SMSUserSet
        End Select
        ' Any exception while reading is caught and ignored. Fields keep their defaults, or
        ' whatever values were assigned before the failure, so the application still starts.
        Try
            If New System.IO.FileInfo(CurrGlobalSet).Exists Then
                Dim tmpSet As New dsGlobalSet
                ' IgnoreSchema skips any inline schema and loads the data into the typed dataset's
                ' existing tables.
                tmpSet.ReadXml(CurrGlobalSet, System.Data.XmlReadMode.IgnoreSchema)
                If tmpSet.tblGlobalSet.Rows.Count > 0 Then
                    ' Only the first row is used, and SaveSettings always writes exactly one row.
                    Dim tmpRow As dsGlobalSet.tblGlobalSetRow = tmpSet.tblGlobalSet.Rows.Item(0)
                    ' Each column is applied only when it is non-null, so an older or partial file
                    ' keeps the defaults for anything it lacks. For example, a file without
                    ' MainHeight leaves the height at 768.
                    If Not tmpRow.IsShowOptsDocNull Then ShowOptsDoc = tmpRow.ShowOptsDoc
                    If Not tmpRow.IsLastUpdateReminderNull Then LastUpdateReminder = tmpRow.LastUpdateReminder
                    If Not tmpRow.IsLastUsedDatabaseNull Then LastUsedDatabase = tmpRow.LastUsedDatabase
                    If Not tmpRow.IsLastUsedUserNameNull Then LastUsedUserName = tmpRow.LastUsedUserName
                    If Not tmpRow.IsErrorSendProdKeyNull Then ErrorSendProductKey = tmpRow.ErrorSendProdKey
                    If Not tmpRow.IsErrorContactMeNull Then ErrorContactMe = tmpRow.ErrorContactMe
                    If Not tmpRow.IsErrorEmailAddressNull Then ErrorContactEmail = tmpRow.ErrorEmailAddress

                    ' Load Positions
                    If Not tmpRow.IsMainHeightNull Then MainHeight = tmpRow.MainHeight
                    If Not tmpRow.IsMainWidthNull Then MainWidth = tmpRow.MainWidth
                    If Not tmpRow.IsMainStateNull Then MainState = tmpRow.MainState
                    If Not tmpRow.IsMainPanelLeftWidthNull Then MainPanelLeftWidth = tmpRow.MainPanelLeftWidth
                    If Not tmpRow.IsMainPanelRigthWidthNull Then MainPanelRigthWidth = tmpRow.MainPanelRigthWidth
                    If Not tmpRow.IsMainPanelBottomHeightNull Then MainPanelBottomHeight = tmpRow.MainPanelBottomHeight
                    If Not tmpRow.IsMainSplitContainRightDistanceNull Then MainSplitContainRightDistance = tmpRow.MainSplitContainRightDistance
                    If Not tmpRow.IsMainDisplayCriteriaAPNull Then MainDisplayCriteriaAP = tmpRow.MainDisplayCriteriaAP
                    If Not tmpRow.IsMainDisplayCriteriaARNull Then MainDisplayCriteriaAR = tmpRow.MainDisplayCriteriaAR
                End If
            End If
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Builds a fresh dataset holding a single row from the current field values and writes it over
    ''' the settings file. The saved file therefore reflects only this instance's state, not a merge
    ''' with what was on disk.
    ''' </summary>
    Public Sub SaveSettings()
        Dim tmpSet As New dsGlobalSet
        ' The row must be filled before it is added to the table, because it is created detached
        ' from the table.
        Dim tmpRow As dsGlobalSet.tblGlobalSetRow = tmpSet.tblGlobalSet.NewtblGlobalSetRow()
        'Start Filling the dataset
        tmpRow.ShowOptsDoc = ShowOptsDoc
        tmpRow.LastUpdateReminder = LastUpdateReminder
        tmpRow.LastUsedDatabase = LastUsedDatabase
        tmpRow.LastUsedUserName = LastUsedUserName
        tmpRow.ErrorSendProdKey = ErrorSendProductKey
        tmpRow.ErrorContactMe = ErrorContactMe
        tmpRow.ErrorEmailAddress = ErrorContactEmail

        ' Save Positions
        tmpRow.MainHeight = MainHeight
        tmpRow.MainWidth = MainWidth
        tmpRow.MainState = MainState
        tmpRow.MainPanelLeftWidth = MainPanelLeftWidth
        tmpRow.MainPanelRigthWidth = MainPanelRigthWidth
        tmpRow.MainPanelBottomHeight = MainPanelBottomHeight
        tmpRow.MainSplitContainRightDistance = MainSplitContainRightDistance
        tmpRow.MainDisplayCriteriaAP = MainDisplayCriteriaAP
        tmpRow.MainDisplayCriteriaAR = MainDisplayCriteriaAR

        ' After this call the table holds exactly this one row, which the constructor reads back
        ' as row zero.
        tmpSet.tblGlobalSet.AddtblGlobalSetRow(tmpRow)

        ' This mirrors the mapping in the constructor, so both lists must stay in step or settings
        ' would save to a different file than they load from.
        Dim CurrGlobalSet As String = ""
        Select Case AppSettingFor
            Case ObberenApplication.Individual2012
                CurrGlobalSet = IndividualUserSet
            Case ObberenApplication.Business2012
                CurrGlobalSet = BusinessUserSet
            Case ObberenApplication.Enterprise2012
                CurrGlobalSet = EnterpriseUserSet
            Case ObberenApplication.RST2012
                CurrGlobalSet = RSTUserSet
            Case ObberenApplication.SMS2012
                CurrGlobalSet = SMSUserSet
        End Select
        'CREATE DIRECTORY IF IT DOES NOT EXIST
        If Not Directory.Exists(FolderLocation) Then
            Directory.CreateDirectory(FolderLocation)
        End If
        ' Only data is written, with no schema, which matches the IgnoreSchema read in the
        ' constructor.
        tmpSet.WriteXml(CurrGlobalSet, System.Data.XmlWriteMode.IgnoreSchema)

    End Sub

End Class

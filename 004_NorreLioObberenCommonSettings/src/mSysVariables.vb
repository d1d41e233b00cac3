''' <summary>
''' Collection of System Wide Variables used in software.
''' </summary>
''' <remarks></remarks>
Public Module mSysVariables

    ''' <summary>
    ''' Module fields are one copy shared by the whole process. FiscalPeriod reads only the month of
    ''' this value.
    ''' </summary>
    Public dteCurrentYearBegan As DateTime          ' Current Year Began (from company file)
    Public dteEarliestAllowed As DateTime           ' Earliest Allowed document date
    Public dteMaximumAllowed As DateTime            ' Maximum alowed document date
    Public dteCurrentYearEnds As DateTime           ' Current Year Ends (from company file)
    ''' <summary>
    ''' FiscalPeriodLY reads only the month of this value.
    ''' </summary>
    Public dteLYStarted As DateTime                 ' Last Year Began (from company file)
    Public dteLYEnded As DateTime                   ' Last Year Ended (from company file)

    Public dteSessionDate As DateTime               ' Is the date used for all entries (document, ledgers), Only changes when the userlogs in or in a Journal entry screen.

    Public PL_CurrentCompanyName As String          ' Current Company Name (from registry)
    Public PL_RegisteredCompanyName As String       ' Is the company that the Licence is registered to. (Top of System)
    Public PL_CompanyDBGUID As Object               ' [tblSysCompany('DBGUID']   Unique Company ID number this company DB. (is rndid no longer guid)

    Public Const PL_DemoTransCount As Integer = 250   ' < The maximum amount of transactions allowed per session before locking out the program. (Demo mode Only)

    Public PL_InstallKey As String = ""              ' the licence key the user is using for the obberen instance installed in the WOW6432Node path (other key in HLKM current)
    Public PL_UserSettings As clUserSet              ' < The global Variable to store the logged in user Settings.
    Public PL_JournalConsolidation As mEnums.PL_LedgerConsolidationMode          ' < This hold the Consolidate Journals Option set.
    Public PL_VPNModeOn As Boolean               ' < Holds the setting to start Obberen In VPN Lite Mode, restricts Void, Delete and Edit Historic Transactions, on Workstation
    ''' <summary>
    ''' Starts as United Kingdom, so GetCurrentDictionaryFileName returns "Spell_en-GB.dct" until
    ''' this is changed.
    ''' </summary>
    Public PL_CurrentSpellCheckDictionary As mEnums.PL_SpellCheckMode = mEnums.PL_SpellCheckMode.EnglishUnitedKingdom

End Module

Imports NorreLio.Obberen.Common.Settings

''' <summary>
''' The rules that 004's helpers state in their comments: account ranges and types, account display
''' and parsing with departments, fiscal periods, statement dates, the e-mail check, dictionary
''' names and hash lengths.
''' </summary>
Public Class SettingsRulesTests

    ''' <summary>
    ''' Each bound sits on an edge of a range: 19999999 and 20000000 straddle the step from debit to
    ''' credit, 49999999 and 50000000 the step back. A leading 6 falls outside every range, and the
    ''' helpers disagree on how to report that.
    ''' </summary>
    <Fact>
    Public Sub AccountRangesGiveTypeAndSide()
        ' First digit: 1 asset (debit), 2 to 4 credit, 5 expense (debit).
        Assert.False(IsCreditAccountType(10000000))
        Assert.False(IsCreditAccountType(19999999))
        Assert.True(IsCreditAccountType(20000000))
        Assert.True(IsCreditAccountType(49999999))
        Assert.False(IsCreditAccountType(50000000))
        ' For 60000000 the credit test raises ArgumentException rather than answering False, so
        ' callers must not pass an unchecked number.
        Assert.Throws(Of ArgumentException)(Function() IsCreditAccountType(60000000))
        Assert.True(IsAssetAccount(12345678))
        Assert.True(IsLiabilityAccount(20000001))
        Assert.True(IsEquityAccount(39999999))
        Assert.True(IsRevenueAccount(40000000))
        Assert.True(IsExpenseAccount(59999999))
        Assert.False(IsExpenseAccount(60000000))
        Assert.Equal(mEnums.PL_AccountType.Asset, AccountType(19999999))
        Assert.Equal(mEnums.PL_AccountType.Equity, AccountType(30000000))
        Assert.Equal(mEnums.PL_AccountType.Expense, AccountType(50000000))
        ' For the same out-of-range number AccountType does not throw but returns the enum's zero
        ' value, so a caller has to test for 0.
        Assert.Equal(0, CInt(AccountType(60000000)))
        Assert.Equal("Liability", AccountLegend(mEnums.PL_AccountType.Liability))
        ' A value with no match gives an empty string rather than an error: 0 for the legend, 46
        ' for the class.
        Assert.Equal("", AccountLegend(0))
        Assert.Equal("Asset", AccountClass(mEnums.PL_AccountClass.Asset))
        Assert.Equal("Retained Earnings", AccountClass(mEnums.PL_AccountClass.RetainedEarnings))
        Assert.Equal("Loss", AccountClass(mEnums.PL_AccountClass.Loss))
        Assert.Equal("", AccountClass(46))
    End Sub

    ''' <summary>
    ''' The display form splits the eight digits 4 and 4 with a hyphen and puts a department after a
    ''' slash; a department of 0 is shown as no department at all.
    ''' </summary>
    <Fact>
    Public Sub AccountNumbersAreShownWithDepartments()
        Assert.Equal("1234-5678", GetAccountNumberForDisplay(12345678))
        Assert.Equal("1234-5678", GetAccountNumberForDisplay(12345678, 0))
        Assert.Equal("1234-5678/1200", GetAccountNumberForDisplay(12345678, 1200))
        ' Seven digits (9999999) and nine digits (100000000) are both refused, as is a department
        ' of three or five digits (999, 10000).
        Assert.Throws(Of ArgumentException)(Function() GetAccountNumberForDisplay(9999999))
        Assert.Throws(Of ArgumentException)(Function() GetAccountNumberForDisplay(100000000, 1200))
        Assert.Throws(Of ArgumentException)(Function() GetAccountNumberForDisplay(12345678, 999))
        Assert.Throws(Of ArgumentException)(Function() GetAccountNumberForDisplay(12345678, 10000))
    End Sub

    ''' <summary>
    ''' The bare and the punctuated forms give the same results, so the separators do not count
    ''' toward the length that tells eight digits (account only) from twelve (account and
    ''' department).
    ''' </summary>
    <Fact>
    Public Sub AccountAndDepartmentAreParsedByLength()
        Assert.Equal(12345678, GetAccountNumber("12345678"))
        Assert.Equal(12345678, GetAccountNumber("1234-5678"))
        Assert.Equal(12345678, GetAccountNumber("123456781200"))
        Assert.Equal(12345678, GetAccountNumber("1234-5678/1200"))
        ' "01234567" has eight characters but a leading zero, so it is refused like the
        ' seven-digit "1234567".
        Assert.Throws(Of ArgumentException)(Function() GetAccountNumber("01234567"))
        Assert.Throws(Of ArgumentException)(Function() GetAccountNumber("1234567"))
        Assert.Equal(0, GetDepartmentNumber("1234-5678"))
        Assert.Equal(1200, GetDepartmentNumber("123456781200"))
        Assert.Equal(1200, GetDepartmentNumber("1234-5678/1200"))
        ' A department of "0000" reads as 0, meaning none, but "0999" and "0012" are refused: a
        ' nonzero department with a leading zero is not a valid four-digit number.
        Assert.Equal(0, GetDepartmentNumber("1234-5678/0000"))
        Assert.Throws(Of ArgumentException)(Function() GetDepartmentNumber("1234-5678/0999"))
        Assert.Throws(Of ArgumentException)(Function() GetDepartmentNumber("123456780012"))
        ' True only for a nonzero department. Eight digits alone or an all-zero department give
        ' False, and a malformed department throws as it does in GetDepartmentNumber.
        Assert.True(DepartmentNumberExists("1234-5678/1200"))
        Assert.False(DepartmentNumberExists("12345678"))
        Assert.False(DepartmentNumberExists("123456780000"))
        Assert.Throws(Of ArgumentException)(Function() DepartmentNumberExists("1234-5678/0999"))
        ' Only digits are kept, in order: "A1-2b3" gives "123", and Nothing gives an empty string
        ' rather than an exception.
        Assert.Equal("123", StripCharsFromNumber("A1-2b3"))
        Assert.Equal("", StripCharsFromNumber(Nothing))
    End Sub

    ''' <summary>
    ''' FiscalPeriod reads shared year dates, so the Finally block clears all four and no state
    ''' leaks into other tests.
    ''' </summary>
    <Fact>
    Public Sub FiscalPeriodsCountFromTheMonthTheYearBegan()
        Try
            ' With no start of year set, the period is the calendar month: a date in July gives 7.
            dteCurrentYearBegan = Nothing
            Assert.Equal(7, FiscalPeriod(#7/20/2012#))
            dteCurrentYearBegan = #6/1/2011#
            dteCurrentYearEnds = #5/31/2012#
            ' With the year starting in June, months count from there: June is 1, September 4
            ' (June, July, August, September), March of the next year 10 and May 12.
            Assert.Equal(1, FiscalPeriod(#6/30/2011#))
            Assert.Equal(4, FiscalPeriod(#9/1/2011#))
            Assert.Equal(10, FiscalPeriod(#3/15/2012#))
            Assert.Equal(12, FiscalPeriod(#5/31/2012#))
            dteLYStarted = #3/1/2010#
            dteLYEnded = #2/28/2011#
            ' FiscalPeriodLY counts the same way from last year's own start: with that year
            ' beginning in March, March is 1 and the following February is 12.
            Assert.Equal(1, FiscalPeriodLY(#3/31/2010#))
            Assert.Equal(12, FiscalPeriodLY(#2/1/2011#))
        Finally
            dteCurrentYearBegan = Nothing
            dteCurrentYearEnds = Nothing
            dteLYStarted = Nothing
            dteLYEnded = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' A date on or before the chosen day gives that day in the same month; a later date gives that
    ''' day in the next month.
    ''' </summary>
    <Fact>
    Public Sub StatementDatesFallOnTheDayOrRollToNextMonth()
        Dim day15 As mEntEnums.PL_TermsStatementDateIs = mEntEnums.PL_TermsStatementDateIs.a15thDay
        Dim lastDay As mEntEnums.PL_TermsStatementDateIs = mEntEnums.PL_TermsStatementDateIs.LastDay
        Assert.Equal(#3/15/2012#, GetStatementDate(#3/10/2012#, day15))
        Assert.Equal(#3/15/2012#, GetStatementDate(#3/15/2012#, day15))
        ' A time of day on the statement day itself rolls to the next month.
        Assert.Equal(#4/15/2012#, GetStatementDate(#3/15/2012 10:30:00 AM#, day15))
        Assert.Equal(#4/15/2012#, GetStatementDate(#3/20/2012#, day15))
        ' For the 1st day, any later day in December rolls over the year end to 1 January.
        Assert.Equal(#1/1/2012#, GetStatementDate(#12/5/2011#, mEntEnums.PL_TermsStatementDateIs.a1stDay))
        ' LastDay means the month's own last day, 28 in a non-leap February. A time on the 31st of
        ' January moves the date to the end of February, which is the 29th in a leap year.
        Assert.Equal(#2/28/2011#, GetStatementDate(#2/10/2011#, lastDay))
        Assert.Equal(#1/31/2012#, GetStatementDate(#1/31/2012#, lastDay))
        Assert.Equal(#2/29/2012#, GetStatementDate(#1/31/2012 9:00:00 AM#, lastDay))
    End Sub

    <Fact>
    Public Sub EmailAddressesNeedEightCharactersAnAtAndADotAfterIt()
        Assert.True(IsEmailAddress("a@bc.com"))
        Assert.True(IsEmailAddress("first.last@example.org"))
        Assert.False(IsEmailAddress("a@b.com"))
        Assert.False(IsEmailAddress("first.last@example"))
        Assert.False(IsEmailAddress("nobody.example.org"))
        Assert.False(IsEmailAddress(Nothing))
    End Sub

    ''' <summary>
    ''' The file name follows a shared mode. The test expects the UK mode at the start and restores
    ''' it in Finally, so other tests see the same default.
    ''' </summary>
    <Fact>
    Public Sub DictionaryNameFollowsTheSpellCheckMode()
        Try
            ' Each mode gives Spell_ with its culture tag and .dct; Disabled gives an empty
            ' string.
            Assert.Equal("Spell_en-GB.dct", GetCurrentDictionaryFileName())
            PL_CurrentSpellCheckDictionary = mEnums.PL_SpellCheckMode.EnglishAustralia
            Assert.Equal("Spell_en-AU.dct", GetCurrentDictionaryFileName())
            PL_CurrentSpellCheckDictionary = mEnums.PL_SpellCheckMode.EnglishCanada
            Assert.Equal("Spell_en-CA.dct", GetCurrentDictionaryFileName())
            PL_CurrentSpellCheckDictionary = mEnums.PL_SpellCheckMode.EnglishUnitedStates
            Assert.Equal("Spell_en-US.dct", GetCurrentDictionaryFileName())
            PL_CurrentSpellCheckDictionary = mEnums.PL_SpellCheckMode.Disabled
            Assert.Equal("", GetCurrentDictionaryFileName())
        Finally
            PL_CurrentSpellCheckDictionary = mEnums.PL_SpellCheckMode.EnglishUnitedKingdom
        End Try
    End Sub

    ''' <summary>
    ''' Compute returns Base64, so lengths follow from digest sizes: 20 bytes (SHA-160) give
    ''' ceil(20/3)*4 = 28 characters, and 64 bytes (SHA-512) give ceil(64/3)*4 = 88, even for empty
    ''' input.
    ''' </summary>
    <Fact>
    Public Sub HashesAreBase64OfTheUtf16TextWithTheirLengths()
        Dim hl As New clHash
        Assert.Equal("zhRzz4DGs/2o49/ABq3DFQ==", hl.Compute("abc", clHash.GenOp.ghdoMD5))
        Assert.Equal(28, hl.Compute("abc", clHash.GenOp.ghdoSHA160).Length)
        Assert.Equal("m3znx69G5ACjfICZy0u7XQQIBh3XTNtdrHZhvtHlNyS9B/KZ4mX0AIAqSNLgsgks", hl.Compute("abc", clHash.GenOp.ghdoSHA384))
        Assert.Equal(88, hl.Compute("", clHash.GenOp.ghdoSHA512).Length)
        ' An undefined option (9) and a Nothing input both raise ArgumentNullException, so one
        ' catch covers both cases.
        Assert.Throws(Of ArgumentNullException)(Function() hl.Compute("abc", CType(9, clHash.GenOp)))
        Assert.Throws(Of ArgumentNullException)(Function() hl.Compute(Nothing, clHash.GenOp.ghdoMD5))
    End Sub

End Class

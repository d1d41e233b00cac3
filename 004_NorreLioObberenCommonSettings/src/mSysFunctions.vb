Option Explicit On

Imports System.Data.SqlClient
Imports System.Security.Principal


''' <summary>
''' Collection of System Wide Functions.
''' </summary>
''' <remarks></remarks>
Public Module mSysFunctions

    ''' <summary>
    ''' The name depends only on PL_CurrentSpellCheckDictionary. A mode without a case here gives
    ''' "".
    ''' </summary>
    Public Function GetCurrentDictionaryFileName() As String
        Select Case PL_CurrentSpellCheckDictionary
            Case mEnums.PL_SpellCheckMode.EnglishAustralia
                Return "Spell_en-AU.dct"
            Case mEnums.PL_SpellCheckMode.EnglishCanada
                Return "Spell_en-CA.dct"
            Case mEnums.PL_SpellCheckMode.EnglishUnitedKingdom
                Return "Spell_en-GB.dct"
            Case mEnums.PL_SpellCheckMode.EnglishUnitedStates
                Return "Spell_en-US.dct"
        End Select
        Return ""   ' This should never happen
    End Function

    ''' <summary>
    ''' Determine if the current user has administrator rights.
    ''' </summary>
    ''' <returns>True if has, false otherwise.</returns>
    ''' <remarks></remarks>
    Public Function IsWindowsAdministrator() As Boolean
        Dim wi As WindowsIdentity
        Dim wp As WindowsPrincipal

        Try
            wi = WindowsIdentity.GetCurrent()
            wp = New WindowsPrincipal(wi)
            ' The group is matched by its name string, not by a well-known SID.
            Return wp.IsInRole("BUILTIN\Administrators")
        Catch ex As Exception
            ' WARNING: if there is an exception, return True as more checks occur later anyway.
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Checks if account number passed is a credit account (account range is not like real acocunting...)
    ''' </summary>
    ''' <param name="AccountNumber">Account to be checked</param>
    ''' <returns>True if account is credit account type, false if not.</returns>
    ''' <exception cref="ArgumentException"></exception>
    ''' <remarks></remarks>
    Public Function IsCreditAccountType(ByVal AccountNumber As Integer) As Boolean

        Try

            ' Ranges follow the first digit: 1 is a debit asset, 2 to 4 are credit, and 5 is a
            ' debit expense. Numbers below 10000000 or of 60000000 and above raise ArgumentException.
            If AccountNumber < 10000000 Then
                Throw New ArgumentException("GL Account class type could not be found.")
            ElseIf AccountNumber < 20000000 Then                                    ' Asset Account = Debit type account
                Return False
            ElseIf AccountNumber < 30000000 Then                                    ' Liability = Credit
                Return True
            ElseIf AccountNumber < 40000000 Then                                    ' Equity = Credit
                Return True
            ElseIf AccountNumber < 50000000 Then                                    ' Revenue = Credit
                Return True
            ElseIf AccountNumber < 60000000 Then                                    ' Expense = Debit
                Return False
            Else
                Throw New ArgumentException("GL Account class type could not be found.")
            End If

        Catch eX As Exception
            Throw eX
        End Try

    End Function

    Public Function IsAssetAccount(ByVal AccountNumber As Integer) As Boolean
        If AccountNumber >= 10000000 And AccountNumber < 20000000 Then          ' Asset Account = Debit type account
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsLiabilityAccount(ByVal AccountNumber As Integer) As Boolean
        If AccountNumber >= 20000000 And AccountNumber < 30000000 Then          ' Liabity Account = Credit type account
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsEquityAccount(ByVal AccountNumber As Integer) As Boolean
        If AccountNumber >= 30000000 And AccountNumber < 40000000 Then          ' Equity Account = Credit type account
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsRevenueAccount(ByVal AccountNumber As Integer) As Boolean
        If AccountNumber >= 40000000 And AccountNumber < 50000000 Then          ' Revenue Account = Credit type account
            Return True
        Else
            Return False
        End If
    End Function

    Public Function IsExpenseAccount(ByVal AccountNumber As Integer) As Boolean
        If AccountNumber >= 50000000 And AccountNumber < 60000000 Then          ' Expence Account = Debit type account
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Without a matching range no Return runs, so the enum's default value 0 is returned.
    ''' </summary>
    Public Function AccountType(ByVal AccountNumber As Integer) As mEnums.PL_AccountType

        If AccountNumber >= 10000000 And AccountNumber < 20000000 Then          ' Asset Account = Debit type account
            Return mEnums.PL_AccountType.Asset
        ElseIf AccountNumber >= 20000000 And AccountNumber < 30000000 Then      ' Liabity Account = Credit type account
            Return mEnums.PL_AccountType.Liability
        ElseIf AccountNumber >= 30000000 And AccountNumber < 40000000 Then      ' Equity Account = Credit type account
            Return mEnums.PL_AccountType.Equity
        ElseIf AccountNumber >= 40000000 And AccountNumber < 50000000 Then      ' Revenue Account = Credit type account
            Return mEnums.PL_AccountType.Revenue
        ElseIf AccountNumber >= 50000000 And AccountNumber < 60000000 Then      ' Expence Account = Debit type account
            Return mEnums.PL_AccountType.Expense
        End If

    End Function

    ''' <summary>
    ''' Maps 1 to 5 in the same order as the leading digit of an account number. Anything else gives
    ''' "".
    ''' </summary>
    Public Function AccountLegend(ByVal AccountType As Integer) As String
        Select Case AccountType
            Case mEnums.PL_AccountType.Asset
                Return "Assets"
            Case mEnums.PL_AccountType.Liability
                Return "Liability"
            Case mEnums.PL_AccountType.Equity
                Return "Equity"
            Case mEnums.PL_AccountType.Revenue
                Return "Revenue"
            Case mEnums.PL_AccountType.Expense
                Return "Expense"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' Classes are grouped by type: 0 to 9 asset, 10 to 20 liability, 21 to 28 equity, 29 to 33
    ''' revenue, 34 to 45 expense. Values outside 0 to 45 give "".
    ''' </summary>
    Public Function AccountClass(ByVal AccClass As Integer) As String
        Select Case AccClass
            Case mEnums.PL_AccountClass.Asset
                Return "Asset"
            Case mEnums.PL_AccountClass.AssetCash
                Return "Cash"
            Case mEnums.PL_AccountClass.Bank
                Return "Bank"
            Case mEnums.PL_AccountClass.AccountsReceivable
                Return "Accounts Receivable"
            Case mEnums.PL_AccountClass.AllowanceForBadDebts
                Return "Allowance For Bad Debts"
            Case mEnums.PL_AccountClass.Inventory
                Return "Inventory"
            Case mEnums.PL_AccountClass.Investments
                Return "Investments"
            Case mEnums.PL_AccountClass.FixedAsset
                Return "Fixed Asset"
            Case mEnums.PL_AccountClass.AccumAmortAndDepreciation
                Return "Accum. Amort. & Depreciation"
            Case mEnums.PL_AccountClass.OtherAsset
                Return "Other Asset"
            Case mEnums.PL_AccountClass.Liability
                Return "Liability"
            Case mEnums.PL_AccountClass.LiablityCash
                Return "Cash"
            Case mEnums.PL_AccountClass.CreditCard
                Return "Credit Card"
            Case mEnums.PL_AccountClass.AccountsPayable
                Return "Accounts Payable"
            Case mEnums.PL_AccountClass.OtherPayable
                Return "Other Payable"
            Case mEnums.PL_AccountClass.SalesTaxPayable
                Return "Sales Tax Payable"
            Case mEnums.PL_AccountClass.PayrollTaxPayable
                Return "Payroll Tax Payable"
            Case mEnums.PL_AccountClass.EmployeeDeductionsPayable
                Return "Employee Deductions Payable"
            Case mEnums.PL_AccountClass.IncomeTaxPayable
                Return "Income Tax Payable"
            Case mEnums.PL_AccountClass.ShortTermDebt
                Return "Short Term Debt"
            Case mEnums.PL_AccountClass.LongTermDebt
                Return "Long Term Debt"
            Case mEnums.PL_AccountClass.Equity
                Return "Equity"
            Case mEnums.PL_AccountClass.EquityCash
                Return "Equity Cash"
            Case mEnums.PL_AccountClass.OwnerParnterContributions
                Return "Owner/Parnter Contributions"
            Case mEnums.PL_AccountClass.OwnerPartnerWithdrawls
                Return "Owner/Partner Withdrawls"
            Case mEnums.PL_AccountClass.ShareCapital
                Return "Share Capital"
            Case mEnums.PL_AccountClass.Dividends
                Return "Dividends"
            Case mEnums.PL_AccountClass.RetainedEarnings
                Return "Retained Earnings"
            Case mEnums.PL_AccountClass.CurrentEarnings
                Return "Current Earnings"
            Case mEnums.PL_AccountClass.Revenue
                Return "Revenue (GP)"
            Case mEnums.PL_AccountClass.OperatingRevenue
                Return "Operating Revenue (GP)"
            Case mEnums.PL_AccountClass.NonOperatingRevenue
                Return "Non-Operating Revenue"
            Case mEnums.PL_AccountClass.OtherRevenue
                Return "Other Revenue"
            Case mEnums.PL_AccountClass.Gain
                Return "Gain"
            Case mEnums.PL_AccountClass.Expense
                Return "Expense"
            Case mEnums.PL_AccountClass.CostOfGoodsSold
                Return "Cost Of Goods Sold (GP)"
            Case mEnums.PL_AccountClass.OperatingExpense
                Return "Operating Expense (GP)"
            Case mEnums.PL_AccountClass.GeneralAndAdminExpense
                Return "General & Admin Expense"
            Case mEnums.PL_AccountClass.AmortAndDepreciationExpense
                Return "Amort. / Depreciation Expense"
            Case mEnums.PL_AccountClass.BadDebtExpense
                Return "Bad Debt Expense"
            Case mEnums.PL_AccountClass.EmployeeBenefitExpense
                Return "Employee Benefits"
            Case mEnums.PL_AccountClass.PayrollExpense
                Return "Payroll Expense"
            Case mEnums.PL_AccountClass.InterestExpense
                Return "Interest Expense"
            Case mEnums.PL_AccountClass.IncomeTaxExpense
                Return "Income Tax Expense"
            Case mEnums.PL_AccountClass.NonOperatingExpense
                Return "Non-Operating Expense"
            Case mEnums.PL_AccountClass.Loss
                Return "Loss"
        End Select
        Return ""
    End Function

    ''' <summary>
    ''' The range check guarantees exactly 8 digits, so Mid on the number's text splits it evenly,
    ''' e.g. 12345678 gives "1234-5678".
    ''' </summary>
    Public Function GetAccountNumberForDisplay(ByVal AccountNumber As Integer) As String

        ' INTENT: Return an account number string in xxxx-xxxx format for
        '         display purposes.

        If AccountNumber < 10000000 Or AccountNumber >= 100000000 Then
            ' WARNING: error
            Throw New ArgumentException("Account number passed cannot be converted for display.")
        Else
            Return _
               Mid(AccountNumber, 1, 4) & "-" & Mid(AccountNumber, 5, 4)
        End If

    End Function ' GetAccountNumberForDisplay

    ''' <summary>
    ''' Returns the Account and Department number string in xxxx-xxxx/xxxx format.
    ''' </summary>
    ''' <param name="AccountNumber">GL Account Number.</param>
    ''' <param name="DepartmentNumber">Department number linked to GL account number.</param>
    ''' <returns>String.</returns>
    ''' <remarks></remarks>
    Public Function GetAccountNumberForDisplay(ByVal AccountNumber As Integer, ByVal DepartmentNumber As Integer) As String

        If AccountNumber < 10000000 Or AccountNumber >= 100000000 Then
            ' WARNING: error
            Throw New ArgumentException("Account number passed cannot be converted for display.")
        End If

        ' A department of 0 means none and gives the account alone. Otherwise it must have 4
        ' digits, e.g. 12345678 with 1200 gives "1234-5678/1200".
        If DepartmentNumber = 0 Then
            Return Mid(AccountNumber, 1, 4) & "-" & Mid(AccountNumber, 5, 4)
        Else
            If DepartmentNumber < 1000 Or DepartmentNumber >= 10000 Then
                ' WARNING: error
                Throw New ArgumentException("Department number passed cannot be converted for display.")
            Else
                Return Mid(AccountNumber, 1, 4) & "-" & Mid(AccountNumber, 5, 4) & "/" & DepartmentNumber
            End If
        End If

    End Function

    ''' <summary>
    ''' Takes a string number that contains an without or with department number and returns the GL Account number.
    ''' </summary>
    ''' <param name="AccountWithOrWithoutDeptNumber"></param>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Function GetAccountNumber(ByVal AccountWithOrWithoutDeptNumber As String) As Integer
        Dim AccNumber As Integer = 0

        ' The format is chosen by length alone. CType raises an exception when the chosen
        ' characters are not numeric. An 8 character value with a leading zero, e.g. "01234567",
        ' parses to 1234567 and is then rejected by the range check below.
        If Len(AccountWithOrWithoutDeptNumber) = 8 Then          ' xxxxxxxx account only (includes leading zeros)
            AccNumber = CType(AccountWithOrWithoutDeptNumber, Integer)

        ElseIf Len(AccountWithOrWithoutDeptNumber) = 9 Then      ' xxxx-xxxx format only
            ' Characters 1 to 4 and 6 to 9 are joined, skipping the separator, e.g. "1234-5678"
            ' gives 12345678.
            AccNumber = CType(Mid(AccountWithOrWithoutDeptNumber, 1, 4) & Mid(AccountWithOrWithoutDeptNumber, 6, 4), Integer)

        ElseIf Len(AccountWithOrWithoutDeptNumber) = 12 Then     ' xxxxxxxx-xxxx
            ' Only the first 8 characters are read; characters 9 to 12 are the department.
            AccNumber = CType(Mid(AccountWithOrWithoutDeptNumber, 1, 8), Integer)

        ElseIf Len(AccountWithOrWithoutDeptNumber) = 14 Then     ' xxxx-xxxx/xxxx
            AccNumber = CType(Mid(AccountWithOrWithoutDeptNumber, 1, 4) & Mid(AccountWithOrWithoutDeptNumber, 6, 4), Integer)

        Else
            Throw New ArgumentException("Account / Department number passed cannot be converted for display.")

        End If

        ' Only 8-digit accounts from 10000000 to 99999999 are accepted, matching
        ' GetAccountNumberForDisplay.
        If AccNumber < 10000000 Or AccNumber >= 100000000 Then
            Throw New ArgumentException("Account / Department number passed cannot be converted for display.")
        Else
            Return AccNumber
        End If

    End Function

    ''' <summary>
    ''' Takes a string number that contains an account and department number and returns the department number.
    ''' </summary>
    ''' <param name="AccountAndDeptNumber"></param>
    ''' <returns>Integer</returns>
    ''' <remarks></remarks>
    Public Function GetDepartmentNumber(ByVal AccountAndDeptNumber As String) As Integer
        Dim DeptNumber As Integer = 0

        If Len(AccountAndDeptNumber) = 8 Then          ' xxxxxxxx account only (includes leading zeros)
            DeptNumber = 0

        ElseIf Len(AccountAndDeptNumber) = 9 Then      ' xxxx-xxxx format only
            DeptNumber = 0

        ElseIf Len(AccountAndDeptNumber) = 12 Then     ' xxxxxxxx-xxxx
            DeptNumber = CType(Mid(AccountAndDeptNumber, 9, 4), Integer)

        ElseIf Len(AccountAndDeptNumber) = 14 Then     ' xxxx-xxxx/xxxx
            DeptNumber = CType(Mid(AccountAndDeptNumber, 11, 4), Integer)

        Else
            Throw New ArgumentException("Account / Department number passed cannot be converted for display.")

        End If

        ' A department of 0 means none and is returned, e.g. "1234-5678/0000" gives 0. Any other
        ' value must have 4 digits, 1000 to 9999.
        If DeptNumber < 1000 Or DeptNumber >= 10000 Then
            If DeptNumber = 0 Then
                Return DeptNumber
            End If
            Throw New ArgumentException("Account / Department number passed cannot be converted for display.")
        Else
            Return DeptNumber
        End If

    End Function

    ''' <summary>
    ''' Parses the same four lengths as GetDepartmentNumber. Returns True only for a department from
    ''' 1000 to 9999.
    ''' </summary>
    Public Function DepartmentNumberExists(ByVal AccountAndDeptNumber As String) As Boolean
        ' INTENT: takes a string number that contains an account and deptartment number and returns whether a deptartment number is present
        Dim DeptNumber As Integer = 0

        If Len(AccountAndDeptNumber) = 8 Then          ' xxxxxxxx account only (includes leading zeros)
            DeptNumber = 0

        ElseIf Len(AccountAndDeptNumber) = 9 Then      ' xxxx-xxxx format only
            DeptNumber = 0

        ElseIf Len(AccountAndDeptNumber) = 12 Then     ' xxxxxxxx-xxxx
            DeptNumber = CType(Mid(AccountAndDeptNumber, 9, 4), Integer)

        ElseIf Len(AccountAndDeptNumber) = 14 Then     ' xxxx-xxxx/xxxx
            DeptNumber = CType(Mid(AccountAndDeptNumber, 11, 4), Integer)

        Else
            Throw New ArgumentException("Account / Department number passed cannot be converted for display.")

        End If

        If DeptNumber < 1000 Or DeptNumber >= 10000 Then
            If DeptNumber = 0 Then
                ' WARNING: no deptartment number
                Return False
            End If
            Throw New ArgumentException("Account / Department number passed cannot be converted for display.")
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Nothing gives ""; an empty string skips the loop and also gives "".
    ''' </summary>
    Function StripCharsFromNumber(ByVal Number As String) As String

        Dim Stripped As String
        Dim i As Integer

        ' strips out all text characters and returning only the number part of the string if any
        If (Number Is Nothing) Then Return ""

        Stripped = Number
        ' Removing a character only shifts the characters after it, which have already been
        ' visited, so the indexes still to visit stay valid. Only ASCII 48 to 57 are kept, e.g.
        ' "A1-2b3" gives "123".
        For i = Stripped.Length To 1 Step -1   ' loop backwards as text characters will increase the total number of characters at the back of the string
            If Asc(Mid$(Stripped, i, 1)) >= 48 And Asc(Mid(Stripped, i, 1)) <= 57 Then
                ' number
            Else
                ' alpha character or other other character, remove from string
                Stripped = Stripped.Remove(i - 1, 1)
            End If
        Next i

        Return Stripped

    End Function

    ''' <summary>
    ''' Only the month of InputDate and of dteCurrentYearBegan is used; year and day are ignored,
    ''' and the result is always 1 to 12. With a year beginning in June: June gives 1, September
    ''' gives 4, March gives 3 + 12 - 6 + 1 = 10. While dteCurrentYearBegan is unset its month is 1,
    ''' so the period equals the calendar month.
    ''' </summary>
    Function FiscalPeriod(ByVal InputDate As DateTime) As Integer
        ' INTENT: this is a function to return the fiscal period of a date passed
        ' * If date passed in lower than begin of current year furtherance is of the periods, then the date must be in a year later.
        ' INPUTS: Date .

        Dim CurrentYearBegan As DateTime
        Dim DatePassedMonth As Integer
        Dim YearBeganMonth As Integer

        DatePassedMonth = InputDate.Month             ' get month only from passed date

        CurrentYearBegan = dteCurrentYearBegan

        YearBeganMonth = CurrentYearBegan.Month       ' get month only from begin of year

        ' if date range of current financial year has a year overlap i.e. 06/01 to 05/31
        If DatePassedMonth = YearBeganMonth Then            ' = first month in year
            Return 1               ' current year

        ElseIf DatePassedMonth > YearBeganMonth Then        ' month is higher in fin year, so still in same calendar year

            Return (DatePassedMonth - YearBeganMonth) + 1

        Else
            Return (DatePassedMonth + 12 - YearBeganMonth) + 1            ' month is lower, so next year
        End If

    End Function

    ''' <summary>
    ''' Same month arithmetic as FiscalPeriod, but based on the month of dteLYStarted.
    ''' </summary>
    Function FiscalPeriodLY(ByVal InputDate As DateTime) As Integer
        ' INTENT: this is a function to return the fiscal period of a date passed in LAST year
        ' * If date passed in lower than begin of current year furtherance is of the periods, then the date must be in a year later.
        ' INPUTS: Date .

        Dim CurrentYearBegan As DateTime
        Dim DatePassedMonth As Integer
        Dim YearBeganMonth As Integer

        DatePassedMonth = InputDate.Month             ' get month only from passed date

        CurrentYearBegan = dteLYStarted

        YearBeganMonth = CurrentYearBegan.Month       ' get month only from begin of year

        ' if date range of current financial year has a year overlap i.e. 06/01 to 05/31
        If DatePassedMonth = YearBeganMonth Then            ' = first month in year
            Return 1               ' current year

        ElseIf DatePassedMonth > YearBeganMonth Then        ' month is higher in fin year, so still in same calendar year

            Return (DatePassedMonth - YearBeganMonth) + 1

        Else
            Return (DatePassedMonth + 12 - YearBeganMonth) + 1            ' month is lower, so next year
        End If

    End Function

    ''' <summary>
    ''' The comparison includes time of day, so a DocDate carrying a time on the statement day
    ''' itself is later than that midnight date and rolls to the next month.
    ''' </summary>
    Function GetStatementDate(ByVal DocDate As DateTime, ByVal Method As mEntEnums.PL_TermsStatementDateIs) As DateTime


        Dim LOC_DateTime As DateTime
        Dim LOC_Day As Integer = 0
        Dim LOC_NextMonthDay As Integer = 0

        Select Case Method
            Case mEntEnums.PL_TermsStatementDateIs.LastDay
                LOC_Day = Date.DaysInMonth(DocDate.Year, DocDate.Month)
            Case Else
                ' Any other Method value is used as a zero-based day of month, so value 0 means
                ' day 1. New Date raises ArgumentOutOfRangeException when that day does not exist
                ' in the month, such as day 31 in April.
                LOC_Day = CType(Method, Integer) + 1
        End Select

        LOC_DateTime = New Date(DocDate.Year, DocDate.Month, LOC_Day)

        ' first check if TermsDate date passed in, if is the same or before LastDatedocument - statement data is next month
        If (DateTime.Compare(LOC_DateTime, DocDate) >= 0) Then      ' result: 0 =, 1 > later, -1 less than
            ' that fine document is included in this invoice
        Else
            ' increment date by one month
            LOC_DateTime = DateAdd(DateInterval.Month, 1, LOC_DateTime)
            ' get the actual day in the month eg 31 day for a date of the 31 day, or 28/29 if February
            Select Case Method
                Case mEntEnums.PL_TermsStatementDateIs.LastDay
                    LOC_NextMonthDay = DateTime.DaysInMonth(LOC_DateTime.Year, LOC_DateTime.Month)
                Case Else
                    LOC_NextMonthDay = CType(Method, Integer) + 1
            End Select
            LOC_DateTime = New Date(LOC_DateTime.Year, LOC_DateTime.Month, LOC_NextMonthDay)
        End If

        ' assign back to function return
        Return LOC_DateTime

    End Function


    Function IsEmailAddress(ByVal EmailAddress As String) As Boolean
        ' INTENT: checks if a passed string contains an @ and if after the . - used for email Address
        If Len(EmailAddress) < 8 Then Return False                                                                  ' too small to fit rules
        If InStr(EmailAddress, "@") = 0 Then Return False                                                           ' no at symbol
        If InStr(Mid(EmailAddress, InStr(EmailAddress, "@") + 1), ".") = 0 Then Return False      ' no dot appearing AFTER at symbol
        Return True                                                                         ' passes all (could be better but good enough for now)
    End Function

End Module

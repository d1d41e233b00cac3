''' <summary>
''' Base of the typed exceptions that the error dialog shows: besides its Message, each carries a
''' title and advice on how to resolve it.
''' </summary>
Public MustInherit Class ObberenException
    Inherits Exception

    ''' <summary>
    ''' Both fields are ReadOnly, so only the constructor below sets them and they stay fixed for
    ''' the life of the exception. Nothing here replaces a Nothing or empty value with a default.
    ''' </summary>
    Private ReadOnly mErrorTitle As String, mResolve As String

    ''' <summary>
    ''' Protected together with MustInherit means instances come only from derived classes, and each
    ''' of those passes its own fixed title and advice. The message goes to the Exception base, so
    ''' the inherited Message property returns it. If the message is Nothing, .NET's Exception
    ''' supplies its own generic text instead.
    ''' </summary>
    Protected Sub New(ByVal Message As String, ByVal ErrorTitle As String, ByVal Resolve As String)
        MyBase.New(Message)
        mErrorTitle = ErrorTitle
        mResolve = Resolve
    End Sub

    ''' <summary>
    ''' Returns the title given at construction, unchanged. Every derived class in this file passes
    ''' a non-empty literal, so for those classes it is never Nothing.
    ''' </summary>
    Public ReadOnly Property ErrorTitle() As String
        Get
            Return mErrorTitle
        End Get
    End Property

    ''' <summary>
    ''' Returns the advice given at construction. Unlike Message, no derived class here lets a
    ''' caller replace it, so the advice is fixed by the exception type alone.
    ''' </summary>
    Public ReadOnly Property Resolve() As String
        Get
            Return mResolve
        End Get
    End Property

End Class

''' <summary>
''' Each derived class has the same shape: one constructor with an optional Message, plus a title
''' and advice that the class fixes. Choosing the exception type is therefore what chooses the
''' advice shown, and callers can only change the message.
''' </summary>
Public Class AccountsUnbalancedException
    Inherits ObberenException
    ''' <summary>
    ''' With no argument, Message is the default sentence. With New
    ''' AccountsUnbalancedException("Debits 100.00, credits 90.00"), only Message changes while the
    ''' title and advice stay. Passing Nothing explicitly does not fall back to the default, because
    ''' an Optional default applies only when the argument is left out.
    ''' </summary>
    Public Sub New(Optional ByVal Message As String = "The debits and credits of the entry do not balance.")
        ' The advice is one text joined from literals across continued lines. Its last sentence
        ' covers entries the program posts itself, where the user cannot correct the amounts.
        MyBase.New(Message, "Accounts Unbalanced", _
            "The entry was not saved because its debits and credits are not equal. Check the amounts " & _
            "and accounts of each line so that the total debits equal the total credits, then save " & _
            "again. If the entry was made by the system, please report this error to NorreLio.")
    End Sub
End Class

''' <summary>
''' Shaped like InventoryNotFoundException below. The two differ only in whether an account or an
''' item is missing, so throwing the right one decides whether the advice points to the chart of
''' accounts or the inventory list.
''' </summary>
Public Class AccountNotFoundException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "The account could not be found.")
        MyBase.New(Message, "Account Not Found", _
            "The account you entered does not exist or has been removed. Check the account number, or " & _
            "add the account to the chart of accounts first, and try again.")
    End Sub
End Class

''' <summary>
''' One type covers both a quantity mismatch and a value mismatch. Only the message can say which of
''' the two failed.
''' </summary>
Public Class InventoryUnbalancedException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "The inventory quantities or values do not balance.")
        MyBase.New(Message, "Inventory Unbalanced", _
            "The inventory quantities or values of this transaction do not agree with the inventory " & _
            "ledger. Check the items, quantities and costs of the transaction and try again. If the " & _
            "problem remains, please report this error to NorreLio.")
    End Sub
End Class

''' <summary>
''' The default message names no module. To tell the user which settings to open, put the module
''' name in the message.
''' </summary>
Public Class LinkedAccountsNotSetupException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "The linked accounts for this module are not set up.")
        MyBase.New(Message, "Linked Accounts Not Set Up", _
            "This operation posts to linked accounts that have not been set up yet. Open the module's " & _
            "settings, assign an account to every linked account, and try again.")
    End Sub
End Class

''' <summary>
''' The advice names no privilege. Naming the missing right in the message is what lets the
''' administrator grant the correct one.
''' </summary>
Public Class UserPrivilegeException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "You do not have the rights to perform this operation.")
        MyBase.New(Message, "Insufficient User Privileges", _
            "Your user has not been given the rights for this operation. Ask your system " & _
            "administrator to grant you the privilege, or log in as a user who has it.")
    End Sub
End Class

''' <summary>
''' Carries only text. Whatever decides that the evaluation has ended happens before this is thrown.
''' </summary>
Public Class EvaluationExpiredException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "The evaluation period of this software has expired.")
        MyBase.New(Message, "Evaluation Period Expired", _
            "The evaluation version can no longer be used for this operation. Please purchase a " & _
            "licence from your Obberen dealer and register the software to continue.")
    End Sub
End Class

Public Class InventoryNotFoundException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "The inventory item could not be found.")
        MyBase.New(Message, "Inventory Item Not Found", _
            "The item you entered does not exist or has been removed. Check the item number, or add " & _
            "the item to the inventory list first, and try again.")
    End Sub
End Class

''' <summary>
''' Advice is about adding components, so it fits an item that has no bill of materials at all, not
''' one whose components are short.
''' </summary>
Public Class NoBillOfMaterialsException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "The item has no bill of materials.")
        MyBase.New(Message, "No Bill of Materials", _
            "This item cannot be built because it has no bill of materials. Add the components to the " & _
            "item's bill of materials first, then try again.")
    End Sub
End Class

''' <summary>
''' The advice defers entirely to the message. With the default message the dialog names nothing to
''' correct, so a specific message is what makes this useful.
''' </summary>
Public Class InvalidUserOperationException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "This operation cannot be performed with the information entered.")
        MyBase.New(Message, "Invalid Operation", _
            "Please read the message, complete or correct the information it names, and try again.")
    End Sub
End Class

Public Class PrintNotAllowedException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "This document cannot be printed.")
        MyBase.New(Message, "Printing Not Allowed", _
            "The document cannot be printed in its present state or with your rights. Check that the " & _
            "document is saved and that you may print it, or ask your system administrator for " & _
            "assistance.")
    End Sub
End Class

''' <summary>
''' Unlike its neighbours it reports a finished step, not a failure. Its advice asks for a full
''' restart rather than a correction.
''' </summary>
Public Class DatabaseUpgradedException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "The company database has been upgraded.")
        MyBase.New(Message, "Database Upgraded", _
            "The company database was upgraded to the current version. Please close Obberen " & _
            "completely and open the company again to continue working.")
    End Sub
End Class

''' <summary>
''' The counterpart of DatabaseUpgradedException. Its advice assumes a backup was made before the
''' upgrade began.
''' </summary>
Public Class DatabaseUpgradeFailedException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "The company database could not be upgraded.")
        MyBase.New(Message, "Database Upgrade Failed", _
            "The upgrade of the company database did not finish. Restore the company from the backup " & _
            "made before the upgrade, check that you have enough disk space and rights on the server, " & _
            "and try again. Please report this error to NorreLio.")
    End Sub
End Class

''' <summary>
''' The allowed range is not held here. The message is the only place where the actual bounds can be
''' stated. Despite the name, it is not an ArgumentOutOfRangeException, so a Catch for that type
''' will not take it.
''' </summary>
Public Class DateOutOfRangeException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "The date is outside the allowed range.")
        MyBase.New(Message, "Date Out of Range", _
            "The date must fall within the dates the company allows for entries. Enter a date inside " & _
            "the current fiscal year's allowed range, or ask your administrator to change the allowed " & _
            "dates.")
    End Sub
End Class

''' <summary>
''' Meant for an empty selection rather than a fault, as its advice only asks for different filters.
''' </summary>
Public Class NoDataFoundException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "No data was found for the selection.")
        MyBase.New(Message, "No Data Found", _
            "Nothing matched what you selected. Change the selection or filters and try again.")
    End Sub
End Class

''' <summary>
''' One type covers login, credit and connection problems alike. The gateway's own reply, if any,
''' has to travel in the message.
''' </summary>
Public Class SMSGatewayException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "The SMS gateway refused the request.")
        MyBase.New(Message, "SMS Gateway Error", _
            "The SMS gateway could not carry out the request. Check the SMS account's user name and " & _
            "password, your remaining credits and your internet connection, then try again. If the " & _
            "problem remains, contact your SMS gateway provider.")
    End Sub
End Class

''' <summary>
''' Differs from InventoryUnbalancedException: it enforces a company setting against going below
''' zero, not a disagreement with the ledger.
''' </summary>
Public Class NoNegativeInventoryException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "The quantity on hand cannot go below zero.")
        MyBase.New(Message, "Negative Inventory Not Allowed", _
            "This transaction would leave the item with a negative quantity on hand, which the " & _
            "company settings do not allow. Reduce the quantity, or receive more stock first, and try " & _
            "again.")
    End Sub
End Class

''' <summary>
''' A licence-related failure, like SoftwareActivationException below. This one is specific to
''' reading the disk serial.
''' </summary>
Public Class HDDSerialFailureException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "The hard disk serial number could not be read.")
        MyBase.New(Message, "Hard Disk Serial Failure", _
            "The software needs the hard disk's serial number for its licence. Run the program with " & _
            "administrator rights, and if the error remains, ask your Obberen dealer for assistance.")
    End Sub
End Class

''' <summary>
''' It derives from ObberenException, not from ArgumentException, so a Catch ArgumentException block
''' will not catch it.
''' </summary>
Public Class ImportArgumentException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "The data to import is not in a valid format.")
        MyBase.New(Message, "Import Error", _
            "One or more values in the file to import could not be read. Check that the file has the " & _
            "expected columns and that each value has the right format, then import again.")
    End Sub
End Class

''' <summary>
''' System.Drawing.Printing also defines an InvalidPrinterException. In a file that imports that
''' namespace, the bare name is ambiguous and must be qualified.
''' </summary>
Public Class InvalidPrinterException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "The printer is not available.")
        MyBase.New(Message, "Printer Error", _
            "The selected printer is unavailable or not responding. Check that it is switched on and " & _
            "connected, or choose another printer, and try again.")
    End Sub
End Class

''' <summary>
''' One of two mail paths. This one is for sending through a configured server, while the next class
''' is for sending through the desktop mail client.
''' </summary>
Public Class MailMailServerException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "The e-mail could not be sent through the mail server.")
        MyBase.New(Message, "Mail Server Error", _
            "Check the mail server name, port, user name and password in the e-mail settings and your " & _
            "network connection, then try again. If the problem remains, ask your system " & _
            "administrator for assistance.")
    End Sub
End Class

Public Class MailOutlookException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "The e-mail could not be sent through Outlook.")
        MyBase.New(Message, "Outlook Error", _
            "Check that Microsoft Outlook is installed, set up with a mail account and not waiting on " & _
            "an open dialog, then try again.")
    End Sub
End Class

''' <summary>
''' The advice states the rule that allocations must add up to the line's full amount. The message
''' can give the actual difference.
''' </summary>
Public Class CentersAllocationException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "The cost centre allocation is not complete.")
        MyBase.New(Message, "Cost Centre Allocation Error", _
            "The amounts allocated to cost centres must add up to the full amount of the line. " & _
            "Correct the allocation and try again.")
    End Sub
End Class

''' <summary>
''' The advice covers key, password, connection and rights together, since this one type is used for
''' both activating and checking.
''' </summary>
Public Class SoftwareActivationException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "The software could not be activated.")
        MyBase.New(Message, "Software Activation Error", _
            "The licence of this software could not be activated or checked. Check your product key, " & _
            "activation password and internet connection, run the program with administrator rights, " & _
            "and try again. If the problem remains, contact your Obberen dealer.")
    End Sub
End Class

''' <summary>
''' Carries only text. Detecting another running copy happens wherever it is thrown.
''' </summary>
Public Class SingleInstanceException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "Another copy of the program is already running.")
        MyBase.New(Message, "Program Already Running", _
            "Only one copy of this program may run at a time. Switch to the copy that is already " & _
            "open, or close it and start the program again.")
    End Sub
End Class

''' <summary>
''' The class name and the edition named in its text differ, as they also do for
''' BasicDatabaseException. Go by the text, not the name, when choosing which to throw.
''' </summary>
Public Class PremiumDatabaseException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "This company database belongs to Obberen Business.")
        MyBase.New(Message, "Business Database", _
            "The company was made with Obberen Business and cannot be opened by this edition. Open it " & _
            "with Obberen Business, or ask your Obberen dealer how to move it to this edition.")
    End Sub
End Class

''' <summary>
''' Same shape as PremiumDatabaseException. Only the edition named in the text changes.
''' </summary>
Public Class BasicDatabaseException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "This company database belongs to Obberen Individual.")
        MyBase.New(Message, "Individual Database", _
            "The company was made with Obberen Individual and cannot be opened by this edition. Open " & _
            "it with Obberen Individual, or ask your Obberen dealer how to move it to this edition.")
    End Sub
End Class

''' <summary>
''' The third edition check. Its advice offers help rather than moving the database.
''' </summary>
Public Class EnterpriseDatabaseException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "This company database belongs to Obberen Enterprise.")
        MyBase.New(Message, "Enterprise Database", _
            "The company was made with Obberen Enterprise and cannot be opened by this edition. Open " & _
            "it with Obberen Enterprise, or ask your Obberen dealer for assistance.")
    End Sub
End Class

''' <summary>
''' The advice says the program must close, but this class only carries text. Closing is up to
''' whatever shows or handles it.
''' </summary>
Public Class UnhandledErrorException
    Inherits ObberenException
    Public Sub New(Optional ByVal Message As String = "An unexpected error has occurred.")
        MyBase.New(Message, "Unexpected Error", _
            "The program met an error it could not handle and must close. Please report this error to " & _
            "NorreLio with the Report button, then start the program again.")
    End Sub
End Class

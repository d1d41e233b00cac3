''' <summary>
''' Shows a caught exception as a modal message box with a title, a short message and an expandable
''' block of advice, then lets the user send an error report. Show, or the ShowDialog overload that
''' forwards to it, walks a chain of TypeOf tests: first the application's own exception types, then
''' framework exceptions, then SqlException numbers, and finally any Exception. The first match
''' fills the labels and picks the error or warning look through ErrorDialog or WarningDialog. The
''' passed exception is kept in a field so that cmdReport_Click can later read its message and stack
''' trace. The CheckBox1 handler switches the form between a short layout and a taller one that
''' shows the advice.
''' </summary>
Public Class frmErrorDialog

    ''' <summary>
    ''' Set by Show and read by cmdReport_Click for the message and stack trace sent in a report;
    ''' each call to Show replaces it, so it always holds the exception currently on screen.
    ''' </summary>
    Dim oPassedError As Exception

    Dim CallingOwnerForm As Form


    ''' <summary>
    ''' Despite its name this ends in a modal ShowDialog, so the call blocks until the user closes
    ''' the dialog. The order of the ElseIf tests matters: a type is caught by the first test it
    ''' passes, so a more derived type must be tested before its base, and System.Exception has to
    ''' stay last. OwnerForm is passed ByRef but only read.
    ''' </summary>
    Public Overloads Sub Show(ByVal ErrorObject As Exception, ByRef OwnerForm As Form)
        ' If the box was left checked from an earlier display, clearing it here fires
        ' CheckBox1_CheckedChanged, which sets the short height and hides the advice box, so a
        ' reused form opens in the short layout again.
        Me.CheckBox1.Checked = False
        oPassedError = ErrorObject
        CallingOwnerForm = OwnerForm
        ' Both icons are hidden first because ErrorDialog and WarningDialog each only switch one
        ' on; without this a reused form could show both icons after an error followed by a
        ' warning.
        Me.pbxError.Visible = False
        Me.pbxWarning.Visible = False
        ' The application's exception types carry ErrorTitle and Resolve, which Exception lacks,
        ' so each branch casts to its own type to read them; the branches differ only in the
        ' dialog style and whether the report button appears.
        If TypeOf ErrorObject Is Obberen.Common.Settings.AccountsUnbalancedException Then
            ErrorDialog()
            With CType(ErrorObject, Obberen.Common.Settings.AccountsUnbalancedException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                ' Among the application's own types, only this one, InventoryUnbalancedException,
                ' DatabaseUpgradeFailedException and UnhandledErrorException turn the report
                ' button on; the rest hide it.
                Me.cmdReport.Visible = True
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.AccountNotFoundException Then
            ErrorDialog()
            With CType(ErrorObject, Obberen.Common.Settings.AccountNotFoundException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.InventoryUnbalancedException Then
            ErrorDialog()
            With CType(ErrorObject, Obberen.Common.Settings.InventoryUnbalancedException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = True
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.LinkedAccountsNotSetupException Then
            ErrorDialog()
            With CType(ErrorObject, Obberen.Common.Settings.LinkedAccountsNotSetupException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.UserPrivilegeException Then
            ' This type, like several below, uses WarningDialog, which gives the exclamation sound
            ' and the warning icon instead of the error ones; the labels are filled the same way
            ' as in the error branches.
            WarningDialog()
            With CType(ErrorObject, Obberen.Common.Settings.UserPrivilegeException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.EvaluationExpiredException Then
            ErrorDialog()
            With CType(ErrorObject, Obberen.Common.Settings.EvaluationExpiredException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.InventoryNotFoundException Then
            ErrorDialog()
            With CType(ErrorObject, Obberen.Common.Settings.InventoryNotFoundException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.NoBillOfMaterialsException Then
            ErrorDialog()
            With CType(ErrorObject, Obberen.Common.Settings.NoBillOfMaterialsException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.InvalidUserOperationException Then
            WarningDialog()
            With CType(ErrorObject, Obberen.Common.Settings.InvalidUserOperationException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.PrintNotAllowedException Then
            WarningDialog()
            With CType(ErrorObject, Obberen.Common.Settings.PrintNotAllowedException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.DatabaseUpgradedException Then
            ErrorDialog()
            With CType(ErrorObject, Obberen.Common.Settings.DatabaseUpgradedException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.DatabaseUpgradeFailedException Then
            ErrorDialog()
            With CType(ErrorObject, Obberen.Common.Settings.DatabaseUpgradeFailedException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = True
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.DateOutOfRangeException Then
            WarningDialog()
            With CType(ErrorObject, Obberen.Common.Settings.DateOutOfRangeException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.NoDataFoundException Then
            WarningDialog()
            With CType(ErrorObject, Obberen.Common.Settings.NoDataFoundException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.SMSGatewayException Then
            ErrorDialog()
            With CType(ErrorObject, Obberen.Common.Settings.SMSGatewayException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.NoNegativeInventoryException Then
            WarningDialog()
            With CType(ErrorObject, Obberen.Common.Settings.NoNegativeInventoryException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.HDDSerialFailureException Then
            ErrorDialog()
            With CType(ErrorObject, Obberen.Common.Settings.HDDSerialFailureException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.ImportArgumentException Then
            ErrorDialog()
            With CType(ErrorObject, Obberen.Common.Settings.ImportArgumentException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.InvalidPrinterException Then
            WarningDialog()
            With CType(ErrorObject, Obberen.Common.Settings.InvalidPrinterException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.MailMailServerException Then
            ErrorDialog()
            With CType(ErrorObject, Obberen.Common.Settings.MailMailServerException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.MailOutlookException Then
            ErrorDialog()
            With CType(ErrorObject, Obberen.Common.Settings.MailOutlookException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.CentersAllocationException Then
            WarningDialog()
            With CType(ErrorObject, Obberen.Common.Settings.CentersAllocationException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.SoftwareActivationException Then
            ErrorDialog()
            With CType(ErrorObject, Obberen.Common.Settings.SoftwareActivationException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.SingleInstanceException Then
            WarningDialog()
            With CType(ErrorObject, Obberen.Common.Settings.SingleInstanceException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.PremiumDatabaseException Then
            ErrorDialog()
            With CType(ErrorObject, Obberen.Common.Settings.PremiumDatabaseException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.BasicDatabaseException Then
            ErrorDialog()
            With CType(ErrorObject, Obberen.Common.Settings.BasicDatabaseException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.EnterpriseDatabaseException Then
            ErrorDialog()
            With CType(ErrorObject, Obberen.Common.Settings.EnterpriseDatabaseException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = False
            End With
        ElseIf TypeOf ErrorObject Is Obberen.Common.Settings.UnhandledErrorException Then
            ' This type uses the error style and offers the report button, like the general branch
            ' at the end of the chain.
            ErrorDialog()
            With CType(ErrorObject, Obberen.Common.Settings.UnhandledErrorException)
                Me.lblErrorTitle.Text = .ErrorTitle
                Me.lblErrorMessage.Text = .Message
                Me.txtErrorResolve.Text = .Resolve
                Me.cmdReport.Visible = True
                ' The close button is relabelled Exit for this type alone; Cancel_Button_Click
                ' still only closes the form.
                Me.Cancel_Button.Text = "Exit"
            End With
            'LOCAL ERRORS - NOT FROM MOUDLE
        ElseIf TypeOf ErrorObject Is System.IO.FileNotFoundException Then
            ' Framework exceptions have no ErrorTitle or Resolve, so from here on the title and
            ' advice are fixed strings and only the message line comes from the exception.
            ErrorDialog()
            Me.lblErrorTitle.Text = "File Not Found"
            Me.lblErrorMessage.Text = ErrorObject.Message
            Me.txtErrorResolve.Text = "This error can occur when a selected file cannot be found at the location you specified. Please check the file location to determine if the file is still present, has been renamed or removed."
            Me.cmdReport.Visible = False
        ElseIf TypeOf ErrorObject Is System.Net.WebException Then
            ' A WebException's message is framework text, so the title and advice stay fixed while
            ' the message line shows that text as it is.
            ErrorDialog()
            Me.lblErrorTitle.Text = "Server Error"
            Me.lblErrorMessage.Text = ErrorObject.Message
            Me.txtErrorResolve.Text = "An error has occurred trying to connect to the server. Please check your internet connection and try again. If you continue to receive this error, ask your Obberen dealer or system administrator to help you."
            Me.cmdReport.Visible = False
        ElseIf TypeOf ErrorObject Is System.Web.Services.Protocols.SoapException Then
            ' SoapException is a separate type from WebException, so a fault returned by the
            ' server gets its own title here instead of the connection advice above.
            ErrorDialog()
            Me.lblErrorTitle.Text = "Obberen Server Error Message"
            Me.lblErrorMessage.Text = ErrorObject.Message
            Me.txtErrorResolve.Text = "The Obberen server returned an error. Please read the error message to determine the steps to take to resolve the error. If you continue to receive this message, please contact your Obberen dealer to assist you."
            Me.cmdReport.Visible = False

        ElseIf TypeOf ErrorObject Is System.ArgumentException Then
            ' This test also catches derived types such as ArgumentNullException and
            ' ArgumentOutOfRangeException, all with the same text and the report button on.
            ErrorDialog()
            Me.lblErrorTitle.Text = "Invalid Argument Used"
            Me.lblErrorMessage.Text = ErrorObject.Message
            Me.txtErrorResolve.Text = "This error is often caused by invalid date ranges, account types, or other information the system could not understand or was not in a valid format. Please read the error message and try to determine or fix the problem. If you are unsure of this error, please contact your local Obberen dealer to help you. Please also report this error to NorreLio."
            Me.cmdReport.Visible = True
        ElseIf TypeOf ErrorObject Is System.InvalidOperationException Then
            ErrorDialog()
            ' StrComp returns 0 only for an exact match with this sentence, which the code treats
            ' as a concurrency conflict; an InvalidOperationException with any other message takes
            ' the Else part and offers the report button.
            If StrComp(ErrorObject.Message, "Invalid attempt to read when no data is present.") = 0 Then
                Me.lblErrorTitle.Text = "Item Concurrency Error"
                Me.lblErrorMessage.Text = ErrorObject.Message
                Me.txtErrorResolve.Text = "The item you are trying to view or adjust has already been changed by another user. Please close Obberen Accounting completely and go back in again. This should refresh any screens necessary and allow you to view or edit this item again."
                Me.cmdReport.Visible = False
            Else
                Me.lblErrorTitle.Text = "Invalid Operation was Performed"
                Me.lblErrorMessage.Text = ErrorObject.Message
                Me.txtErrorResolve.Text = "This error is often caused by the system trying to perform actions that have already been performed, or are not appropriate to perform based on the system state. Please read the error message and try to determine or fix the problem. If you are unsure of this error, please contact your local Obberen dealer to help you. Please also report this error to NorreLio."
                Me.cmdReport.Visible = True
            End If

        ElseIf TypeOf ErrorObject Is System.ArithmeticException Then
            ' ArithmeticException also covers its derived OverflowException and
            ' DivideByZeroException, which is why the title names both conversion and division.
            ErrorDialog()
            Me.lblErrorTitle.Text = "Arithmetic Conversion / Divide Error"
            Me.lblErrorMessage.Text = ErrorObject.Message
            Me.txtErrorResolve.Text = "This error can be caused by entering too large of number in any screen, or the addition of large numbers that result in an overflow. Please report this error to NorreLio."
            Me.cmdReport.Visible = True
        ElseIf TypeOf ErrorObject Is System.UnauthorizedAccessException Then
            ErrorDialog()
            Me.lblErrorTitle.Text = "Operating System Permission Violation"
            Me.lblErrorMessage.Text = ErrorObject.Message
            Me.txtErrorResolve.Text = "Your operating system reported you don’t have sufficient permissions to access item(s). Please check with your system administrator to have appropriate permissions assigned to you."
            Me.cmdReport.Visible = False
        ElseIf TypeOf ErrorObject Is System.Drawing.Printing.InvalidPrinterException Then
            ' This is the System.Drawing.Printing type, distinct from the application's
            ' InvalidPrinterException tested earlier; the application's one gets the warning
            ' style, while this one gets the error style.
            ErrorDialog()
            Me.lblErrorTitle.Text = "Printer Error"
            Me.lblErrorMessage.Text = ErrorObject.Message
            Me.txtErrorResolve.Text = "Printer is unavailable or not responding."
            Me.cmdReport.Visible = False


            'SQL Errors
        ElseIf TypeOf ErrorObject Is System.Data.SqlClient.SqlException Then
            ' The TypeOf test above guarantees this implicit conversion succeeds. The ElseIf chain
            ' below maps selected values of Number to fixed titles, messages and advice, so for
            ' every listed number the server's own message is not shown.
            Dim sqlError As System.Data.SqlClient.SqlException = ErrorObject
            ' A Number of -2 is presented as a timeout; the advice suggests retrying and the
            ' report button stays hidden.
            If sqlError.Number = -2 Then
                ErrorDialog()
                Me.lblErrorTitle.Text = "Server Timeout"
                Me.lblErrorMessage.Text = "The server is Offline, Busy, or not Responding."
                Me.txtErrorResolve.Text = "The server has not responded in a timely fashion. Please try your request / transaction again. If you are working on a VPN connection, your internet connection may be slow and causing the problem. If you continue to receive this error, please speak to your Obberen dealer to assist you."
                Me.cmdReport.Visible = False
            ElseIf sqlError.Number = 233 Or sqlError.Number = 2 Or sqlError.Number = 40 Then
                ErrorDialog()
                Me.lblErrorTitle.Text = "Connection to Server Lost"
                Me.lblErrorMessage.Text = "The server is Offline or not Responding."
                Me.txtErrorResolve.Text = "This error usually occurs when the server cannot be found. If you were in the middle of an important transaction, leave the window open on the screen and wait for the server to come back up again. Once the server has been restored, you may process your transaction again. Note, depending on the situation, you may receive this error one more time. If you know that the server has been restored, simply try the transaction again. This will allow the system to automatically reconnect to the server and process your transaction."
                Me.cmdReport.Visible = False
            ElseIf sqlError.Number = 53 Then
                ' Number 53 gets a shorter text than the lost-connection branch above, for a
                ' connection that was never made.
                ErrorDialog()
                Me.lblErrorTitle.Text = "Connection to Server Could Not be Established"
                Me.lblErrorMessage.Text = "The server is Offline or not Responding."
                Me.txtErrorResolve.Text = "Please check your connections and try again."
                Me.cmdReport.Visible = False
            ElseIf sqlError.Number = 208 Then
                ' Number 208 is presented as a missing table or object in the company database,
                ' with advice to restart or restore from backup.
                ErrorDialog()
                Me.lblErrorTitle.Text = "Invalid Object Name"
                Me.lblErrorMessage.Text = "Database may be corrupted or is in an invalid state."
                Me.txtErrorResolve.Text = "This error can occur when Obberen cannot find objects or tables in your company database. The database may have been upgraded or may not have been created correctly. Please try to exit Obberen completely and then go back in again. If you continue to receive this error you may have to restore your Obberen company from backup to resolve it."
                Me.cmdReport.Visible = False
            ElseIf sqlError.Number = 547 Then
                ' Number 547 is shown as a delete blocked by dependent items, using the warning
                ' style.
                WarningDialog()
                Me.lblErrorTitle.Text = "Invalid Delete Operation has Occurred"
                Me.lblErrorMessage.Text = "Other Items Depend on This Item"
                ' The advice is built at display time with mSystemVariables.PL_NameCustomer in two
                ' places, so the word used for a customer follows that setting.
                Me.txtErrorResolve.Text = "This error can occur when you are trying to delete an item that depends on other items, or if this item has history or value entries associated with it. As an example, you cannot delete accounts that are linked to account sets. You must first remove the account from the account set first. As another example, you cannot delete a " & mSystemVariables.PL_NameCustomer & " that has invoices or sales history attached to them. You must first clear all sales history to remove that " & mSystemVariables.PL_NameCustomer & ". Please check all associated information that would be linked to this item and try again. If you continue to receive this error and cannot resolve it, please contact your nearest Obberen dealer to help you."
                Me.cmdReport.Visible = False
            ElseIf sqlError.Number = 2601 Then
                ' 2601 and 2627 both report an item that already exists and share the same advice;
                ' only the title and message line differ.
                WarningDialog()
                Me.lblErrorTitle.Text = "Item / Account / Invoice Number Already Exists"
                Me.lblErrorMessage.Text = "Added Item / Invoice Number already exists in the list"
                Me.txtErrorResolve.Text = "This error can occur when you try to add an item that already exists. Please check your item carefully and make the necessary changes to make this item unique. Alternatively, try to search for this item and correct the existing one versus trying to add it again."
                Me.cmdReport.Visible = False
            ElseIf sqlError.Number = 2627 Then
                WarningDialog()
                Me.lblErrorTitle.Text = "Item Already Exists"
                Me.lblErrorMessage.Text = "Added item already exists in the list"
                Me.txtErrorResolve.Text = "This error can occur when you try to add an item that already exists. Please check your item carefully and make the necessary changes to make this item unique. Alternatively, try to search for this item and correct the existing one versus trying to add it again."
                Me.cmdReport.Visible = False
            ElseIf sqlError.Number = 3101 Then
                ' 3101 and 3702 both report the company being in use, here for a restore and below
                ' for other maintenance.
                ErrorDialog()
                Me.lblErrorTitle.Text = "Company in Use"
                Me.lblErrorMessage.Text = "The company database you are trying to restore is in use."
                Me.txtErrorResolve.Text = "This error usually occurs when you try to restore a Obberen company database and there are currently users in that company. You can only restore a company when all uses are out of the system. Please close all copies of Obberen Accounting then go back into 1 copy and try again."
                Me.cmdReport.Visible = False
            ElseIf sqlError.Number = 3201 Then
                ErrorDialog()
                Me.lblErrorTitle.Text = "Cannot Access Backup / Restore Device"
                Me.lblErrorMessage.Text = "The backup or restore file you have chosen can’t be found / accessed"
                Me.txtErrorResolve.Text = "This error usually occurs because you are trying to save or read a file in your private locations (Documents / Desktop). By default, Microsoft SQL is installed with limited permissions to access your computer. If you wish to save or read in these locations do the following: (1) Right click My Computer and choose manage. (2) Click on Services. (3) Double Click SQL Server (MSSQLSERVER). (4) Click the logon tab. Tick the box next to Local System Account. (5) Click the general tab and press the stop button and then the start button. Press OK at the bottom of the screen. Please note, changing security this way does allow for a minor security risk if you computer was to become infected with a virus. The threat is very minor however, but should be considered. Please contact your Obberen dealer for assistance should you have any questions."
                Me.cmdReport.Visible = False
            ElseIf sqlError.Number = 3702 Then
                ErrorDialog()
                Me.lblErrorTitle.Text = "Company In Use"
                Me.lblErrorMessage.Text = "Can't Perform Operations on Company when Users are still in it"
                Me.txtErrorResolve.Text = "This error can occur when trying to delete a company or perform other maintenance on a company when other users are still in the company. Please have all users logout of the company and try again."
                Me.cmdReport.Visible = False
            ElseIf sqlError.Number = 4060 Then
                ' Number 4060 covers both a company set to exclusive use and a database that was
                ' not found, so the advice explains both.
                ErrorDialog()
                Me.lblErrorTitle.Text = "Company Not Ready"
                Me.lblErrorMessage.Text = "The company database was not found or is in exclusive user mode."
                Me.txtErrorResolve.Text = "This error is primarily the result of the company being in exclusive user mode. Once a company has been set exclusive, only 1 user is permitted to be in it at any given time. If this is the case, please check with the user that has set it as exclusive and get them to release it for you.  Otherwise, the company database may not have been found on the server. If this is the case, please have your system administrator investigate the problem or contact your nearest Obberen dealer for assistance."
                Me.cmdReport.Visible = False
            ElseIf sqlError.Number = 8003 Then
                ' Of the numbered SQL branches, 8003 and 8152 use the warning style, and only 8152
                ' shows the report button.
                WarningDialog()
                Me.lblErrorTitle.Text = "Maximum Number of Parameters Reached"
                Me.lblErrorMessage.Text = "Too many parameters passed for consideration."
                Me.txtErrorResolve.Text = "This error results from too many options being selected in your reports. The maximum number of items to manually select for reporting is 2100. Please narrow your search or select a group item to report on. If you are unsure, please contact your Obberen dealer to help you."
                Me.cmdReport.Visible = False
            ElseIf sqlError.Number = 8152 Then
                WarningDialog()
                Me.lblErrorTitle.Text = "Text Exceeds Maximum Length"
                Me.lblErrorMessage.Text = "The Text Entered has Exceeded the Maximum Length Allowed."
                Me.txtErrorResolve.Text = "This error can occur when you have entered text that exceeds the maximum length the database can support. Please check all your fields and try to shorten the longest one to resolve the issue. Please report this error to NorreLio."
                Me.cmdReport.Visible = True

            Else
                ' Any SqlException number not listed above lands here with the server's own
                ' message and the report button on.
                ErrorDialog()
                Me.lblErrorTitle.Text = "General SQL Error"
                Me.lblErrorMessage.Text = ErrorObject.Message
                Me.txtErrorResolve.Text = "This is a general error and has no help associated with it. Please read the error message to determine what the next appropriate step is. If you are unsure of this error, please contact your Obberen dealer to assist you. Please use the report button to report this error to NorreLio."
                Me.cmdReport.Visible = True
            End If
        ElseIf TypeOf ErrorObject Is System.Exception Then
            ' Every non-null exception passes this test, so nothing reaches past it. If
            ' ErrorObject is Nothing, TypeOf is False for every branch, no labels, caption or icon
            ' are set, and the form opens with its previous or design-time content.
            ErrorDialog()
            Me.lblErrorTitle.Text = "General Error"
            Me.lblErrorMessage.Text = ErrorObject.Message
            Me.txtErrorResolve.Text = "This is a general error and has no help associated with it. Please read the error message to determine what the next appropriate step is. If you are unsure of this error, please contact your Obberen dealer to assist you. Please use the report button to report this error to NorreLio."
            Me.cmdReport.Visible = True
        End If

        ' Shown modally over OwnerForm; this returns only after Cancel_Button_Click or a
        ' successful report closes the form, or the user closes it another way.
        MyBase.ShowDialog(OwnerForm)

    End Sub

    ''' <summary>
    ''' Only the caption, the icon and the sound set the warning style apart from the error style;
    ''' the labels and report button are set by the calling branch in Show. The sound plays before
    ''' ShowDialog, so it is heard as the dialog appears.
    ''' </summary>
    Private Sub WarningDialog()
        Me.Text = "Operation Could Not be Completed"
        Me.pbxWarning.Visible = True
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Exclamation)
    End Sub

    ''' <summary>
    ''' Same as WarningDialog but with the error caption, the error icon and the Hand system sound.
    ''' </summary>
    Private Sub ErrorDialog()
        Me.Text = "An Error has been Detected"
        Me.pbxError.Visible = True
        My.Computer.Audio.PlaySystemSound(System.Media.SystemSounds.Hand)
    End Sub


    ''' <summary>
    ''' Gives callers a ShowDialog with the same arguments; it only forwards to Show, so both names
    ''' behave identically and block until the dialog closes.
    ''' </summary>
    Public Overloads Sub ShowDialog(ByVal ErrorObject As Exception, ByRef OwnerForm As Form)
        Show(ErrorObject, OwnerForm)
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        ' Closing the modal form lets the ShowDialog call in Show return.
        Me.Close()
    End Sub

    Private Sub cmdReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReport.Click
        ' A second modal form collects the user's email address and whether to send the install
        ' key; any result other than OK cancels the report and leaves this dialog open.
        Dim UI As New frmErrorReport()
        If UI.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
            UI.Dispose()
            Exit Sub
        End If

        Dim MasterString As String
        ' The payload is comma-joined: product name, product version, a key field, then the
        ' exception message appended inside the Try below.
        MasterString = Application.ProductName & "," & Application.ProductVersion & ","
        ' The key field is the install key when chkSendKey is ticked and a key is set, the word
        ' Evaluation when ticked but Len finds no key (Len also gives 0 for Nothing), and the
        ' <PRIVATEKEY> placeholder when unticked.
        If UI.chkSendKey.Checked = True Then
            If Len(Obberen.Common.Settings.mSysVariables.PL_InstallKey) > 0 Then
                MasterString = MasterString & Obberen.Common.Settings.mSysVariables.PL_InstallKey & ","
            Else
                MasterString = MasterString & "Evaluation,"
            End If
        Else
            MasterString = MasterString & "<PRIVATEKEY>,"
        End If
        ' txtErrorResolve doubles as a status line during the send, so its advice is saved here to
        ' be put back if sending fails.
        Dim AdviceText As String = txtErrorResolve.Text
        Try
            txtErrorResolve.Text = "Connecting to Server...."
            ' DoEvents lets the status text repaint before the blocking service call; without it
            ' the box would keep showing the old advice until the call returns.
            Application.DoEvents()
            ' Example for the cap below: with a 40-character prefix and a 5000-character message,
            ' the payload keeps the prefix and only the first 3960 characters of the message.
            MasterString = MasterString & oPassedError.Message
            ' The 4000-character cap applies to the whole payload, so the prefix uses up part of
            ' the room for the message.
            MasterString = Mid(MasterString, 1, 4000)
            Dim StackToString As String
            ' The stack trace gets its own 4000-character cap, independent of the payload; Mid
            ' returns a shorter string unchanged.
            StackToString = Mid(oPassedError.StackTrace, 1, 4000)

            ' A new service object is made for each report; uReportError receives the email typed
            ' in frmErrorReport, the capped payload and the capped stack trace.
            Dim uService As New NorreLio.Obberen.Common.Settings.clMelleMex
            uService.uReportError(UI.txtEmail.Text, MasterString, StackToString)
            ' Reached only if uReportError returned without throwing.
            MessageBox.Show("Your report was sent successfully." & vbCrLf & vbCrLf & "The majority of reported errors stem from operating system problems, network problems, or printer problems. Obberen is unable to determine every error that could possibly occur. If this report contains a valid software fault, your contribution will help to improve future releases. Our development team does inspect every report sent." & vbCrLf & vbCrLf & "We thank you for your time in sending this report to us. If you continue to receive errors your can’t resolve, please contact your nearest Obberen dealer to assist you.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)

            ' On success the whole error dialog closes, so Show returns to its caller.
            Me.Close()
        Catch ex As Exception
            ' Any exception from the steps above ends here, including one raised while building
            ' the payload. The dialog stays open with its advice back, so the user can try again.
            txtErrorResolve.Text = AdviceText
            ' The failure message appears over the still-open dialog, whose advice has already
            ' been restored.
            MessageBox.Show("Error sending report. Please try again later.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Runs after both the success and the failure paths; the cancel path disposes
        ' frmErrorReport itself before leaving.
        UI.Dispose()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        ' Checked means expanded: the form grows from 257 to 346 pixels, 89 pixels more, to make
        ' room for the advice box, and the caption flips between More and Less. ImageIndex 0 and 1
        ' pick the two images from the checkbox's image list.
        If Me.CheckBox1.Checked = True Then
            Me.CheckBox1.Text = "Less"
            Me.CheckBox1.ImageIndex = 1
            Me.Height = 346
            Me.txtErrorResolve.Visible = True
        Else
            Me.CheckBox1.Text = "More"
            Me.CheckBox1.ImageIndex = 0
            Me.Height = 257
            Me.txtErrorResolve.Visible = False
        End If
    End Sub
End Class

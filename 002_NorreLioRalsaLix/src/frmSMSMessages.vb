' Builds an SMS recipient list and a message of up to 160 characters, then sends the message to
' every listed number through a bulk SMS web service. Numbers come from typed entry or from
' Outlook contacts, an Excel sheet or a database picker, each importer keeping only stripped
' numbers that are exactly 10 digits long. Each handler that changes the list or the message text
' calls CalcNumberOfMessages, which keeps the characters-left label and the recipient-count label
' current. Sending compares that recipient-count label against the gateway's credit balance before
' posting a dataset with one row per recipient.
Imports C1.Win.C1FlexGrid
Imports NorreLio.RalsaLix.SMSGATE
Imports NorreLio.Obberen.Common.Settings
Imports Outlook = Microsoft.Office.Interop.Outlook
Imports System.IO

Public Class frmSMSMessages

#Region " Form Events "

    ''' <summary>
    ''' Fills both count labels once at startup; after this they change only through handlers that
    ''' call CalcNumberOfMessages.
    ''' </summary>
    Private Sub frmSMSMessages_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CalcNumberOfMessages()


    End Sub

    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click

        'check cell string is completed
        If txtNumber.MaskCompleted Then
            ' With ExcludePromptAndLiterals the text is digits only, so "(082) 123-4567" is added
            ' as "0821234567", the same form the imports produce. Every digit of the mask is
            ' required, so only a whole 10-digit number passes MaskCompleted.
            lstRecipients.Items.Add(txtNumber.Text)
            ' Nothing checks for duplicates, so adding the same number twice gives two dataset
            ' rows at send time and counts twice against credits.
            CalcNumberOfMessages()
            txtNumber.Text = ""
            txtNumber.Focus()
        Else
            MessageBox.Show("Number is not complete.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If

    End Sub
    ''' <summary>
    ''' Removes every recipient and resets the count label; any error is swallowed.
    ''' </summary>
    Private Sub cmdClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClear.Click
        Try
            lstRecipients.Items.Clear()
            CalcNumberOfMessages()
        Catch
        End Try
    End Sub
    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click

        'make sure user wants to alter message
        If Len(txtMessage.Text) > 0 Then
            ' The confirmation is asked only when a message already exists; choosing Cancel leaves
            ' the current text untouched.
            If MessageBox.Show("Opening a text file will clear any message text currently written. Continue?", Application.ProductName, MessageBoxButtons.OKCancel, MessageBoxIcon.Warning) <> Windows.Forms.DialogResult.OK Then Exit Sub
        End If

        'get file name
        If OpenTextDialog.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub

        'open file and read string
        Dim sr As StreamReader = Nothing
        ' If opening or reading fails, the error dialog is shown and the old text stays, but it is
        ' still cut to 160 characters after the Finally block.
        Try

            'create stream reader and open
            sr = File.OpenText(OpenTextDialog.FileName)

            'read text and put in message text
            txtMessage.Text = sr.ReadToEnd()


        Catch ex As Exception
            mSystemVariables.ErrorDialog.Show(ex, Me)
        Finally
            ' The reader is closed on both success and failure; the following Mid keeps characters
            ' 1 to 160, so a 200-character file keeps its first 160 and a shorter text is kept
            ' whole.
            If Not sr Is Nothing Then sr.Close()
        End Try

        'trim message length
        txtMessage.Text = Mid(txtMessage.Text, 1, 160)

    End Sub
    ''' <summary>
    ''' Characters left is 160 minus the text length, so 25 characters shows 135 and text longer
    ''' than 160 would show a negative number; the recipient count is what btnSendNow_Click later
    ''' reads back from the label as one credit per recipient.
    ''' </summary>
    Private Sub CalcNumberOfMessages()

        'calculate chars left in a message.
        Try
            lblCharCount.Text = (160 - txtMessage.Text.Length)
            lblNumberMessages.Text = lstRecipients.Items.Count()
        Catch
        End Try

    End Sub
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        'make sure there is a message present
        If Len(txtMessage.Text) = 0 Then
            ' An empty message is never written, so an empty file cannot be saved from here.
            MessageBox.Show("Cannot save, no message is present.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        'get path and name to save to
        If SaveTextDialog.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub

        'check file exists
        If File.Exists(SaveTextDialog.FileName) Then
            If MsgBox("File exists. Would you like to overwrite it?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub
        End If

        ' File.CreateText replaces the contents of an existing file; Flush runs before the Finally
        ' block closes the writer.
        Dim sw As StreamWriter = Nothing
        Try

            'create file
            sw = File.CreateText(SaveTextDialog.FileName)

            'write message
            sw.Write(txtMessage.Text)

            'close it off
            sw.Flush()

        Catch ex As Exception
            mSystemVariables.ErrorDialog.Show(ex, Me)
        Finally
            If Not sw Is Nothing Then sw.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Reads the default Outlook Contacts folder, fills the frmSMSOutlook grid with name, company
    ''' and normalized mobile number, then adds the rows the user checks; any exception, including
    ''' Outlook being unavailable, ends in the message below.
    ''' </summary>
    Private Sub btnOutlook_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOutlook.Click

        'import contacts into list from outlook

        Try

            'make sure outlook can be created
            Dim frmSMSOutlook As New frmSMSOutlook
            Dim oApp As New Outlook.Application
            Dim oNameSpace As Outlook.NameSpace
            Dim oContactsFolder As Outlook.MAPIFolder
            Dim oContactItems As Outlook.Items
            Dim oContact As Outlook.ContactItem

            'get contacts
            oNameSpace = oApp.GetNamespace("MAPI")
            oContactsFolder = oNameSpace.GetDefaultFolder(Outlook.OlDefaultFolders.olFolderContacts)
            oContactItems = oContactsFolder.Items

            'loop through all items, from the first that is a ContactItem
            Dim oItem As Object = oContactItems.GetFirst
            ' Items that are not ContactItem objects are skipped so the first CType below cannot
            ' fail; if none are found oItem stays Nothing and the main loop never runs.
            While oItem IsNot Nothing AndAlso Not TypeOf oItem Is Outlook.ContactItem
                oItem = oContactItems.GetNext
            End While
            oContact = CType(oItem, Outlook.ContactItem)
            While oContact IsNot Nothing

                'check mobile number present, no landline
                If Len(oContact.MobileTelephoneNumber) > 0 Then

                    'add row
                    Dim row As Row = frmSMSOutlook.flxContacts.Rows.Add

                    'put data in
                    row(1) = oContact.FullName
                    row(2) = oContact.CompanyName

                    'strip mobile string
                    oContact.MobileTelephoneNumber = mSysFunctions.StripCharsFromNumber(Trim(oContact.MobileTelephoneNumber))
                    ' A stripped number beginning with 27, such as 27821234567, becomes
                    ' 0821234567; the rewritten value is assigned to the contact's property and
                    ' then copied into column 3.
                    If Mid(oContact.MobileTelephoneNumber, 1, 2) = "27" Then oContact.MobileTelephoneNumber = "0" & Mid(oContact.MobileTelephoneNumber, 3, Len(oContact.MobileTelephoneNumber))
                    row(3) = oContact.MobileTelephoneNumber

                End If

                'get next
retry:          Try
                    ' A non-contact item makes CType throw InvalidCastException, and the retry
                    ' jump calls GetNext again so that item is skipped; at the end GetNext returns
                    ' Nothing, which ends the loop, and other errors go to the outer handler.
                    oContact = CType(oContactItems.GetNext, Outlook.ContactItem)
                Catch ex As InvalidCastException
                    GoTo retry
                Catch ex As Exception
                    Throw ex
                End Try

            End While

            'clear vars
            oApp = Nothing
            oContactItems = Nothing
            oContact = Nothing

            'show what contacts found
            If frmSMSOutlook.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                ' Cancelling disposes the picker and adds no numbers.
                frmSMSOutlook.Dispose()
                Exit Sub
            End If

            'add the checked contacts into the grid
            For i As Integer = 1 To frmSMSOutlook.flxContacts.Rows.Count - 1

                'check bool
                If frmSMSOutlook.flxContacts(i, 0) = True Then

                    'get cell no
                    Dim cellNo As String = CType(frmSMSOutlook.flxContacts(i, 3), String)
                    cellNo = mSysFunctions.StripCharsFromNumber(cellNo)

                    ' Column 0 holds the check state and column 3 the number; the loop starts at
                    ' row 1, so row 0 is never read, and only numbers that are 10 digits after
                    ' stripping are added.
                    If Len(cellNo) = 10 Then
                        'add cell no
                        lstRecipients.Items.Add(cellNo)
                    End If
                End If

            Next

            'recalc number of credits
            CalcNumberOfMessages()
            frmSMSOutlook.Dispose()

        Catch ex As Exception
            MessageBox.Show("Error connecting to Outlook. You must have Outlook installed on your computer to use this function. Error: " & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Opens one Excel file, lets frmSMSExcel show it and supply the chosen column number in
    ''' lblColumn, then imports every row of that column without any check-box selection.
    ''' </summary>
    Private Sub btnExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExcel.Click

        Dim dialog As New OpenFileDialog
        With dialog
            .AddExtension = True
            .CheckFileExists = True
            .CheckPathExists = True
            .DefaultExt = ".xls"
            .Filter = "Excel Files|*.xls;*.xlsx"
            .InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            .Multiselect = False
            .ReadOnlyChecked = False
            .ShowHelp = False
            .ShowReadOnly = False
            .Title = "Open Excel File..."
        End With

        'call dialog
        If dialog.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub

        'show form
        Dim frmSMSExcel As New frmSMSExcel
        Try

            'import data
            frmSMSExcel.flxExcel.LoadExcel(dialog.FileName)

            ' Exit Sub inside the Try still runs the Finally block, so the Excel form is disposed
            ' on cancel as well.
            If frmSMSExcel.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then Exit Sub

            'add the contacts into the grid
            For i As Integer = 1 To frmSMSExcel.flxExcel.Rows.Count - 1

                'get cell no
                Dim column As Integer = CType(frmSMSExcel.lblColumn.Text, Integer)
                ' The column number is read back from lblColumn text for each row; a failure on
                ' any row stops the import there, and numbers added before it stay in the list.
                Dim cellNo As String = CType(frmSMSExcel.flxExcel(i, column), String)
                cellNo = mSysFunctions.StripCharsFromNumber(cellNo)

                'strip mobile string
                If Mid(cellNo, 1, 2) = "27" Then cellNo = "0" & Mid(cellNo, 3, Len(cellNo))

                ' After the 27 rewrite, 27821234567 becomes 0821234567 and is kept; any number
                ' that is not 10 digits long, such as one of 9 digits, is dropped without a
                ' message.
                If Len(cellNo) = 10 Then
                    'add cell no
                    lstRecipients.Items.Add(cellNo)
                End If

            Next

            'recalc number of credits
            CalcNumberOfMessages()

        Catch ex As Exception
            MessageBox.Show("Error during import. Please check your import to make sure all blank rows have been removed, and the column you are importing contains correct cell numbers.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            frmSMSExcel.Dispose()
        End Try

    End Sub
    ''' <summary>
    ''' Adds the checked rows of the frmSMSMessagesDB grid using the same column layout as the
    ''' Outlook picker; no 27 rewrite happens here, so an 11-digit 27821234567 is dropped.
    ''' </summary>
    Private Sub btnDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDatabase.Click

        Try

            'build form to import from database
            Dim frmSMSMessagesDB As New frmSMSMessagesDB

            'show form
            If frmSMSMessagesDB.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                frmSMSMessagesDB.Dispose()
                Exit Sub
            End If

            'get data from grid
            For i As Integer = 1 To frmSMSMessagesDB.flxContacts.Rows.Count - 1

                'check bool
                If frmSMSMessagesDB.flxContacts(i, 0) = True Then

                    'get cell no
                    Dim cellNo As String = CType(frmSMSMessagesDB.flxContacts(i, 3), String)
                    cellNo = mSysFunctions.StripCharsFromNumber(cellNo)

                    If Len(cellNo) = 10 Then
                        'add cell no
                        lstRecipients.Items.Add(cellNo)
                    End If
                End If

            Next

            'recalc number of credits
            CalcNumberOfMessages()
            frmSMSMessagesDB.Dispose()

        Catch ex As Exception
            MessageBox.Show("Error during import. Please try again.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Both checks must pass before the dataset is built; the recipient list is left as it is after
    ''' sending.
    ''' </summary>
    Private Sub btnSendNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSendNow.Click

        'send messages
        If lstRecipients.Items.Count = 0 Then
            MessageBox.Show("Please enter cell numbers to send to.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        If txtMessage.Text.Length = 0 Then
            MessageBox.Show("Please enter a message to send.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If

        Try
            Dim retCode As Long

            'build dataset 
            Dim dsSMSBulk As dsSMSBulk = New dsSMSBulk
            ' Each row gets the number in column 0, the shared message in column 1 and an empty
            ' string in column 2.
            For i As Integer = 0 To lstRecipients.Items.Count - 1
                Dim row As DataRow = dsSMSBulk.Tables(0).Rows.Add()
                row(0) = CStr(lstRecipients.Items(i))
                row(1) = txtMessage.Text
                row(2) = ""
            Next

            'check number of credits
            Dim clGateway As clSMSGateway = New clSMSGateway
            ' The credit balance comes back as a string and is converted to Long; with 50
            ' recipients and "40" credits the warning shows and nothing is sent, while a
            ' non-numeric balance throws into the error dialog.
            Dim strCreds As String = clGateway.uCheckCredits()
            If CType(lblNumberMessages.Text, Long) > CType(strCreds, Long) Then

                'warn user
                MessageBox.Show("Insufficient SMS Credits!  Credits Available: " & strCreds, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                Exit Sub

            End If

            'connect to webservice
            Dim mySMSClient As SendSMS = New SendSMS
            ' The request goes through a proxy that uses the current user's default credentials.
            Dim myProxy As New System.Net.WebProxy
            myProxy.Credentials = System.Net.CredentialCache.DefaultCredentials
            mySMSClient.Proxy = myProxy
            mySMSClient.Timeout = 1000000

            'get webserver settings
            Dim ServerSettings As New clServerSetSMS

            'send message
            retCode = mySMSClient.BulkSMS(ServerSettings.UserName, ServerSettings.Password, dsSMSBulk)

            ServerSettings = Nothing

            ' A return of 0 means all were sent, a positive value is the count that failed, and a
            ' negative value means the service failed.
            If retCode = 0 Then

                'good
                MessageBox.Show("Messages Sent!", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)

            ElseIf retCode > 0 Then

                'partial fail
                MessageBox.Show("The following number of Messages Failed: " & retCode, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

            Else

                'failure
                MessageBox.Show("SMS Web Service Failed!", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

        Catch ex As Exception
            mSystemVariables.ErrorDialog.Show(ex, Me)
        Finally
            'make sure db is closed
            Try
                ' Runs on every exit from the Try, including the low-credit Exit Sub, and closes
                ' the shared connection if it is open, ignoring any error.
                If mSystemVariables.cn.State <> ConnectionState.Closed Then mSystemVariables.cn.Close()
            Catch
                'error, so ignore
            End Try
        End Try

    End Sub
    Private Sub txtMessage_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMessage.TextChanged

        ' Updates the characters-left label on every edit, including text set by btnOpen_Click.
        CalcNumberOfMessages()

    End Sub

#End Region

End Class

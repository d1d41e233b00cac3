' Lets the user pick a stored server entry, list the columns of that entry's table, map the name,
' company and cellphone columns, set up to four filters and a sort column, and then load the
' matching rows into a contacts grid with tick boxes. The form-level oServ object is refilled by
' LoadServer from the stored settings each time a connection is needed. The connection strings and
' RecallSettings read from oServ. The expected order is: choose a database, run cmdSelectDB (which
' fills the column lists and restores saved choices), then run cmdGetData (which validates, saves
' the choices and queries). Changing the database or a failed column load resets everything
' through ClearForm, and grid changes decide which rows stay ticked and whether OK_Button is
' enabled.
Imports C1.Win.C1FlexGrid
Imports System.Data.SqlClient
Imports NorreLio.Obberen.Common.Settings

Public Class frmSMSMessagesDB

    ''' <summary>
    ''' Working copy of the selected server entry's connection details and saved filter choices.
    ''' LoadServer copies them in field by field, so it must run before oServ is read.
    ''' </summary>
    Dim oServ As clServerSetDB = New clServerSetDB

    ' ----------------------------------------------------------------------- SUBS
#Region "Subs"

    Private Sub frmSMSMessagesDB_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        LoadTheForm()
    End Sub

    Private Sub frmSMSMessagesDB_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        oServ = Nothing
    End Sub

#End Region

    ' ------------------------------------------------------------------- BUTTONS
#Region "Buttons"

    ''' <summary>
    ''' Loads the column names of the entry's table into every field combo, then restores the saved
    ''' choices. Nothing happens until a database is chosen.
    ''' </summary>
    Private Sub cmdSelectDB_Click(sender As System.Object, e As System.EventArgs) Handles cmdSelectDB.Click
        If cboDatabase.SelectedIndex >= 0 Then
            ClearForm()
            ' The connection is created before the Try so that Finally can always test its State.
            ' If LoadServer or Open throws, this unopened connection is still Closed and is left
            ' alone.
            Dim sqlCon As New SqlClient.SqlConnection
            Try
                Call LoadServer()
                Dim ConString As String = "Application Name=ObberenSMS;Database=" & oServ.DatabaseName & ";Server=" & oServ.ServerLocation & oServ.PortString & ";User ID=" & oServ.UserName & ";Password=" & oServ.Password & ";Connection Timeout=30"
                sqlCon = New SqlClient.SqlConnection(ConString)
                sqlCon.Open()
                ' Returns the column names of the user table ('U') whose name equals the
                ' configured TableName, in alphabetical order. If no such table exists, the
                ' subquery yields no id, no rows come back, and the combos stay empty.
                Dim sqlCommand = New SqlClient.SqlCommand("SELECT [name] FROM syscolumns WHERE id = (SELECT id FROM sysobjects WHERE type = 'U' AND [name] = @SQTableName) ORDER BY [name]", sqlCon)
                sqlCommand.Parameters.AddWithValue("@SQTableName", oServ.TableName)
                Using rdr As SqlDataReader = sqlCommand.ExecuteReader
                    While rdr.Read
                        ' All eight combos get the same names in the same order, so one index
                        ' means the same column in each. cboFieldName_SelectedValueChanged relies
                        ' on this.
                        cboFilter1.Items.Add(CStr(rdr(0)))
                        cboFilter2.Items.Add(CStr(rdr(0)))
                        cboFilter3.Items.Add(CStr(rdr(0)))
                        cboFilter4.Items.Add(CStr(rdr(0)))
                        cboFieldCellphone.Items.Add(CStr(rdr(0)))
                        cboFieldCompany.Items.Add(CStr(rdr(0)))
                        cboFieldName.Items.Add(CStr(rdr(0)))
                        cboSortBy.Items.Add(CStr(rdr(0)))
                    End While
                    rdr.Close()
                End Using
                ' The group boxes are enabled even when the column lists came back empty.
                gbxData.Enabled = True
                gbxFilters.Enabled = True
                ' Must follow the list filling, because RecallSettings matches the saved names
                ' against these items with FindStringExact.
                Call RecallSettings()

            Catch ex As Exception
                Call ErrorDialog.Show(ex, Me)
                ' Any failure while loading columns leaves the form in its cleared, disabled
                ' state.
                Call ClearForm()
            Finally
                If sqlCon.State <> ConnectionState.Closed Then
                    sqlCon.Close()
                End If
            End Try
        End If
    End Sub

    Private Sub chkSelectAll_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        ' Row 0 is the grid's header row, so data rows start at 1. Column 0 holds each row's tick.
        For r As Integer = 1 To flxContacts.Rows.Count - 1
            flxContacts(r, 0) = chkSelectAll.Checked
        Next
        Call GoodToGo()
    End Sub

    Private Sub cmdGetData_Click(sender As System.Object, e As System.EventArgs) Handles cmdGetData.Click
        If cboDatabase.SelectedIndex >= 0 Then
            ' Keeps only the header row, so the grid is emptied even when the validation below
            ' fails.
            flxContacts.Rows.Count = 1
            Try
                ' Each enabled filter needs a field, an operator and non-empty text. The mapped
                ' field combos and the sort column are always required.
                If chkFilter1.Checked Then
                    If cboFilter1.SelectedIndex < 0 Then
                        Throw New InvalidUserOperationException("Please select filter 1 field name.")
                    End If
                    If cboOperator1.SelectedIndex < 0 Then
                        Throw New InvalidUserOperationException("Please select filter 1 operator.")
                    End If
                    If Len(txtFilter1.Text) = 0 Then
                        Throw New InvalidUserOperationException("Please enter text for filter 1.")
                    End If
                End If
                If chkFilter2.Checked Then
                    If cboFilter2.SelectedIndex < 0 Then
                        Throw New InvalidUserOperationException("Please select filter 2 field name.")
                    End If
                    If cboOperator2.SelectedIndex < 0 Then
                        Throw New InvalidUserOperationException("Please select filter 2 operator.")
                    End If
                    If Len(txtFilter2.Text) = 0 Then
                        Throw New InvalidUserOperationException("Please enter text for filter 2.")
                    End If
                End If
                If chkFilter3.Checked Then
                    If cboFilter3.SelectedIndex < 0 Then
                        Throw New InvalidUserOperationException("Please select filter 3 field name.")
                    End If
                    If cboOperator3.SelectedIndex < 0 Then
                        Throw New InvalidUserOperationException("Please select filter 3 operator.")
                    End If
                    If Len(txtFilter3.Text) = 0 Then
                        Throw New InvalidUserOperationException("Please enter text for filter 3.")
                    End If
                End If
                If chkFilter4.Checked Then
                    If cboFilter4.SelectedIndex < 0 Then
                        Throw New InvalidUserOperationException("Please select filter 4 field name.")
                    End If
                    If cboOperator4.SelectedIndex < 0 Then
                        Throw New InvalidUserOperationException("Please select filter 4 operator.")
                    End If
                    If Len(txtFilter4.Text) = 0 Then
                        Throw New InvalidUserOperationException("Please enter text for filter 4.")
                    End If
                End If
                If cboFieldName.SelectedIndex < 0 Then
                    Throw New InvalidUserOperationException("Please select a NAME field.")
                End If
                If cboFieldCompany.SelectedIndex < 0 Then
                    Throw New InvalidUserOperationException("Please select a COMPANY field.")
                End If
                If cboFieldCellphone.SelectedIndex < 0 Then
                    Throw New InvalidUserOperationException("Please select a CELLPHONE field.")
                End If
                If cboSortBy.SelectedIndex < 0 Then
                    Throw New InvalidUserOperationException("Please select a SORT BY field.")
                End If
            Catch ex As Exception
                Call ErrorDialog.Show(ex, Me)
                ' A validation error stops here, so no settings are saved and no query runs.
                Exit Sub
            End Try
            ' Choices are saved before connecting, so they persist even if the query then fails.
            Call SaveSettings()
            Dim sqlCon As New SqlClient.SqlConnection
            Try
                Call LoadServer()
                Dim ConString As String = "Application Name=ObberenSMS;Database=" & oServ.DatabaseName & ";Server=" & oServ.ServerLocation & oServ.PortString & ";User ID=" & oServ.UserName & ";Password=" & oServ.Password & ";Connection Timeout=30"
                sqlCon = New SqlClient.SqlConnection(ConString)
                sqlCon.Open()
                ' Column and table names are put in brackets by QuoteName, while the filter text
                ' goes in as parameters. The only other SQL text added comes from GetOperatorN's
                ' fixed list.
                Dim sqlCommand = New SqlClient.SqlCommand("SELECT " & QuoteName(cboFieldName.Text) & ", " & QuoteName(cboFieldCompany.Text) & ", " & QuoteName(cboFieldCellphone.Text) & " FROM " & QuoteName(oServ.TableName), sqlCon)
                ' WHERE is added only if at least one filter is on. The trailing " AND" trim below
                ' uses the same test, so a query with no filters is never cut short.
                If chkFilter1.Checked = True Or chkFilter2.Checked = True Or chkFilter3.Checked = True Or chkFilter4.Checked = True Then
                    sqlCommand.CommandText &= " WHERE"
                End If
                If chkFilter1.Checked = True Then
                    ' Each filter appends " (column op @SQValueN) AND", for example " ([Town] =
                    ' @SQValue1) AND".
                    sqlCommand.CommandText &= " (" & QuoteName(cboFilter1.Text) & " " & GetOperator1() & " @SQValue1) AND"
                    sqlCommand.Parameters.AddWithValue("@SQValue1", txtFilter1.Text)
                End If
                If chkFilter2.Checked = True Then
                    sqlCommand.CommandText &= " (" & QuoteName(cboFilter2.Text) & " " & GetOperator2() & " @SQValue2) AND"
                    sqlCommand.Parameters.AddWithValue("@SQValue2", txtFilter2.Text)
                End If
                If chkFilter3.Checked = True Then
                    sqlCommand.CommandText &= " (" & QuoteName(cboFilter3.Text) & " " & GetOperator3() & " @SQValue3) AND"
                    sqlCommand.Parameters.AddWithValue("@SQValue3", txtFilter3.Text)
                End If
                If chkFilter4.Checked = True Then
                    sqlCommand.CommandText &= " (" & QuoteName(cboFilter4.Text) & " " & GetOperator4() & " @SQValue4) AND"
                    sqlCommand.Parameters.AddWithValue("@SQValue4", txtFilter4.Text)
                End If
                If chkFilter1.Checked = True Or chkFilter2.Checked = True Or chkFilter3.Checked = True Or chkFilter4.Checked = True Then
                    ' Removes the last 4 characters, i.e. the final " AND". For example "... WHERE
                    ' ([Town] = @SQValue1) AND" becomes "... WHERE ([Town] = @SQValue1)".
                    sqlCommand.CommandText = Mid(sqlCommand.CommandText, 1, Len(sqlCommand.CommandText) - 4)
                End If
                sqlCommand.CommandText &= " ORDER BY " & QuoteName(cboSortBy.Text)
                Using rdr As SqlDataReader = sqlCommand.ExecuteReader
                    While rdr.Read
                        Dim tempRow As Row = flxContacts.Rows.Add()
                        ' Grid columns 1 to 3 hold name, company and phone in the SELECT order. A
                        ' NULL database value becomes an empty string.
                        tempRow(1) = If(rdr.IsDBNull(0), "", CStr(rdr(0)))
                        tempRow(2) = If(rdr.IsDBNull(1), "", CStr(rdr(1)))
                        Dim tempPhone As String = mSysFunctions.StripCharsFromNumber(Trim(If(rdr.IsDBNull(2), "", CStr(rdr(2)))))
                        ' A number beginning with "27" has those two digits replaced by "0". For
                        ' example "27821234567" becomes "0821234567", which is 10 characters long
                        ' and so passes the length test in flxContacts_GridChanged.
                        If Mid(tempPhone, 1, 2) = "27" Then tempPhone = "0" & Mid(tempPhone, 3, Len(tempPhone))
                        tempRow(3) = tempPhone
                    End While
                    rdr.Close()
                End Using

            Catch ex As Exception
                Call ErrorDialog.Show(ex, Me)
            Finally
                If sqlCon.State <> ConnectionState.Closed Then
                    sqlCon.Close()
                End If
            End Try
        End If
    End Sub

#End Region

    ' ---------------------------------------------------------------- CHECKBOXES / COMBOBOX EVENTS
#Region "Checkboxes / ComboBox indexs"

    ''' <summary>
    ''' Enables a filter's field, operator and text controls only while its box is ticked. ClearForm
    ''' and RecallSettings also trigger these handlers when they set Checked.
    ''' </summary>
    Private Sub chkFilter1_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkFilter1.CheckedChanged
        cboFilter1.Enabled = chkFilter1.Checked
        cboOperator1.Enabled = chkFilter1.Checked
        txtFilter1.Enabled = chkFilter1.Checked
    End Sub

    Private Sub chkFilter2_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkFilter2.CheckedChanged
        cboFilter2.Enabled = chkFilter2.Checked
        cboOperator2.Enabled = chkFilter2.Checked
        txtFilter2.Enabled = chkFilter2.Checked
    End Sub

    Private Sub chkFilter3_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkFilter3.CheckedChanged
        cboFilter3.Enabled = chkFilter3.Checked
        cboOperator3.Enabled = chkFilter3.Checked
        txtFilter3.Enabled = chkFilter3.Checked
    End Sub

    Private Sub chkFilter4_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkFilter4.CheckedChanged
        cboFilter4.Enabled = chkFilter4.Checked
        cboOperator4.Enabled = chkFilter4.Checked
        txtFilter4.Enabled = chkFilter4.Checked
    End Sub

    ''' <summary>
    ''' Makes the sort column follow the name column.
    ''' </summary>
    Private Sub cboFieldName_SelectedValueChanged(sender As Object, e As System.EventArgs) Handles cboFieldName.SelectedValueChanged
        Try
            ' Copying the index works because both combos hold the same column list in the same
            ' order. A -1 clears the sort selection.
            cboSortBy.SelectedIndex = cboFieldName.SelectedIndex
        Catch ex As Exception
            Call ErrorDialog.Show(ex, Me)
        End Try
    End Sub

    Private Sub cboDatabase_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboDatabase.SelectedIndexChanged
        ' Lists loaded for the previous server would no longer match, so the form is cleared, and
        ' cmdSelectDB has to be run again.
        Call ClearForm()
    End Sub

#End Region

    Private Sub flxContacts_GridChanged(sender As Object, e As GridChangedEventArgs) Handles flxContacts.GridChanged
        Try
            For r As Integer = 1 To flxContacts.Rows.Count - 1
                ' Any row whose phone cell is not exactly 10 characters long, including an empty
                ' one, is unticked. For example "0821234567" can stay ticked, but "821234567"
                ' cannot.
                If Len(flxContacts(r, 3)) <> 10 Then
                    flxContacts(r, 0) = False
                End If
            Next
        Catch ex As Exception
            Call ErrorDialog.Show(ex, Me)
        End Try
        ' Runs after the unticking, so OK_Button reflects only rows that passed the length check.
        Call GoodToGo()
    End Sub

    ' ---------------------------------------------------------------------- FUNCTIONS
#Region "Functions"

    ''' <summary>
    ''' Fills cboDatabase with the ServerName of each stored entry. LoadServer and SaveSettings
    ''' later match entries by this text, not by index.
    ''' </summary>
    Private Sub LoadTheForm()
        Try
            cboDatabase.Items.Clear()
            Dim oServerSetDBSMS As New clServerSetDBSMS(clServerSetDBSMS.ObberenApplication.SMSTerminal)
            For Each oSD As clServerSetDB In oServerSetDBSMS
                cboDatabase.Items.Add(oSD.ServerName)
            Next
            oServerSetDBSMS = Nothing
        Catch ex As Exception
            Call ErrorDialog.Show(ex, Me)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the form to its pre-selection state: groups disabled, filters off, every column list
    ''' emptied and the grid reduced to its header row.
    ''' </summary>
    Private Sub ClearForm()
        gbxData.Enabled = False
        gbxFilters.Enabled = False
        ' Unticking fires the chkFilterN handlers, which disable each filter's controls.
        chkFilter1.Checked = False
        chkFilter2.Checked = False
        chkFilter3.Checked = False
        chkFilter4.Checked = False
        cboFilter1.Items.Clear()
        cboFilter2.Items.Clear()
        cboFilter3.Items.Clear()
        cboFilter4.Items.Clear()
        ' Selecting index 0 requires each operator list to hold at least one item, because
        ' WinForms throws on an out-of-range index. The error is not caught here.
        cboOperator1.SelectedIndex = 0
        cboOperator2.SelectedIndex = 0
        cboOperator3.SelectedIndex = 0
        cboOperator4.SelectedIndex = 0
        txtFilter1.Clear()
        txtFilter2.Clear()
        txtFilter3.Clear()
        txtFilter4.Clear()
        cboFieldCellphone.Items.Clear()
        cboFieldCompany.Items.Clear()
        cboFieldName.Items.Clear()
        cboSortBy.Items.Clear()
        flxContacts.Rows.Count = 1
        chkSelectAll.Checked = False
        ' The lists are cleared above, and this also blanks any typed text left in the combos.
        cboFilter1.Text = ""
        cboFilter2.Text = ""
        cboFilter3.Text = ""
        cboFilter4.Text = ""
        cboFieldCellphone.Text = ""
        cboFieldCompany.Text = ""
        cboFieldName.Text = ""
        cboSortBy.Text = ""
    End Sub

    ''' <summary>
    ''' Copies the saved choices from oServ back into the controls. It relies on LoadServer having
    ''' just filled oServ and on the column lists being loaded.
    ''' </summary>
    Private Sub RecallSettings()
        Try
            If cboDatabase.SelectedIndex >= 0 Then
                chkFilter1.Checked = oServ.mFilter1Checked
                chkFilter2.Checked = oServ.mFilter2Checked
                chkFilter3.Checked = oServ.mFilter3Checked
                chkFilter4.Checked = oServ.mFilter4Checked
                ' A filter's operator, text and field are restored only if that filter was saved
                ' as ticked.
                If chkFilter1.Checked = True Then
                    ' A saved operator index outside the list's range throws, and the Catch below
                    ' reports it.
                    cboOperator1.SelectedIndex = oServ.mOperator1
                    txtFilter1.Text = oServ.mFiltText1
                    ' FindStringExact returns -1 when the saved column no longer exists, which
                    ' leaves the combo with nothing selected.
                    cboFilter1.SelectedIndex = cboFilter1.FindStringExact(oServ.mField1)
                End If
                If chkFilter2.Checked = True Then
                    cboOperator2.SelectedIndex = oServ.mOperator2
                    txtFilter2.Text = oServ.mFiltText2
                    cboFilter2.SelectedIndex = cboFilter2.FindStringExact(oServ.mField2)
                End If
                If chkFilter3.Checked = True Then
                    cboOperator3.SelectedIndex = oServ.mOperator3
                    txtFilter3.Text = oServ.mFiltText3
                    cboFilter3.SelectedIndex = cboFilter3.FindStringExact(oServ.mField3)
                End If
                If chkFilter4.Checked = True Then
                    cboOperator4.SelectedIndex = oServ.mOperator4
                    txtFilter4.Text = oServ.mFiltText4
                    cboFilter4.SelectedIndex = cboFilter4.FindStringExact(oServ.mField4)
                End If
                ' Setting the name field fires cboFieldName_SelectedValueChanged, which overwrites
                ' cboSortBy. The saved sort column is therefore applied afterwards so that it
                ' takes effect.
                cboFieldName.SelectedIndex = cboFieldName.FindStringExact(oServ.mNameField)
                cboFieldCellphone.SelectedIndex = cboFieldCellphone.FindStringExact(oServ.mCellField)
                cboSortBy.SelectedIndex = cboSortBy.FindStringExact(oServ.mSortField)
                cboFieldCompany.SelectedIndex = cboFieldCompany.FindStringExact(oServ.mCompanyField)

            End If
        Catch ex As Exception
            Call ErrorDialog.Show(ex, Me)
        End Try
    End Sub

    ''' <summary>
    ''' OK is enabled only while at least one data row is ticked, so with no data rows it is
    ''' disabled.
    ''' </summary>
    Private Sub GoodToGo()
        OK_Button.Enabled = False
        For r As Integer = 1 To flxContacts.Rows.Count - 1
            ' An empty tick cell converts to False, so such a row never enables OK_Button.
            If CBool(flxContacts(r, 0)) Then
                OK_Button.Enabled = True
                Exit For
            Else
                OK_Button.Enabled = False
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the current filter, mapping and sort choices into each stored entry whose ServerName
    ''' matches cboDatabase.Text, then saves the collection. oServ itself is not updated here.
    ''' </summary>
    Private Sub SaveSettings()
        Try
            If cboDatabase.SelectedIndex >= 0 Then
                ' A fresh settings collection is read, and it is saved by its own SaveSettings
                ' call.
                Dim oSMSDBSet As New clServerSetDBSMS(clServerSetDBSMS.ObberenApplication.SMSTerminal)
                For Each oServerSet As clServerSetDB In oSMSDBSet
                    If oServerSet.ServerName = cboDatabase.Text Then
                        oServerSet.mFilter1Checked = chkFilter1.Checked
                        oServerSet.mFilter2Checked = chkFilter2.Checked
                        oServerSet.mFilter3Checked = chkFilter3.Checked
                        oServerSet.mFilter4Checked = chkFilter4.Checked
                        oServerSet.mField1 = cboFilter1.Text
                        oServerSet.mField2 = cboFilter2.Text
                        oServerSet.mField3 = cboFilter3.Text
                        oServerSet.mField4 = cboFilter4.Text
                        ' Operators are stored as list indexes, while fields are stored as column
                        ' names.
                        oServerSet.mOperator1 = cboOperator1.SelectedIndex
                        oServerSet.mOperator2 = cboOperator2.SelectedIndex
                        oServerSet.mOperator3 = cboOperator3.SelectedIndex
                        oServerSet.mOperator4 = cboOperator4.SelectedIndex
                        oServerSet.mFiltText1 = txtFilter1.Text
                        oServerSet.mFiltText2 = txtFilter2.Text
                        oServerSet.mFiltText3 = txtFilter3.Text
                        oServerSet.mFiltText4 = txtFilter4.Text
                        oServerSet.mNameField = cboFieldName.Text
                        oServerSet.mCellField = cboFieldCellphone.Text
                        oServerSet.mSortField = cboSortBy.Text
                        oServerSet.mCompanyField = cboFieldCompany.Text
                        ' Runs once per matching entry, inside the loop.
                        oSMSDBSet.SaveSettings()
                    End If
                Next
            End If
        Catch ex As Exception
            Call ErrorDialog.Show(ex, Me)
        End Try
    End Sub

    ''' <summary>
    ''' Maps the operator list position to SQL: 0 is "=", 1 is "&lt;&gt;", 2 is "&lt;" and 3 is
    ''' "&gt;". Any other index, including -1 for no selection, falls back to "=".
    ''' </summary>
    Private Function GetOperator1() As String
        Select Case cboOperator1.SelectedIndex
            Case 0
                Return "="
            Case 1
                Return "<>"
            Case 2
                Return "<"
            Case 3
                Return ">"
            Case Else
                Return "="
        End Select
    End Function
    ''' <summary>
    ''' Same mapping as GetOperator1, applied to cboOperator2.
    ''' </summary>
    Private Function GetOperator2() As String
        Select Case cboOperator2.SelectedIndex
            Case 0
                Return "="
            Case 1
                Return "<>"
            Case 2
                Return "<"
            Case 3
                Return ">"
            Case Else
                Return "="
        End Select
    End Function
    ''' <summary>
    ''' Same mapping as GetOperator1, applied to cboOperator3.
    ''' </summary>
    Private Function GetOperator3() As String
        Select Case cboOperator3.SelectedIndex
            Case 0
                Return "="
            Case 1
                Return "<>"
            Case 2
                Return "<"
            Case 3
                Return ">"
            Case Else
                Return "="
        End Select
    End Function
    ''' <summary>
    ''' Same mapping as GetOperator1, applied to cboOperator4.
    ''' </summary>
    Private Function GetOperator4() As String
        Select Case cboOperator4.SelectedIndex
            Case 0
                Return "="
            Case 1
                Return "<>"
            Case 2
                Return "<"
            Case 3
                Return ">"
            Case Else
                Return "="
        End Select
    End Function

    ''' <summary>
    ''' Wraps an identifier in square brackets and doubles any "]" inside it. For example "a]b"
    ''' becomes "[a]]b]", so the name cannot end the bracketed identifier early.
    ''' </summary>
    Private Function QuoteName(ByVal name As String) As String
        Return "[" & Replace(name, "]", "]]") & "]"
    End Function

    ''' <summary>
    ''' Copies the connection details and saved choices of the stored entry whose ServerName equals
    ''' cboDatabase.Text into oServ. If several entries match, the last one wins. If none matches,
    ''' oServ keeps whatever it held before.
    ''' </summary>
    Private Sub LoadServer()
        Dim oSMSDBSet As New clServerSetDBSMS(clServerSetDBSMS.ObberenApplication.SMSTerminal)
        For Each oSD As clServerSetDB In oSMSDBSet
            If oSD.ServerName = cboDatabase.Text Then
                oServ.ServerName = oSD.ServerName
                oServ.ServerLocation = oSD.ServerLocation
                oServ.UserName = oSD.UserName
                oServ.Password = oSD.Password
                oServ.DatabaseName = oSD.DatabaseName
                oServ.TableName = oSD.TableName
                oServ.Port = oSD.Port
                oServ.mFilter1Checked = oSD.mFilter1Checked
                oServ.mFilter2Checked = oSD.mFilter2Checked
                oServ.mFilter3Checked = oSD.mFilter3Checked
                oServ.mFilter4Checked = oSD.mFilter4Checked
                oServ.mField1 = oSD.mField1
                oServ.mField2 = oSD.mField2
                oServ.mField3 = oSD.mField3
                oServ.mField4 = oSD.mField4
                oServ.mOperator1 = oSD.mOperator1
                oServ.mOperator2 = oSD.mOperator2
                oServ.mOperator3 = oSD.mOperator3
                oServ.mOperator4 = oSD.mOperator4
                oServ.mFiltText1 = oSD.mFiltText1
                oServ.mFiltText2 = oSD.mFiltText2
                oServ.mFiltText3 = oSD.mFiltText3
                oServ.mFiltText4 = oSD.mFiltText4
                oServ.mNameField = oSD.mNameField
                oServ.mCellField = oSD.mCellField
                oServ.mSortField = oSD.mSortField
                oServ.mCompanyField = oSD.mCompanyField
            End If
        Next
        oSMSDBSet = Nothing
    End Sub

#End Region

End Class

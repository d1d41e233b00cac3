' Fetches SMS replies from the SMSGATE service into a grid and lets the user reply to a selected
' number or export the grid to Excel. When the filter combo is on its first entry, the fetch
' passes the stored last reply ID and shows only replies with a higher SendID. Otherwise it passes
' 0 and shows every row. After each fetch that returns rows, the largest SendID collected in
' clSMSReplies is saved back to the server settings, so the next new-only fetch continues from
' there.
Option Strict On

Public Class frmSMSReplies

    Private Sub frmSMSReplies_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Index 0 is the new-only mode that btnGetNow_Click checks both for the request and for
        ' filtering rows.
        cboFindReplies.SelectedIndex = 0
    End Sub

    Private Sub btnGetNow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGetNow.Click
        Dim bProcess As Boolean = True
        Try
            Dim DsReplies As DataSet
            Dim drSMS As DataTableReader
            Dim clSMSReplies As New clSMSReplies
            Dim SMS As New SMSGATE.SendSMS
            Dim ServerSettings As New Obberen.Common.Settings.clServerSetSMS
            ' IIf evaluates both branches, so LastReplyID is read even when 0 is sent.
            DsReplies = SMS.RepliesDataset(ServerSettings.UserName, _
                                           ServerSettings.Password, _
                                           CLng(IIf(cboFindReplies.SelectedIndex = 0, _
                                                    ServerSettings.LastReplyID, 0)))
            drSMS = DsReplies.CreateDataReader()

            'clear replies grid
            flxReplies.Rows.Count = 1
            'loop through new replies and add to grid
            If drSMS.HasRows Then
                While drSMS.Read()
                    Dim SmsReply As New clSMSReply
                    ' A null or non-integer SendID becomes 0, so with a non-negative last ID that
                    ' row is hidden in new-only mode.
                    If Not (drSMS.IsDBNull(0)) Then
                        Try
                            SmsReply.SendID = CInt(drSMS(0))
                        Catch ex As Exception
                            SmsReply.SendID = 0
                        End Try
                    Else
                        SmsReply.SendID = 0
                    End If
                    SmsReply.CellNumber = CStr(drSMS(2))
                    'Change SMS format
                    If Mid(SmsReply.CellNumber, 1, 2) = "27" Then
                        ' A leading 27 is swapped for 0, e.g. 27821234567 becomes 0821234567.
                        SmsReply.CellNumber = Mid(SmsReply.CellNumber, 3, Len(SmsReply.CellNumber))
                        SmsReply.CellNumber = "0" + SmsReply.CellNumber
                    End If
                    ' Column 3 holds the reply and column 5 the original message; the combined
                    ' text is cut to 2000 characters.
                    Dim rplyMessage As String = CStr(drSMS(3))
                    rplyMessage &= "  ORIG MESSAGE: " & CStr(drSMS(5))
                    rplyMessage = Mid(rplyMessage, 1, 2000)
                    SmsReply.Message = rplyMessage
                    SmsReply.RecdDate = CType(drSMS(7), Date)
                    ' Column 4 is cut to 50 characters.
                    SmsReply.CustID = CType(drSMS(4), String)
                    SmsReply.CustID = Mid(SmsReply.CustID, 1, 50)

                    ' Every row is collected, including hidden ones, so the saved largest ID
                    ' covers the whole result.
                    clSMSReplies.Add(SmsReply)

                    'filter new replys if programmed to only show new
                    If cboFindReplies.SelectedIndex = 0 Then
                        ' bProcess starts True and changes only here, so in the other mode every
                        ' row is shown.
                        If SmsReply.SendID > ServerSettings.LastReplyID Then
                            bProcess = True
                        Else
                            bProcess = False
                        End If
                    End If
                    'add to grid
                    If bProcess Then
                        With flxReplies.Rows.Add()
                            .Item(0) = SmsReply.RecdDate
                            .Item(1) = SmsReply.CellNumber
                            ' The grid shows columns 5 and 3 as they are, not the combined,
                            ' truncated message.
                            .Item(2) = drSMS(5)
                            .Item(3) = drSMS(3)
                        End With
                    End If
                End While

                ' This runs only when rows came back, so an empty result keeps the stored ID. The
                ' settings are saved only when the ID changes.
                If ServerSettings.LastReplyID <> clSMSReplies.GetLargestReplyID Then
                    'set last reply sendid
                    ServerSettings.LastReplyID = clSMSReplies.GetLargestReplyID
                    ServerSettings.SaveSettings()
                End If

            End If ' Check for new replies

            ServerSettings = Nothing
        Catch ex As Exception
            ErrorDialog.Show(ex, Me)
        End Try
    End Sub

    Private Sub btnSendReply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSendReply.Click
        ' Row 0 is the fixed header, so a count of 1 means there are no replies.
        If flxReplies.Rows.Count <= 1 Then
            Exit Sub
        End If
        Try
            Dim frmMSG As New frmSMSMessages
            ' Column 1 of the selected row holds the reformatted cell number.
            frmMSG.lstRecipients.Items.Add(CStr(flxReplies.Item(flxReplies.RowSel, 1)))
            frmMSG.Show()
        Catch ex As Exception
            ErrorDialog.Show(ex, Me)
        End Try

    End Sub

    Private Sub btnExportToExcel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExportToExcel.Click
        If flxReplies.Rows.Count <= 1 Then
            Exit Sub
        End If
        Try
            'default file name
            sfdExcel.FileName = Me.Text & ".xls"
            ' Cancelling the dialog leaves without writing a file.
            If sfdExcel.ShowDialog(Me) <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
            Dim FileName As String = sfdExcel.FileName
            If Len(FileName) = 0 Then Exit Sub
            ' The form caption becomes the sheet name. Header cells are included and hidden rows
            ' or columns are skipped.
            flxReplies.SaveExcel(FileName, _
                                      Text, _
                                      C1.Win.C1FlexGrid.FileFlags.IncludeFixedCells Or _
                                      C1.Win.C1FlexGrid.FileFlags.VisibleOnly)
        Catch ex As Exception
            ErrorDialog.Show(ex, Me)
        End Try
    End Sub
End Class

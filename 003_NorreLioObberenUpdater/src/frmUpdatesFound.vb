Public Partial Class frmUpdatesFound

    Private Sub lnkSaveToFile_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSaveToFile.LinkClicked
        Try
            Dim result As DialogResult = rtfSave.ShowDialog(Me)
            If result = Windows.Forms.DialogResult.OK Then
                ' A zero length counts as False, so an empty file name skips the save.
                If Len(rtfSave.FileName) Then
                    ' With no stream type given, the history is written as RTF.
                    rtfAllHistory.SaveFile(rtfSave.FileName)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error saving file. Error: " & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class

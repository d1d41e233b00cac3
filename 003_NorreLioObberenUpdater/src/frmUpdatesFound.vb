Public Partial Class frmUpdatesFound

    ''' <summary>
    ''' Lets the user save the full history text to a file, showing any failure in an error box.
    ''' </summary>
    Private Sub lnkSaveToFile_LinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSaveToFile.LinkClicked
        Try
            If rtfSave.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                ' Len returns zero for an empty name, which counts as False and skips the save.
                If Len(rtfSave.FileName) Then
                    ' This overload writes the contents in RTF format.
                    rtfAllHistory.SaveFile(rtfSave.FileName)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Error saving file. Error: " & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class

''' <summary>
''' Shows what clSMSGateway.uCheckCredits returns in the credits label; the wait cursor set before
''' the call is reset in Finally, even after an error dialog.
''' </summary>
Public Class frmSMSCreditsCheck

    Private Sub cmdCheckNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheckNow.Click
        Try
            Cursor.Current = Cursors.WaitCursor

            Dim ClGateway As New clSMSGateway
            lblCredits.Text = ClGateway.uCheckCredits
        Catch ex As Exception
            ErrorDialog.Show(ex, Me)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
End Class

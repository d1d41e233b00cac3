''' <summary>
''' Modal dialog in which the user picks a column in a grid: each selection change copies the
''' selected column index into a label and enables OK only when the grid has rows beyond the header.
''' OK and Cancel just set the DialogResult for the caller.
''' </summary>
Public Class frmSMSExcel

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub flxExcel_AfterSelChange(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.RangeEventArgs) Handles flxExcel.AfterSelChange
        ' A count of 1 means only the header row remains, so there is nothing to import.
        If flxExcel.Rows.Count = 1 Then
            OK_Button.Enabled = False
        Else
            Try
                lblColumn.Text = flxExcel.ColSel
                OK_Button.Enabled = True
            Catch
                OK_Button.Enabled = False
                lblColumn.Text = "0"
            End Try
        End If
    End Sub
End Class

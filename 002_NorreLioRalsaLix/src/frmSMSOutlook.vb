''' <summary>
''' Keeps the OK button enabled only while some contact row is ticked in the grid's first column,
''' and rechecks this after any grid change or after the select-all box sets every row.
''' </summary>
Public Class frmSMSOutlook

    Private Sub flxContacts_GridChanged(ByVal sender As Object, ByVal e As C1.Win.C1FlexGrid.GridChangedEventArgs) Handles flxContacts.GridChanged
        GoodToGo()
    End Sub

    Private Sub GoodToGo()
        ' Starts at row 1 to skip the header row; if there are no data rows, cmdOk keeps whatever
        ' state it already had.
        For r As Integer = 1 To flxContacts.Rows.Count - 1
            If CBool(flxContacts.Item(r, 0)) Then
                cmdOk.Enabled = True
                Exit Sub
            Else
                cmdOk.Enabled = False
            End If
        Next
    End Sub

    Private Sub chkSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged
        For r As Integer = 1 To flxContacts.Rows.Count - 1
            flxContacts.Item(r, 0) = chkSelectAll.Checked
        Next
        GoodToGo()
    End Sub
End Class

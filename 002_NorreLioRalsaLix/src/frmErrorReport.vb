Imports NorreLio.Obberen.Common.Settings

''' <summary>
''' Asks what goes with an error report (frmErrorDialog's Report): the product key and a contact
''' e-mail address. Starts from, and on OK saves, the choices kept for the SMS edition.
''' </summary>
Public Class frmErrorReport

    Private Sub frmErrorReport_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oSet As New clGlobalSet(clGlobalSet.ObberenApplication.SMS2012)
        chkSendKey.Checked = oSet.ErrorSendProductKey
        txtEmail.Text = oSet.ErrorContactEmail
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim oSet As New clGlobalSet(clGlobalSet.ObberenApplication.SMS2012)
        oSet.ErrorSendProductKey = chkSendKey.Checked
        oSet.ErrorContactMe = Len(Trim(txtEmail.Text)) > 0
        oSet.ErrorContactEmail = Trim(txtEmail.Text)
        Try
            oSet.SaveSettings()
        Catch
        End Try
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class

Imports NorreLio.Obberen.Common.Settings

''' <summary>
''' The program's main window: opens a new message, the replies, the credits check, About and
''' the updater, and keeps its size and window state in the SMS edition's global settings.
''' </summary>
Public Class frmMain

    ''' <summary>
    ''' The window's saved width, height and state come from a fresh SMS edition settings object, so
    ''' the values stored by FormClosing come back here on the next start.
    ''' </summary>
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oSet As New clGlobalSet(clGlobalSet.ObberenApplication.SMS2012)
        ' The size is set while the form is still in the normal state, so it becomes the size a
        ' maximized window returns to when it is restored.
        Me.Size = New Size(oSet.MainWidth, oSet.MainHeight)
        ' 0 normal, 1 minimized, 2 maximized: the values of FormWindowState.
        Me.WindowState = CType(oSet.MainState, FormWindowState)
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim oSet As New clGlobalSet(clGlobalSet.ObberenApplication.SMS2012)
        ' For a minimized or maximized window, Bounds is the current screen rectangle, while
        ' RestoreBounds holds the normal one. A window maximized over an 800 by 600 normal size
        ' therefore saves 800 by 600 and state 2.
        Dim rBounds As Rectangle = If(Me.WindowState = FormWindowState.Normal, Me.Bounds, Me.RestoreBounds)
        oSet.MainWidth = rBounds.Width
        oSet.MainHeight = rBounds.Height
        ' A window closed while minimized stores 1, so the next Load opens it minimized.
        oSet.MainState = CInt(Me.WindowState)
        Try
            oSet.SaveSettings()
        Catch ex As Exception
            ' The close is not cancelled, so the window still closes after the error is shown.
            mSystemVariables.ErrorDialog.Show(ex, Me)
        End Try
    End Sub

    Private Sub btnNewMessage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNewMessage.Click
        ' Show(Me) is modeless with this window as owner, and each click opens another window.
        Dim frm As New frmSMSMessages
        frm.Show(Me)
    End Sub

    Private Sub btnReplies_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReplies.Click
        Dim frm As New frmSMSReplies
        frm.Show(Me)
    End Sub

    Private Sub btnCredits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCredits.Click
        ' A form shown with ShowDialog is not disposed when it closes, which is why Using is
        ' needed here.
        Using frm As New frmSMSCreditsCheck
            frm.ShowDialog(Me)
        End Using
    End Sub

    Private Sub btnUpdates_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUpdates.Click
        ' The updater beside this program: product, installed build, installed database version.
        Try
            ' The three values are separated by single spaces in the order the updater's Main
            ' reads them. The updater must sit in the startup folder, and a missing file throws
            ' into the Catch below.
            Process.Start(IO.Path.Combine(Application.StartupPath, "ObberenUpdater.exe"), CInt(CalneroProductNumber.SMS) & " " & My.Application.Info.Version.Build & " " & NorreLio.Obberen.Common.Database.clDBOpts.DatabaseVersionSMS)
        Catch ex As Exception
            mSystemVariables.ErrorDialog.Show(ex, Me)
        End Try
    End Sub

    Private Sub btnAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAbout.Click
        Using frm As New frmSplashAbout
            frm.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Close raises FormClosing, so this path also saves the window settings.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

End Class

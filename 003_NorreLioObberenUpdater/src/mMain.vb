''' <summary>
''' The updater's start. Command line: product number (mEnums.CalneroProductNumber), installed build,
''' installed database version. Asks the vendor's service for the newest release of that product,
''' shows it in frmUpdatesFound and delivers it as the user chooses.
''' </summary>
Public Module mMain

    ''' <summary>
    ''' The three arguments arrive from the main program's Updates button as product number, build
    ''' and database version.
    ''' </summary>
    Public Sub Main(ByVal args() As String)
        ' Fewer than three arguments only shows the usage text. Any arguments after the third are
        ' ignored.
        If args.Length < 3 Then
            MessageBox.Show("Usage: ObberenUpdater.exe <product number> <installed build> <installed database version>", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' Each argument goes through CInt, so all three must be numeric text.
        Dim product As Integer = CInt(args(0)), build As Integer = CInt(args(1)), dbVersion As Integer = CInt(args(2))
        Dim svc As New MelleMex.SyreRex2012
        Dim upd As MelleMex.clUpdate
        Try
            ' The release year 2012 is fixed. The product number and installed build go out as
            ' Product and BuildOn.
            upd = svc.UpdatesCheck(mSyreRex.CalneroVal, mSyreRex.CalneroVal2, 2012, product, build)
        Catch ex As Exception
            MessageBox.Show("Error checking for updates. Error: " & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try
        If Not upd.UpdateAvailable Then
            MessageBox.Show("No update is available: you have the latest version.", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Using frm As New frmUpdatesFound
            frm.lblYourSoftware.Text = CStr(build)
            frm.lblCurrentSoftware.Text = upd.Build & " (" & upd.BuildString & ")"
            ' Only a higher build counts as newer: with 310 installed and 325 offered this shows
            ' Yes, and with 325 installed it shows No.
            frm.lblSoftUpReg.Text = If(upd.Build > build, "Yes", "No")
            frm.lblYourDatabase.Text = CStr(dbVersion)
            frm.lblCurrentDatabase.Text = CStr(upd.DBVersion)
            frm.lblDBUpReg.Text = If(upd.DBVersion <> dbVersion, "Yes", "No")
            frm.lblDBUpWarning.Text = "This update upgrades your database to version " & upd.DBVersion & ": back up your data before you install it."
            ' Any difference in database version shows the backup warning, not only a higher one.
            frm.lblDBUpWarning.Visible = upd.DBVersion <> dbVersion
            frm.lblDatePublished.Text = upd.DatePublished.ToLongDateString()
            frm.txtNotes.Text = upd.Notes
            ' The box gets its handle before its text: under Mono, a handle made later over mixed fonts throws.
            If upd.VersionHistory IsNot Nothing AndAlso frm.rtfAllHistory.Handle <> IntPtr.Zero Then frm.rtfAllHistory.LoadFile(New IO.MemoryStream(upd.VersionHistory), RichTextBoxStreamType.RichText)
            ' Automatic delivery can be chosen only when the service allows it. Otherwise
            ' Download, which saves to the desktop, starts checked.
            frm.optAutomatic.Enabled = upd.CanAutoUpdate
            frm.optAutomatic.Checked = upd.CanAutoUpdate
            frm.optDownload.Checked = Not upd.CanAutoUpdate
            ' Anything but OK ends the updater without downloading.
            If frm.ShowDialog() <> DialogResult.OK Then Return

            ' FileLocation may be a full address or one relative to the service's.
            Dim source As New Uri(New Uri(svc.Url), upd.FileLocation)
            ' The file name is the last segment of the address path, so a path ending in
            ' files/update.exe saves as update.exe.
            Dim target As String = IO.Path.GetFileName(source.LocalPath)
            If frm.optDownload.Checked Then
                Dim desktop As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
                ' CreateDirectory does nothing when the folder already exists.
                IO.Directory.CreateDirectory(desktop)
                target = IO.Path.Combine(desktop, target)
            ElseIf frm.optCustomDownload.Checked Then
                Using dlg As New SaveFileDialog
                    dlg.FileName = target
                    dlg.Title = "Save the update as..."
                    ' Cancelling the save dialog ends the updater with nothing downloaded.
                    If dlg.ShowDialog() <> DialogResult.OK Then Return
                    target = dlg.FileName
                End Using
            Else
                ' Automatic delivery stores the file in the temporary folder and then runs it from
                ' there.
                target = IO.Path.Combine(IO.Path.GetTempPath(), target)
            End If
            Try
                Using wc As New Net.WebClient
                    wc.DownloadFile(source, target)
                End Using
                If frm.optAutomatic.Checked Then
                    ' Process.Start hands the downloaded file to the shell, which runs or opens
                    ' it.
                    Process.Start(target)
                Else
                    MessageBox.Show("The update was saved to " & target, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                ' Both download and start failures land here, with the target path in the message.
                MessageBox.Show("Error delivering the update to " & target & ". Error: " & ex.Message, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
    End Sub
End Module

' Fills an About dialog when it loads. The title and name come from the application's product name
' and the version from PL_ProductVersion. A list view gets the file version and last write date of
' three files in the startup folder. Each row must already exist with at least three subitems,
' because rows 0 to 2 are addressed by index. The link labels pass their text to the shell: the
' web link as it stands, and the two mail links with a mailto: prefix.
#Region " Option Statements "

Option Explicit On
Option Strict On

#End Region

#Region " Imports "

Imports System.Data.SqlClient
Imports System.IO

#End Region

Public Class frmSplashAbout

#Region " Form Load / Unload "

    Private Sub frmAbout_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '****************************
        'Setup form title and details
        '****************************
        Me.Text = "About " & Application.ProductName
        lblName.Text = Application.ProductName
        lblVersion.Text = PL_ProductVersion
        lblDataVersion.Text = CStr(1043)

        '********************
        'Setup library info
        '********************
        Try
            ' Each of the three blocks checks that the file exists, reads its version resource and
            ' shows the last write time in short date format. A missing file leaves its row as it
            ' is. An exception ends the whole block, so any later rows keep their designer text.
            Dim fst_FileInfo As System.IO.FileInfo
            fst_FileInfo = New System.IO.FileInfo(Application.StartupPath & "\PallComLibDB.dll")
            Dim lvi_Item As ListViewItem
            lvi_Item = lvwLib.Items.Item(0)
            If fst_FileInfo.Exists Then
                Dim oFileVersionInfo As System.Diagnostics.FileVersionInfo
                oFileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(Application.StartupPath & "\PallComLibDB.dll")
                lvi_Item.SubItems.Item(1).Text = oFileVersionInfo.FileMajorPart & "." & oFileVersionInfo.FileMinorPart & "." & oFileVersionInfo.FileBuildPart
                lvi_Item.SubItems.Item(2).Text = Format(fst_FileInfo.LastWriteTime, "SHORT DATE")
            End If
            fst_FileInfo = New System.IO.FileInfo(Application.StartupPath & "\PallComLibSt.dll")
            lvi_Item = lvwLib.Items.Item(1)
            If fst_FileInfo.Exists Then
                Dim oFileVersionInfo As System.Diagnostics.FileVersionInfo
                oFileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(Application.StartupPath & "\PallComLibSt.dll")
                lvi_Item.SubItems.Item(1).Text = oFileVersionInfo.FileMajorPart & "." & oFileVersionInfo.FileMinorPart & "." & oFileVersionInfo.FileBuildPart
                lvi_Item.SubItems.Item(2).Text = Format(fst_FileInfo.LastWriteTime, "SHORT DATE")
            End If
            fst_FileInfo = New System.IO.FileInfo(Application.StartupPath & "\ObberenUpdater.exe")
            lvi_Item = lvwLib.Items.Item(2)
            If fst_FileInfo.Exists Then
                Dim oFileVersionInfo As System.Diagnostics.FileVersionInfo
                oFileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(Application.StartupPath & "\ObberenUpdater.exe")
                lvi_Item.SubItems.Item(1).Text = oFileVersionInfo.FileMajorPart & "." & oFileVersionInfo.FileMinorPart & "." & oFileVersionInfo.FileBuildPart
                lvi_Item.SubItems.Item(2).Text = Format(fst_FileInfo.LastWriteTime, "SHORT DATE")
            End If
        Catch
        End Try
    End Sub

#End Region

#Region " Website Link Management "

    Private Sub lnkWeb_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkWeb.LinkClicked
        Try
            ' Process.Start with a URL or mailto string opens the default handler. Any failure is
            ' caught, so the click just does nothing.
            Process.Start(lnkWeb.Text)
        Catch
        End Try
    End Sub
    Private Sub lnkSales_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSales.LinkClicked
        Try
            ' Prefixing mailto: makes the label text act as the recipient address.
            Process.Start("mailto:" & lnkSales.Text)
        Catch
        End Try
    End Sub
    Private Sub lnkSupport_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSupport.LinkClicked
        Try
            Process.Start("mailto:" & lnkSupport.Text)
        Catch
        End Try
    End Sub

#End Region

End Class

Imports System.IO
Imports System.Environment

''' <summary>
''' The SMS gateway account: one user name and password, and the ID of the last reply fetched.
''' Kept like the other server settings in the shared folder (SMSServSet12.xml), with the
''' credentials encrypted with the Ownership text.
''' </summary>
Public Class clServerSetSMS

    '================================================================================
    'Declarations and Properties
    '================================================================================

    'Private Declarations
    Private Const Ownership As String = "Obberen Accounting (c) 2012 NorreLio - All Rights Reserved"
    Private FolderLocation As String = GetFolderPath(SpecialFolder.CommonApplicationData) & "\Obberen\"
    Private SMSServerSet As String = GetFolderPath(SpecialFolder.CommonApplicationData) & "\Obberen\SMSServSet12.xml"

    Public UserName As String = ""
    Public Password As String = ""
    Public LastReplyID As Long = 0

    '================================================================================
    'Methods
    '================================================================================
    Public Sub New()
        ' As in clServerSetIndividual: a missing file gives blanks, a credential that does not
        ' decrypt loads blank, and an unreadable file throws to the caller.
        If New FileInfo(SMSServerSet).Exists Then
            Dim oEnc As New clEncryption
            Dim ds As New dsServerSetSMS
            ds.ReadXml(SMSServerSet, XmlReadMode.IgnoreSchema)
            If ds.tblServerSetSMS.Rows.Count > 0 Then
                Dim dr As dsServerSetSMS.tblServerSetSMSRow = ds.tblServerSetSMS.Rows(0)
                If Not dr.IsUserNameNull Then
                    Try
                        UserName = oEnc.uDecryptString(dr.UserName, Ownership)
                    Catch ex As Exception
                        UserName = ""
                    End Try
                End If
                If Not dr.IsPasswordNull Then
                    Try
                        Password = oEnc.uDecryptString(dr.Password, Ownership)
                    Catch ex As Exception
                        Password = ""
                    End Try
                End If
                If Not dr.IsLastReplyIDNull Then LastReplyID = dr.LastReplyID
            End If
        End If
    End Sub

    Public Sub SaveSettings()
        Dim ds As New dsServerSetSMS
        Dim oEnc As New clEncryption
        Dim dr As dsServerSetSMS.tblServerSetSMSRow = ds.tblServerSetSMS.NewtblServerSetSMSRow
        dr.UserName = oEnc.uEncryptString(UserName, Ownership)
        dr.Password = oEnc.uEncryptString(Password, Ownership)
        dr.LastReplyID = LastReplyID
        ds.tblServerSetSMS.AddtblServerSetSMSRow(dr)
        If Not Directory.Exists(FolderLocation) Then
            Directory.CreateDirectory(FolderLocation)
        End If
        ds.WriteXml(SMSServerSet, System.Data.XmlWriteMode.IgnoreSchema)
    End Sub

End Class

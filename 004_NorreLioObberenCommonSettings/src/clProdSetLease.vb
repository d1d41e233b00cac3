Imports System.IO

''' <summary>
''' The part of clProdSet that reads the lease record and clears the registration.
''' </summary>
Partial Public Class clProdSet

    ''' <summary>
    ''' Reads what SavePRODLease writes (Business and Enterprise only): the product ID, the date of
    ''' the last lease check and the lease error count, each decrypted with the lease GUID, and the
    ''' date and count each checked against their SHA-512 chain. A missing, foreign or changed
    ''' record counts as never checked, so a lease licence must be checked with the service again.
    ''' </summary>
    Private Sub GetPRODLease()
        Dim CalneroFilePath As String = ""
        Select Case AppSettingFor
            Case ObberenApplication.Business2012
                CalneroFilePath = Me.BusinessProdSetL
            Case ObberenApplication.Enterprise2012
                CalneroFilePath = Me.EnterpriseProdSetL
            Case Else
                Exit Sub
        End Select
        Try
            Dim ds As New dsProdSetL
            ds.ReadXml(CalneroFilePath, XmlReadMode.IgnoreSchema)
            Dim dr As dsProdSetL.tblProdSetLRow = ds.tblProdSetL.Rows(0)
            If oEnc.uDecryptString(dr.ProdID, AppGUIDLease) <> ProductID Then Throw New SoftwareActivationException("The lease belongs to another registration.")
            Dim s0 As String = ReadLeaseValue(dr.Set1, dr.Set2, dr.Set3, dr.Set4)
            Dim s1 As String = ReadLeaseValue(dr.Set5, dr.Set6, dr.Set7, dr.Set8)
            LeaseLastCheck = Date.ParseExact(s0, "yyyyMMdd", Globalization.CultureInfo.InvariantCulture)
            LeaseErrorCount = CInt(s1)
        Catch ex As Exception
            LeaseLastCheck = Date.MinValue
            LeaseErrorCount = 0
        End Try
    End Sub

    ''' <summary>
    ''' Decrypts one lease value and checks it against the three hashes SavePRODLease stored:
    ''' a = hash(s), b = hash(s &amp; a), c = hash(s &amp; b).
    ''' </summary>
    Private Function ReadLeaseValue(ByVal Encrypted As String, ByVal a As String, ByVal b As String, ByVal c As String) As String
        Dim s As String = oEnc.uDecryptString(Encrypted, AppGUIDLease)
        Dim hl As New clHash
        Dim sa As String = hl.Compute(s, clHash.GenOp.ghdoSHA512)
        Dim sb As String = hl.Compute(s & sa, clHash.GenOp.ghdoSHA512)
        Dim sc As String = hl.Compute(s & sb, clHash.GenOp.ghdoSHA512)
        If sa <> a OrElse sb <> b OrElse sc <> c Then Throw New SoftwareActivationException("The lease record has been changed.")
        Return s
    End Function

    ''' <summary>
    ''' Back to evaluation: the registration is cleared in memory and written blank to its file,
    ''' and the lease record with it.
    ''' </summary>
    Private Sub ClearAllRegistrationInfo()
        ProductID = ""
        InstallKey = ""
        HDDSerial = ""
        CompanyName = ""
        LeaseLastCheck = Date.MinValue
        LeaseErrorCount = 0
        PL_RegisteredCompanyName = "Evaluation Version"
        PL_InstallKey = ""
        Call SavePROD()
        Call SavePRODLease()
    End Sub

End Class

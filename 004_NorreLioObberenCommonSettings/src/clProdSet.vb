Option Compare Text

Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports NorreLio.Obberen.Common.Settings.MelleMex

Partial Public Class clProdSet

    ''' <summary>
    ''' Product this instance manages; it chooses which settings files every read and write uses,
    ''' and it is set only in the constructor.
    ''' </summary>
    Private AppSettingFor As ObberenApplication

    ''' <summary>
    ''' Keys passed to the encryption helper: AppGUID for the product file and AppGUIDLease for the
    ''' lease file. Each is read from, or newly written to, its own token file.
    ''' </summary>
    Private AppGUID As String = "", AppGUIDLease As String = ""
    ''' <summary>
    ''' Decrypted registration values held in memory. GetPROD leaves either all four filled or all
    ''' four blank, and registration failure blanks all four.
    ''' </summary>
    Private ProductID As String = "", InstallKey As String = "", HDDSerial As String = "", CompanyName As String = ""
    ''' <summary>
    ''' Lease bookkeeping: the day of the last successful lease check, and how many reactivation
    ''' attempts in a row have thrown. A count above 15 ends the lease.
    ''' </summary>
    Private LeaseLastCheck As Date, LeaseErrorCount As Integer

    ''' <summary>
    ''' One shared encryption helper for every encrypt and decrypt call in the class.
    ''' </summary>
    Private oEnc As New clEncryption
    ''' <summary>
    ''' Used only as the encryption key for the timestamp tokens written by CreateGUID and
    ''' CreateGUIDLease.
    ''' </summary>
    Private Const Ownership As String = "Contoso Accounting (c) 2012 Contoso Software - All Rights Reserved"
    Private Const Ownership2011 As String = "Contoso Accounting (c) 2011 Contoso Software - All Rights Reserved"

    'Variables for Prem Versions
    Private FolderLocation As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Contoso\"
    ''' <summary>
    ''' Product data files, one per product, all in the common application data folder so every user
    ''' of the machine shares them.
    ''' </summary>
    Private IndividualProdSet As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Contoso\IndProdSet12.xml"
    Private IndividualProdSet2011 As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Contoso\IndProdSet11.xml"
    Private BusinessProdSet As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Contoso\BusProdSet12.xml"
    Private EnterpriseProdSet As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Contoso\EntProdSet12.xml"
    Private RSTProdSet As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Contoso\RSTProdSet12.xml"

    ''' <summary>
    ''' Lease data files exist only for the Business and Enterprise products; the other products
    ''' never write one.
    ''' </summary>
    Private FolderLocationL As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Contoso\"
    Private BusinessProdSetL As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Contoso\BusProdSetL12.xml"
    Private EnterpriseProdSetL As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Contoso\EntProdSetL12.xml"

    'Variables for GUID
    Private GFolderLocation As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PKZipLTE\Windows\EULA\1033\"
    ''' <summary>
    ''' Token files holding the per-product GUID that serves as the product file's encryption key.
    ''' They are kept in a separate folder under common application data.
    ''' </summary>
    Private GIndividualProdSet As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PKZipLTE\Windows\EULA\1033\BBinary12.zr2"
    Private GIndividualProdSet2011 As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PKZipLTE\Windows\EULA\1033\BBinary11.zr2"
    Private GBusinessProdSet As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PKZipLTE\Windows\EULA\1033\PBinary12.zr2"
    Private GEnterpriseProdSet As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PKZipLTE\Windows\EULA\1033\EBinary12.zr2"
    Private GRSTProdSet As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PKZipLTE\Windows\EULA\1033\RBinary12.zr2"

    ''' <summary>
    ''' Token files for the lease key, again only for Business and Enterprise.
    ''' </summary>
    Private LFolderLocation As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PKZipLTE\Windows\EULA\1033\"
    Private LBusinessProdSet As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PKZipLTE\Windows\EULA\1033\PBinaryL12.zr2"
    Private LEnterpriseProdSet As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\PKZipLTE\Windows\EULA\1033\EBinaryL12.zr2"

    ''' <summary>
    ''' The order is required: each GUID is loaded or created before its data is read, because the
    ''' data is decrypted with that GUID. If no product GUID can be obtained, GetGUID throws and
    ''' construction fails with SoftwareActivationException.
    ''' </summary>
    Sub New(ByVal CalneroApp As ObberenApplication)

        'Set the application settings we want to get
        AppSettingFor = CalneroApp

        Call GetGUID()
        Call GetGUIDLease()
        Call GetPROD()
        Call GetPRODLease()

    End Sub

    ''' <summary>
    ''' Reads the license kind from the first four characters of the install key. For
    ''' Individual2011, "3220…" means lease and "3022…" means perpetual. For the other products,
    ''' "4220…" means lease and "4022…" means perpetual. Any other prefix, including an empty key,
    ''' throws.
    ''' </summary>
    Private Function IsLeaseLicenseType() As Boolean
        Dim KeyType As String = Mid(Me.InstallKey, 1, 4)
        ' The Select without Case Else falls through to the Throw below for an unknown 2011
        ' prefix.
        If AppSettingFor = ObberenApplication.Individual2011 Then
            'Individual 2011
            Select Case KeyType
                Case "3022"
                    Return False
                Case "3220"
                    Return True
            End Select
            Throw New Exception("Product Key is invalid.")
        End If
        Select Case KeyType
            Case "4022"
                Return False
            Case "4220"
                Return True
            Case Else
                Throw New Exception("Product Key is invalid.")
        End Select
    End Function

    ''' <summary>
    ''' Sends the old and new password to the activation service and turns a failed reply into a
    ''' SoftwareActivationException carrying the server's message.
    ''' </summary>
    Public Sub ChangeActPassword(ByVal OldPassword As String, ByVal NewPassword As String)
        ' A blank install key means the product was never registered on this machine.
        If Len(Me.InstallKey) = 0 Then Throw New SoftwareActivationException("Cannot change activation password on demo versions.")
        Dim pw As New SyreRex2012
        Dim clr As MelleMex.clRegister
        Dim wpvh As New WebProxy
        ' Service calls go through a WebProxy that carries the logged-on user's default
        ' credentials; every service call in the class sets this up the same way.
        wpvh.Credentials = CredentialCache.DefaultCredentials
        pw.Proxy = wpvh
        clr = pw.ChangeActPassword(Me.InstallKey, CalneroVal(), CalneroVal2(), OldPassword, NewPassword)
        If clr.Success = False Then Throw New SoftwareActivationException(clr.ErrorMessage)
    End Sub


    ''' <summary>
    ''' Periodic check-in with the activation service. Network or service exceptions are swallowed
    ''' or counted rather than raised, so callers never see an error. Any path that ends in failure
    ''' clears local registration info.
    ''' </summary>
    Public Sub uPerformReActivation(ByVal AppVersion As String)
        Try
            ' Unregistered installs have nothing to reactivate.
            If Len(Me.InstallKey) = 0 Then Exit Sub

            If Not IsLeaseLicenseType() Then 'perpetual license type

                Try
                    ' Perpetual keys contact the server only on Tuesday from midnight up to 12:59.
                    ' At any other time the method does nothing.
                    If (DateTime.Today.DayOfWeek = DayOfWeek.Tuesday And Now.Hour <= 12) Then
                        Dim pw As New SyreRex2012
                        Dim clr As MelleMex.clRegister
                        Dim wpvh As New WebProxy
                        wpvh.Credentials = CredentialCache.DefaultCredentials
                        pw.Proxy = wpvh
                        clr = pw.ReActivation(Me.InstallKey, Me.HDDSerial, Me.ProductID, CalneroVal(), CalneroVal2(), Environment.MachineName, Environment.OSVersion.VersionString, AppVersion)
                        ' A reply that reaches the server and reports failure revokes the local
                        ' registration. A thrown exception (for example, no network) is ignored
                        ' for perpetual keys.
                        If clr.Success = False Then Call ClearAllRegistrationInfo()
                    End If
                Catch ex As Exception
                    'do nothing
                End Try

            Else  'lease license type

                Try
                    Dim cantick As Boolean = False
                    ' Lease keys check in during five half-day windows. Hour > 12 means 13:00
                    ' onward; hour <= 12 means up to 12:59. For example, Monday at 14:00 ticks,
                    ' but Monday at 09:00 does not.
                    If DateTime.Today.DayOfWeek = DayOfWeek.Monday And Now.Hour > 12 Then cantick = True
                    If DateTime.Today.DayOfWeek = DayOfWeek.Tuesday And Now.Hour <= 12 Then cantick = True
                    If DateTime.Today.DayOfWeek = DayOfWeek.Wednesday And Now.Hour > 12 Then cantick = True
                    If DateTime.Today.DayOfWeek = DayOfWeek.Thursday And Now.Hour <= 12 Then cantick = True
                    If DateTime.Today.DayOfWeek = DayOfWeek.Saturday And Now.Hour <= 12 Then cantick = True
                    If cantick Then
                        Dim pw As New SyreRex2012
                        Dim clr As MelleMex.clRegister
                        Dim wpvh As New WebProxy
                        wpvh.Credentials = CredentialCache.DefaultCredentials
                        pw.Proxy = wpvh
                        clr = pw.ReActivation(Me.InstallKey, Me.HDDSerial, Me.ProductID, CalneroVal(), CalneroVal2(), Environment.MachineName, Environment.OSVersion.VersionString, AppVersion)
                        ' A reply reporting failure revokes the license. Success resets the lease
                        ' clock and the error count.
                        If clr.Success = False Then
                            Call ClearAllRegistrationInfo()
                        Else
                            ' Restarts the 35-day window that CheckActivationValid tests.
                            Me.LeaseLastCheck = Date.Today
                            Me.LeaseErrorCount = 0
                            ' A fresh lease GUID is written first, because SavePRODLease encrypts
                            ' with AppGUIDLease. Reversing the two calls would write the lease
                            ' data under the old key.
                            Call CreateGUIDLease()
                            Call SavePRODLease()
                        End If
                    End If
                Catch ex As Exception
                    ' The service could not be reached or threw. The failure is counted and the
                    ' lease files are rewritten so the new count is stored.
                    Try
                        LeaseErrorCount += 1
                        ' Sixteen consecutive failed attempts push the count past 15. The throw
                        ' lands in the inner Catch and clears the registration.
                        If LeaseErrorCount > 15 Then Throw New Exception("Error count exceeded")
                        Call CreateGUIDLease()
                        Call SavePRODLease()
                    Catch ex2 As Exception
                        Call ClearAllRegistrationInfo()
                    End Try
                End Try

            End If

        Catch ex As Exception
            ' Reached mainly when IsLeaseLicenseType throws on an unrecognised key prefix, which
            ' also clears the registration.
            Call ClearAllRegistrationInfo()
        End Try
    End Sub

    ''' <summary>
    ''' Releases this machine's activation on the server and removes the local registration. Errors
    ''' are rethrown to the caller.
    ''' </summary>
    Public Sub PerformDeActivation(ByVal AppVersion As String)
        Try
            ' Requires local administrator rights, since the settings files sit in the shared
            ' common application data folder.
            If IsWindowsAdministrator() = False Then Throw New SoftwareActivationException("You must have administrator rights on the local machine to perform this function. Please ask your network administrator for assistance.")
            ' Values are copied before ClearAllRegistrationInfo runs, so the deactivation request
            ' still carries the key, disk serial and product ID.
            Dim i_ProdID As String = Me.ProductID
            Dim i_AK As String = Me.InstallKey
            Dim i_HDD As String = Me.HDDSerial
            Dim pw As New SyreRex2012
            Dim clr As MelleMex.clRegister
            Dim wpvh As New WebProxy
            wpvh.Credentials = CredentialCache.DefaultCredentials
            pw.Proxy = wpvh
            Call pw.FindAccountants()
            ' Local info is cleared before the server call. If the server then reports failure,
            ' the machine is still left unregistered and the caller gets the server's message.
            Call ClearAllRegistrationInfo()
            clr = pw.DeActivation(i_AK, i_HDD, i_ProdID, CalneroVal(), CalneroVal2(), Environment.MachineName, Environment.OSVersion.VersionString, AppVersion)
            If clr.Success = False Then Throw New SoftwareActivationException(clr.ErrorMessage)
        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Registers the key with the service, or only activates it when ActivateOnly is True, and
    ''' saves the result locally. Returns the activation password from a full registration;
    ''' ActivateOnly returns "". Any failure blanks the registration fields and throws
    ''' SoftwareActivationException.
    ''' </summary>
    Public Function uPerformRegistration(ByVal ActivateOnly As Boolean, ByVal strInstallKey As String, _
        ByVal strHDDSerial As String, ByVal AppVersion As String, Optional ByVal ActPwd As String = "", Optional ByVal sCompanyName As String = "", Optional ByVal Contact As String = "", Optional ByVal Address As String = "", _
        Optional ByVal City As String = "", Optional ByVal Province As String = "", Optional ByVal Postal As String = "", Optional ByVal Country As String = "", Optional ByVal Phone As String = "", Optional ByVal Fax As String = "", _
        Optional ByVal Email As String = "", Optional ByVal Release2011 As Boolean = False, Optional ByVal strInstallKey2011 As String = "") As String
        Try
            If IsWindowsAdministrator() = False Then Throw New SoftwareActivationException("You must have administrator rights on the local machine to perform this function. Please ask your network administrator for assistance.")
            Dim clr As MelleMex.clRegister
            Dim pw As New SyreRex2012
            Dim wpvh As New WebProxy
            Dim sActPwd As String = ""
            Dim i_prodType As Integer
            ' The fields must be set before ComputeProductID, which hashes HDDSerial + InstallKey.
            InstallKey = strInstallKey
            HDDSerial = strHDDSerial
            ProductID = ComputeProductID()
            ' Maps the product to the type code the service expects. These codes differ from the
            ' enum values: Enterprise2012 is 3 in the enum but is sent as 2. Individual2011 is
            ' rejected here as an unknown product.
            Select Case AppSettingFor
                Case ObberenApplication.Individual2012
                    i_prodType = 1
                Case ObberenApplication.Enterprise2012
                    i_prodType = 2
                Case ObberenApplication.Business2012
                    i_prodType = 0
                Case ObberenApplication.RST2012
                    i_prodType = 4
                Case Else
                    Throw New SoftwareActivationException("Product is unknown")
            End Select
            wpvh.Credentials = CredentialCache.DefaultCredentials
            pw.Proxy = wpvh
            ' ActivateOnly activates a key that is already registered, checked with the activation
            ' password. Only the company name comes back.
            If ActivateOnly Then
                clr = pw.ActivateOnly(strInstallKey, strHDDSerial, ProductID, CalneroVal(), CalneroVal2(), Environment.MachineName, Environment.OSVersion.VersionString, AppVersion, ActPwd, i_prodType)
                If clr.Success = False Then Throw New SoftwareActivationException(clr.ErrorMessage)
                CompanyName = clr.CompanyName
            Else
                ' Release2011 registers the new key while also supplying the previous release's
                ' key.
                If Release2011 Then
                    clr = pw.RegisterUsingPrevRelease(strInstallKey2011, strInstallKey, strHDDSerial, ProductID, CalneroVal(), CalneroVal2(), sCompanyName, Contact, Address, City, Province, Postal, Country, Phone, Fax, Email, Environment.MachineName, Environment.OSVersion.VersionString, AppVersion, i_prodType)
                Else
                    clr = pw.Register(strInstallKey, strHDDSerial, ProductID, CalneroVal(), CalneroVal2(), sCompanyName, Contact, Address, City, Province, Postal, Country, Phone, Fax, Email, Environment.MachineName, Environment.OSVersion.VersionString, AppVersion, i_prodType)
                End If
                If clr.Success = False Then Throw New SoftwareActivationException(clr.ErrorMessage)
                CompanyName = clr.CompanyName
                sActPwd = clr.Password
            End If
            ' Both files are written: the product data, and the lease data with today as the last
            ' check and zero errors. SavePRODLease writes nothing for products other than Business
            ' and Enterprise.
            Call SavePROD()
            Me.LeaseLastCheck = Date.Today
            Me.LeaseErrorCount = 0
            Call SavePRODLease()
            Return sActPwd
        Catch ex As Exception
            ' A partial registration is never left in memory; the original error text is kept in
            ' the new exception.
            ProductID = ""
            InstallKey = ""
            HDDSerial = ""
            CompanyName = ""
            Throw New SoftwareActivationException(ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Decides whether this machine holds a valid registration and publishes the company name and
    ''' formatted key to PL_RegisteredCompanyName and PL_InstallKey. Every failure, including any
    ''' exception, shows "Evaluation Version" and returns False instead of throwing.
    ''' </summary>
    Public Function CheckActivationValid(ByVal DiskSerial As String) As Boolean
        Try
909:        If Len(Me.ProductID) > 0 Then
                ' Binary comparison, so the disk serial must match exactly, case included, despite
                ' Option Compare Text.
                If StrComp(HDDSerial, DiskSerial, CompareMethod.Binary) <> 0 Then Throw New SoftwareActivationException("HDD Serial does not match")
                ' Hashes the passed disk serial with the key and compares the result with the ID
                ' recomputed from the stored fields.
                Dim strIK As String = DiskSerial + InstallKey
                Dim hl As New clHash
                Dim res As String = hl.Compute(strIK, clHash.GenOp.ghdoSHA384)
                If StrComp(res, ComputeProductID(), CompareMethod.Binary) = 0 Then

                    ' For a lease key, a stale or suspicious lease triggers reactivation. Control
                    ' then jumps back to label 909 and the whole check runs again on whatever
                    ' state reactivation leaves.
                    If IsLeaseLicenseType() Then   'need to check if the lease date is within bounds
                        ' More than 35 days since the last successful check. For example, a last
                        ' check 36 days ago triggers a reactivation attempt.
                        If DateDiff(DateInterval.Day, LeaseLastCheck, Date.Today) > 35 Then
                            Call uPerformReActivation("LeaseExpired")
                            GoTo 909
                        ElseIf DateDiff(DateInterval.Day, LeaseLastCheck, Date.Today) < -7 Then
                            Call uPerformReActivation("LeaseExpired")
                            GoTo 909
                        ElseIf LeaseErrorCount > 15 Then
                            Call uPerformReActivation("LeaseExpired")
                            GoTo 909
                        End If
                    End If

                    PL_RegisteredCompanyName = CompanyName
                    ' Groups the first 25 characters of the key into five blocks of five joined by
                    ' hyphens. For example, a key starting "ABCDE12345" displays as
                    ' "ABCDE-12345-…".
                    PL_InstallKey = Mid(InstallKey, 1, 5) + "-" + Mid(InstallKey, 6, 5) + "-" + Mid(InstallKey, 11, 5) + "-" + Mid(InstallKey, 16, 5) + "-" + Mid(InstallKey, 21, 5)
                    Return True
                Else
                    PL_RegisteredCompanyName = "Evaluation Version"
                    PL_InstallKey = ""
                    Return False
                End If
            Else
                PL_RegisteredCompanyName = "Evaluation Version"
                PL_InstallKey = ""
                Return False
            End If

        Catch ex As Exception
            PL_RegisteredCompanyName = "Evaluation Version"
            PL_InstallKey = ""
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The product ID is the SHA-384 hash, via clHash, of HDDSerial followed by InstallKey. A blank
    ''' input, or any exception, gives "".
    ''' </summary>
    Private Function ComputeProductID() As String
        Try
            If Len(InstallKey) = 0 Then Return ""
            If Len(HDDSerial) = 0 Then Return ""
            Dim strIK As String = HDDSerial + InstallKey
            Dim hl As New clHash
            Dim res As String = hl.Compute(strIK, clHash.GenOp.ghdoSHA384)
            Return res
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Loads the registration from the product's data file, decrypting each field with AppGUID, so
    ''' GetGUID must already have run. A missing file, an empty table, any blank field or any
    ''' decrypt error leaves all four fields blank, which means unregistered.
    ''' </summary>
    Private Sub GetPROD()
        Try
            Dim CalneroFilePath As String = ""
            Select Case AppSettingFor
                Case ObberenApplication.Individual2012
                    CalneroFilePath = Me.IndividualProdSet
                Case ObberenApplication.Business2012
                    CalneroFilePath = Me.BusinessProdSet
                Case ObberenApplication.Enterprise2012
                    CalneroFilePath = Me.EnterpriseProdSet
                Case ObberenApplication.RST2012
                    CalneroFilePath = Me.RSTProdSet
                Case ObberenApplication.Individual2011
                    CalneroFilePath = Me.IndividualProdSet2011
            End Select
            ' If no product matched, the path stays "". FileInfo then throws, and the Catch blanks
            ' the fields.
            Dim fi As New FileInfo(CalneroFilePath)
            If fi.Exists Then
                Dim ds As New dsProdSet
                ds.ReadXml(CalneroFilePath, XmlReadMode.IgnoreSchema)
                If ds.tblProdSet.Rows.Count > 0 Then
                    Dim dr As dsProdSet.tblProdSetRow = ds.tblProdSet.Rows(0)
                    ' Only the first row is read; null columns keep their previous value until the
                    ' blank checks below.
                    If dr.IsProdIDNull = False Then ProductID = oEnc.uDecryptString(dr.ProdID, AppGUID)
                    If dr.IsInstallKeyNull = False Then InstallKey = oEnc.uDecryptString(dr.InstallKey, AppGUID)
                    If dr.IsHDDSerialNull = False Then HDDSerial = oEnc.uDecryptString(dr.HDDSerial, AppGUID)
                    If dr.IsCompanyNull = False Then CompanyName = oEnc.uDecryptString(dr.Company, AppGUID)
                    ' These throws are caught just below, so a half-filled registration is
                    ' discarded as a whole.
                    If Len(ProductID) = 0 Then Throw New SoftwareActivationException("Product ID is blank.")
                    If Len(InstallKey) = 0 Then Throw New SoftwareActivationException("Install Key is blank.")
                    If Len(HDDSerial) = 0 Then Throw New SoftwareActivationException("HDD Serial is blank.")
                    If Len(CompanyName) = 0 Then Throw New SoftwareActivationException("Company Name is blank.")
                Else
                    ProductID = ""
                    InstallKey = ""
                    HDDSerial = ""
                    CompanyName = ""

                End If
            Else
                ProductID = ""
                HDDSerial = ""
                InstallKey = ""
                CompanyName = ""
            End If
        Catch ex As Exception
            ProductID = ""
            InstallKey = ""
            HDDSerial = ""
            CompanyName = ""
        End Try
    End Sub

    ''' <summary>
    ''' Writes a single-row product data file with each value encrypted under AppGUID. Any failure
    ''' surfaces as a generic SoftwareActivationException.
    ''' </summary>
    Private Sub SavePROD()
        Try
            Dim ds As New dsProdSet
            Dim dr As dsProdSet.tblProdSetRow
            dr = ds.tblProdSet.NewtblProdSetRow
            ' If one field fails to encrypt, an empty string is stored for that field instead of
            ' aborting the save.
            Try : dr.ProdID = oEnc.uEncryptString(ProductID, AppGUID) : Catch ex As Exception : dr.ProdID = "" : End Try
            Try : dr.InstallKey = oEnc.uEncryptString(InstallKey, AppGUID) : Catch ex As Exception : dr.InstallKey = "" : End Try
            Try : dr.HDDSerial = oEnc.uEncryptString(HDDSerial, AppGUID) : Catch ex As Exception : dr.HDDSerial = "" : End Try
            Try : dr.Company = oEnc.uEncryptString(CompanyName, AppGUID) : Catch ex As Exception : dr.Company = "" : End Try
            ds.tblProdSet.AddtblProdSetRow(dr)
            ' The folder is created on first save.
            If Directory.Exists(FolderLocation) = False Then Directory.CreateDirectory(FolderLocation)
            Dim audSavePath As String = ""
            ' Individual2011 has no case here, so its path stays "".
            Select Case AppSettingFor
                Case ObberenApplication.Individual2012
                    audSavePath = IndividualProdSet
                Case ObberenApplication.Business2012
                    audSavePath = BusinessProdSet
                Case ObberenApplication.Enterprise2012
                    audSavePath = EnterpriseProdSet
                Case ObberenApplication.RST2012
                    audSavePath = RSTProdSet
            End Select
            ds.WriteXml(audSavePath, XmlWriteMode.IgnoreSchema)
        Catch ex As Exception
            Throw New SoftwareActivationException("This application cannot be licensed.")
        End Try

    End Sub

    ''' <summary>
    ''' Writes the lease data file. The last-check day and the error count are each stored encrypted
    ''' under AppGUIDLease, together with a chain of three SHA-512 hashes of the plain value. Only
    ''' Business and Enterprise reach the write.
    ''' </summary>
    Private Sub SavePRODLease()
        Try
            Dim ds As New dsProdSetL
            Dim dr As dsProdSetL.tblProdSetLRow
            dr = ds.tblProdSetL.NewtblProdSetLRow
            Try : dr.ProdID = oEnc.uEncryptString(ProductID, AppGUIDLease) : Catch ex As Exception : dr.ProdID = "" : End Try

            'Set0
            Dim s0 As String = Format(LeaseLastCheck, "yyyyMMdd")
            ' The day is stored as yyyyMMdd text. Set2 is H(s0), Set3 is H(s0 & Set2) and Set4 is
            ' H(s0 & Set3); none of the three hashes is encrypted.
            Try : dr.Set1 = oEnc.uEncryptString(s0, AppGUIDLease) : Catch ex As Exception : dr.Set1 = "" : End Try
            Dim hl As New clHash
            Dim s0a As String = hl.Compute(s0, clHash.GenOp.ghdoSHA512)
            Dim s0b As String = hl.Compute(s0 & s0a, clHash.GenOp.ghdoSHA512)
            Dim s0c As String = hl.Compute(s0 & s0b, clHash.GenOp.ghdoSHA512)
            Try : dr.Set2 = s0a : Catch ex As Exception : dr.Set2 = "" : End Try
            Try : dr.Set3 = s0b : Catch ex As Exception : dr.Set3 = "" : End Try
            Try : dr.Set4 = s0c : Catch ex As Exception : dr.Set4 = "" : End Try

            'Set1
            Dim s1 As String = LeaseErrorCount
            ' The error count is stored as text, for example "3", with the same encrypted value
            ' and three-hash chain in Set5 to Set8.
            Try : dr.Set5 = oEnc.uEncryptString(s1, AppGUIDLease) : Catch ex As Exception : dr.Set5 = "" : End Try
            Dim s1a As String = hl.Compute(s1, clHash.GenOp.ghdoSHA512)
            Dim s1b As String = hl.Compute(s1 & s1a, clHash.GenOp.ghdoSHA512)
            Dim s1c As String = hl.Compute(s1 & s1b, clHash.GenOp.ghdoSHA512)
            Try : dr.Set6 = s1a : Catch ex As Exception : dr.Set6 = "" : End Try
            Try : dr.Set7 = s1b : Catch ex As Exception : dr.Set7 = "" : End Try
            Try : dr.Set8 = s1c : Catch ex As Exception : dr.Set8 = "" : End Try


            'Add the row
            ds.tblProdSetL.AddtblProdSetLRow(dr)

            'Save
            If Directory.Exists(FolderLocationL) = False Then Directory.CreateDirectory(FolderLocationL)
            ' The folder is created before this check, so other products get the folder but no
            ' file.
            Dim audSavePath As String = ""
            Select Case AppSettingFor
                Case ObberenApplication.Business2012
                    audSavePath = BusinessProdSetL
                Case ObberenApplication.Enterprise2012
                    audSavePath = EnterpriseProdSetL
                Case Else
                    Exit Sub
            End Select
            ds.WriteXml(audSavePath, XmlWriteMode.IgnoreSchema)
        Catch ex As Exception
            Throw New SoftwareActivationException("This application cannot be licensed.")
        End Try
    End Sub

    ''' <summary>
    ''' Loads the product GUID from its token file. If the file or its GUID is missing, a new one is
    ''' created. The method ends either with AppGUID filled or by throwing.
    ''' </summary>
    Private Sub GetGUID()
        Try
            Dim CalneroFilePath As String = ""
            Select Case AppSettingFor
                Case ObberenApplication.Individual2012
                    CalneroFilePath = Me.GIndividualProdSet
                Case ObberenApplication.Business2012
                    CalneroFilePath = Me.GBusinessProdSet
                Case ObberenApplication.Enterprise2012
                    CalneroFilePath = Me.GEnterpriseProdSet
                Case ObberenApplication.RST2012
                    CalneroFilePath = Me.GRSTProdSet
                Case ObberenApplication.Individual2011
                    CalneroFilePath = Me.GIndividualProdSet2011
            End Select
            ' An unmatched product leaves the path "". FileInfo then throws, and the Catch
            ' rethrows it as a licensing error.
            Dim fi As New FileInfo(CalneroFilePath)
            If fi.Exists Then
                'Read the tokens
                Dim tGID As String = ""
                Dim ds As New dsGProdSet
                ds.ReadXml(CalneroFilePath, XmlReadMode.IgnoreSchema)
                If ds.tblGProdSet.Rows.Count > 0 Then
                    Dim dr As dsGProdSet.tblGProdSetRow = ds.tblGProdSet.Rows(0)
                    ' Only the first row's GUID is used; the Set columns are not read here.
                    If dr.IsGUIDNull = False Then tGID = dr.GUID
                End If
                ' A GUID that was found skips creation. Otherwise execution falls through to
                ' CreateGUID.
                If Len(tGID) <> 0 Then
                    AppGUID = tGID
                    GoTo CheckGUID
                End If
            End If
            'Missing file or token of GUID
500:        Call CreateGUID()
CheckGUID:
            ' Final guard: no key means no way to read or write the product data.
            If Len(AppGUID) = 0 Then Throw New SoftwareActivationException("This application cannot be licensed.")
        Catch ex As Exception
            Throw New SoftwareActivationException("This application cannot be licensed.")
        End Try
    End Sub

    ''' <summary>
    ''' Creates a random GUID and writes it as the product's token file. The moment of creation is
    ''' stored as six encrypted parts, and the file's timestamps are set to that same moment.
    ''' AppGUID is assigned only after the write succeeds.
    ''' </summary>
    Private Sub CreateGUID()
        Try
            'Create Random GUID
            Dim tGID As String = System.Guid.NewGuid.ToString
            Dim ds As New dsGProdSet
            Dim dr As dsGProdSet.tblGProdSetRow = ds.tblGProdSet.NewtblGProdSetRow
            dr.GUID = tGID
            'VC Tokens
            Dim dtToday As Date = Now
            ' Year, month, day, hour, minute and second each go in a separate column. A part that
            ' fails to encrypt is stored as "".
            Try : dr.Set1 = oEnc.uEncryptString(dtToday.Year.ToString, Ownership) : Catch ex As Exception : dr.Set1 = "" : End Try
            Try : dr.Set2 = oEnc.uEncryptString(dtToday.Month.ToString, Ownership) : Catch ex As Exception : dr.Set2 = "" : End Try
            Try : dr.Set3 = oEnc.uEncryptString(dtToday.Day.ToString, Ownership) : Catch ex As Exception : dr.Set3 = "" : End Try
            Try : dr.Set4 = oEnc.uEncryptString(dtToday.Hour.ToString, Ownership) : Catch ex As Exception : dr.Set4 = "" : End Try
            Try : dr.Set5 = oEnc.uEncryptString(dtToday.Minute.ToString, Ownership) : Catch ex As Exception : dr.Set5 = "" : End Try
            Try : dr.Set6 = oEnc.uEncryptString(dtToday.Second.ToString, Ownership) : Catch ex As Exception : dr.Set6 = "" : End Try
            ds.tblGProdSet.AddtblGProdSetRow(dr)

            ' Individual2011 has no save case, so its path stays "" and the write fails into the
            ' Catch.
            If Directory.Exists(GFolderLocation) = False Then Directory.CreateDirectory(GFolderLocation)
            Dim audSavePath As String = ""
            Select Case AppSettingFor
                Case ObberenApplication.Individual2012
                    audSavePath = Me.GIndividualProdSet
                Case ObberenApplication.Business2012
                    audSavePath = Me.GBusinessProdSet
                Case ObberenApplication.Enterprise2012
                    audSavePath = Me.GEnterpriseProdSet
                Case ObberenApplication.RST2012
                    audSavePath = Me.GRSTProdSet
            End Select
            ds.WriteXml(audSavePath, XmlWriteMode.IgnoreSchema)
            ' All three file times are set to the moment stored in the tokens, so the file times
            ' and the stored parts agree.
            File.SetCreationTime(audSavePath, dtToday)
            File.SetLastAccessTime(audSavePath, dtToday)
            File.SetLastWriteTime(audSavePath, dtToday)
            ' Assigning last means a failed write leaves AppGUID unchanged.
            AppGUID = tGID
        Catch ex As Exception
            Throw New SoftwareActivationException("This application cannot be licensed.")
        End Try
    End Sub


    ''' <summary>
    ''' Same as GetGUID, but for the lease key and only for Business and Enterprise. Other products
    ''' return at once and leave AppGUIDLease blank.
    ''' </summary>
    Private Sub GetGUIDLease()
        Try
            Dim CalneroFilePath As String = ""
            Select Case AppSettingFor
                Case ObberenApplication.Business2012
                    CalneroFilePath = Me.LBusinessProdSet
                Case ObberenApplication.Enterprise2012
                    CalneroFilePath = Me.LEnterpriseProdSet
                Case Else
                    Exit Sub
            End Select
            Dim fi As New FileInfo(CalneroFilePath)
            If fi.Exists Then
                'Read the tokens
                Dim tGID As String = ""
                Dim ds As New dsGProdSet
                ds.ReadXml(CalneroFilePath, XmlReadMode.IgnoreSchema)
                If ds.tblGProdSet.Rows.Count > 0 Then
                    Dim dr As dsGProdSet.tblGProdSetRow = ds.tblGProdSet.Rows(0)
                    If dr.IsGUIDNull = False Then tGID = dr.GUID
                End If
                If Len(tGID) <> 0 Then
                    AppGUIDLease = tGID
                    GoTo CheckGUIDLease
                End If
            End If
            'Missing file or token of GUID Lease
600:        Call CreateGUIDLease()
CheckGUIDLease:
            If Len(AppGUIDLease) = 0 Then Throw New SoftwareActivationException("This application cannot be licensed.")
        Catch ex As Exception
            Throw New SoftwareActivationException("This application cannot be licensed.")
        End Try
    End Sub

    ''' <summary>
    ''' Creates a new lease key file. It is called at startup when none exists, and again on every
    ''' lease check-in, so each save of lease data gets a new key. Other products return before
    ''' writing.
    ''' </summary>
    Private Sub CreateGUIDLease()
        Try
            'Create Random GUID
            Dim tGID As String = System.Guid.NewGuid.ToString
            Dim ds As New dsGProdSet
            Dim dr As dsGProdSet.tblGProdSetRow = ds.tblGProdSet.NewtblGProdSetRow
            dr.GUID = tGID
            'VC Tokens
            Dim dtToday As Date = Now
            Try : dr.Set1 = oEnc.uEncryptString(dtToday.Year.ToString, Ownership) : Catch ex As Exception : dr.Set1 = "" : End Try
            Try : dr.Set2 = oEnc.uEncryptString(dtToday.Month.ToString, Ownership) : Catch ex As Exception : dr.Set2 = "" : End Try
            Try : dr.Set3 = oEnc.uEncryptString(dtToday.Day.ToString, Ownership) : Catch ex As Exception : dr.Set3 = "" : End Try
            Try : dr.Set4 = oEnc.uEncryptString(dtToday.Hour.ToString, Ownership) : Catch ex As Exception : dr.Set4 = "" : End Try
            Try : dr.Set5 = oEnc.uEncryptString(dtToday.Minute.ToString, Ownership) : Catch ex As Exception : dr.Set5 = "" : End Try
            Try : dr.Set6 = oEnc.uEncryptString(dtToday.Second.ToString, Ownership) : Catch ex As Exception : dr.Set6 = "" : End Try
            ds.tblGProdSet.AddtblGProdSetRow(dr)

            ' The folder is created before the product check, so other products get the folder but
            ' no file.
            If Directory.Exists(LFolderLocation) = False Then Directory.CreateDirectory(LFolderLocation)
            Dim audSavePath As String = ""
            Select Case AppSettingFor
                Case ObberenApplication.Business2012
                    audSavePath = Me.LBusinessProdSet
                Case ObberenApplication.Enterprise2012
                    audSavePath = Me.LEnterpriseProdSet
                Case Else
                    Exit Sub
            End Select
            ds.WriteXml(audSavePath, XmlWriteMode.IgnoreSchema)
            File.SetCreationTime(audSavePath, dtToday)
            File.SetLastAccessTime(audSavePath, dtToday)
            File.SetLastWriteTime(audSavePath, dtToday)
            ' Assigned only after the write succeeds, so SavePRODLease encrypts under the key that
            ' is actually on disk.
            AppGUIDLease = tGID
        Catch ex As Exception
            Throw New SoftwareActivationException("This application cannot be licensed.")
        End Try
    End Sub


    ''' <summary>
    ''' Builds a 30-digit random key from a cryptographic random source, one digit per accepted
    ''' byte.
    ''' </summary>
    Public Function GenerateActKey() As String
        GenerateActKey = ""
        Using rng As RandomNumberGenerator = RandomNumberGenerator.Create()
            Dim rndByte(0) As Byte
            Do While Len(GenerateActKey) <> 30
                rng.GetBytes(rndByte)
                ' Bytes 250 to 255 are dropped so that 0 to 249 remain. Each digit 0 to 9 then
                ' covers exactly 25 byte values, which keeps the digits evenly likely.
                If rndByte(0) >= 250 Then Continue Do
                Dim storeRND As Integer = rndByte(0) Mod 10
                GenerateActKey = GenerateActKey & storeRND
            Loop
        End Using
    End Function

    ''' <summary>
    ''' Checks an activation code against a 30-digit key. Each of the six 5-digit segments of the
    ''' key is transformed by a product-specific routine, and the results are joined in the order 5,
    ''' 1, 6, 3, 4, 2. The result must equal the code exactly.
    ''' </summary>
    Public Function TestActivationCode(ByVal ActKey As String, ByVal ActCode As String) As Boolean
        ' Both values must be exactly 30 characters. A non-numeric segment makes CInt throw, and
        ' that exception reaches the caller.
        If Not Len(ActKey) = 30 Then Return False
        If Not Len(ActCode) = 30 Then Return False
        Dim FirstSeg As Integer = CInt(Mid(ActKey, 1, 5)) 'for position 1
        Dim SecSeg As Integer = CInt(Mid(ActKey, 6, 5)) 'for position 6
        Dim ThirdSeg As Integer = CInt(Mid(ActKey, 11, 5)) 'for position 11
        Dim FourthSeg As Integer = CInt(Mid(ActKey, 16, 5)) 'for position 16
        Dim FifthSeg As Integer = CInt(Mid(ActKey, 21, 5))  'position 21
        Dim SixthSeg As Integer = CInt(Mid(ActKey, 26, 5))  'position 26
        ' Individual2012 never accepts a code. For products other than Business and Enterprise,
        ' the segments are joined as parsed integers without being transformed.
        Select Case AppSettingFor
            Case ObberenApplication.Individual2012
                Return False
            Case ObberenApplication.Business2012
                FirstSeg = ComputeDigitsPrem(FirstSeg)
                SecSeg = ComputeDigitsPrem(SecSeg)
                ThirdSeg = ComputeDigitsPrem(ThirdSeg)
                FourthSeg = ComputeDigitsPrem(FourthSeg)
                FifthSeg = ComputeDigitsPrem(FifthSeg)
                SixthSeg = ComputeDigitsPrem(SixthSeg)
            Case ObberenApplication.Enterprise2012
                FirstSeg = ComputeDigitsEnt(FirstSeg)
                SecSeg = ComputeDigitsEnt(SecSeg)
                ThirdSeg = ComputeDigitsEnt(ThirdSeg)
                FourthSeg = ComputeDigitsEnt(FourthSeg)
                FifthSeg = ComputeDigitsEnt(FifthSeg)
                SixthSeg = ComputeDigitsEnt(SixthSeg)
        End Select
        ' Business and Enterprise segments are always five digits, so the joined value is 30
        ' characters, the same length as ActCode.
        Dim DestinationAusKey As String = FifthSeg & FirstSeg & SixthSeg & ThirdSeg & FourthSeg & SecSeg
        If StrComp(DestinationAusKey, ActCode, CompareMethod.Binary) <> 0 Then Return False Else Return True
    End Function
    ''' <summary>
    ''' Maps a segment to a five-digit number from 10000 to 99999. It grows the value by repeated
    ''' multiplication by 3.112561 to at least 1e9, then divides by 2.9741 until the value is in
    ''' range.
    ''' </summary>
    Private Function ComputeDigitsEnt(ByVal Digits As Integer) As Integer
ComputeDigits:

        ' Decimal keeps the repeated multiplications exact to its precision, so the result is the
        ' same on every run.
        Dim MultCalc As New Decimal(Digits)

        ' Zero would never grow, so it starts from 1 instead.
        If MultCalc = 0 Then MultCalc = 1

Multiply:

        ' For example, 1 needs about 19 multiplications to pass 1e9, and 99999 needs far fewer.
        Do Until MultCalc >= 1000000000
            MultCalc = MultCalc * 3.112561D
        Loop


        'FINAL
        Do Until MultCalc >= 10000 And MultCalc < 100000
            ' Each division takes the value down by a factor of 2.9741. A value just over 100000
            ' lands near 33624, so it ends inside the range. A quotient below 10000 is set to
            ' 12098, which is in range and ends the loop.
            MultCalc = MultCalc / 2.9741D
            If MultCalc < 10000 Then MultCalc = 12098
        Loop

        ' The conversion to Long rounds the Decimal. The range test below re-checks the five-digit
        ' rule after rounding.
        Dim FinalDigits As Long = MultCalc

        If FinalDigits < 10000 Or FinalDigits >= 100000 Then GoTo ComputeDigits
        Return CInt(FinalDigits)

    End Function
    ''' <summary>
    ''' Same scheme as ComputeDigitsEnt with different constants: multiply by 2.712561, divide by
    ''' 2.3385, and use 55812 as the replacement value. The two products therefore map the same key
    ''' to different codes.
    ''' </summary>
    Private Function ComputeDigitsPrem(ByVal Digits As Integer) As Integer
ComputeDigits:

        Dim MultCalc As New Decimal(Digits)

        If MultCalc = 0 Then MultCalc = 1

Multiply:

        Do Until MultCalc >= 1000000000
            MultCalc = MultCalc * 2.712561D
        Loop


        'FINAL
        Do Until MultCalc >= 10000 And MultCalc < 100000
            ' Dividing by 2.3385, a value just over 100000 lands near 42762.
            MultCalc = MultCalc / 2.3385D
            If MultCalc < 10000 Then MultCalc = 55812
        Loop

        Dim FinalDigits As Long = MultCalc

        If FinalDigits < 10000 Or FinalDigits >= 100000 Then GoTo ComputeDigits
        Return CInt(FinalDigits)

    End Function
    ''' <summary>
    ''' The numbers are 0, 1, 3, 4 and 5, with no 2. They do not match the type codes that
    ''' uPerformRegistration sends to the service.
    ''' </summary>
    Public Enum ObberenApplication
        Business2012 = 0
        Individual2012 = 1
        Enterprise2012 = 3
        RST2012 = 4
        Individual2011 = 5
    End Enum

    ''' <summary>
    ''' Declared without a return type, so it returns Object. The value is blank when the product is
    ''' unregistered.
    ''' </summary>
    Public Function GetCompanyName()
        GetCompanyName = CompanyName
    End Function

    ''' <summary>
    ''' Returns the raw install key without the hyphens that CheckActivationValid adds for display;
    ''' it is blank when the product is unregistered.
    ''' </summary>
    Public Function GetInstallKey()
        GetInstallKey = InstallKey
    End Function
End Class

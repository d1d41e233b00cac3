Imports NorreLio.Obberen.Common.Settings

''' <summary>
''' The jobs of the settings and licensing library (004) through its own classes, on the files they
''' keep in the shared application data folder (/usr/share under Mono), and the example.
''' </summary>
Public Class SettingsTests

    ''' <summary>
    ''' The ownership text that serves as the encryption key when these tests hand-write files in
    ''' the 2011 format.
    ''' </summary>
    Private Const Ownership2011 As String = "Obberen Accounting (c) 2011 NorreLio - All Rights Reserved"

    ''' <summary>
    ''' Joins the common application data folder, a vendor subfolder and the file name.
    ''' </summary>
    Private Shared Function SharedFile(ByVal Folder As String, ByVal Name As String) As String
        Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), Folder, Name)
    End Function

    ''' <summary>
    ''' Deletes the named settings files, so each test starts as a fresh install.
    ''' </summary>
    Private Shared Function Fresh(ByVal ParamArray Names() As String) As String
        ' Names(0) is returned afterwards, so at least one name must be passed; with none, the
        ' index would fail after the loop.
        For Each n As String In Names
            File.Delete(SharedFile("Obberen", n))
        Next
        Return SharedFile("Obberen", Names(0))
    End Function

    ' ------------------------------------------------------------------ clGlobalSet

    <Fact>
    Public Sub GlobalSettingsSavedAreReadBackBySameEdition()
        ' Only the 2012 Business file is removed, so the read back can see nothing but what this
        ' save wrote.
        Fresh("BusGlobalSet12.xml")
        Dim oSet As New clGlobalSet(clGlobalSet.ObberenApplication.Business2012)
        oSet.LastUsedDatabase = "Obberen_Sample2012"
        oSet.ErrorContactMe = True
        oSet.LastUpdateReminder = #3/14/2011#
        oSet.MainPanelRigthWidth = 300
        oSet.SaveSettings()

        ' A new instance reads the file when it is built, so values saved by one instance show up
        ' in another of the same edition.
        Dim oRead As New clGlobalSet(clGlobalSet.ObberenApplication.Business2012)
        Assert.Equal("Obberen_Sample2012", oRead.LastUsedDatabase)
        Assert.True(oRead.ErrorContactMe)
        Assert.Equal(#3/14/2011#, oRead.LastUpdateReminder)
        Assert.Equal(300, oRead.MainPanelRigthWidth)
        ' MainHeight was never set, so 768 is the default that comes through the save unchanged.
        Assert.Equal(768, oRead.MainHeight)
    End Sub

    <Fact>
    Public Sub GlobalSettingsOfAnotherEditionAreUntouchedAndNoFileGivesDefaults()
        ' Each edition keeps its own file. After the SMS save the Enterprise file is still absent,
        ' and the Enterprise instance falls back to defaults: empty user name, today's date, width
        ' 1024 and panel 253.
        Dim sEnt As String = Fresh("EntGlobalSet12.xml", "SMSGlobalSet12.xml")
        Dim oSMS As New clGlobalSet(clGlobalSet.ObberenApplication.SMS2012)
        oSMS.LastUsedUserName = "clerk"
        oSMS.SaveSettings()

        Assert.False(File.Exists(sEnt))
        Dim oEnt As New clGlobalSet(clGlobalSet.ObberenApplication.Enterprise2012)
        Assert.Equal("", oEnt.LastUsedUserName)
        Assert.Equal(Date.Today, oEnt.LastUpdateReminder)
        Assert.Equal(1024, oEnt.MainWidth)
        Assert.Equal(253, oEnt.MainPanelRigthWidth)
    End Sub

    ' ------------------------------------------------------------------ clServerSet

    <Fact>
    Public Sub BusinessServersAreSavedAndReloadedWithCredentialsEncrypted()
        ' The user name and password must not appear as plain text anywhere in the saved XML, so
        ' both are stored encrypted.
        Dim sFile As String = Fresh("BusServSet12.xml")
        Dim oSet As New clServerSet(clServerSet.ObberenApplication.Business2012)
        Dim oMain As New clServerSetDT
        oMain.ServerName = "Main"
        oMain.ServerLocation = "127.0.0.1\OBBEREN"
        oMain.UserName = "ledger"
        oMain.Password = "Secr3t-Pw"
        oMain.Port = 1500
        oMain.ActiveServer = True
        Dim oBranch As New clServerSetDT
        oBranch.ServerName = "Branch"
        ' Branch is added before Main and is still at index 0 after reloading, so list order is
        ' kept through the file.
        oSet.Add(oBranch)
        oSet.Add(oMain)
        oSet.SaveSettings()

        Dim sText As String = File.ReadAllText(sFile)
        Assert.DoesNotContain("ledger", sText)
        Assert.DoesNotContain("Secr3t-Pw", sText)
        Dim oRead As New clServerSet(clServerSet.ObberenApplication.Business2012)
        Assert.Equal(2, oRead.Count)
        ' Lookup by name ignores case: "main" finds "Main".
        Assert.Equal("ledger", oRead("main").UserName)
        Assert.Equal("Secr3t-Pw", oRead("Main").Password)
        ' PortString is a comma followed by the port when one was set, and empty for the branch
        ' entry, which never set a port or a password.
        Assert.Equal(",1500", oRead("Main").PortString)
        Assert.Equal("", oRead(0).Password)
        Assert.Equal("", oRead(0).PortString)
        ' ActiveServer returns the entry saved with its active flag set.
        Assert.Equal("Main", oRead.ActiveServer.ServerName)
    End Sub

    <Fact>
    Public Sub ServerLookupsByNameActiveServerContainsAndRemove()
        Fresh("EntServSet12.xml")
        Dim oSet As New clServerSet(clServerSet.ObberenApplication.Enterprise2012)
        ' Two entries share the name SRV1 and differ only by location, so the tests can tell which
        ' duplicate a lookup or Remove hits.
        For Each sLocation As String In {"first", "second"}
            Dim oDup As New clServerSetDT
            oDup.ServerName = "SRV1"
            oDup.ServerLocation = sLocation
            oSet.Add(oDup)
        Next
        oSet.SaveSettings()

        Dim oRead As New clServerSet(clServerSet.ObberenApplication.Enterprise2012)
        ' No entry is flagged: a blank entry, not added to the list.
        Assert.Equal("", oRead.ActiveServer.ServerName)
        ' A name not found gives a blank entry that is not in the list.
        Assert.Equal("", oRead("Nowhere").ServerName)
        Assert.False(oRead.Contains("Nowhere"))
        ' With duplicates the lookups find the first and Remove takes the last.
        Assert.Equal("first", oRead("srv1").ServerLocation)
        ' The first Remove takes the last duplicate ("second") and leaves "first"; the second
        ' takes the remaining one. Saving the empty list means a new instance reads zero entries.
        oRead.Remove("Srv1")
        Assert.Equal(1, oRead.Count)
        Assert.Equal("first", oRead(0).ServerLocation)
        oRead.Remove("SRV1")
        Assert.False(oRead.Contains("SRV1"))
        oRead.SaveSettings()
        Assert.Equal(0, New clServerSet(clServerSet.ObberenApplication.Enterprise2012).Count)
    End Sub

    <Fact>
    Public Sub Enterprise2011ServersAreReadWithThe2011TextAndOtherKeysLoadBlank()
        ' Writes a 2011-format file by hand through the typed dataset, bypassing clServerSet, with
        ' the user name encrypted under the 2011 text.
        Dim sFile As String = Fresh("EntServSet11.xml")
        Dim oEnc As New clEncryption
        Dim ds As New dsServerSet
        Dim dr As dsServerSet.tblServersRow = ds.tblServers.NewtblServersRow
        dr.ServerName = "Old"
        dr.UserName = oEnc.uEncryptString("olduser", Ownership2011)
        ' Written with the 2012 text, so it cannot be read as a 2011 value.
        dr.Password = oEnc.uEncryptString("oldpass", "Obberen Accounting (c) 2012 NorreLio - All Rights Reserved")
        dr.Port = 1433
        ds.tblServers.AddtblServersRow(dr)
        Directory.CreateDirectory(Path.GetDirectoryName(sFile))
        ds.WriteXml(sFile, XmlWriteMode.IgnoreSchema)

        ' Read as Enterprise2011, the user name decrypts. The password encrypted under another key
        ' loads as an empty string rather than failing the load.
        Dim oRead As New clServerSet(clServerSet.ObberenApplication.Enterprise2011)
        Assert.Equal(1, oRead.Count)
        Assert.Equal("olduser", oRead("Old").UserName)
        Assert.Equal("", oRead("Old").Password)
        ' Saved, the list goes to the 2012 file, written with the 2012 text.
        Fresh("EntServSet12.xml")
        oRead.SaveSettings()
        Dim o2012 As New clServerSet(clServerSet.ObberenApplication.Enterprise2012)
        Assert.Equal("olduser", o2012("Old").UserName)
    End Sub

    ' ------------------------------------------------------------------ clServerSetDBSMS

    <Fact>
    Public Sub SMSDatabaseEntriesAreSavedAndReloadedWithFiltersAndFields()
        ' The list is saved as SMSTerminal and read back as SMS2012, so both editions use the same
        ' file.
        Dim sFile As String = Fresh("SMSDBServSet12.xml")
        Dim oSet As New clServerSetDBSMS(clServerSetDBSMS.ObberenApplication.SMSTerminal)
        Dim oEntry As New clServerSetDB
        oEntry.ServerName = "Customers"
        oEntry.ServerLocation = "127.0.0.1"
        oEntry.UserName = "sa"
        oEntry.Password = "Db-Pa55"
        oEntry.DatabaseName = "CRM"
        oEntry.TableName = "tblContacts"
        ' Only filter slot 3 is set; slot 1 stays unchecked after reloading, so each slot is
        ' stored on its own.
        oEntry.mFilter3Checked = True
        oEntry.mField3 = "City"
        oEntry.mOperator3 = 2
        oEntry.mFiltText3 = "Cape Town"
        oEntry.mCellField = "Mobile"
        oEntry.mSortField = "Surname"
        oSet.Add(oEntry)
        Dim oOther As New clServerSetDB
        oOther.ServerName = "Suppliers"
        oSet.Add(oOther)
        oSet.SaveSettings()

        ' The database password does not appear in plain text in the file.
        Assert.DoesNotContain("Db-Pa55", File.ReadAllText(sFile))
        Dim oRead As New clServerSetDBSMS(clServerSetDBSMS.ObberenApplication.SMS2012)
        Dim oBack As clServerSetDB = oRead("customers")
        Assert.Equal("sa", oBack.UserName)
        Assert.Equal("Db-Pa55", oBack.Password)
        Assert.Equal("tblContacts", oBack.TableName)
        Assert.True(oBack.mFilter3Checked)
        Assert.False(oBack.mFilter1Checked)
        Assert.Equal(2, oBack.mOperator3)
        Assert.Equal("Cape Town", oBack.mFiltText3)
        Assert.Equal("Mobile", oBack.mCellField)
        Assert.Equal("Surname", oBack.mSortField)
        ' The active entry of the DB list is simply its first.
        Assert.Equal("Customers", oRead.ActiveServer.ServerName)
        ' Remove also ignores case, and afterwards Suppliers moves up to index 0.
        oRead.Remove("CUSTOMERS")
        Assert.False(oRead.Contains("Customers"))
        Assert.Equal("Suppliers", oRead(0).ServerName)
    End Sub

    ' ------------------------------------------------------------------ clServerSetIndividual

    <Fact>
    Public Sub IndividualServerIsSavedAndReloaded()
        Fresh("IndServSet12.xml")
        ' With no file, IsSetup is False; after a save it is True.
        Assert.False(New clServerSetIndividual(clServerSetIndividual.ObberenApplication.Individual2012).IsSetup)
        Dim oSet As New clServerSetIndividual(clServerSetIndividual.ObberenApplication.Individual2012)
        oSet.InstanceName = "127.0.0.1\OBBERENIND"
        oSet.UserName = "solo"
        oSet.Password = "Ind-Pw"
        oSet.SaveSettings()

        ' The password must not appear in plain text in the saved file.
        Assert.DoesNotContain("Ind-Pw", File.ReadAllText(SharedFile("Obberen", "IndServSet12.xml")))
        Dim oRead As New clServerSetIndividual(clServerSetIndividual.ObberenApplication.Individual2012)
        Assert.True(oRead.IsSetup)
        Assert.Equal("127.0.0.1\OBBERENIND", oRead.InstanceName)
        Assert.Equal("solo", oRead.UserName)
        Assert.Equal("Ind-Pw", oRead.Password)
    End Sub

    <Fact>
    Public Sub Individual2011IsReadWithThe2011TextAndOtherKeysLoadBlankButSetUp()
        ' The user name uses the 2011 text, but the password uses a random Guid key. The password
        ' therefore loads empty, yet IsSetup stays True.
        Dim sFile As String = Fresh("IndServSet11.xml")
        Dim oEnc As New clEncryption
        Dim ds As New dsServerSetBasic
        Dim dr As dsServerSetBasic.tblServerSetRow = ds.tblServerSet.NewtblServerSetRow
        dr.InstanceName = "OLD"
        dr.UserName = oEnc.uEncryptString("old", Ownership2011)
        dr.Password = oEnc.uEncryptString("pw", Guid.NewGuid.ToString)
        ds.tblServerSet.AddtblServerSetRow(dr)
        Directory.CreateDirectory(Path.GetDirectoryName(sFile))
        ds.WriteXml(sFile, XmlWriteMode.IgnoreSchema)

        Dim oRead As New clServerSetIndividual(clServerSetIndividual.ObberenApplication.Individual2011)
        Assert.True(oRead.IsSetup)
        Assert.Equal("old", oRead.UserName)
        Assert.Equal("", oRead.Password)
    End Sub

    ' ------------------------------------------------------------------ clServerSetSMS

    <Fact>
    Public Sub SMSGatewayAccountIsSavedAndReloaded()
        ' With no file, the user name is empty and LastReplyID is 0.
        Dim sFile As String = Fresh("SMSServSet12.xml")
        Dim oSet As New clServerSetSMS
        Assert.Equal("", oSet.UserName)
        Assert.Equal(0L, oSet.LastReplyID)
        oSet.UserName = "smsuser"
        oSet.Password = "Gw-Pa55"
        ' 5000000001 is beyond the Int32 range, so this checks that LastReplyID keeps a 64-bit
        ' value through the file.
        oSet.LastReplyID = 5000000001L
        oSet.SaveSettings()

        Dim sText As String = File.ReadAllText(sFile)
        Assert.DoesNotContain("smsuser", sText)
        Assert.DoesNotContain("Gw-Pa55", sText)
        Dim oRead As New clServerSetSMS
        Assert.Equal("smsuser", oRead.UserName)
        Assert.Equal("Gw-Pa55", oRead.Password)
        Assert.Equal(5000000001L, oRead.LastReplyID)
    End Sub

    <Fact>
    Public Sub SMSGatewayAccountWrittenWithAnotherKeyLoadsBlank()
        ' The user name uses the 2011 text and the password is not encrypted at all; both load
        ' blank. LastReplyID is stored unencrypted and reads back as 7.
        Dim sFile As String = Fresh("SMSServSet12.xml")
        Dim oEnc As New clEncryption
        Dim ds As New dsServerSetSMS
        Dim dr As dsServerSetSMS.tblServerSetSMSRow = ds.tblServerSetSMS.NewtblServerSetSMSRow
        dr.UserName = oEnc.uEncryptString("smsuser", Ownership2011)
        dr.Password = "not encrypted"
        dr.LastReplyID = 7
        ds.tblServerSetSMS.AddtblServerSetSMSRow(dr)
        Directory.CreateDirectory(Path.GetDirectoryName(sFile))
        ds.WriteXml(sFile, XmlWriteMode.IgnoreSchema)

        Dim oRead As New clServerSetSMS
        Assert.Equal("", oRead.UserName)
        Assert.Equal("", oRead.Password)
        Assert.Equal(7L, oRead.LastReplyID)
    End Sub

    ' ------------------------------------------------------------------ clProdSet (offline)

    Private Shared Function FreshInstall(ByVal App As clProdSet.ObberenApplication, ByVal ProdFile As String) As clProdSet
        ' The product file lives under a different vendor folder from the other settings; deleting
        ' it makes the constructor see a fresh install.
        File.Delete(SharedFile("Contoso", ProdFile))
        Return New clProdSet(App)
    End Function

    <Fact>
    Public Sub FreshInstallIsAnEvaluation()
        Dim oProd As clProdSet = FreshInstall(clProdSet.ObberenApplication.Business2012, "BusProdSet12.xml")
        ' The shared globals are first set to other values, so the assertions show that a failed
        ' check overwrites them with the evaluation name and an empty install key.
        PL_RegisteredCompanyName = "Someone"
        PL_InstallKey = "x"
        Assert.False(oProd.CheckActivationValid("WD-123456"))
        Assert.Equal("Evaluation Version", PL_RegisteredCompanyName)
        Assert.Equal("", PL_InstallKey)
        Assert.Equal("", oProd.GetInstallKey())
        ' Demo versions cannot change an activation password; nothing reaches the service.
        Dim ex As SoftwareActivationException = Assert.Throws(Of SoftwareActivationException)(Sub() oProd.ChangeActPassword("old", "new"))
        Assert.Equal("Cannot change activation password on demo versions.", ex.Message)
        Assert.NotEqual("", ex.ErrorTitle)
        Assert.NotEqual("", ex.Resolve)
    End Sub

    <Fact>
    Public Sub RegistrationWrittenWithAnotherKeyIsAnEvaluation()
        ' Every field is encrypted under a random key, so none of them decrypts. The check fails,
        ' the company name comes back empty, and the file is deleted at the end so later tests
        ' start fresh.
        Dim sFile As String = SharedFile("Contoso", "EntProdSet12.xml")
        Dim oEnc As New clEncryption
        Dim sKey As String = Guid.NewGuid.ToString
        Dim ds As New dsProdSet
        Dim dr As dsProdSet.tblProdSetRow = ds.tblProdSet.NewtblProdSetRow
        dr.ProdID = oEnc.uEncryptString("ProductID", sKey)
        dr.InstallKey = oEnc.uEncryptString("4022012345678901234567890", sKey)
        dr.HDDSerial = oEnc.uEncryptString("WD-123456", sKey)
        dr.Company = oEnc.uEncryptString("Forged Ltd", sKey)
        ds.tblProdSet.AddtblProdSetRow(dr)
        Directory.CreateDirectory(Path.GetDirectoryName(sFile))
        ds.WriteXml(sFile, XmlWriteMode.IgnoreSchema)

        Dim oProd As New clProdSet(clProdSet.ObberenApplication.Enterprise2012)
        Assert.False(oProd.CheckActivationValid("WD-123456"))
        Assert.Equal("Evaluation Version", PL_RegisteredCompanyName)
        Assert.Equal("", oProd.GetCompanyName())
        File.Delete(sFile)
    End Sub

    <Fact>
    Public Sub ActivationKeysHave30DigitsAndWrongCodesAreRefused()
        ' GenerateActKey gives 30 digits, and two calls give different keys.
        Dim oProd As clProdSet = FreshInstall(clProdSet.ObberenApplication.Business2012, "BusProdSet12.xml")
        Dim sKey As String = oProd.GenerateActKey()
        Assert.Matches("^[0-9]{30}$", sKey)
        Assert.NotEqual(sKey, oProd.GenerateActKey())
        ' A valid code is six 5-digit segments of 10000 or more, so it never starts with 0.
        Assert.False(oProd.TestActivationCode(sKey, New String("0"c, 30)))
        Assert.False(oProd.TestActivationCode(sKey, sKey & "0"))
        Assert.False(oProd.TestActivationCode(Mid(sKey, 2), New String("1"c, 30)))
        ' The Enterprise edition also refuses the all-zero code.
        Dim oEnt As New clProdSet(clProdSet.ObberenApplication.Enterprise2012)
        Assert.False(oEnt.TestActivationCode(sKey, New String("0"c, 30)))
        ' Individual is never activated by code.
        Dim oInd As clProdSet = FreshInstall(clProdSet.ObberenApplication.Individual2012, "IndProdSet12.xml")
        Assert.False(oInd.TestActivationCode(sKey, New String("1"c, 30)))
    End Sub

    ' ------------------------------------------------------------------ the example

    <Fact>
    Public Sub ExamplePrintsWhatItWroteAndReadBack()
        ' The SMS settings file is removed, so the example writes and reads its own account. Its
        ' output reports the password only by length.
        Fresh("SMSServSet12.xml")
        Dim sSMS As String = RunExample("sms gwuser gwpass1")
        Assert.Contains("SMS gateway account: user ""gwuser"", password of 7 characters, last reply ID 0", sSMS)
        Assert.Contains("read back as written: True", sSMS)
    End Sub

    ''' <summary>Runs the example, bin/ObberenExample.exe, under Mono as a user would; it must end well.</summary>
    Private Shared Function RunExample(ByVal Args As String) As String
        ' The example is expected one folder above the folder holding the test assembly.
        Dim sExe As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "ObberenExample.exe"))
        Dim psi As New Diagnostics.ProcessStartInfo("mono", """" & sExe & """ " & Args)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        ' MONO_IOMAP=all makes Mono match file paths without regard to case or Windows separators.
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Diagnostics.Process = Diagnostics.Process.Start(psi)
            ' Output is read to the end before WaitForExit, so a full output pipe cannot leave the
            ' child process blocked.
            Dim sOut As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            ' A nonzero exit code fails the test, with the captured output as the message.
            Assert.True(p.ExitCode = 0, sOut)
            Return sOut
        End Using
    End Function

End Class

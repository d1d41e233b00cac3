''' <summary>
''' The libraries' example, and the way to set up what the suite's own setup screens would:
'''   ObberenExample.exe sms USER PASSWORD
'''       writes the SMS gateway account (clServerSetSMS) and reads it back;
'''   ObberenExample.exe db NAME SERVER DATABASE TABLE USER PASSWORD [PORT]
'''       writes (or replaces) the database connection entry NAME that the SMS program imports
'''       recipients from (clServerSetDBSMS) and reads it back.
'''   ObberenExample.exe company SERVER LOGIN PASSWORD NAME
'''       makes the company database paldbNAME on the SQL Server SERVER (001's clDBOpts) with a GL
'''       template and a user's settings (clUserSet), backs it up, restores it as paldbNAMECopy and
'''       reads the user's settings back from the copy.
''' Every run then lists what is stored and reports the licence state of each edition.
''' </summary>
Module Program

    Function Main(ByVal args() As String) As Integer
        Try
            If args.Length = 3 AndAlso args(0) = "sms" Then
                Dim oSMS As New clServerSetSMS
                oSMS.UserName = args(1)
                oSMS.Password = args(2)
                oSMS.SaveSettings()
                Console.WriteLine("Wrote the SMS gateway account of user " & args(1) & ".")
            ElseIf (args.Length = 7 OrElse args.Length = 8) AndAlso args(0) = "db" Then
                Dim oDBSet As New clServerSetDBSMS(clServerSetDBSMS.ObberenApplication.SMSTerminal)
                ' One entry per name: an entry of the same name is replaced.
                If oDBSet.Contains(args(1)) Then oDBSet.Remove(args(1))
                Dim oEntry As New clServerSetDB
                oEntry.ServerName = args(1)
                oEntry.ServerLocation = args(2)
                oEntry.DatabaseName = args(3)
                oEntry.TableName = args(4)
                oEntry.UserName = args(5)
                oEntry.Password = args(6)
                If args.Length = 8 Then oEntry.Port = CInt(args(7))
                oDBSet.Add(oEntry)
                oDBSet.SaveSettings()
                Console.WriteLine("Wrote the database connection entry " & args(1) & ".")
            ElseIf args.Length = 5 AndAlso args(0) = "company" Then
                ' 001 as a caller uses it: a new Business company, its GL accounts and a user's
                ' settings, backed up and restored as a second company, where the settings are read.
                Using cn As New SqlClient.SqlConnection("Data Source=" & args(1) & ";User ID=" & args(2) & ";Password=" & args(3) & ";Initial Catalog=master;Pooling=False")
                    cn.Open()
                    Dim oDB As New clDBOpts(cn, clDBOpts.ObberenApplication.Business2012)
                    oDB.NewDB(args(4))
                    oDB.InsertGLTemplate()
                    Dim oUser As New clUserSet(cn, False, "admin")
                    oUser.DaysCustAged = 45
                    oUser.SaveSettingsOnAppClose()
                    Dim sCopy As String = clDBOpts.DatabasePrefix & args(4) & "Copy"
                    Dim sBackup As String = "C:\" & args(4) & ".palbk"
                    oDB.BackupCurrent(sBackup)
                    oDB.RestoreDBAsNew(sBackup, sCopy)
                    cn.ChangeDatabase(sCopy)
                    Console.WriteLine("Company " & clDBOpts.DatabasePrefix & args(4) & " made with " & _
                                      New SqlClient.SqlCommand("SELECT COUNT(*) FROM tblAccounts", cn).ExecuteScalar() & _
                                      " accounts, backed up to " & sBackup & " and restored as " & sCopy & ".")
                    Dim oUserRead As New clUserSet(cn, False, "admin")
                    Console.WriteLine("  user admin's settings in " & sCopy & ": days for customer ageing " & oUserRead.DaysCustAged & _
                                      ", read back as written: " & (oUserRead.DaysCustAged = 45))
                End Using
            ElseIf args.Length > 0 Then
                Console.WriteLine("Usage: ObberenExample.exe [sms USER PASSWORD | db NAME SERVER DATABASE TABLE USER PASSWORD [PORT] | company SERVER LOGIN PASSWORD NAME]")
                Return 2
            End If

            ' Read back through new instances, as the SMS program does.
            Dim oSMSRead As New clServerSetSMS
            Console.WriteLine("SMS gateway account: user """ & oSMSRead.UserName & """, password of " & _
                              Len(oSMSRead.Password) & " characters, last reply ID " & oSMSRead.LastReplyID)
            If args.Length = 3 Then
                Console.WriteLine("  read back as written: " & (oSMSRead.UserName = args(1) AndAlso oSMSRead.Password = args(2)))
            End If
            Dim oDBRead As New clServerSetDBSMS(clServerSetDBSMS.ObberenApplication.SMSTerminal)
            Console.WriteLine("Database connection entries: " & oDBRead.Count)
            For Each oSD As clServerSetDB In oDBRead
                Console.WriteLine("  " & oSD.ServerName & ": server " & oSD.ServerLocation & oSD.PortString & _
                                  ", database " & oSD.DatabaseName & ", table " & oSD.TableName & _
                                  ", user """ & oSD.UserName & """, password of " & Len(oSD.Password) & " characters")
            Next
            If args.Length >= 7 Then
                Dim oSD As clServerSetDB = oDBRead(args(1))
                Console.WriteLine("  read back as written: " & (oSD.ServerLocation = args(2) AndAlso oSD.UserName = args(5) AndAlso oSD.Password = args(6)))
            End If

            ' The licence state: no disk serial is given here, so only a registration whose
            ' disk serial is blank could count, and a fresh install is an evaluation.
            For Each oApp As clProdSet.ObberenApplication In New clProdSet.ObberenApplication() { _
                    clProdSet.ObberenApplication.Business2012, clProdSet.ObberenApplication.Enterprise2012}
                Dim oProd As New clProdSet(oApp)
                Dim bValid As Boolean = oProd.CheckActivationValid("")
                Console.WriteLine("Licence " & oApp.ToString & ": " & IIf(bValid, "activated", "not activated") & _
                                  ", registered to """ & PL_RegisteredCompanyName & """")
            Next
            Return 0
        Catch ex As Exception
            Console.WriteLine("Error: " & ex.Message)
            Return 1
        End Try
    End Function

End Module

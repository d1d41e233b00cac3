''' <summary>
''' The libraries' example, and the way to set up what the suite's own setup screens would:
'''   ObberenExample.exe sms USER PASSWORD
'''       writes the SMS gateway account (clServerSetSMS) and reads it back;
'''   ObberenExample.exe db NAME SERVER DATABASE TABLE USER PASSWORD [PORT]
'''       writes (or replaces) the database connection entry NAME that the SMS program imports
'''       recipients from (clServerSetDBSMS) and reads it back.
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
            ElseIf args.Length > 0 Then
                Console.WriteLine("Usage: ObberenExample.exe [sms USER PASSWORD | db NAME SERVER DATABASE TABLE USER PASSWORD [PORT]]")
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

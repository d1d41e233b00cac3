' Stand-in for the SMS gateway's web service SendSMS.asmx (client SMSGATE.SendSMS in 002): the
' accounts and their credits in accounts.xml, each message sent kept in sent.xml, and the replies
' that phones send back in replies.xml (each naming the ID of the sent message that it answers).
Imports System.Text.RegularExpressions

Friend Module SmsGateway

    Friend Const ServicePath As String = "/SMSGateway/SendSMS.asmx"
    Friend Const ServiceNamespace As String = "http://smsgate.example/"

    Private ReadOnly SentColumns() As String = {"ID", "UserName", "Number", "Message", "CustomerID", "SentOn"}

    Friend Function Invoke(ByVal c As SoapCall) As Object
        Dim accounts As DataTable = Load("accounts.xml", "Accounts", "Account", "UserName", "Password", "Credits")
        Dim account As DataRow = accounts.Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) Text(r("UserName")) = c.Arg("UserName") AndAlso Text(r("Password")) = c.Arg("Password"))
        Select Case c.Method
            Case "CheckCredits"
                If account Is Nothing Then Return "Login failed: unknown user name or wrong password."
                Return CStr(ToLong(account("Credits")))
            Case "BulkSMS"
                If account Is Nothing Then Return -1L
                Return BulkSMS(accounts, account, c.ArgDataSet("ds"))
            Case "RepliesDataset"
                If account Is Nothing Then Throw New SoapFaultException("Login failed: unknown user name or wrong password.")
                Return Replies(Text(account("UserName")), c.ArgLong("LastID"))
            Case Else
                Throw New SoapFaultException("Unknown method " & c.Method)
        End Select
    End Function

    ''' <summary>
    ''' Sends each row (number, message, customer ID) of the first table: a 10-digit number that
    ''' starts with 0 and a message of 1 to 160 characters takes one credit and is kept as sent.
    ''' Returns how many were not sent.
    ''' </summary>
    Private Function BulkSMS(ByVal accounts As DataTable, ByVal account As DataRow, ByVal ds As DataSet) As Long
        Dim sent As DataTable = Load("sent.xml", "SentMessages", "Sent", SentColumns)
        Dim credits As Long = ToLong(account("Credits"))
        Dim failed As Long = 0
        If ds.Tables.Count = 0 Then Return 0
        For Each row As DataRow In ds.Tables(0).Rows
            Dim number As String = Text(row(0)).Trim()
            Dim message As String = Text(row(1))
            If credits > 0 AndAlso Regex.IsMatch(number, "^0[0-9]{9}$") AndAlso message.Length >= 1 AndAlso message.Length <= 160 Then
                sent.Rows.Add(NextID(sent), account("UserName"), number, message, If(ds.Tables(0).Columns.Count > 2, Text(row(2)), ""), FromDate(Now))
                credits -= 1
            Else
                failed += 1
            End If
        Next
        account("Credits") = CStr(credits)
        Save(sent, "sent.xml")
        Save(accounts, "accounts.xml")
        Return failed
    End Function

    ''' <summary>
    ''' The account's replies with an ID above LastID, oldest first, in the columns that the SMS
    ''' program reads by position; the cell number in international (27) form.
    ''' </summary>
    Private Function Replies(ByVal userName As String, ByVal lastID As Long) As DataSet
        Dim result As New DataSet("Replies")
        Dim table As DataTable = result.Tables.Add("Reply")
        table.Columns.Add("ID", GetType(Long))
        table.Columns.Add("SentID", GetType(Long))
        table.Columns.Add("CellNumber", GetType(String))
        table.Columns.Add("Text", GetType(String))
        table.Columns.Add("CustomerID", GetType(String))
        table.Columns.Add("SentMessage", GetType(String))
        table.Columns.Add("SentOn", GetType(Date))
        table.Columns.Add("Received", GetType(Date))
        Dim sent As DataTable = Load("sent.xml", "SentMessages", "Sent", SentColumns)
        Dim received As DataTable = Load("replies.xml", "Replies", "Reply", "ID", "SentID", "Text", "Received")
        For Each reply As DataRow In received.Rows.Cast(Of DataRow)().OrderBy(Function(r) ToLong(r("ID")))
            If ToLong(reply("ID")) <= lastID Then Continue For
            Dim original As DataRow = sent.Rows.Cast(Of DataRow)().FirstOrDefault(Function(s) ToLong(s("ID")) = ToLong(reply("SentID")))
            If original Is Nothing OrElse Text(original("UserName")) <> userName Then Continue For
            table.Rows.Add(ToLong(reply("ID")), ToLong(original("ID")), "27" & Text(original("Number")).Substring(1), Text(reply("Text")),
                           Text(original("CustomerID")), Text(original("Message")), ToDate(original("SentOn")), ToDate(reply("Received")))
        Next
        result.AcceptChanges()
        Return result
    End Function

End Module

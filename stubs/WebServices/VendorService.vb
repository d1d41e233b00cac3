' Stand-in for the vendor's web service LedgerWeb2012.asmx (client MelleMex.SyreRex2012 in 004):
' dealers and accountants from dealers.xml and accountants.xml, error reports added to
' errorreports.xml, the update check against releases.xml (whose files it also serves for
' download). The licence operations always refuse.
Imports System.Xml.Serialization

Friend Module VendorService

    Friend Const ServicePath As String = "/LedgerWeb2012_V21/LedgerWeb2012.asmx"
    Friend Const ServiceNamespace As String = "http://mellemex.co.za/"
    Private Const Refusal As String = "This server does not register, activate or license software."

    Private ReadOnly ReleaseColumns() As String = {"Product", "YearRelease", "Major", "Minor", "Build", "DBVersion", "BuildString", "DatePublished", "CanAutoUpdate", "FileLocation", "Notes", "VersionHistoryFile"}

    Friend Function Invoke(ByVal c As SoapCall) As Object
        Select Case c.Method
            Case "FindDealers"
                Return Load("dealers.xml", "Dealers", "Dealer").DataSet
            Case "FindAccountants"
                Return Load("accountants.xml", "Accountants", "Accountant").DataSet
            Case "ErrorReport2", "ErrorReport"
                Dim reports As DataTable = Load("errorreports.xml", "ErrorReports", "ErrorReport", "Received", "uidVal", "uidVal2", "EmailAddress", "Message", "StackTrace")
                reports.Rows.Add(FromDate(Now), c.Arg("uidVal"), c.Arg("uidVal2"), c.Arg("EmailAddress"), c.Arg("vMessage"), c.Arg("vStack"))
                Save(reports, "errorreports.xml")
                Return Nothing
            Case "UpdatesCheck"
                Return UpdatesCheck(c)
            Case "ReturnIndividualInstallKey"
                Throw New SoapFaultException(Refusal)
            Case "Register", "RegisterManual", "RegisterUsingPrevRelease", "ActivateOnly", "ActivateOnlyManual", "ReActivation", "DeActivation", "ChangeActPassword"
                Return New clRegister With {.Success = False, .ErrorMessage = Refusal}
            Case Else
                Throw New SoapFaultException("Unknown method " & c.Method)
        End Select
    End Function

    ''' <summary>
    ''' The newest release of the product and year; an update is there when its build is above
    ''' the caller's BuildOn. With no release held, the reply says no update.
    ''' </summary>
    Private Function UpdatesCheck(ByVal c As SoapCall) As clUpdate
        Dim newest As DataRow = Nothing
        For Each row As DataRow In Load("releases.xml", "Releases", "Release", ReleaseColumns).Rows
            If ToLong(row("Product")) = c.ArgLong("Product") AndAlso ToLong(row("YearRelease")) = c.ArgLong("YearRelease") Then
                If newest Is Nothing OrElse ReleaseVersion(row) > ReleaseVersion(newest) Then newest = row
            End If
        Next
        Dim reply As New clUpdate
        If newest Is Nothing Then Return reply
        reply.UpdateAvailable = ToLong(newest("Build")) > c.ArgLong("BuildOn")
        reply.Major = CInt(ToLong(newest("Major")))
        reply.Minor = CInt(ToLong(newest("Minor")))
        reply.Build = CInt(ToLong(newest("Build")))
        reply.DBVersion = CInt(ToLong(newest("DBVersion")))
        reply.BuildString = Text(newest("BuildString"))
        reply.DatePublished = ToDate(newest("DatePublished"))
        reply.CanAutoUpdate = String.Equals(Text(newest("CanAutoUpdate")), "true", StringComparison.OrdinalIgnoreCase)
        reply.FileLocation = c.BaseUrl & "/" & Text(newest("FileLocation")).TrimStart("/"c)
        reply.Notes = Text(newest("Notes"))
        Dim history As String = Path.Combine(Program.DataFolder, Text(newest("VersionHistoryFile")))
        If File.Exists(history) Then reply.VersionHistory = File.ReadAllBytes(history)
        Return reply
    End Function

    Private Function ReleaseVersion(ByVal row As DataRow) As Version
        Return New Version(CInt(ToLong(row("Major"))), CInt(ToLong(row("Minor"))), CInt(ToLong(row("Build"))))
    End Function

    ''' <summary>
    ''' The file in the data folder of the release whose FileLocation is this path, or Nothing.
    ''' </summary>
    Friend Function ReleaseFile(ByVal urlPath As String) As String
        For Each row As DataRow In Load("releases.xml", "Releases", "Release", ReleaseColumns).Rows
            Dim location As String = Text(row("FileLocation")).TrimStart("/"c)
            If location.Length > 0 AndAlso String.Equals("/" & location, urlPath, StringComparison.OrdinalIgnoreCase) Then
                Dim filePath As String = Path.Combine(Program.DataFolder, location)
                If File.Exists(filePath) Then Return filePath
            End If
        Next
        Return Nothing
    End Function

End Module

''' <summary>
''' The registration and activation reply, written as the client's MelleMex.clRegister reads it.
''' </summary>
<XmlType([Namespace]:="http://webservice.example/")>
Public Class clRegister
    Public Success As Boolean
    Public CompanyName As String
    Public Password As String
    Public ErrorMessage As String
    Public ActivationCode As String
End Class

''' <summary>
''' The update check's reply, written as the client's MelleMex.clUpdate reads it.
''' </summary>
<XmlType([Namespace]:="http://webservice.example/")>
Public Class clUpdate
    Public UpdateAvailable As Boolean
    Public Major As Integer
    Public Minor As Integer
    Public Build As Integer
    Public DBVersion As Integer
    Public BuildString As String
    Public DatePublished As Date
    Public CanAutoUpdate As Boolean
    Public FileLocation As String
    Public Notes As String
    <XmlElement(DataType:="base64Binary")>
    Public VersionHistory() As Byte
End Class

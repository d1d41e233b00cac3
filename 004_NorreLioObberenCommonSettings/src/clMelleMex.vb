''' <summary>
''' The interface between the local application and the obberen web for the current version (12)
''' </summary>
Public Class clMelleMex

    ''' <summary>
    ''' Every method here creates its own web service client, attaches a WebProxy carrying the
    ''' current user's default credentials, and makes one call. No client or proxy is reused between
    ''' calls.
    ''' </summary>
    Public Function uGetAccountants() As DataSet
        Dim tmpMelleMex As New MelleMex.SyreRex2012
        Dim proxy As New System.Net.WebProxy
        proxy.Credentials = System.Net.CredentialCache.DefaultCredentials
        tmpMelleMex.Proxy = proxy
        ' The DataSet comes straight from the service, and nothing here catches network or service
        ' errors, so they reach the caller.
        Return tmpMelleMex.FindAccountants
    End Function
    Public Function uGetDealers() As DataSet
        Dim tmpMelleMex As New MelleMex.SyreRex2012
        Dim proxy As New System.Net.WebProxy
        proxy.Credentials = System.Net.CredentialCache.DefaultCredentials
        tmpMelleMex.Proxy = proxy
        Return tmpMelleMex.FindDealers
    End Function
    ''' <summary>
    ''' There is no return value, so the caller's only sign of success is that no exception was
    ''' raised.
    ''' </summary>
    Public Sub uReportError(ByVal FromEmailAddress As String, ByVal Message As String, ByVal StackTrace As String)
        Dim tmpMelleMex As New MelleMex.SyreRex2012
        Dim proxy As New System.Net.WebProxy
        proxy.Credentials = System.Net.CredentialCache.DefaultCredentials
        tmpMelleMex.Proxy = proxy
        ' Sends the same mSyreRex pair that GetBasicInstallKey passes.
        tmpMelleMex.ErrorReport2(mSyreRex.CalneroVal, mSyreRex.CalneroVal2, FromEmailAddress, Message, StackTrace)
    End Sub

    Public Function GetBasicInstallKey() As String
        Dim tmpMelleMex As New MelleMex.SyreRex2012
        Dim proxy As New System.Net.WebProxy
        proxy.Credentials = System.Net.CredentialCache.DefaultCredentials
        tmpMelleMex.Proxy = proxy
        ' Returns the key string that the service produces from the mSyreRex pair, with no local
        ' processing.
        Return tmpMelleMex.ReturnIndividualInstallKey(mSyreRex.CalneroVal, mSyreRex.CalneroVal2)
    End Function

End Class

''' <summary>
''' The client's identifier pair that the vendor's service receives with each call. Both come from
''' this library's application settings (CalneroVal, CalneroVal2) and are empty unless the
''' program's config file sets them.
''' </summary>
Public Module mSyreRex

    Public Function CalneroVal() As String
        Return My.Settings.CalneroVal
    End Function

    Public Function CalneroVal2() As String
        Return My.Settings.CalneroVal2
    End Function

End Module

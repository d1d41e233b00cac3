' Asks the SMS web service for the remaining credits, using the user name and password from the
' server SMS settings, and returns the count as an integer.
Imports NorreLio.Obberen.Common.Settings

Friend Class clSMSGateway


#Region "Constants and Routines"


    Friend Function uCheckCredits() As Integer

        Try

            Dim clSMSServerSettings As New clServerSetSMS

            Dim weSMSWebService As SMSGATE.SendSMS = New SMSGATE.SendSMS
            Dim strCredits As String = weSMSWebService.CheckCredits(clSMSServerSettings.UserName, _
                                                                    clSMSServerSettings.Password)
            clSMSServerSettings = Nothing

            ' A non-numeric reply is reported as a login failure.
            If Not IsNumeric(strCredits) Then
                Throw New SMSGatewayException("Username / Password failure.")
            Else
                Return CInt(strCredits)
            End If

        Catch ex As Exception
            Throw ex

        Finally
            ' An empty catch keeps a failed close from replacing the result or exception.
            Try
                If mSystemVariables.cn.State <> ConnectionState.Closed Then
                    Call mSystemVariables.cn.Close()
                End If
            Catch
            End Try

        End Try

    End Function

#End Region
End Class

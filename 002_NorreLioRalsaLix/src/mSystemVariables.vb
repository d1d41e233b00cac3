Imports System.Data.SqlClient

''' <summary>
''' The SMS program's own system wide variables.
''' </summary>
Public Module mSystemVariables

    Public cn As New SqlConnection                  ' The company database connection (cUser); the gateway calls close it when open.
    Public ErrorDialog As New frmErrorDialog        ' The one error dialog every screen shows its errors in.
    Public PL_ProductVersion As String = My.Application.Info.Version.ToString()   ' The program's version (About)
    Public PL_NameCustomer As String = "customer"   ' The word for a customer in the error dialog's advice.
    Friend PL_oCurrentUser As New cUser             ' The logged in user.

End Module

''' <summary>
''' Empty form class; any splash content comes from designer code.
''' </summary>
Public Class frmSplash

End Class

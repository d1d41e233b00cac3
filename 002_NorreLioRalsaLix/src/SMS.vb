''' <summary>
''' A typed list of clSMSMessage objects built on CollectionBase: Add appends to the inner list, and
''' the default indexer casts each stored item back when read.
''' </summary>
Public Class clSMS
    Inherits CollectionBase
    Public Sub Add(ByVal MessageObject As clSMSMessage)
        MyBase.InnerList.Add(MessageObject)
    End Sub
    Default Public ReadOnly Property Messages(ByVal Index As Integer) As clSMSMessage
        Get
            Return DirectCast(MyBase.InnerList.Item(Index), clSMSMessage)
        End Get
    End Property
End Class
Public Class clSMSMessage
    Public DatabaseID As Long
    Public ServerResponse As String = ""
    Public CellNumber As String
    Public Message As String
    Public Sent As Boolean = False
End Class

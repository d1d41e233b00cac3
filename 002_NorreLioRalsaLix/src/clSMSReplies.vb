''' <summary>
''' A typed list of clSMSReply objects that also tracks the largest SendID added, so
''' GetLargestReplyID can return it without scanning.
''' </summary>
Public Class clSMSReplies
    Inherits CollectionBase

    ''' <summary>
    ''' Stays 0 when empty or when no SendID is above zero; adding 5 then 3 leaves 5.
    ''' </summary>
    Private m_LargestID As Long = 0

    Public Function Add(ByVal ReplyObj As clSMSReply) As clSMSReply

        MyBase.InnerList.Add(ReplyObj)
        If ReplyObj.SendID > Me.m_LargestID Then Me.m_LargestID = ReplyObj.SendID

        Add = ReplyObj

    End Function

    Default Public ReadOnly Property Reply(ByVal Index As Integer) As clSMSReply
        Get
            Reply = DirectCast(MyBase.InnerList.Item(Index), clSMSReply)
        End Get
    End Property

    Public Function GetLargestReplyID() As Long
        Return Me.m_LargestID
    End Function

End Class

Public Class clSMSReply

    Public CellNumber As String
    Public Message As String
    Public RecdDate As Date
    Public SendID As Integer = 0
    Public CustID As String

End Class

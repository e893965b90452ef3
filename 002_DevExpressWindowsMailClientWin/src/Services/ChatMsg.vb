Namespace Services

    ''' <summary>채팅 메시지 한 건(서버 /api/chat 응답의 한 줄). 이름이 둘인 값(Text=Content, SenderName=Sender,
    ''' Number=Num)은 같은 칸을 가리킨다.</summary>
    Public Class ChatMsg
        ''' <summary>
        ''' Server message number. Remember drops any cached row with the same Num before adding the
        ''' new one and keeps each room's rows sorted by it in ascending order, so it serves as both
        ''' identity and order.
        ''' </summary>
        Public Num As Long
        ''' <summary>
        ''' Remember compares this with both of the caller's own keys to tag a row 내발신. Keys
        ''' starting with "anon|" are displayed as 익명 by the label helpers in ChatWebApi.
        ''' </summary>
        Public SenderKey As String = ""
        Public Sender As String = ""
        Public SenderRole As String = ""
        Public Content As String = ""
        Public Time As String = ""
        Public FileId As Long
        Public FileName As String = ""
        Public ReplyTo As Long
        Public ReplySender As String = ""
        Public ReplyText As String = ""
        Public Ver As Long
        Public Deleted As Boolean
        Public DeletedBy As String = ""
        Public Edited As Boolean
        Public Pinned As Boolean
        Public Pinnedby As String = ""
        Public Reject As String = ""
        Public Anon As String = ""
        Public Updatedt As Date

        ''' <summary>
        ''' Has no storage of its own. Reading or writing Text reads or writes Content.
        ''' </summary>
        Public Property Text As String
            Get
                Return Content
            End Get
            Set(value As String)
                Content = value
            End Set
        End Property

        Public Property SenderName As String
            Get
                Return Sender
            End Get
            Set(value As String)
                Sender = value
            End Set
        End Property

        ''' <summary>
        ''' Read-only view of Num, so a message cannot be renumbered through this name.
        ''' </summary>
        Public ReadOnly Property Number As Long
            Get
                Return Num
            End Get
        End Property

        ''' <summary>Time("yyyy-MM-dd HH:mm:ss")을 날짜로. 못 읽으면 Date.MinValue.</summary>
        Public ReadOnly Property Dt As Date
            Get
                ' Date.TryParse follows the current culture. A Nothing Time is treated as "", and
                ' an empty or unreadable Time gives Date.MinValue instead of throwing.
                Dim d As Date
                Return If(Date.TryParse(If(Time, ""), d), d, Date.MinValue)
            End Get
        End Property
    End Class

    ''' <summary>투표 한 표(알림 확인은 Opt 0).</summary>
    Public Class ChatVote
        ''' <summary>
        ''' LoadVotes groups votes into lists keyed by this message number.
        ''' </summary>
        Public Num As Long
        Public SenderKey As String = ""
        Public Opt As Integer
    End Class

    ''' <summary>한 사람이 방에서 읽은 마지막 번호.</summary>
    Public Class ChatRead
        Public SenderKey As String = ""
        Public LastNum As Long
    End Class

    ''' <summary>글에 단 반응 하나.</summary>
    Public Class ChatReact
        Public Num As Long
        Public SenderKey As String = ""
        Public Emoji As String = ""
    End Class

    ''' <summary>초대할 사람(교내: 아이디, 이름).</summary>
    Public Class ChatMember
        ''' <summary>
        ''' AddMembers sends only Id to the server, so Name is used only on the caller's side.
        ''' </summary>
        Public Id As String = ""
        Public Name As String = ""
    End Class

    ''' <summary>초대할 사람(전국: 발신 키, 표시).</summary>
    Public Class ChatRoomHit
        Public Id As String = ""
        Public Name As String = ""
    End Class

End Namespace

Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
Partial Public Class ChatForm
    Inherits EduStdForm

#Region "말풍선 행 도우미(BuildMessageRow)"
    '' 행 하나를 만드는 동안의 대상 글과 읽음 목록 규칙.
    Friend NotInheritable Class MessageRowContext
        Public Owner As ChatForm
        Public TargetMessage As ChatMsg
        Public Anonymize As Boolean

        Friend Function IsReplyTo(m As ChatMsg) As Boolean
            ' The result is true only when m's Num equals the target's ReplyTo value.
            ' TargetMessage must be set before this is called.
            Return m IsNot Nothing AndAlso m.Num = TargetMessage.ReplyTo
        End Function

        ''' <summary>글쓴이 말고 이 글까지 읽은 사람.</summary>
        Friend Function IsOtherSenderRead(r As ChatRead) As Boolean
            ' A reader counts once their last-read number reaches the target. For example, LastNum
            ' 120 covers message 118 but not 121. The message's own sender is excluded.
            Return r IsNot Nothing AndAlso r.LastNum >= TargetMessage.Num AndAlso r.SenderKey <> TargetMessage.SenderKey
        End Function

        Friend Function GetReaderLabel(r As ChatRead) As String
            ' The current user's own key is always shown as "나". Other keys are anonymized or
            ' given a school label, depending on Anonymize.
            If Owner.IsMineKey(r.SenderKey) Then Return "나"
            Return If(Anonymize, ChatWebApi.AnonymizeKey(r.SenderKey), ChatWebApi.SchoolSenderLabel(r.SenderKey))
        End Function
    End Class

    Friend NotInheritable Class NewNameFilter
        Public ReadFilter As MessageRowContext
        Public ExistingNames As List(Of String)

        ''' <summary>읽은 사람 목록에 아직 없는 이름.</summary>
        Friend Function IsNewMemberName(name As String) As Boolean
            ' An empty name is never new. When ExistingNames is Nothing, every non-empty name
            ' counts as new.
            Return name <> "" AndAlso (ExistingNames Is Nothing OrElse Not ExistingNames.Contains(name))
        End Function
    End Class

    Friend NotInheritable Class MemberPopupHandler
        Public NameFilter As NewNameFilter
        Public MemberName As String

        Friend Sub OnMemberNameClick(sender As Object, e As EventArgs)
            ' The popup is reached through NameFilter, then ReadFilter, then Owner, so all three
            ' must be set before the click fires.
            NameFilter.ReadFilter.Owner.ShowMemberPopup(MemberName)
        End Sub
    End Class

    Friend NotInheritable Class GroupMemberFilter
        Public RoomName As String

        ''' <summary>나(RoomName = 내 아이디)를 뺀 멤버.</summary>
        Friend Function IsOtherRoom(t As Tuple(Of String, String, String)) As Boolean
            ' A Nothing tuple is rejected. Otherwise only Item1 is compared with RoomName.
            Return t IsNot Nothing AndAlso t.Item1 <> RoomName
        End Function
    End Class

    '' 본문 높이를 내용에 맞춰 늘리고 말풍선·행도 같이 늘린다.
    Friend NotInheritable Class RichTextResizer
        Public TextBox As RichTextBox
        Public Container As Control

        Friend Sub OnContentsResized(sender As Object, e As ContentsResizedEventArgs)
            ' The height is the content height plus 4, with a floor of 16. For example, content 30
            ' gives h=34. With the box at 20, the box, container and parent each grow by 14.
            Dim h = Math.Max(16, e.NewRectangle.Height + 4)
            ' The row only grows here and never shrinks, so repeated resize events that report a
            ' smaller size change nothing.
            If h <= TextBox.Height Then Return
            Dim grow = h - TextBox.Height
            TextBox.Height = h
            Container.Height += grow
            If Container.Parent IsNot Nothing Then Container.Parent.Height += grow
        End Sub
    End Class

    Friend NotInheritable Class SelectClickContext
        Public Owner As ChatForm
        Public Message As ChatMsg

        Public Sub New(other As SelectClickContext)
            ' Both statements after Then are covered by the single-line If. Passing Nothing leaves
            ' Owner and Message as Nothing.
            If other IsNot Nothing Then Owner = other.Owner : Message = other.Message
        End Sub

        Friend Sub OnToggleSelectClick(sender As Object, e As EventArgs)
            ' ToggleSelect ignores the call unless selection mode is on, so clicks outside that
            ' mode do nothing.
            Owner.ToggleSelect(Message)
        End Sub
    End Class

    '' 보낸 사람 머리글자를 둥근 색 원 안에.
    Private Class AvatarBox
        Inherits Control
        Public CircleColor As Color

        Public Sub New()
            ' Painting is done entirely in OnPaint with double buffering, which keeps the circle
            ' from flickering on redraw.
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.UserPaint, True)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Using b As New SolidBrush(CircleColor)
                ' Width-1 and Height-1 keep the ellipse's right and bottom edges inside the client
                ' area.
                e.Graphics.FillEllipse(b, 0, 0, Width - 1, Height - 1)
            End Using
            TextRenderer.DrawText(e.Graphics, Text, Font, ClientRectangle, Color.White, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            ' A repaint is needed so that new initials replace the old text.
            Invalidate()
        End Sub
    End Class

    '' 화면에 그려진 글 한 건(행 컨트롤과 그 글).
    Friend NotInheritable Class MsgItem
        Public Msg As ChatMsg
        Public Control As Control
    End Class

    '' 지우기 단추가 달린 말풍선 모양. 지금 행은 Panel 이라 이 모양이 아니면 호출부가 건너뛴다.
    Friend Class ChatBubbleControl
        Inherits Panel
        Public Event DeleteClicked As EventHandler

        Friend Sub RefreshContent()
            ' Passing True also invalidates child controls, so the whole bubble is redrawn.
            Invalidate(True)
        End Sub

        Protected Sub OnDeleteClicked()
            RaiseEvent DeleteClicked(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>화면의 글 행들(행 Tag = 글).</summary>
    Private ReadOnly Property items As List(Of MsgItem)
        Get
            ' A new list is built on each access from the rows whose Tag is a ChatMsg. Changing
            ' the list does not change the screen.
            Return messagesFlow.Controls.Cast(Of Control)().Where(Function(c) TypeOf c.Tag Is ChatMsg).
                Select(Function(c) New MsgItem With {.Msg = DirectCast(c.Tag, ChatMsg), .Control = c}).ToList()
        End Get
    End Property

    ''' <summary>글 행이 담긴 판 = 메시지 목록.</summary>
    Private ReadOnly Property pnlChat As FlowLayoutPanel
        Get
            Return messagesFlow
        End Get
    End Property

    Private Sub OnDeleteHandler(sender As Object, e As EventArgs)
        ' Only a sender control whose Tag holds a ChatMsg triggers deletion. Anything else is
        ' ignored.
        Dim m = TryCast(TryCast(sender, Control)?.Tag, ChatMsg)
        If m IsNot Nothing Then DeleteMyMessage(m)
    End Sub

    Private Sub PositionAllControls()
        ' The flow layout is updated first so that the new-message button is placed against
        ' current row positions.
        messagesFlow.PerformLayout()
        PositionNewMsgButton()
    End Sub

    ''' <summary>가운데 알림 한 줄을 목록 끝에 붙이고 delayMs 뒤 맨 아래로.</summary>
    Private Sub AddSystemNotice(text As String, delayMs As Integer)
        messagesFlow.Controls.Add(BuildSystemRow(text))
        EnsureBottomSpacer()
        ' Timer intervals must be positive, so 0 or a negative delay becomes 1 ms.
        Dim t As New Timer With {.Interval = Math.Max(1, delayMs)}
        AddHandler t.Tick, Sub()
                               ' The timer stops and disposes itself on its first tick, which
                               ' makes the scroll run once.
                               t.Stop() : t.Dispose()
                               ScrollToBottom()
                           End Sub
        t.Start()
    End Sub

    ''' <summary>선택 모드 막대: 선택 수를 맞추거나 닫고, 목록을 다시 그린다.</summary>
    Private Sub RenderSelPanel()
        ' ExitSelectMode is passed False so it skips its own redraw, because RenderAll runs next
        ' anyway.
        If selectMode Then UpdateSelectBar() Else ExitSelectMode(False)
        RenderAll(False)
    End Sub

    ''' <summary>지금 방의 고정 공지를 서버에서 다시 읽는다.</summary>
    Private Sub RefreshPinUI()
        LoadPinForRoom(currentRoom)
    End Sub

    Private Sub ToggleMsgExpand(num As Long)
        ' Remove returns False when num was absent. In that case num is added, so each call flips
        ' the expanded state.
        If Not expandedMsgs.Remove(num) Then expandedMsgs.Add(num)
        RenderAll(False)
    End Sub
#End Region

End Class

''' <summary>Dictionary 에 없는 키면 기본값(.NET Framework 의 Dictionary 에는 이 확장이 없다).</summary>
Friend Module ChatDictExtensions
    <System.Runtime.CompilerServices.Extension>
    Friend Function GetValueOrDefault(Of TKey, TValue)(d As Dictionary(Of TKey, TValue), key As TKey, Optional defaultValue As TValue = Nothing) As TValue
        Dim v As TValue = Nothing
        ' On a miss, TryGetValue returns False and defaultValue is returned instead of v.
        Return If(d.TryGetValue(key, v), v, defaultValue)
    End Function
End Module
End Namespace

' Declares the state of a chat window form: theme colours and a colour palette, per-room and
' per-message bookkeeping such as shown messages, reactions, votes and read marks, plus bar and
' button controls, registry key paths, Win32 and DWM constants, and native function signatures.
' The CreateParams override turns on composited painting for the whole window tree. Three helpers
' chain together to decide ownership and visibility. IsMineKey does an exact lookup in myKeys.
' IsMineSuggestKey widens that to a field-by-field match against myKey. IsSuggestVisibleToMe
' applies both to a message and, for a reply, to its parent found in displayed.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
Partial Public Class ChatForm
    Inherits EduStdForm

    ''' <summary>
    ''' Same RGB as palette(0). Unlike the colours below, it is fixed at construction.
    ''' </summary>
    Private ReadOnly clrBlue As Color = Color.FromArgb(41, 128, 195)
    ''' <summary>
    ''' These colours are writable and start as Color.Empty, so nothing should paint with them
    ''' before they are assigned.
    ''' </summary>
    Private clrMineBubble As Color
    Private clrOtherBubble As Color
    Private clrCream As Color
    Private clrFlowBg As Color
    Private clrDatePill As Color
    Private clrBubbleText As Color
    Private clrOtherBorder As Color
    Private clrTimeText As Color

    ''' <summary>
    ''' Eight fixed colours. Any computed index has to be reduced modulo palette.Length, so that for
    ''' example 11 maps to 3 and never goes out of range.
    ''' </summary>
    Private ReadOnly palette() As Color = {Color.FromArgb(41, 128, 195), Color.FromArgb(40, 170, 90), Color.FromArgb(120, 90, 200), Color.FromArgb(214, 125, 60), Color.FromArgb(229, 57, 53), Color.FromArgb(52, 120, 200), Color.FromArgb(150, 90, 0), Color.FromArgb(30, 100, 155)}

    Private roomButtons() As Button

    Private currentRoom As String
    Private lastSeenNum As Long
    Private myKey As String
    ''' <summary>
    ''' This is the exact-match list read by IsMineKey. It must be assigned before IsMineKey gets a
    ''' non-null key, because Array.IndexOf throws on a null array.
    ''' </summary>
    Dim myKeys() As String
    Const ANSWER_TAG As String = "🏢 quarivio 답변"
    Private isPolling As Boolean
    Private pollStartUtc As DateTime
    ' UI에 실제로 표시되는 메시지.
    Private displayed As New List(Of ChatMsg)
    Dim suggestRawAll As New List(Of ChatMsg)
    Dim suggestRawNums As New HashSet(Of Long)
    Private msgReacts As New Dictionary(Of Long, List(Of ChatReact))
    Private readStates As List(Of ChatRead)
    Private msgVotes As New Dictionary(Of Long, List(Of ChatVote))
    Private Const POLL_PREFIX As String = "[[POLL]]"
    Private Const ALERT_PREFIX As String = "[[ALERT]]"
    Private Const SYS_PREFIX As String = "[[SYS]]"

    ''' <summary>
    ''' reactNames and reactEmojis are parallel arrays, so entry i of one pairs with entry i of the
    ''' other. Both hold six items and must be edited together, or names and emojis will pair
    ''' wrongly.
    ''' </summary>
    Private ReadOnly reactNames() As String = {"like", "heart", "laugh", "wow", "sad", "check"}
    Private ReadOnly reactEmojis() As String = {"👍", "❤️", "😂", "😮", "😢", "✅"}

    Private displayedNums As New HashSet(Of Long)
    Private expandedMsgs As New HashSet(Of Long)

    Private Const COLLAPSE_LINES As Integer = 16

    Private lastRenderWidth As Integer

    Dim hasMoreOlder As Boolean
    Dim loadingOlder As Boolean
    ' 직전에 렌더한 메시지의 날짜.
    Private lastShownDate As String

    Private transport As IChatTransport
    Private roomBadges() As BadgeBox
    Private btnGrade As Button
    Private btnSuggest As Button
    Private badgeGrade As BadgeBox
    Private badgeSuggest As BadgeBox
    Private btnSuggestInbox As Button
    Private bottomBar As Panel

    ' ===== 읽음·미읽음 구분 =====
    ' 내가 여기까지 읽었다는 기록(방별).

    ' ===== 사이드바 방별 미읽음 개수 =====
    ''' <summary>
    ''' 120000 ms is 2 minutes, 30000 ms is 30 seconds, 300000 ms is 5 minutes, 600000 ms is 10
    ''' minutes and 1800000 ms is 30 minutes.
    ''' </summary>
    Private Const 숨김폴링푸시MS As Integer = 120000
    Private Const 숨김폴링무푸시MS As Integer = 30000
    Private Const 숨김배지보정MS As Integer = 300000
    Private Const 절전대기MS As Integer = 600000
    Private Const 절전폴링MS As Integer = 1800000
    Private 중단라벨 As Label

    ' ===== 사이드바 신고 =====

    ' 건의 처리 상태
    ' 건의 메모

    ' 건의함 창이 열려 있으면 그 창의 리로드 델리게이트(아니면 Nothing)
    Dim _inboxReload As System.Action
    ' 건의함 창 인스턴스(열린 게 있으면)
    Dim _inboxForm As System.Windows.Forms.Form

    Public Event ReviewBacklogFound As ReviewBacklogFoundEventHandler

    Private Const REG_READ As String = "Software\LanleNix\Chat\Read"
    Private Const REG_WIN As String = "Software\LanleNix\Chat\Window"

#Region "답장: 메시지 말풍선 '더보기' 메뉴"

    Private replyTarget As ChatMsg           ' 입력칸 위 '답장' 대상(배너 표시)
    Dim miReply As ToolStripItem, miReact As ToolStripItem, miEdit As ToolStripItem,
        miDelete As ToolStripItem, miPin As ToolStripItem, miCopy As ToolStripItem,
        miMultiCopy As ToolStripItem, mi1to1 As ToolStripItem, miNewGroup As ToolStripItem,
        miInviteGroup As ToolStripMenuItem,
        miReport As ToolStripItem, miStatus As ToolStripMenuItem,
        miAnswer As ToolStripMenuItem, miPropose As ToolStripMenuItem,
        miReview As ToolStripMenuItem
    Dim menuTarget As ChatMsg

#End Region

    Private selectBar As Panel
    Private selectCountLabel As Label
    Private selectCopyBtn As Button
    Private selectCancelBtn As Button
    Private replyBar As Panel
    Private replyBarLabel As Label
    Private replyCloseBtn As Button
    Dim ctxBar As Panel, ctxBarLabel As Label, ctxBarFlow As FlowLayoutPanel
    Private ctxBarLabel2 As Label
    Private ctxBarFlow2 As FlowLayoutPanel
    Private ctxCloseBtn As Button
    Private pinBar As Panel
    Private pinLabel As Label
    Private pinAccent As Panel
    Private pinChip As Label
    Private pinX As Button
    Private pinLine As Panel
    Private btnTips As ToolTip
    Private lastAppendedMsg As ChatMsg
    Private bottomSpacer As Panel
    Public Event NewMessagesArrived As NewMessagesArrivedEventHandler
    Public Event RequestFullExit As RequestFullExitEventHandler
    Private consentDone As Boolean
    Private Const REG_CHAT As String = "Software\LanleNix\Chat"
    Private workHeaderInit As Boolean
    Private chatDark As Boolean
    Private lblWorkStar As Label
    Private lblWorkSubtitle As Label
    Private lblWorkTheme As Label
    Private lblFullExit As Label
    Private lblHeaderSettings As Label
    Private lblLeaveRoom As Label
    Private chipsPanel As FlowLayoutPanel
    Private ReadOnly deptChips() As String = {"전체", "교감"}
    Private currentDept As String
    Private ReadOnly gradeChips() As String = {"유치원", "1학년", "2학년", "3학년", "4학년", "5학년", "6학년", "전담"}
    Private currentGrade As String
    Private Const GRADE_HUB As String = "gradehub"
    Private Const WORK_HUB As String = "workhub"
    Private lastJoinedGrade As String
    Private lastJoinedDept As String
    Private chipMode As String
    Private deptExpanded As Boolean
    Private amGyogam As Boolean
    Private joinedAnchors As New Dictionary(Of String, Long)
    Private Const SUB_PENDING As Long = -1L
    Private Const REG_SUBROOMS As String = "Software\LanleNix\Chat\SubRooms"
    Private Const SUB_KEEP As Integer = 5
    Private subJoinReturnRoom As String
    Private groupTipCache As New Dictionary(Of String, String)
    Private groupMemCountCache As New Dictionary(Of String, Integer)
    Private ReadOnly groupTipFetching As New HashSet(Of String)
    Private fittingChips As Boolean
    Private dmCtrls As New List(Of Control)
    Private groupTitles As New Dictionary(Of String, String)
    Private joinedDynamic As New HashSet(Of String)
    Private dmSig As String
    Private dmRefreshCnt As Integer
    Private pinnedRooms As HashSet(Of String)
    Private collapsedSecs As HashSet(Of String)
    Private grpMemberNamesCache As New Dictionary(Of String, List(Of String))
    Private grpMemberPairsCache As New Dictionary(Of String, List(Of Tuple(Of String, String, String)))
    Private reactPushBackup As Integer
    Private ReadOnly rtbPool As New Stack(Of RichTextBox)
    Private Const RTB_POOL_MAX As Integer = 80
    Private ReadOnly rtbResizeHandlers As New Dictionary(Of RichTextBox, ContentsResizedEventHandler)
    Private ReadOnly selectWiredRtbs As New HashSet(Of RichTextBox)
    Private ReadOnly _fontCache As New Dictionary(Of String, Font)
    Private _emojiChipFont As Font
    Private lblSettings As Label
    Private proposerRunning As New Dictionary(Of Long, DateTime)
    Private chatFontIdxCache As Integer
    Private lastServerRead As New Dictionary(Of String, Long)
    Private readDebounce As Timer
    Private pendingReadRoom As String
    Private pendingReadNum As Long
    Private Const PRIVACY_CONSENT_VER As String = "2026-06-29-2"
    Private voiceEnterBusy As Boolean
    Private voiceEnterTimer As Timer
    ''' <summary>
    ''' These are DWM attribute ids for the caption bar background colour and caption text colour.
    ''' Each value is passed as a 4-byte COLORREF through DwmSetWindowAttribute.
    ''' </summary>
    Private Const DWMWA_CAPTION_COLOR As Integer = 35
    Private Const DWMWA_TEXT_COLOR As Integer = 36
    ''' <summary>
    ''' Sending WM_NCLBUTTONDOWN (0xA1) with HTCAPTION tells a window the left button went down on
    ''' its title bar. That starts the system's own move loop.
    ''' </summary>
    Private Const WM_NCLBUTTONDOWN As Integer = 161
    Private Const HTCAPTION As Integer = 2
    ''' <summary>
    ''' WM_NCHITTEST (0x84) results from HTLEFT (10) through HTBOTTOMRIGHT (17) are the standard
    ''' codes. Returning one makes Windows treat the point as that resize edge or corner.
    ''' </summary>
    Private Const WM_NCHITTEST As Integer = 132
    Private Const HTLEFT As Integer = 10
    Private Const HTRIGHT As Integer = 11
    Private Const HTTOP As Integer = 12
    Private Const HTTOPLEFT As Integer = 13
    Private Const HTTOPRIGHT As Integer = 14
    Private Const HTBOTTOM As Integer = 15
    Private Const HTBOTTOMLEFT As Integer = 16
    Private Const HTBOTTOMRIGHT As Integer = 17
    Private resizeGrip As Panel
    Private btnInputSize As Button
    Private btnPoll As Button
    Private btnAnon As Button
    Private btnAlert As Button
    Private anonMode As Boolean
    Private sendNormalColor As Color
    Private inputNormalColor As Color
    Private inputExpanded As Boolean
    Private Const INPUT_H_SMALL As Integer = 76
    Private Const INPUT_H_BIG As Integer = 220
    ''' <summary>
    ''' EM_SETMARGINS (0xD3) with EC_RIGHTMARGIN changes only an edit control's right margin, taking
    ''' the width from the high word of lParam. EM_LINESCROLL (0xB6) scrolls a multiline edit by
    ''' lParam lines.
    ''' </summary>
    Private Const EM_SETMARGINS As Integer = 211
    Private Const EC_RIGHTMARGIN As Integer = 2
    Private Const EM_LINESCROLL As Integer = 182
    Private voiceActive As Boolean
    Private voiceGuard As Timer
    Private _uploadSent As Long
    Private _uploadTotal As Long
    Private imgRenderTimer As Timer
    Private measRtb As RichTextBox
    Private measRtbH As Integer
    Private components As IContainer
    Friend WithEvents btnRoom4 As Button
    Friend WithEvents btnRoom5 As Button
    Friend WithEvents btnRoom6 As Button
    Friend WithEvents btnRoom7 As Button
    Friend WithEvents btnRoom8 As Button
    Friend WithEvents roomSeparator As Label
    Friend WithEvents btnRoom9 As Button
    Friend WithEvents btnRoom10 As Button
    Friend WithEvents btnRoom11 As Button
    Friend WithEvents workHeader As Label
    Friend WithEvents gradeHeader As Label
    Friend WithEvents mainPanel As Panel
    Friend WithEvents messagesFlow As FlowLayoutPanel
    Friend WithEvents titlePanel As Panel
    Friend WithEvents lblRoomTitle As Label
    Friend WithEvents lblSecure As Label
    Friend WithEvents lblSearchIcon As Label
    Friend WithEvents txtSearch As TextBox
    Friend WithEvents btnSearchPrev As Button
    Friend WithEvents btnSearchNext As Button
    Friend WithEvents lblSearchCount As Label
    Friend WithEvents inputPanel As Panel
    Friend WithEvents uploadBar As Panel
    Friend WithEvents txtInput As TextBox
    Friend WithEvents btnSend As Button
    Friend WithEvents btnAttach As Button
    Friend WithEvents btnCapture As Button
    Friend WithEvents btnVoice As Button
    Friend WithEvents newMsgButton As Button

    ''' <summary>
    ''' Takes a combination of RDW_* flags to invalidate or repaint a window and, with the right
    ''' flag, its children. Passing IntPtr.Zero for the rectangle and region covers the whole client
    ''' area.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="RedrawWindow")>
    Private Shared Function RedrawWindow(hWnd As IntPtr, lprcUpdate As IntPtr, hrgnUpdate As IntPtr, flags As UInteger) As Boolean
    End Function

    <DllImport("dwmapi.dll", EntryPoint:="DwmSetWindowAttribute")>
    Private Shared Function DwmSetWindowAttribute(hwnd As IntPtr, attr As Integer, ByRef value As Integer, size As Integer) As Integer
    End Function

    ''' <summary>
    ''' This generic form carries both parameters as pointers. For the margin and line-scroll
    ''' messages the integer arguments must be wrapped in IntPtr.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SendMessage")>
    Private Shared Function SendMessage(hWnd As IntPtr, msg As Integer, wParam As IntPtr, lParam As IntPtr) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="ReleaseCapture")>
    Private Shared Function ReleaseCapture() As Boolean
    End Function

    ''' <summary>
    ''' CharSet.Unicode marshals lParam as a pointer to a null-terminated UTF-16 string. That suits
    ''' messages whose lParam is text, such as setting a cue banner.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SendMessageW", CharSet:=CharSet.Unicode)>
    Private Shared Function SendMessageStr(hWnd As IntPtr, msg As Integer, wParam As IntPtr, lParam As String) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="GetForegroundWindow")>
    Private Shared Function GetForegroundWindow() As IntPtr
    End Function

    ''' <summary>
    ''' Either argument may be Nothing, and a null argument matches any class or title. A zero
    ''' return means no top-level window matched.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="FindWindowW", CharSet:=CharSet.Unicode)>
    Private Shared Function FindWindowW(className As String, winName As String) As IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="IsWindowVisible")>
    Private Shared Function IsWindowVisible(h As IntPtr) As Boolean
    End Function

    <DllImport("dwmapi.dll", EntryPoint:="DwmGetWindowAttribute")>
    Private Shared Function DwmGetWindowAttribute(h As IntPtr, attr As Integer, ByRef pv As Integer, cb As Integer) As Integer
    End Function

    ''' <summary>
    ''' SetLastError lets Marshal.GetLastWin32Error report why fewer events than requested were
    ''' injected. cbSize must equal the marshalled size of one INPUTX.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SendInput", SetLastError:=True)>
    Private Shared Function SendInput(nInputs As UInteger, pInputs As INPUTX(), cbSize As Integer) As UInteger
    End Function

    ''' <summary>
    ''' Nine fixed room ids in lowercase. An Array.IndexOf lookup against them is case-sensitive, so
    ''' "School" would not match.
    ''' </summary>
    Private Shared ReadOnly validRooms() As String = {"school", "work", "g1", "g2", "g3", "g4", "g5", "g6", "jeondam"}
    Private Shared ReadOnly CtxCategories() As String = {"사용법 질문", "오류·안됨", "기능 건의", "기타"}
    ''' <summary>
    ''' Entries are lowercase with a leading dot. Any extension compared against this list or
    ''' _imageExt must be normalised the same way first, so ".EXE" is lowered to ".exe".
    ''' </summary>
    Private Shared ReadOnly _dangerExt() As String = {".exe", ".scr", ".com", ".pif", ".bat", ".cmd", ".vbs", ".vbe", ".js", ".jse", ".wsf", ".wsh", ".ps1", ".ps1xml", ".psc1", ".msi", ".msp", ".lnk", ".reg", ".hta", ".cpl", ".jar", ".gadget", ".inf", ".scf", ".application", ".dll", ".chm"}
    Private Shared ReadOnly _imageExt() As String = {".png", ".jpg", ".jpeg", ".gif", ".bmp", ".webp", ".tif", ".tiff"}

    ''' <summary>
    ''' The value 0x02000000 is WS_EX_COMPOSITED. Windows then paints this window and all its
    ''' descendants bottom-up into one buffer, which stops flicker when many child controls redraw
    ''' at once, at the cost of slower painting.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or &H2000000
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' A null key returns False before the array lookup. Otherwise the match is exact and
    ''' case-sensitive against every entry of myKeys.
    ''' </summary>
    Private Function IsMineKey(k As String) As Boolean
        Return k IsNot Nothing AndAlso Array.IndexOf(myKeys, k) >= 0
    End Function

    ''' <summary>
    ''' Keys are treated as '|'-separated records. An exact hit in myKeys wins first. Otherwise
    ''' fields 0, 1 and 3 are compared after trimming, and field 2 plus anything past field 3 are
    ''' ignored. For example "A|B|x|D" against myKey "A |B|y|D|E" returns True.
    ''' </summary>
    Private Function IsMineSuggestKey(k As String) As Boolean
        If String.IsNullOrEmpty(k) Then
            Return False
        ElseIf IsMineKey(k) Then
            Return True
        Else
            Dim a() As String = k.Split("|"c)
            ' A null myKey becomes an empty string, which splits to a single field and so always
            ' fails the length check below.
            Dim b() As String = If(myKey, "").Split("|"c)
            ' Both keys need at least four fields. A three-field key such as "A|B|C" never
            ' matches, even when its fields agree.
            If a.Length < 4 OrElse b.Length < 4 Then
                Return False
            Else
                Return a(0).Trim() = b(0).Trim() AndAlso a(1).Trim() = b(1).Trim() AndAlso a(3).Trim() = b(3).Trim()
            End If
        End If
    End Function

    Private Function IsSuggestVisibleToMe(m As ChatMsg) As Boolean
        If m Is Nothing Then
            Return False
        ElseIf IsSystem(m.Content) Then
            Return True
        ElseIf IsMineSuggestKey(m.SenderKey) Then
            Return True
        Else
            ' ReplyTo values of 0 or below mean the message is not a reply. For a reply, the
            ' parent is looked up by Num with a linear scan of displayed only. If the parent has
            ' not been added there yet, the reply is hidden, so parents must be in displayed
            ' before their replies are tested.
            If m.ReplyTo > 0L Then
                For Each p As ChatMsg In displayed
                    If p IsNot Nothing AndAlso p.Num = m.ReplyTo AndAlso IsMineSuggestKey(p.SenderKey) Then Return True
                Next
            End If
            Return False
        End If
    End Function

End Class

End Namespace

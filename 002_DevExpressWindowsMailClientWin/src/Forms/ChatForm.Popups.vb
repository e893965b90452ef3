' Keeps the chat window's per-room read markers in the current user's registry, builds sender
' labels, colours and initials, and shows the window's own borderless pop-ups. LoadReads fills
' lastRead from the REG_READ key at startup, and SaveRead writes single entries back. The school
' room is stored under the per-account name from SchoolReadKey, so the two methods must agree on
' it. SenderDisplay and SenderDisplayFor choose a label by room type, and SuggestFullLabel and
' InitialOf reshape pipe-separated sender keys. AskCloseChoice and ShowNotice are modal dialogs
' centred on this form, ShowMemberPopup is a non-modal card near the cursor that raises
' MemberPopupClosed, and EnsurePrivacyConsent gates use on a stored consent version.
Imports System.Drawing.Drawing2D
Imports Microsoft.Win32
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
Partial Public Class ChatForm
    Inherits EduStdForm


    ''' <summary>
    ''' Loads every value under REG_READ into lastRead, keyed by value name, overwriting entries
    ''' that already exist. Values whose text does not parse as Long are skipped. Any registry
    ''' failure is swallowed, so lastRead keeps whatever it held before.
    ''' </summary>
    Private Sub LoadReads()
        Try
            ' OpenSubKey returns Nothing when the key has never been created, such as before the
            ' first SaveRead, and then nothing is loaded.
            Using k = Registry.CurrentUser.OpenSubKey(REG_READ)
                If k Is Nothing Then Return
                Dim schoolKey = SchoolReadKey()
                Dim schoolSv As Long? = Nothing
                Dim schoolAcct As Long? = Nothing
                ' Names fall into three kinds: the global "school" value, per-account "school@…"
                ' values where only the current account's name counts, and everything else, which
                ' is a room id stored directly.
                For Each nm In k.GetValueNames()
                    If String.IsNullOrEmpty(nm) Then Continue For
                    Dim v = k.GetValue(nm)
                    If v Is Nothing Then Continue For
                    Dim lv As Long
                    ' SaveRead writes strings, but parsing ToString also accepts numeric registry
                    ' value kinds.
                    If Not Long.TryParse(v.ToString(), lv) Then Continue For
                    If nm = "school" Then
                        schoolSv = lv
                    ElseIf nm.StartsWith("school@") Then
                        ' 계정별 학교 키 — 현재 계정 것만 사용
                        If nm = schoolKey Then schoolAcct = lv
                    Else
                        lastRead(nm) = lv
                    End If
                Next
                ' 학교 읽음 — 계정별 키 값이 0 이하이고 전역 "school" 값이 있으면 그걸 적용
                If schoolAcct.HasValue Then
                    ' The per-account value wins unless it is 0 or less and a positive global
                    ' value exists. With school@acct=0 and school=42 the result is 42, with
                    ' school@acct=17 and school=42 it is 17, and with no per-account value at all
                    ' the global 42 is used.
                    If schoolAcct.Value <= 0 AndAlso schoolSv.HasValue AndAlso schoolSv.Value > 0 Then
                        lastRead("school") = schoolSv.Value
                    Else
                        lastRead("school") = schoolAcct.Value
                    End If
                ElseIf schoolSv.HasValue Then
                    lastRead("school") = schoolSv.Value
                End If
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Writes one read marker as a string value and creates REG_READ if needed. The "school" room
    ''' is redirected to the per-account name so LoadReads reads it back as the account-specific
    ''' value. Failures are swallowed, so the marker is simply not persisted.
    ''' </summary>
    Private Sub SaveRead(room As String, num As Long)
        Try
            Using k = Registry.CurrentUser.CreateSubKey(REG_READ)
                Dim key = If(room = "school", SchoolReadKey(), room)
                k.SetValue(key, num.ToString(), RegistryValueKind.String)
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Gives each sender key a colour that stays the same across sessions. It uses a base-31
    ''' polynomial hash modulo 1000000007, then indexes palette by hash mod its length. For example,
    ''' "ab" gives 97, then 97*31+98 = 3105, which is index 1 if palette had 8 entries. Anonymous
    ''' keys are checked before the empty test, and palette must not be empty.
    ''' </summary>
    Private Function SenderColor(key As String) As Color
        ' 익명 말풍선 — 중립 회색
        If ChatWebApi.IsAnonKey(key) Then Return Color.FromArgb(120, 130, 145)
        If String.IsNullOrEmpty(key) Then Return Color.Gray
        Dim hash As Long = 0
        For Each ch As Char In key
            ' The modulo keeps hash below 1000000007, so hash*31 plus a character code stays far
            ' inside Long. Hash also never goes negative, so the palette index is valid.
            hash = (hash * 31 + Convert.ToInt32(ch)) Mod 1000000007
        Next
        Return palette(CInt(hash Mod palette.Length))
    End Function

    ''' <summary>
    ''' Returns the first character of a display label after dropping a leading "(…)" group prefix,
    ''' such as the one SuggestFullLabel and SenderDisplayFor add. "(T)7 Ann" gives "7" and "Bo"
    ''' gives "B". The prefix is removed only when something follows the ")".
    ''' </summary>
    Private Function InitialOf(sender As String) As String
        If String.IsNullOrWhiteSpace(sender) Then Return "?"
        Dim s = sender.Trim()
        If s.StartsWith("(") Then
            Dim idx = s.IndexOf(")"c)
            If idx >= 0 AndAlso idx + 1 < s.Length Then s = s.Substring(idx + 1).Trim()
        End If
        ' The text after the prefix can trim down to nothing, for example "(T)   ", so this guards
        ' Substring on an empty string.
        If s = "" Then Return "?"
        Return s.Substring(0, 1)
    End Function

    ' 현재 열린 방 기준(이름표·아바타용).
    Private Function SenderDisplay(m As ChatMsg) As String
        Return SenderDisplayFor(m, currentRoom)
    End Function

    ' 열린 방에 맞춰 이름표 계산.
    ' 글 작성 방("suggest")에서는 전체 라벨을, 학교측 방은 학교 라벨, 그 외 방은 익명화한 라벨.
    Private Function SenderDisplayFor(m As ChatMsg, roomId As String) As String
        ' The anonymous check comes first, so such messages read "익명" in every room, even the
        ' sender's own.
        If ChatWebApi.IsAnonKey(m.SenderKey) Then Return "익명"
        ' In the suggest room, a key with fewer than two pipe fields has no full label and falls
        ' back to "나" or the raw Sender text.
        If roomId = "suggest" Then
            Dim sl = SuggestFullLabel(m.SenderKey)
            If sl <> "" Then Return If(IsMineKey(m.SenderKey), sl & " (나)", sl)
            Return If(IsMineKey(m.SenderKey), "나", m.Sender)
        End If
        ' Outside the suggest room, the user's own messages are labelled only "나" and never show
        ' their key.
        If IsMineKey(m.SenderKey) Then Return "나"
        Dim base As String
        ' School-side rooms take the label from ChatWebApi.SchoolSenderLabel. Other rooms use
        ' AnonymizeKey's result prefixed by the key's first pipe field, so key "T|7|Ann|B" becomes
        ' "(T)" followed by the anonymized text.
        If ChatWebApi.IsSchoolSide(roomId) Then
            base = ChatWebApi.SchoolSenderLabel(m.SenderKey)
        Else
            base = ChatWebApi.AnonymizeKey(m.SenderKey)
            ' 키의 첫 칸(구분)이 있으면 라벨 앞에 붙임
            Dim ptt = If(m.SenderKey, "").Split("|"c)
            ' Split always returns at least one element, so index 0 is safe. For a key without
            ' "|", the whole trimmed key becomes the prefix.
            Dim globalType = If(ptt.Length > 0, ptt(0).Trim(), "")
            If globalType <> "" AndAlso Not String.IsNullOrWhiteSpace(base) Then
                base = "(" & globalType & ")" & base
            End If
        End If
        ' When neither label source yields text, the message's raw Sender string is shown.
        If String.IsNullOrWhiteSpace(base) Then Return m.Sender
        Return base
    End Function

    ' "구분|번호|이름|반" 키를 "(구분)번호 이름 반" 형태로 — 두 칸 이상일 때만.
    Private Function SuggestFullLabel(senderKey As String) As String
        ' Turns "group|id|name|class" into one line. For example, "T|7|Ann|B" becomes "(T)7 Ann
        ' B", and "T|7" becomes "(T)7".
        Dim parts = If(senderKey, "").Split("|"c)
        If parts.Length < 2 Then Return ""
        Dim grouping = parts(0).Trim()
        Dim idn = parts(1).Trim()
        Dim fn = If(parts.Length >= 3, parts(2).Trim(), "")
        Dim div = If(parts.Length >= 4, parts(3).Trim(), "")
        Dim line = ""
        If grouping <> "" Then line = "(" & grouping & ")"
        line &= idn
        If fn <> "" Then line &= " " & fn
        ' The class field is dropped when it equals the name, so "T|7|Ann|Ann" becomes "(T)7 Ann".
        If div <> "" AndAlso div <> fn Then line &= " " & div
        ' Trim removes the leading space left when id is empty, as in "T||Ann", which gives
        ' "(T)Ann".
        Return line.Trim()
    End Function

    ' 종료 안내(트레이로 숨기기 / 완전종료) 다이얼로그 — 결과값 반환.
    ' 0 = 취소(Esc), 1 = 트레이로 숨기기, 2 = 완전종료
    Private Function AskCloseChoice() As Integer
        ' The theme is read once, so the dialog keeps its colours while open. The lambdas below
        ' capture choice, which starts at 0, so any close path other than the two buttons returns
        ' 0.
        Dim dlgDark = chatDark
        Dim choice As Integer = 0
        Dim dlg As New Form With {
            .FormBorderStyle = FormBorderStyle.None,
            .ShowInTaskbar = False,
            .StartPosition = FormStartPosition.Manual,
            .Size = New Size(420, 188),
            .BackColor = If(dlgDark, Color.FromArgb(40, 48, 66), Color.White),
            .KeyPreview = True,
            .TopMost = True
        }
        ' Centres the dialog on this form with integer division. With the owner at Left 100 and
        ' Width 1000, X is 100 + (1000-420)\2 = 390.
        dlg.Location = New Point(Me.Left + (Me.Width - dlg.Width) \ 2,
                                 Me.Top + (Me.Height - dlg.Height) \ 2)
        ' The Region clips the form to a rounded rectangle. Paint strokes the same shape one pixel
        ' smaller so the right and bottom edges fall inside the clip.
        dlg.Region = New Region(RoundedPath(New Rectangle(0, 0, dlg.Width, dlg.Height), 14))
        AddHandler dlg.Paint, Sub(s, e)
                                  e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                                  Using pen As New Pen(If(dlgDark, Color.FromArgb(92, 108, 132), Color.FromArgb(214, 222, 236)), 1)
                                      e.Graphics.DrawPath(pen, RoundedPath(New Rectangle(0, 0, dlg.Width - 1, dlg.Height - 1), 14))
                                  End Using
                              End Sub

        Dim lbl As New Label With {
            .Text = "채팅을 어떻게 닫을까요?" & vbCrLf & "'트레이로 숨기기'는 계속 메시지를 받고, '완전종료'는 프로그램을 끕니다.",
            .AutoSize = False, .Location = New Point(28, 26), .Size = New Size(364, 62),
            .Font = New Font("맑은 고딕", 10.5F), .BackColor = Color.Transparent,
            .ForeColor = If(dlgDark, Color.FromArgb(228, 233, 242), Color.FromArgb(40, 45, 55)),
            .TextAlign = ContentAlignment.MiddleLeft
        }
        dlg.Controls.Add(lbl)

        ' Both buttons are placed from the right edge: exit at X 420-96-20 = 304 and Y 188-38-22 =
        ' 128, hide at 304-128-8 = 168.
        Dim btnExit As New Button With {
            .Text = "완전종료", .Size = New Size(96, 38),
            .Location = New Point(dlg.Width - 96 - 20, dlg.Height - 38 - 22),
            .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(200, 66, 66), .ForeColor = Color.White,
            .Font = New Font("맑은 고딕", 10.0F), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter
        }
        btnExit.FlatAppearance.BorderSize = 0
        btnExit.Region = New Region(RoundedPath(New Rectangle(0, 0, btnExit.Width, btnExit.Height), 8))
        AddHandler btnExit.Click, Sub(s, e)
                                      choice = 2
                                      dlg.Close()
                                  End Sub
        dlg.Controls.Add(btnExit)

        Dim btnHide As New Button With {
            .Text = "트레이로 숨기기", .Size = New Size(128, 38),
            .Location = New Point(btnExit.Left - 128 - 8, dlg.Height - 38 - 22),
            .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(41, 128, 195), .ForeColor = Color.White,
            .Font = New Font("맑은 고딕", 10.0F), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter
        }
        btnHide.FlatAppearance.BorderSize = 0
        btnHide.Region = New Region(RoundedPath(New Rectangle(0, 0, btnHide.Width, btnHide.Height), 8))
        AddHandler btnHide.Click, Sub(s, e)
                                      choice = 1
                                      dlg.Close()
                                  End Sub
        dlg.Controls.Add(btnHide)

        dlg.AcceptButton = btnHide ' Enter = 기본 안전한 "트레이로 숨기기"

        ' KeyPreview lets the form see Escape before the focused button. No CancelButton is set,
        ' so Escape is mapped to 0 here.
        AddHandler dlg.KeyDown, Sub(s, e)
                                    If e.KeyCode = Keys.Escape Then choice = 0 : dlg.Close() : e.Handled = True
                                End Sub

        ' ShowDialog blocks until one of the handlers closes the form. A modal form is only hidden
        ' on Close, so it is disposed explicitly.
        dlg.ShowDialog(Me)
        dlg.Dispose()
        Return choice
    End Function

    ' 안내용 모달 다이얼로그(확인 버튼 하나). TopMost — 다른 창에 묻히지 않게.
    Private Sub ShowNotice(message As String)
        ' Uses the same borderless, rounded, centred construction as AskCloseChoice but returns
        ' nothing. Enter, Escape and the OK button all just close it.
        Dim ndk = chatDark
        Dim dlg As New Form With {
            .FormBorderStyle = FormBorderStyle.None,
            .ShowInTaskbar = False,
            .StartPosition = FormStartPosition.Manual,
            .Size = New Size(400, 176),
            .BackColor = If(ndk, Color.FromArgb(40, 48, 66), Color.White),
            .KeyPreview = True,
            .TopMost = True
        }
        dlg.Location = New Point(Me.Left + (Me.Width - dlg.Width) \ 2,
                                 Me.Top + (Me.Height - dlg.Height) \ 2)
        dlg.Region = New Region(RoundedPath(New Rectangle(0, 0, dlg.Width, dlg.Height), 14))
        AddHandler dlg.Paint, Sub(s, e)
                                  e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                                  Using pen As New Pen(If(ndk, Color.FromArgb(92, 108, 132), Color.FromArgb(214, 222, 236)), 1)
                                      e.Graphics.DrawPath(pen, RoundedPath(New Rectangle(0, 0, dlg.Width - 1, dlg.Height - 1), 14))
                                  End Using
                              End Sub

        ' The icon is a transparent label drawn by hand: a 36px blue circle inset by 2 inside
        ' 40×40, with a bold "i" centred on it.
        Dim iconWrap As New Label With {.Size = New Size(40, 40), .Location = New Point(26, 34), .BackColor = Color.Transparent}
        AddHandler iconWrap.Paint, Sub(s, e)
                                       e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                                       Using bg As New SolidBrush(Color.FromArgb(41, 128, 195))
                                           e.Graphics.FillEllipse(bg, 2, 2, 36, 36)
                                       End Using
                                       Using f As New Font("맑은 고딕", 15.0F, FontStyle.Bold)
                                           Using brush As New SolidBrush(Color.White)
                                               Dim sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                                               e.Graphics.DrawString("i", f, brush, New RectangleF(2, 1, 36, 37), sf)
                                           End Using
                                       End Using
                                   End Sub
        dlg.Controls.Add(iconWrap)

        Dim lbl As New Label With {
            .Text = message,
            .AutoSize = False, .Location = New Point(80, 30), .Size = New Size(296, 70),
            .Font = New Font("맑은 고딕", 10.5F), .BackColor = Color.Transparent,
            .ForeColor = If(ndk, Color.FromArgb(228, 233, 242), Color.FromArgb(40, 45, 55)),
            .TextAlign = ContentAlignment.MiddleLeft
        }
        dlg.Controls.Add(lbl)

        ' OK sits at X 400-98-24 = 278 and Y 176-36-20 = 120, matching the bottom-right spacing of
        ' the close dialog.
        Dim btnOk As New Button With {
            .Text = "확인", .Size = New Size(98, 36),
            .Location = New Point(dlg.Width - 98 - 24, dlg.Height - 36 - 20),
            .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(41, 128, 195), .ForeColor = Color.White,
            .Font = New Font("맑은 고딕", 10.0F), .Cursor = Cursors.Hand
        }
        btnOk.FlatAppearance.BorderSize = 0
        btnOk.Region = New Region(RoundedPath(New Rectangle(0, 0, btnOk.Width, btnOk.Height), 8))
        AddHandler btnOk.Click, Sub(s, e) dlg.Close()
        dlg.Controls.Add(btnOk)

        dlg.AcceptButton = btnOk
        AddHandler dlg.KeyDown, Sub(s, e)
                                    If e.KeyCode = Keys.Escape Then dlg.Close() : e.Handled = True
                                End Sub

        dlg.ShowDialog(Me)
        dlg.Dispose()
    End Sub

    ' 아바타 옆에 가볍게 뜨는 단순 팝업 — 확인 버튼 없음, 포커스를 잃거나 안쪽을 클릭하면 닫힘.
    ' 방별로 구분선으로 나누고, 구성원은 뱃지로 나열.
    ' 높이는 내용에 맞추고, 화면 높이의 60%로 제한.
    Private Shared Function PopupDivider(w As Integer, col As Color) As Panel
        ' A 1px-high panel used as a separator. ShowMemberPopup later identifies dividers by their
        ' height of 2 or less when it widens them.
        Return New Panel With {.Height = 1, .Width = w, .BackColor = col, .Margin = New Padding(0, 5, 0, 7)}
    End Function

    ''' <summary>
    ''' Each blank-line-separated block of text is one section. The first line is its header and the
    ''' remaining lines are split on commas and newlines into badges. The first block is the title,
    ''' and a header containing "안 읽음" switches that block to the unread colours. For example,
    ''' "Room\n\nRead\nx, y\nz" gives the title "Room", then a divider, the header "Read" and badges
    ''' x, y, z.
    ''' </summary>
    Private Sub ShowMemberPopup(text As String)
        If String.IsNullOrWhiteSpace(text) Then Return
        Dim pkk = chatDark
        Dim scr = Screen.FromPoint(Cursor.Position).WorkingArea
        ' Width is 30% of the work area, clamped to 300–440. A 1920px area gives 440 and a 1024px
        ' area gives 307.
        Dim popW = Math.Max(300, Math.Min(440, CInt(scr.Width * 0.3)))
        Dim maxH = CInt(scr.Height * 0.6)
        ' With popW 440, padH is 20; with 300, 300\22 = 13 is raised to 14.
        Dim padH = Math.Max(14, popW \ 22)            ' 좌우 여백(폭 비례)
        Dim sbw = SystemInformation.VerticalScrollBarWidth
        Dim contentW = popW - padH * 2 - sbw          ' 본문(라벨·줄배치) 폭 — 스크롤바 너비도 확보해 글자가 잘리지 않게

        ' 라이트/다크에 맞춰 색 결정
        Dim cardBg = If(pkk, Color.FromArgb(36, 44, 60), Color.White)
        Dim nameFg = If(pkk, Color.FromArgb(230, 236, 246), Color.FromArgb(38, 44, 56))
        Dim hdrFg = If(pkk, Color.FromArgb(150, 166, 192), Color.FromArgb(108, 120, 142))
        Dim badgeBg = If(pkk, Color.FromArgb(52, 63, 86), Color.FromArgb(232, 239, 248))
        Dim badgeFg = If(pkk, Color.FromArgb(214, 224, 240), Color.FromArgb(44, 54, 74))
        Dim absentBg = If(pkk, Color.FromArgb(74, 54, 60), Color.FromArgb(250, 234, 232))
        Dim absentFg = If(pkk, Color.FromArgb(240, 182, 176), Color.FromArgb(176, 72, 62))
        Dim divWhite = If(pkk, Color.FromArgb(64, 77, 102), Color.FromArgb(222, 228, 238))

        Dim pop As New PopupCard With {
            .FormBorderStyle = FormBorderStyle.None,
            .ShowInTaskbar = False,
            .StartPosition = FormStartPosition.Manual,
            .BackColor = cardBg,
            .KeyPreview = True,
            .TopMost = True
        }
        Dim scroll As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.Transparent}
        scroll.Padding = New Padding(padH, padH, sbw, padH)  ' 스크롤바 영역만큼 우측 여백 확보
        pop.Controls.Add(scroll)

        Dim lay As New FlowLayoutPanel With {
            .FlowDirection = FlowDirection.TopDown, .WrapContents = False, .AutoSize = True,
            .AutoSizeMode = AutoSizeMode.GrowAndShrink, .BackColor = Color.Transparent, .Location = Point.Empty,
            .Width = contentW, .MaximumSize = New Size(contentW, 0), .Margin = Padding.Empty
        }
        scroll.Controls.Add(lay)

        ' Removing CR makes CRLF and LF input split identically. Empty blocks from extra blank
        ' lines are dropped.
        Dim src = text.Replace(vbCr, "")
        Dim roomBlocks = src.Split(New String() {vbLf & vbLf}, StringSplitOptions.RemoveEmptyEntries)
        For rb = 0 To roomBlocks.Length - 1
            Dim blines = roomBlocks(rb).Split(ControlChars.Lf)
            ' Split always yields at least one line, so the header read is safe even for a
            ' one-line block.
            Dim rname = blines(0).Trim()
            Dim absent = rname.Contains("안 읽음")
            If rb > 0 Then lay.Controls.Add(PopupDivider(contentW, divWhite))

            ' The title block gets a larger font and no top margin. Later headers use the muted
            ' colour, or the unread colour when absent is set.
            Dim rhdr As New Label With {.Text = rname, .AutoSize = True, .MaximumSize = New Size(contentW, 0),
                                        .Margin = New Padding(0, If(rb = 0, 0, 4), 0, 6),
                                        .Font = New Font("맑은 고딕", If(rb = 0, 13.0F, 11.0F), FontStyle.Bold),
                                        .ForeColor = If(rb = 0, nameFg, If(Not absent, hdrFg, absentFg)), .BackColor = Color.Transparent}
            lay.Controls.Add(rhdr)

            ' 첫 블록은 제목 아래에 구분선, 이후 블록은 제목 위에 구분선.
            If rb = 0 Then lay.Controls.Add(PopupDivider(contentW, divWhite))
            ' Lines and commas are treated alike, so "a, b\nc" becomes badges a, b and c. Blank
            ' pieces are removed after trimming.
            Dim memberLines = String.Join(vbLf, blines.Skip(1)).Split(New Char() {","c, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries) _
                            .Select(Function(s) s.Trim()).Where(Function(s) s <> "").ToList()
            If memberLines.Count > 0 Then
                ' 구성원을 뱃지로 나열 — 옆에 공간이 없으면 다음 줄로 넘긴다.
                Dim bp As New FlowLayoutPanel With {
                    .FlowDirection = FlowDirection.LeftToRight, .WrapContents = True,
                    .AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink,
                    .BackColor = Color.Transparent, .Margin = New Padding(0, 0, 0, 8), .MaximumSize = New Size(contentW, 0)
                }
                Dim bBg = If(Not absent, badgeBg, absentBg), bFg = If(Not absent, badgeFg, absentFg)
                For Each bl In memberLines
                    Dim badge As New Label With {
                        .Text = bl, .AutoSize = True,
                        .Font = New Font("맑은 고딕", 10.0F), .Padding = New Padding(11, 5, 11, 6), .Margin = New Padding(3),
                        .BackColor = bBg, .ForeColor = bFg, .TextAlign = ContentAlignment.MiddleCenter
                    }
                    ' An AutoSize label's final size is known only after layout, so the rounded
                    ' region is reapplied every time the badge resizes.
                    AddHandler badge.SizeChanged, Sub(s, e) SetBadgeRegion(badge)
                    bp.Controls.Add(badge)
                Next
                lay.Controls.Add(bp)
            End If
        Next

        ' 내용에 맞춰 폭·높이 조정 — 사이즈를 확정한 뒤 레이아웃을 다시 돌려 줄바꿈·스크롤바 폭 계산을 맞춘다.
        pop.PerformLayout()
        ' Measures the widest header or badge row, then narrows the content to at least 160 and at
        ' most contentW. A widest row of 220 with padH 20 and a 17px scrollbar gives popW 277,
        ' which can be below the 300 starting minimum.
        Dim maxContent = 0
        For Each gv As Control In lay.Controls
            If TypeOf gv Is FlowLayoutPanel OrElse TypeOf gv Is Label Then maxContent = Math.Max(maxContent, gv.PreferredSize.Width)
        Next
        Dim usedContent = Math.Min(contentW, Math.Max(160, maxContent))
        lay.MaximumSize = New Size(usedContent, 0) : lay.Width = usedContent
        For Each gv As Control In lay.Controls
            ' Dividers are found as panels 2px or less tall and stretched to the new width. Labels
            ' and badge rows get the new maximum so they rewrap to it.
            If TypeOf gv Is Panel AndAlso gv.Height <= 2 Then gv.Width = usedContent
            If TypeOf gv Is Label Then DirectCast(gv, Label).MaximumSize = New Size(usedContent, 0)
            If TypeOf gv Is FlowLayoutPanel Then DirectCast(gv, FlowLayoutPanel).MaximumSize = New Size(usedContent, 0)
        Next
        popW = usedContent + padH * 2 + sbw          ' 실제로 쓰인 본문 폭 + 좌우 여백 + 스크롤바 폭
        ' The second layout pass recomputes wrapping at the narrowed width before the height is
        ' measured.
        pop.PerformLayout()
        Dim neededH = lay.PreferredSize.Height + padH * 2
        ' Height is capped at 60% of the work area, and anything taller scrolls inside the
        ' AutoScroll panel.
        Dim popH = Math.Min(neededH, maxH)

        ' The form is borderless, so ClientSize equals the outer size and the rounded Region
        ' covers it exactly.
        pop.ClientSize = New Size(popW, popH)
        pop.Region = New Region(RoundedPath(New Rectangle(0, 0, popW, popH), 14))
        AddHandler pop.Paint, Sub(s, e)
                                  e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                                  Using pen As New Pen(If(pkk, Color.FromArgb(62, 76, 102), Color.FromArgb(214, 222, 236)), 1)
                                      e.Graphics.DrawPath(pen, RoundedPath(New Rectangle(0, 0, popW, popH), 14))
                                  End Using
                              End Sub

        ' The popup is placed 12px right of and below the cursor. It flips to the left or above on
        ' overflow, then is clamped to a 6px margin. With the work area's right edge at 1920, the
        ' cursor at X 1800 and popW 440, 1812+440 overflows, so px becomes 1800-440-12 = 1348.
        Dim cur = Cursor.Position
        Dim px = cur.X + 12
        Dim py = cur.Y + 12
        If px + popW > scr.Right Then px = cur.X - popW - 12
        If px < scr.Left Then px = scr.Left + 6
        If px + popW > scr.Right Then px = scr.Right - popW - 6
        If py + popH > scr.Bottom Then py = cur.Y - popH - 12
        If py < scr.Top Then py = scr.Top + 6
        If py + popH > scr.Bottom Then py = scr.Bottom - popH - 6
        pop.Location = New Point(px, py)

        ' 포커스를 잃으면(다른 곳 클릭·앱 전환) 닫힘
        AddHandler pop.Deactivate, Sub(s, e) pop.Close()
        AddHandler pop.KeyDown, Sub(s, e)
                                    If e.KeyCode = Keys.Escape Then pop.Close() : e.Handled = True
                                End Sub
        ' Only clicks on the scroll panel's own background close the card, because clicks on the
        ' labels inside are not passed up to it.
        AddHandler scroll.Click, Sub(s, e) pop.Close()
        ' FormClosed fires once however the card closes, whether from Deactivate, Escape or a
        ' click, so listeners get a single notification.
        AddHandler pop.FormClosed, Sub(s, e) RaiseEvent MemberPopupClosed(Me, EventArgs.Empty)
        pop.Show(Me)
        ' Show with an owner is non-modal. Activate gives the card focus so that a later click
        ' elsewhere raises Deactivate and closes it.
        pop.Activate()
    End Sub

    ' 개인정보 수집 동의 — 첫 사용 시 한 번 확인, 레지스트리에 버전과 함께 저장(약관이 바뀌면 다시 물음).

    Private Function EnsurePrivacyConsent() As Boolean
        ' Returns True without asking only when the stored PrivacyConsent value equals
        ' PRIVACY_CONSENT_VER. A missing key, missing value, older version or read failure all
        ' lead to the dialog.
        Try
            Using k = Registry.CurrentUser.OpenSubKey(REG_CHAT)
                If k IsNot Nothing AndAlso CStr(If(k.GetValue("PrivacyConsent"), "")) = PRIVACY_CONSENT_VER Then
                    Return True
                End If
            End Using
        Catch
        End Try
        ' On acceptance the version and a timestamp are written. If that write fails, True is
        ' still returned, so use proceeds but the question comes back next launch. On decline
        ' nothing is written and False is returned.
        If ShowPrivacyConsentDialog() Then
            Try
                Using k = Registry.CurrentUser.CreateSubKey(REG_CHAT)
                    k.SetValue("PrivacyConsent", PRIVACY_CONSENT_VER)
                    k.SetValue("PrivacyConsentDate", Date.Now.ToString("yyyy-MM-dd HH:mm"))
                End Using
            Catch
            End Try
            Return True
        End If
        Return False
    End Function

End Class
End Namespace

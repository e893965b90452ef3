' Builds the home board's notice area: a school notice group on the left, an EasyEdu notice group
' on the right, and a section listing the user's own error reports and suggestions inside the
' right group. PopulateNotices stores the two notice lists and calls RenderNotices. RenderNotices
' disposes the old board controls and rebuilds each group through AddNoticeGroup, which creates
' one AddNotice card per shown item. Each card queues a layout action in the shared
' deferredLayouts list, and RenderNotices runs that list between two LayoutBoard passes. Notice
' attachments are downloaded to a temporary folder and opened with the shell's default program.
' Open오류보고 opens the report window, and closing it triggers a refresh of the reports section.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Columns
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports Microsoft.Web.WebView2.WinForms
Imports Microsoft.VisualBasic.FileIO
Imports MySql.Data.MySqlClient
Imports System.Data.SQLite
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Net.Http
Imports System.Text.Json
Imports System.Security.Cryptography
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms

    Partial Public Class HomeForm
        Inherits EduXtraForm

        ' 자동 적용된 공유 이름들.

        Private Sub AddMyReportsSection(items As List(Of MyReportsForm.내보고항목))
            ' Both helpers start as Nothing and are then constructed with that value. Each row
            ' gets its own ReportDetailOpener, so every summary label's click handler keeps its
            ' own report.
            Dim positioner As LinkPositioner = Nothing
            Dim detailOpener As ReportDetailOpener = Nothing
            Try
                positioner = New LinkPositioner(positioner)
                positioner.Owner = Me
                ' This section goes into the first group on boardRight. After RenderNotices runs,
                ' that group is the EasyEdu notice group. If there is no live board or no group
                ' yet, the method does nothing.
                If Not (boardRight IsNot Nothing AndAlso Not boardRight.IsDisposed) OrElse boardRight.Controls.Count = 0 Then Return
                Dim firstGroup As Control = boardRight.Controls(0)
                Dim host As Panel = GroupHost(CType(firstGroup, GroupControl))
                If host Is Nothing Then Return
                Dim titleLabel As Label
                Dim rowTop As Integer
                Dim separator As Panel
                ' The loop runs backwards so that RemoveAt does not shift the indexes still to be
                ' visited. Removing the section and separator by name lets the method be called
                ' again without piling up duplicate copies.
                For j As Integer = host.Controls.Count - 1 To 0 Step -1
                    Dim existing As Control = host.Controls(j)
                    If existing.Name = "myRepSec" OrElse existing.Name = "myRepLine" Then
                        host.Controls.RemoveAt(j)
                        existing.Dispose()
                    End If
                Next
                ' Because the old section is removed before this check, an empty or Nothing list
                ' clears the section instead of leaving stale rows.
                If items Is Nothing OrElse items.Count = 0 Then Return
                ' The height fits a 44px title band plus 34px per row, with a few pixels of
                ' margin. For example, 3 items give 46 + 3 × 34 + 8 = 156.
                positioner.Panel = New Panel() With {.Name = "myRepSec", .Dock = DockStyle.Top, .BackColor = cWhite, .Width = host.ClientSize.Width, .Height = 46 + items.Count * 34 + 8, .Padding = New Padding(0)}
                titleLabel = New Label() With {.Text = "📋  내 오류보고·제안", .AutoSize = True, .Font = MF(10.5F, True), .ForeColor = Color.FromArgb(60, 70, 85), .Location = New Point(14, 12), .BackColor = Color.Transparent}
                positioner.Panel.Controls.Add(titleLabel)
                positioner.Link = New LinkLabel() With {.Text = "전체 보기", .AutoSize = True, .Font = MF(9.5F, False), .LinkColor = _headerColor, .BackColor = Color.Transparent}
                AddHandler positioner.Link.LinkClicked, Sub() ShowMyReportsDialog()
                positioner.Panel.Controls.Add(positioner.Link)
                ' When the panel is resized, the positioner's handler runs, which can move the "전체
                ' 보기" link back toward the right edge.
                AddHandler positioner.Panel.SizeChanged, AddressOf positioner.HandleLayoutResize
                ' The link starts 16px from the panel's right edge, but never further left than x
                ' = 100, so it cannot overlap the title.
                positioner.Link.Location = New Point(Math.Max(100, positioner.Panel.Width - positioner.Link.Width - 16), 14)
                rowTop = 44
                For Each p As MyReportsForm.내보고항목 In items
                    detailOpener = New ReportDetailOpener(detailOpener)
                    detailOpener.Positioner = positioner
                    Dim kindColor As Color
                    Dim kindLabel As Label
                    Dim status As String
                    Dim statusText As String
                    Dim statusColor As Color
                    Dim statusWidth As Integer
                    Dim statusLabel As Label
                    Dim summary As String
                    Dim extra As String
                    Dim summaryLeft As Integer
                    Dim summaryLabel As Label
                    ' The category badge colour depends on 갈래. The values "오류", "기능" and "질문" each
                    ' have a colour, and any other value gets a neutral grey.
                    Select Case p.갈래
                        Case "오류"
                            kindColor = Color.FromArgb(220, 80, 80)
                        Case "기능"
                            kindColor = Color.FromArgb(230, 140, 0)
                        Case "질문"
                            kindColor = _headerColor
                        Case Else
                            kindColor = Color.FromArgb(120, 130, 145)
                    End Select
                    kindLabel = New Label() With {.Text = p.갈래, .Font = MF(8.5F, True), .ForeColor = Color.White, .AutoSize = False, .Size = New Size(38, 20), .Location = New Point(16, rowTop + 2), .BackColor = kindColor, .TextAlign = ContentAlignment.MiddleCenter}
                    detailOpener.Positioner.Panel.Controls.Add(kindLabel)
                    ' An empty 상태 is shown as "접수", and "반려" is shown as "확인완료". The colour chain
                    ' below therefore only has to handle these normalised values.
                    status = If(p.상태 = "", "접수", p.상태)
                    If status = "반려" Then status = "확인완료"
                    statusText = status
                    statusColor = Color.FromArgb(150, 158, 168)
                    ' A non-empty 결과버전 wins over every 상태 value: the badge reads "고쳐짐" in green.
                    ' For "확인완료", the text depends on the category: "이상없음" for "오류" and "확인함" for
                    ' anything else.
                    If p.결과버전 <> "" Then
                        statusText = "고쳐짐"
                        statusColor = Color.FromArgb(30, 150, 100)
                    ElseIf status = "검토중" Then
                        statusColor = Color.FromArgb(235, 150, 20)
                    ElseIf status = "완료" OrElse status = "반영" Then
                        statusColor = Color.FromArgb(30, 150, 100)
                    ElseIf status = "확인완료" Then
                        statusColor = Color.FromArgb(90, 130, 170)
                        statusText = If(p.갈래 = "오류", "이상없음", "확인함")
                    End If
                    ' The badge is at least 52px wide, or wider if the measured text plus 14px
                    ' padding needs it. The summary text starts right after the badge, so its
                    ' position depends on this width.
                    statusWidth = Math.Max(52, TextRenderer.MeasureText(statusText, MF(8.5F, True)).Width + 14)
                    statusLabel = New Label() With {.Text = statusText, .Font = MF(8.5F, True), .ForeColor = Color.White, .AutoSize = False, .Size = New Size(statusWidth, 20), .Location = New Point(58, rowTop + 2), .BackColor = statusColor, .TextAlign = ContentAlignment.MiddleCenter}
                    detailOpener.Positioner.Panel.Controls.Add(statusLabel)
                    ' Line breaks are flattened so the summary stays on one row. Text longer than
                    ' 60 characters is cut to 60 and followed by "…".
                    summary = p.본문.Replace(vbCrLf, " ").Replace(vbLf, " ")
                    If summary.Length > 60 Then summary = summary.Substring(0, 60) & "…"
                    extra = If(p.결과버전 <> "", "  ·  v" & p.결과버전, "") & If(p.답변 <> "", "  ·  답변 옴", "")
                    ' With the minimum 52px badge, summaryLeft = 58 + 52 + 8 = 118. The label is
                    ' anchored left and right so it stretches with the panel, and it is never
                    ' narrower than 200px.
                    summaryLeft = 58 + statusWidth + 8
                    summaryLabel = New Label() With {.Text = summary & extra, .Font = MF(9.5F, False), .ForeColor = Color.FromArgb(80, 80, 80), .AutoSize = False, .Location = New Point(summaryLeft, rowTop), .Size = New Size(Math.Max(200, detailOpener.Positioner.Panel.Width - summaryLeft - 16), 24), .AutoEllipsis = True, .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right, .BackColor = Color.Transparent, .TextAlign = ContentAlignment.MiddleLeft}
                    ' Rows that have a 결과버전 or a 답변 are drawn in green so they stand out from rows
                    ' still waiting.
                    If p.결과버전 <> "" OrElse p.답변 <> "" Then summaryLabel.ForeColor = Color.FromArgb(20, 130, 90)
                    detailOpener.Report = p
                    summaryLabel.Cursor = Cursors.Hand
                    AddHandler summaryLabel.Click, AddressOf detailOpener.HandleClick
                    detailOpener.Positioner.Panel.Controls.Add(summaryLabel)
                    rowTop += 34
                Next
                separator = New Panel() With {.Name = "myRepLine", .Height = 1, .Dock = DockStyle.Top, .BackColor = Color.FromArgb(225, 230, 238)}
                host.Controls.Add(separator)
                ' Any exception in this method is swallowed. A failure partway through can leave
                ' the section partly built and shows no message.
                host.Controls.Add(positioner.Panel)
            Catch ex As Exception
            End Try
        End Sub

        Private Sub Open오류보고(Optional 갈래 As String = "오류")
            Dim reportForm As ErrorReportForm
            Try
                ' Only one report window is allowed. If one is already open, it is brought forward
                ' and the 갈래 argument is ignored.
                For Each openForm As Form In Application.OpenForms
                    If TypeOf openForm Is ErrorReportForm Then
                        openForm.Activate()
                        Return
                    End If
                Next
                reportForm = New ErrorReportForm(갈래)
                ' When the window closes, the reports section is refreshed so a newly sent report
                ' appears on the board.
                AddHandler reportForm.FormClosed, Sub() RefreshMyReports()
                reportForm.Show(Me)
            Catch ex As Exception
                EduMsg.Show("오류보고 창을 열지 못했습니다: " & ex.Message, "오류보고·제안", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        Private Sub 공지첨부열기(이름 As String, 서버폴더 As String)
            Dim info As New AttachmentInfo()
            info.TransferName = 이름
            Try
                Dim download As New AttachmentDownloadContext()
                download.Context = info
                ' 서버폴더 is expected as a root, a group and a sub-path separated by backslashes. For
                ' example, "r\g\a\b" gives root "r", group "g" and sub-path "a\b". Nothing or
                ' fewer than three segments shows a message and stops.
                Dim parts As String() = If(서버폴더, "").Split(New Char() {"\"c})
                If parts.Length < 3 Then
                    EduMsg.Show("첨부 정보가 올바르지 않습니다.", "공지 첨부", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Return
                End If
                Dim serverRoot As String = parts(0)
                Dim serverGroup As String = parts(1)
                Dim serverSubPath As String = String.Join("\", parts.Skip(2))
                ' Each download gets its own folder under the temp path, named from the current
                ' time down to milliseconds.
                Dim tempDir As String = Path.Combine(Path.GetTempPath(), "easyedu_notice", Date.Now.ToString("HHmmssfff"))
                Dim downloaded As Boolean = False
                download.ProgressForm = New EduTransferProgressForm(False)
                Try
                    ' The progress form is shown before the blocking DownloadFile call. The call
                    ' reports progress through download.OnProgress and checks for cancellation
                    ' through download.IsCancelled.
                    download.ProgressForm.Show(Me)
                    download.ProgressForm.Refresh()
                    downloaded = EduFileDownloader.DownloadFile(serverRoot, serverGroup, serverSubPath, download.Context.TransferName, tempDir, AddressOf download.OnProgress, AddressOf download.IsCancelled)
                    ' A cancelled download returns with no message. The Finally block below still
                    ' closes and disposes the progress form on every exit path.
                    If download.ProgressForm.취소됨 Then Return
                Finally
                    download.ProgressForm.Close()
                    download.ProgressForm.Dispose()
                End Try
                If Not downloaded Then
                    EduMsg.Show("파일을 내려받지 못했습니다.", "공지 첨부", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If
                ' The downloaded file is expected at the temp folder plus the file-name part of
                ' TransferName. If it does not exist, nothing is opened and no message is shown.
                Dim localFile As String = Path.Combine(tempDir, Path.GetFileName(download.Context.TransferName))
                ' UseShellExecute lets Windows open the file with whatever program is registered
                ' for its extension.
                If File.Exists(localFile) Then Process.Start(New ProcessStartInfo(localFile) With {.UseShellExecute = True})
            Catch ex As Exception
                EduMsg.Show("첨부를 열지 못했습니다: " & ex.Message, "공지 첨부", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' bytesStr is a byte count given as text. Text that does not parse leaves size at 0, which
        ''' gives "0B".
        ''' </summary>
        Private Shared Function 공지크기글(bytesStr As String) As String
            Dim size As Long = 0
            Long.TryParse(bytesStr, size)
            ' Megabytes use floating-point division with one optional decimal, so 2621440 gives
            ' "2.5MB". Kilobytes use integer division, so 1536 gives "1KB".
            If size >= 1048576 Then
                Return (size / 1048576).ToString("0.#") & "MB"
            ElseIf size >= 1024 Then
                Return CStr(size \ 1024) & "KB"
            Else
                Return CStr(size) & "B"
            End If
        End Function

        ''' <summary>
        ''' Builds one notice card and docks it at the top of the group's host panel. All per-card
        ''' state lives in the BottomLinePainter instance, and the event handlers wired below act on
        ''' that instance.
        ''' </summary>
        Private Sub AddNotice(gc As GroupControl, tag As String, tagColor As Color, title As String, dateStr As String, body As String, Optional author As String = "", Optional filesStr As String = "")
            Dim painter As BottomLinePainter = Nothing
            painter = New BottomLinePainter(painter)
            painter.Owner = Me
            Dim host As Panel = GroupHost(gc)
            painter.Container = New Panel()
            painter.Container.Dock = DockStyle.Top
            ' The card starts at a fixed 112px high. The title, date and body labels are placed at
            ' fixed offsets inside it and start 320px wide. The deferred layout action can later
            ' change these sizes.
            painter.Container.Height = 112
            painter.Container.BackColor = cWhite
            AddHandler painter.Container.Paint, AddressOf painter.PaintBottomLine
            Dim tagPanel As PanelControl = MakeTag(tag, tagColor)
            tagPanel.Location = New Point(18, 12)
            painter.Container.Controls.Add(tagPanel)
            painter.TitleLabel = New LabelControl()
            painter.TitleLabel.Text = title
            painter.TitleLabel.Font = MF(10.0F, True)
            painter.TitleLabel.Appearance.ForeColor = cText
            painter.TitleLabel.Appearance.Options.UseFont = True
            painter.TitleLabel.Appearance.Options.UseForeColor = True
            painter.TitleLabel.AutoSizeMode = LabelAutoSizeMode.None
            painter.TitleLabel.Appearance.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
            ' The title starts 10px to the right of the tag badge, so a longer tag pushes the
            ' title further right.
            painter.TitleLabel.SetBounds(20 + tagPanel.Width + 10, 13, 320, 24)
            painter.Container.Controls.Add(painter.TitleLabel)
            painter.DateLabel = New LabelControl()
            painter.DateLabel.Text = If(author <> "", author & "  ·  " & dateStr, dateStr)
            painter.DateLabel.Font = MF(8.5F, False)
            painter.DateLabel.Appearance.ForeColor = cGray
            painter.DateLabel.Appearance.Options.UseFont = True
            painter.DateLabel.Appearance.Options.UseForeColor = True
            painter.DateLabel.AutoSizeMode = LabelAutoSizeMode.None
            painter.DateLabel.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
            painter.DateLabel.SetBounds(20, 40, 320, 16)
            painter.Container.Controls.Add(painter.DateLabel)
            painter.BodyLabel = New LabelControl()
            painter.BodyLabel.Text = body
            painter.BodyLabel.Font = MF(10.0F, False)
            painter.BodyLabel.Appearance.ForeColor = Color.FromArgb(107, 122, 137)
            painter.BodyLabel.Appearance.Options.UseFont = True
            painter.BodyLabel.Appearance.Options.UseForeColor = True
            painter.BodyLabel.AutoSizeMode = LabelAutoSizeMode.None
            painter.BodyLabel.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            painter.BodyLabel.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
            painter.BodyLabel.Appearance.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
            painter.BodyLabel.SetBounds(20, 62, 320, 40)
            painter.Container.Controls.Add(painter.BodyLabel)
            ' ItemIndex is set to the measured height of one line in the body font, taken from a
            ' single character. If the measurement throws, it stays 0.
            painter.ItemIndex = 0
            Try
                Using probe As New LabelControl()
                    probe.Font = painter.BodyLabel.Font
                    probe.AutoSizeMode = LabelAutoSizeMode.None
                    probe.Text = "가"
                    painter.ItemIndex = probe.CalcBestSize().Height
                End Using
            Catch ex As Exception
            End Try
            painter.MoreLabel = New LabelControl()
            painter.MoreLabel.Text = ""
            painter.MoreLabel.Font = MF(8.5F, False)
            painter.MoreLabel.Appearance.ForeColor = Color.FromArgb(47, 111, 180)
            painter.MoreLabel.Appearance.Options.UseFont = True
            painter.MoreLabel.Appearance.Options.UseForeColor = True
            painter.MoreLabel.AutoSizeMode = LabelAutoSizeMode.None
            painter.MoreLabel.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
            painter.MoreLabel.Cursor = Cursors.Hand
            ' The "more" label starts empty and hidden, just below the body's two-line area.
            painter.MoreLabel.Visible = False
            painter.MoreLabel.SetBounds(20, 104, 120, 16)
            painter.Container.Controls.Add(painter.MoreLabel)
            painter.ItemLabels = New List(Of LabelControl)()
            Dim fileLines As String()
            Dim linkState As AttachmentLinkState = Nothing
            Dim fields As String()
            Dim sizeText As String
            Dim fileLabel As LabelControl
            ' filesStr holds one attachment per line, as "first|size|name". Lines with fewer than
            ' three fields, or with an empty first field, are skipped.
            If Not String.IsNullOrWhiteSpace(filesStr) Then
                fileLines = filesStr.Replace(vbCrLf, vbLf).Split(New Char() {ControlChars.Lf})
                For Each fileLine As String In fileLines
                    linkState = New AttachmentLinkState(linkState)
                    linkState.Owner = painter
                    fields = fileLine.Split(New Char() {"|"c})
                    If fields.Length < 3 OrElse fields(0).Trim() = "" Then Continue For
                    linkState.FileUrl = fields(0).Trim()
                    sizeText = fields(1).Trim()
                    linkState.FileName = fields(2).Trim()
                    fileLabel = New LabelControl()
                    ' The label shows the first field followed by the size, formatted by 공지크기글.
                    ' The third field is stored on the link state as FileName.
                    fileLabel.Text = "📎 " & linkState.FileUrl & "  (" & 공지크기글(sizeText) & ")"
                    fileLabel.Font = MF(9.0F, False)
                    fileLabel.Appearance.ForeColor = Color.FromArgb(31, 90, 160)
                    fileLabel.Appearance.Options.UseFont = True
                    fileLabel.Appearance.Options.UseForeColor = True
                    fileLabel.AutoSizeMode = LabelAutoSizeMode.None
                    fileLabel.Appearance.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
                    fileLabel.Cursor = Cursors.Hand
                    AddHandler fileLabel.Click, AddressOf linkState.OnClick
                    linkState.Owner.Container.Controls.Add(fileLabel)
                    ' Attachment labels are collected in ItemLabels so the card's layout code can
                    ' place them.
                    linkState.Owner.ItemLabels.Add(fileLabel)
                Next
            End If
            painter.IsExpanded = False
            painter.IsActive = False
            painter.IsHovered = False
            ' RecalculateLayout is stored as the card's layout action. It also runs again whenever
            ' the container's size changes.
            painter.OnClickFirst = AddressOf painter.RecalculateLayout
            AddHandler painter.Container.SizeChanged, AddressOf painter.OnExpandClicked
            ' The layout action is queued in deferredLayouts rather than run now. RenderNotices
            ' invokes it after the first LayoutBoard pass, when the card has its real width.
            deferredLayouts.Add(AddressOf painter.OnClickFirst.Invoke)
            painter.OnAction = AddressOf painter.ToggleExpanded
            ' Clicks on the container and on each label go to separate handlers on the same
            ' painter instance. That shared instance is what lets a click anywhere on the card act
            ' on the whole card.
            AddHandler painter.Container.Click, AddressOf painter.OnLinkOneClicked
            AddHandler painter.TitleLabel.Click, AddressOf painter.OnLinkTwoClicked
            AddHandler painter.DateLabel.Click, AddressOf painter.OnLinkThreeClicked
            AddHandler painter.BodyLabel.Click, AddressOf painter.OnLinkFourClicked
            AddHandler painter.MoreLabel.Click, AddressOf painter.OnLinkFiveClicked
            host.Controls.Add(painter.Container)
            ' Each Dock=Top control brought to the front is docked after the earlier ones. Calling
            ' BringToFront on every card therefore stacks the cards top to bottom in the order
            ' they were added.
            painter.Container.BringToFront()
        End Sub

        ''' <summary>
        ''' A recognised tag always decides the colour. For any other tag, the urgent flag chooses
        ''' between the urgent colour and the ordinary notice colour.
        ''' </summary>
        Private Function NoticeTagColor(tag As String, urgent As Boolean) As Color
            Select Case tag.Trim()
                Case "긴급"
                    Return tgUrgent
                Case "중요"
                    Return tgImportant
                Case "제출"
                    Return tgSubmit
                Case "업데이트"
                    Return tgUpdate
                Case Else
                    Return If(urgent, tgUrgent, tgNotice)
            End Select
        End Function

        ''' <summary>
        ''' Each item array is read by position: 0 tag, 1 title, 2 body, 3 date, 4 urgent flag, 5
        ''' author, 6 attachments. Indexes 0 and 1 are required, and the later ones fall back to ""
        ''' when missing.
        ''' </summary>
        Private Sub AddNoticeGroup(targetPanel As Panel, title As String, items As List(Of String()), isSchool As Boolean, showAll As Boolean)
            Dim groupState As NoticeGroupState = Nothing
            groupState = New NoticeGroupState(groupState)
            groupState.Home = Me
            groupState.IsSchoolMode = isSchool
            Dim noticeGroup As GroupControl = MakeNoticeGroup(title)
            noticeGroup.Dock = DockStyle.Fill
            Dim host As Panel = GroupHost(noticeGroup)
            ' AutoScroll lets a tall list of notices scroll inside the group instead of being cut
            ' off.
            If host IsNot Nothing Then host.AutoScroll = True
            If groupState.IsSchoolMode Then noticeGroup.Controls.Add(BuildSchoolNoticeActionBar())
            If Not groupState.IsSchoolMode Then noticeGroup.Controls.Add(BuildEduReportActionBar())
            ' When there are no items, the school group shows a guide pointing to the registration
            ' button. The EasyEdu group shows a one-line message instead.
            If items Is Nothing OrElse items.Count = 0 Then
                If host IsNot Nothing Then
                    If groupState.IsSchoolMode Then
                        host.Controls.Add(BuildEmptyNoticeGuide())
                    Else
                        Dim emptyLabel As LabelControl = Lbl("  아직 이지에듀에서 전달된 공지가 없습니다.", MF(9.5F, False), cGray, ContentAlignment.MiddleLeft)
                        emptyLabel.AutoSizeMode = LabelAutoSizeMode.None
                        emptyLabel.Dock = DockStyle.Top
                        emptyLabel.Height = 30
                        host.Controls.Add(emptyLabel)
                    End If
                End If
            Else
                ' When collapsed, at most NoticePreviewCount items are shown. For example, with a
                ' preview count of 3 and 5 items, 3 cards are built and the link reads "지난 공지 2건
                ' 더보기 ▾".
                Dim shownCount As Integer = If(showAll, items.Count, Math.Min(NoticePreviewCount, items.Count))
                For i As Integer = 0 To shownCount - 1
                    Dim notice As String() = items(i)
                    ' A notice counts as urgent only when a fifth field exists and, after
                    ' trimming, equals "1".
                    Dim urgent As Boolean = notice.Length > 4 AndAlso notice(4).Trim() = "1"
                    AddNotice(noticeGroup, notice(0).Trim(), NoticeTagColor(notice(0), urgent), notice(1).Trim(), If(notice.Length > 3, notice(3).Trim(), ""), If(notice.Length > 2, notice(2).Trim(), ""), If(notice.Length > 5, notice(5).Trim(), ""), If(notice.Length > 6, notice(6).Trim(), ""))
                Next
                ' The link panel appears only when there are more items than the preview count.
                ' When expanded, it shows "접기 ▲" instead of a count.
                If items.Count > NoticePreviewCount AndAlso host IsNot Nothing Then
                    Dim hiddenCount As Integer = items.Count - NoticePreviewCount
                    Dim linkText As String = If(showAll, "접기 ▲", "지난 공지 " & CStr(hiddenCount) & "건 더보기 ▾")
                    Dim morePanel As New Panel()
                    morePanel.Dock = DockStyle.Top
                    morePanel.Height = 40
                    morePanel.BackColor = cWhite
                    Dim moreLink As New LinkLabel()
                    moreLink.Text = linkText
                    moreLink.Font = MF(9.5F, True)
                    moreLink.LinkColor = _headerColor
                    moreLink.ActiveLinkColor = _headerColor
                    moreLink.LinkBehavior = LinkBehavior.HoverUnderline
                    moreLink.BackColor = Color.Transparent
                    moreLink.TextAlign = ContentAlignment.MiddleCenter
                    moreLink.Dock = DockStyle.Fill
                    AddHandler moreLink.Click, AddressOf groupState.OnClick
                    morePanel.Controls.Add(moreLink)
                    host.Controls.Add(morePanel)
                    ' BringToFront docks the link panel after the cards, so it sits below the last
                    ' notice.
                    morePanel.BringToFront()
                End If
            End If
            targetPanel.Controls.Add(noticeGroup)
        End Sub

        ''' <summary>
        ''' Docked controls added later sit above earlier ones. The panel therefore shows the icon
        ''' first, then the headline, then the hint, using 124px of its 140px height.
        ''' </summary>
        Private Function BuildEmptyNoticeGuide() As Control
            Dim guidePanel As New Panel() With {.Dock = DockStyle.Top, .Height = 140, .BackColor = cWhite}
            Dim hintLabel As LabelControl = Lbl("선생님들과 공유할 안내사항은 위 [공지 등록하기]로 등록해 보세요.", MF(10.0F, False), cGray, ContentAlignment.MiddleCenter)
            hintLabel.Dock = DockStyle.Top
            hintLabel.Height = 30
            Dim headlineLabel As LabelControl = Lbl("아직 등록된 학교 공지가 없습니다", MF(12.5F, True), Color.FromArgb(45, 60, 75), ContentAlignment.MiddleCenter)
            headlineLabel.Dock = DockStyle.Top
            headlineLabel.Height = 34
            Dim iconLabel As LabelControl = Lbl("📣", EF(34.0F), _headerColor, ContentAlignment.MiddleCenter)
            iconLabel.Dock = DockStyle.Top
            iconLabel.Height = 60
            guidePanel.Controls.Add(hintLabel)
            guidePanel.Controls.Add(headlineLabel)
            guidePanel.Controls.Add(iconLabel)
            Return guidePanel
        End Function

        ''' <summary>
        ''' The group height is the sum of its host's children plus 42px for the group's own header
        ''' and border. For example, two 112px cards and a 40px link panel give 264 + 42 = 306.
        ''' </summary>
        Private Sub RefitNoticeGroup(g As GroupControl)
            Dim host As Panel = GroupHost(g)
            If host Is Nothing Then Return
            Dim totalHeight As Integer = 0
            For Each child As Control In host.Controls
                totalHeight += child.Height
            Next
            g.Height = totalHeight + 42
        End Sub

        ''' <summary>
        ''' Setting new lists also collapses both groups back to preview mode before redrawing.
        ''' </summary>
        Private Sub PopulateNotices(school As List(Of String()), edu As List(Of String()))
            schoolNotices = school
            eduNotices = edu
            schoolShowAll = False
            eduShowAll = False
            RenderNotices()
        End Sub

        Private Sub RenderNotices()
            If boardLeft Is Nothing OrElse boardLeft.IsDisposed Then Return
            If boardRight Is Nothing OrElse boardRight.IsDisposed Then Return
            Try
                ' The old controls are copied out before the panels are cleared. This keeps them
                ' reachable so they can be disposed after they leave the panels.
                Dim oldControls As Control() = boardLeft.Controls.Cast(Of Control)().Concat(boardRight.Controls.Cast(Of Control)()).ToArray()
                boardLeft.Controls.Clear()
                boardRight.Controls.Clear()
                For Each oldControl As Control In oldControls
                    oldControl.Dispose()
                Next
                ' The list is cleared before rebuilding so that layout actions from disposed cards
                ' are never run. Only the cards built in this pass add new entries.
                deferredLayouts.Clear()
                AddNoticeGroup(boardLeft, "🏫  학교 공지사항", schoolNotices, True, schoolShowAll)
                AddNoticeGroup(boardRight, "Ⓔ  이지에듀 공지", eduNotices, False, eduShowAll)
                ' This loads the reports section after the EasyEdu group exists, since
                ' AddMyReportsSection places its rows in the first group on boardRight.
                LoadMyReportsSectionAsync()
                If shareAutoNames IsNot Nothing AndAlso shareAutoNames.Count > 0 Then boardLeft.Controls.Add(BuildAutoAppliedCard(shareAutoNames))
                If shareAlertKeys IsNot Nothing AndAlso shareAlertKeys.Count > 0 Then boardLeft.Controls.Add(BuildShareAlertCard(shareAlertKeys))
                ' The first pass sizes the boards so each card's deferred layout sees its real
                ' width. Each action runs in its own Try, so one failing card does not stop the
                ' rest. The second pass reflows the boards after the cards have changed height.
                LayoutBoard()
                For Each layoutAction As Action In deferredLayouts
                    Try
                        layoutAction.Invoke()
                    Catch ex As Exception
                    End Try
                Next
                LayoutBoard()
            Catch ex As Exception
                EduMsg.Show("공지를 표시하지 못했습니다: " & ex.Message, "공지", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

    End Class

End Namespace

' Shows a hub form of status cards for shared school data, with each card reporting whether its
' data has been applied to the web and offering apply or open buttons. StartLoad runs Prefetch on
' a worker thread to fill the pf* cache fields, waits at most eight seconds, then marshals
' RenderAll to the UI thread. RenderAll rebuilds all cards from ITEMS and GROUPS, writes the
' identity line, and lets LoadStatus fill each card's status label through the CardRef list. Apply
' and open actions end by calling StartLoad again, and loadingBusy keeps a second load from
' starting until RenderAll has finished.
Imports System.Drawing.Drawing2D
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
''' <summary>
''' 학년/학교 단위 실시간 적용 허브 — 자료별 상태 카드.
''' 본 폼은 상태 조회(파란 text)와 실시간 적용 버튼(SchoolCommonShare)을 제공한다.
''' [폼 열기] 버튼으로 기존 각 폼을 그대로 연다.
''' </summary>
Public Class RealtimeShareHubForm
    Inherits EduXtraForm

    ' 카드 크기·여백(넓게) — 카드 영역만 약간 확대, 나머지 화면은 그대로
    Private ReadOnly CARD_W As Integer = 280
    ''' <summary>
    ''' Card layout numbers shared by BuildCard, the group header width and the row-break rule in
    ''' AddCard.
    ''' </summary>
    Private ReadOnly CARD_H As Integer = 132
    Private ReadOnly COLS As Integer = 4   ' 한 줄에 4개
    ''' <summary>
    ''' Adds a card and forces a row break after every COLS-th card; with COLS = 4 the 4th card gets
    ''' the break, so the 5th starts a new row. cardCount is reset per group by BuildCards, so
    ''' counting restarts under each header.
    ''' </summary>
    Private Sub AddCard(ByVal c As Panel)
        flpCards.Controls.Add(c)
        cardCount += 1
        If cardCount Mod COLS = 0 Then flpCards.SetFlowBreak(c, True)   ' 4개마다 줄바꿈
    End Sub
    ''' <summary>
    ''' One entry per status label on screen; BuildCards clears it and BuildCard fills it, and
    ''' LoadStatus walks it to write each card's text and colour.
    ''' </summary>
    Private ReadOnly cardRefs As New List(Of CardRef)()
    Private cardCount As Integer = 0

    ''' <summary>
    ''' Colours LoadStatus uses for status text: green for applied or shared, redish for not yet
    ''' applied or shared.
    ''' </summary>
    Private green As Color = Color.FromArgb(0, 140, 85)   ' 적용/일치 안내
    Private redish As Color = Color.FromArgb(175, 85, 65)  ' 불일치/미적용 안내

    ' StartLoad 시 묶음(Prefetch)에서 한 번 채워두는 캐시 — RenderAll은 이 값을 읽기만 한다.
    Private pfJeondam As List(Of String)
    ''' <summary>
    ''' Each entry is a pair: element 0 holds the teacher name and element 1 the id from the same
    ''' database row.
    ''' </summary>
    Private pfBigyo As List(Of String())
    ''' <summary>
    ''' Raw audit rows; LoadStatus reads element 0 as a sortable time string, element 1 as the item
    ''' key, and elements 2 and 3 when present.
    ''' </summary>
    Private pfAudit As List(Of String())
    ''' <summary>
    ''' Trimmed teacher names found in the web copy of the yearly timetable; LoadStatus tests
    ''' jeondam cards against this set.
    ''' </summary>
    Private pfSharedJeondam As HashSet(Of String)
    ''' <summary>
    ''' Trimmed class ids whose data is already shared on the web; LoadStatus tests bigyo cards
    ''' against this set.
    ''' </summary>
    Private pfSharedBigyo As HashSet(Of String)
    ''' <summary>
    ''' ShareInfo per share key, filled for five keys in Prefetch and read through PInfo.
    ''' </summary>
    Private pfInfo As Dictionary(Of String, SchoolShareState.ShareInfo)
    ''' <summary>
    ''' Stays at this placeholder until Prefetch reads an owner; also left this way when that read
    ''' throws.
    ''' </summary>
    Private pfOwnerText As String = "확인 불가"
    ''' <summary>
    ''' Set by StartLoad and cleared only in RenderAll's Finally, so calls made while a load is
    ''' running are ignored.
    ''' </summary>
    Private loadingBusy As Boolean = False   ' 동시 로드 진입 방지

    ''' <summary>
    ''' Columns: 0 = card key, 1 = display name, 2 = scope tag, 3 = button mode, 4 = group key
    ''' matched against GROUPS, 5 = key passed to OnOpenKey. In BuildCard, "apply" gives apply and
    ''' open buttons, while "open" and "auto" give only the open button.
    ''' </summary>
    Private Shared ReadOnly ITEMS As String()() = {
        New String() {"haksagong", "학사·공휴일", "학교", "apply", "A", "haksa_gong"},
        New String() {"sisu", "시수배당", "학교", "apply", "A", "sisu"},
        New String() {"schoolhangsa", "학교전체행사", "학교", "apply", "A", "schoolhangsa"},
        New String() {"hangsa", "학년행사", "동학년", "apply", "A", "hangsa"},
        New String() {"tuk", "특별실배정", "학교", "open", "A", "tuk"},
        New String() {"jeondam", "전담시간표", "해당학반", "apply", "A", "jeondam"},
        New String() {"bigyo", "비교과수업", "해당학반", "apply", "A", "bigyo"},
        New String() {"related", "관련영역", "학교", "auto", "B", "related"},
        New String() {"textbook", "검인정", "동학년", "auto", "B", "textbook"},
        New String() {"schoolclass", "전체학반", "학교", "auto", "B", "schoolclass"},
        New String() {"dept", "업무부서", "학교", "auto", "B", "dept"}
    }

    ''' <summary>
    ''' Group key and header text; BuildCards draws groups in this order and places the ITEMS whose
    ''' column 4 matches under each.
    ''' </summary>
    Private Shared ReadOnly GROUPS As String()() = {
        New String() {"A", "📅  시간표·시수에 반영되는 자료   (잘못 적용하면 다른 사람 시수가 바뀜)"},
        New String() {"B", "📚  교육내용·설정   (저장하면 곧바로 웹 공유 · 시간표·시수는 안 바뀜)"}
    }

    ''' <summary>
    ''' Cards are not built here; Load and StartLoad build them once data has been fetched.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Returns right away; the cards appear once the background load posts RenderAll.
    ''' </summary>
    Private Sub RealtimeShareHubForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        StartLoad()   ' 모달 없이 즉시 화면 띄우고 백그라운드에서 채움
    End Sub

    ''' <summary>
    ''' Reloads every source and rebuilds all cards; ignored while a load is still in progress.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        StartLoad()
    End Sub

    ''' <summary>
    ''' Writes only when the logging environment variable equals "1"; each line starts with a
    ''' millisecond time, and file errors are swallowed so logging can never break the load.
    ''' </summary>
    Private Sub HubLog(ByVal msg As String)
        If Environment.GetEnvironmentVariable("EASYEDU_HUB_LOG") <> "1" Then Exit Sub
        Try
            System.IO.File.AppendAllText(System.IO.Path.Combine(Application.StartupPath, "hub_debug.log"), DateTime.Now.ToString("HH:mm:ss.fff") & "  " & msg & Environment.NewLine)
        Catch : End Try
    End Sub

    ''' <summary>
    ''' Entry point for every refresh. It shows placeholder text at once and leaves the cache
    ''' filling and card building to background and UI-thread steps.
    ''' </summary>
    Private Sub StartLoad()
        ' Set here and cleared in RenderAll, so repeated clicks or the refresh that follows an
        ' apply do not stack loads.
        If loadingBusy Then Exit Sub
        loadingBusy = True
        Call HubLog("StartLoad")
        Try
            ' Owner is shown as pending until LoadInfo replaces this text with the prefetched
            ' value.
            infoLabel.Text = "내 신분: " & AppSettings.gTeacher & " (" & AppSettings.외부아이디() & ")     ·     학교자료 담당자: 확인 중..."
        Catch : End Try
        footerLabel.Text = "자료를 불러오는 중입니다..."
        ' The outer task keeps the wait below off the UI thread.
        Task.Run(Sub()
                     Try
                         Call HubLog("prefetch task start")
                         ' Prefetch 대기를 8초로 제한 — 접속 지연 시에도 화면 채우기가 막히지 않게 한다.
                         Dim pt As Task = Task.Run(AddressOf Prefetch)
                         ' Wait returns False after 8000 ms, and rendering then goes ahead with
                         ' whatever the cache fields hold. An exception inside Prefetch comes out
                         ' of Wait, is logged, and rendering still goes ahead.
                         Dim okb As Boolean = pt.Wait(8000)
                         Call HubLog("prefetch wait done=" & okb)
                     Catch ex As Exception
                         Call HubLog("prefetch EX " & ex.Message)
                     End Try
                     Try
                         Call HubLog("begininvoke RenderAll")
                         ' RenderAll creates controls, so it has to run on the form's UI thread;
                         ' BeginInvoke posts it there without blocking this worker.
                         BeginInvoke(CType(AddressOf RenderAll, MethodInvoker))
                     Catch ex As Exception
                         Call HubLog("begininvoke EX " & ex.Message)
                     End Try
                 End Sub)
    End Sub

    ''' <summary>
    ''' Runs on a worker thread and touches no controls. Each source is read inside its own Try, so
    ''' one failing source does not stop the rest from loading.
    ''' </summary>
    Private Sub Prefetch()
        Call HubLog("pf: 전담목록 시작")
        ' On failure the list becomes empty, which AddJeondamCards shows as the single "none
        ' registered" card.
        Try : pfJeondam = EasyEduDb.Get전담교사목록(AppSettings.gYear) : Catch : pfJeondam = New List(Of String)() : End Try
        Call HubLog("pf: 전담목록 " & If(pfJeondam Is Nothing, "null", pfJeondam.Count.ToString()))
        Try
            Dim bl As New List(Of String())()
            Dim dt = EasyEduDb.Get비교과목록()
            If dt IsNot Nothing Then
                For Each r As DataRow In dt.Rows
                    ' Keeps the name and id as strings so AddBigyoCards can trim them and match
                    ' the id against the user's class id.
                    bl.Add(New String() {Convert.ToString(r("교사명")), Convert.ToString(r("아이디"))})
                Next
            End If
            pfBigyo = bl
        Catch : pfBigyo = New List(Of String())() : End Try
        Call HubLog("pf: 비교과 " & If(pfBigyo Is Nothing, "null", pfBigyo.Count.ToString()) & " → audit")
        ' On failure pfAudit keeps whatever it held from the previous load.
        Try : pfAudit = EasyEduWebApi.GetShareAuditRecent(300) : Catch : End Try
        Call HubLog("pf: audit done → jeondamWeb")
        Dim sj As New HashSet(Of String)()
        Try
            ' Only the teacher-name column is used; names are trimmed so they match the trimmed
            ' names LoadStatus looks up.
            Dim [shared] = EasyEduWebApi.Load전담연간FromWeb(AppSettings.gCity, AppSettings.gSchool, AppSettings.gYear)
            If [shared] IsNot Nothing Then
                For Each row In [shared]
                    If row.ContainsKey("교사명") AndAlso row("교사명") IsNot Nothing Then
                        sj.Add(row("교사명").Trim())
                    End If
                Next
            End If
        Catch : End Try
        ' Assigned even after an error, so the field is never Nothing after a completed Prefetch;
        ' it may hold only the rows read before the failure.
        pfSharedJeondam = sj
        Call HubLog("pf: jeondamWeb done → bigyoOwners")
        Dim sb As New HashSet(Of String)()
        Try
            Dim owners = EasyEduWebApi.Get공유된비교과학반()
            If owners IsNot Nothing Then
                For Each o In owners
                    sb.Add(o.Trim())
                Next
            End If
        Catch : End Try
        pfSharedBigyo = sb
        Call HubLog("pf: bigyoOwners done → shareInfos")
        Dim inf As New Dictionary(Of String, SchoolShareState.ShareInfo)()
        ' "haksa" and "gonghyu" feed the combined haksagong card; the other three keys match card
        ' keys read in LoadStatus's default case.
        For Each ik In New String() {"haksa", "gonghyu", "sisu", "schoolhangsa", "hangsa"}
            ' A key whose read fails is simply missing, and PInfo then returns Nothing, so the
            ' card shows as not applied.
            Try : inf(ik) = SchoolShareState.GetShareInfo(ik) : Catch : End Try
            Call HubLog("pf: info " & ik & " done")
        Next
        pfInfo = inf
        pfOwnerText = "확인 불가"
        Try
            ' Item2 is preferred when non-empty, otherwise Item1. An owner with an empty Item1
            ' counts as unassigned, and an exception leaves the "cannot check" text.
            Dim ow = SchoolShareState.GetOwner("schooldata")
            If ow IsNot Nothing AndAlso ow.Item1 <> "" Then
                pfOwnerText = If(ow.Item2 <> "", ow.Item2, ow.Item1)
            Else
                pfOwnerText = "(미지정)"
            End If
        Catch : End Try
        ' 표시용 정보(내 신분/담당자)·모든 상태 카드는 RenderAll→BuildCards→LoadStatus에서 갱신.
        Call HubLog("pf: owner done ALL COMPLETE")
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after Prefetch. Cards are rebuilt first, because LoadStatus only
    ''' updates labels registered in cardRefs during BuildCards.
    ''' </summary>
    Private Sub RenderAll()
        Call HubLog("RenderAll start jeondam=" & If(pfJeondam Is Nothing, "null", pfJeondam.Count.ToString()) & " bigyo=" & If(pfBigyo Is Nothing, "null", pfBigyo.Count.ToString()))
        Try
            BuildCards()       ' ← Button/Label 생성 포함. 중간에서 예외 나면 아래도 실행 안 됨.
            LoadInfo()
            LoadStatus()       ' 위 Card 상태 업데이트
            Call HubLog("RenderAll end cards=" & cardRefs.Count)
        Catch ex As Exception
            Call HubLog("RenderAll EX " & ex.ToString())
        Finally
            ' Runs even when building throws, so the form never stays locked against further
            ' refreshes after a render.
            loadingBusy = False
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

    Private Sub btnHistory_Click(sender As Object, e As EventArgs) Handles btnHistory.Click
        Try
            ' The dialog is modal and disposed on return; a failure to create or show it becomes a
            ' warning message.
            Using f As New ShareAuditForm()
                f.ShowDialog(Me)
            End Using
        Catch ex As Exception
            EduMsg.Show("공유 이력을 열 수 없습니다: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ' ── 카드 구성 (그룹 헤더 + 카드 + 줄바꿈) ──
    Private Sub BuildCards()
        ' Replaces all cards in a single layout pass.
        flpCards.SuspendLayout()
        Dim oldCtrls As New List(Of Control)()
        Dim oldRes As New List(Of IDisposable)()
        For Each oc As Control In flpCards.Controls
            oldCtrls.Add(oc)
            ' Fonts identical to the parent's are skipped, because a control without its own font
            ' shares the parent's object and disposing it would affect controls that stay. Fonts
            ' and regions created per card are collected so they can be freed after removal.
            If oc.Font IsNot flpCards.Font Then oldRes.Add(oc.Font)
            If oc.Region IsNot Nothing Then oldRes.Add(oc.Region)
            For Each ch As Control In oc.Controls
                If ch.Font IsNot oc.Font Then oldRes.Add(ch.Font)
            Next
        Next
        ' Controls are removed before being disposed, and the collected fonts and regions are
        ' freed only after their controls are gone.
        flpCards.Controls.Clear()
        For Each oc In oldCtrls : oc.Dispose() : Next
        For Each d In oldRes : d.Dispose() : Next
        cardRefs.Clear()
        cardCount = 0

        For Each g In GROUPS
            ' 그룹 구분자: 단락 나누고, 제목을 카드폭 꽉 차는 줄로
            If flpCards.Controls.Count > 0 Then flpCards.SetFlowBreak(flpCards.Controls(flpCards.Controls.Count - 1), True)
            ' Resets the per-group counter so AddCard's every-fourth-card break lines up with the
            ' first card under this header.
            cardCount = 0

            ' Header width equals a full row of cards plus gaps: 280 × 4 + 3 × 12 = 1156 pixels.
            Dim hdr As New Label() With {
                .AutoSize = False,
                .Text = g(1),
                .Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold),
                .ForeColor = Color.FromArgb(35, 55, 85),
                .TextAlign = ContentAlignment.MiddleLeft,
                .Size = New Size(CARD_W * COLS + (COLS - 1) * 12, 30),
                .Margin = New Padding(6, 12, 6, 2)
            }
            flpCards.Controls.Add(hdr)
            ' The break after the header makes the first card of the group start on a new row.
            flpCards.SetFlowBreak(hdr, True)

            For Each it In ITEMS
                If it(4) <> g(0) Then Continue For
                Select Case it(0)
                    ' jeondam and bigyo expand into one card per registered teacher or class;
                    ' every other item gets a single card.
                    Case "jeondam" : AddJeondamCards(it)
                    Case "bigyo" : AddBigyoCards(it)
                    Case Else
                        Dim cardName As String = it(1)
                        ' The grade-event card title carries the user's grade number in front of
                        ' the name.
                        If it(0) = "hangsa" Then cardName = CStr(AppSettings.gHaknyun) & "학년행사"
                        AddCard(BuildCard(it(0), cardName, it(2), it(3), it(5), "", "", True))
                End Select
            Next
        Next
        flpCards.ResumeLayout()
    End Sub

    ' 전담교사 목록의 모든 교사에 대해 카드 생성 — 본인 것만 [실시간 적용] 가능
    Private Sub AddJeondamCards(ByVal it As String())
        ' Reads the prefetched list only; no data is fetched while cards are being built.
        Dim list = pfJeondam
        If list Is Nothing OrElse list.Count = 0 Then
            ' The placeholder teacherName begins with "(", which LoadStatus uses to show the "none
            ' registered" text on this card.
            AddCard(BuildCard("jeondam", "전담시간표", it(2), "statusonly", "jeondam", "(등록된 전담 없음)", "", False))
            Return
        End If
        Dim myId As String = If(AppSettings.gTeacher, "").Trim()
        For Each tName As String In list
            ' Only the card whose trimmed name equals the logged-in teacher gets an apply button.
            ' An empty teacher name matches no card, so everyone sees status only.
            Dim isMine As Boolean = (tName.Trim() = myId) AndAlso myId <> ""
            Dim apply = If(isMine, "apply", "statusonly")
            AddCard(BuildCard("jeondam", tName & " (전담)", it(2), apply, "jeondam", tName, "", isMine))
        Next
    End Sub

    ' 비교과 행사 카드
    Private Sub AddBigyoCards(ByVal it As String())
        ' Same pattern as AddJeondamCards, except that ownership is decided by class id rather
        ' than teacher name.
        Dim list = pfBigyo
        If list Is Nothing OrElse list.Count = 0 Then
            AddCard(BuildCard("bigyo", "비교과수업", it(2), "statusonly", "bigyo", "(등록된 비교과 없음)", "", False))
            Return
        End If
        Dim myClassId As String = GetMyClassId().Trim()
        For Each t In list
            Dim name As String = If(t(0), "").Trim()
            Dim cid As String = If(t(1), "").Trim()
            ' Falls back to the class id when the name is empty, so a row with a blank name still
            ' gets a readable title.
            Dim display As String = If(name <> "", name, cid) & " (비교과)"
            ' An empty cid is never treated as the user's own, even when GetMyClassId also returns
            ' an empty string.
            Dim isMine As Boolean = (cid <> "" AndAlso cid = myClassId)
            Dim apply = If(isMine, "apply", "statusonly")
            AddCard(BuildCard("bigyo", display, it(2), apply, "bigyo", name, cid, isMine))
        Next
    End Sub

    ' 비교과 카드에 표시 = 실시간 적용 버튼 활성 기준 (학반 아이디는 선생님 아이디와 별개)
    Private Function GetMyClassId() As String
        Try
            Dim v = Convert.ToString(Module_App.학반아이디)
            If Not String.IsNullOrEmpty(v) Then Return v
        Catch
        End Try
        Return AppSettings.외부아이디()
    End Function

    ''' <summary>
    ''' Builds one card and registers its status label in cardRefs. applyState chooses the bottom
    ''' row: "apply" shows the apply and open buttons, "statusonly" shows only the lock hint, and
    ''' any other value shows only the open button.
    ''' </summary>
    Private Function BuildCard(ByVal itemKey As String, ByVal name As String, ByVal scope As String, ByVal applyState As String,
                               ByVal openKey As String, ByVal teacherName As String, ByVal classId As String, ByVal isMine As Boolean) As Panel
        Dim card As New Panel() With {
            .Size = New Size(CARD_W, CARD_H),
            .Margin = New Padding(6),
            .BackColor = Color.White
        }
        ' The region clips the panel to rounded corners with radius 12; the path is disposed right
        ' away, since the region does not depend on it afterwards.
        Using rp = RoundedRect(New Rectangle(0, 0, CARD_W, CARD_H), 12)
            card.Region = New Region(rp)
        End Using
        ' The region only clips the panel; Card_Paint draws the visible border.
        AddHandler card.Paint, AddressOf Card_Paint

        ' 자료 이름 (왼쪽)
        Dim lblName As New Label() With {
            .AutoSize = False,
            .Text = name,
            .Font = New Font("맑은 고딕", 12.0F, FontStyle.Bold),
            .ForeColor = Color.FromArgb(30, 40, 55),
            .Location = New Point(16, 12),
            .Size = New Size(CARD_W - 16 - 84 - 6, 26)
        }
        card.Controls.Add(lblName)

        ' 범위 태그 (이름 우측 상단)
        Dim lblScope As New Label() With {
            .AutoSize = False,
            .Text = scope,
            .Font = New Font("맑은 고딕", 9.0F),
            .ForeColor = Color.FromArgb(90, 100, 115),
            .BackColor = Color.FromArgb(238, 242, 247),
            .TextAlign = ContentAlignment.MiddleCenter,
            .Size = New Size(84, 22),
            .Location = New Point(CARD_W - 16 - 84, 14)
        }
        card.Controls.Add(lblScope)

        ' 상태(파란 글씨) — 로드 후 채움
        Dim lblStatus As New Label() With {
            .AutoSize = False,
            .Text = "확인 중...",
            .Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold),
            .ForeColor = Color.FromArgb(90, 100, 115),
            .TextAlign = ContentAlignment.TopLeft,
            .Location = New Point(16, 40),
            .Size = New Size(CARD_W - 28, 48)
        }
        card.Controls.Add(lblStatus)
        ' The label reference, ownership and identifiers are kept together so LoadStatus can later
        ' set the text without searching the control tree.
        cardRefs.Add(New CardRef() With {.ItemKey = itemKey, .TeacherName = teacherName, .ClassId = classId, .IsMine = isMine, .Lbl = lblStatus})

        ' 실시간 적용 버튼 (좌하단)
        If applyState = "apply" Then
            Dim btnApply As New Button() With {
                .Text = "실시간 적용",
                .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold),
                .FlatStyle = FlatStyle.Flat,
                .BackColor = Color.FromArgb(0, 150, 90),
                .ForeColor = Color.White,
                .TextAlign = ContentAlignment.MiddleCenter,
                .Size = New Size(124, 30),
                .Location = New Point(16, CARD_H - 30 - 12),
                .Cursor = Cursors.Hand
            }
            btnApply.FlatAppearance.BorderSize = 0
            ' Copies the key into a local so the handler captures this card's value.
            Dim ik As String = itemKey
            AddHandler btnApply.Click, Sub(s, e2) OnApplyKey(ik)
            card.Controls.Add(btnApply)
        ElseIf applyState = "statusonly" Then
            ' 전담/비교과에서 - 본인만 적용 가능 안내
            Dim lblHint As New Label() With {
                .AutoSize = False,
                .Size = New Size(CARD_W - 16 - 16, 30),
                .Location = New Point(16, CARD_H - 30 - 12),
                .TextAlign = ContentAlignment.MiddleLeft,
                .Font = New Font("맑은 고딕", 9.0F),
                .Text = "🔒 본인만 적용할 수 있습니다",
                .ForeColor = Color.FromArgb(140, 148, 160)
            }
            card.Controls.Add(lblHint)
        End If

        ' 폼 열기 버튼 (우하단)
        If applyState <> "statusonly" Then
            Dim btnOpen As New Button() With {
                .Text = "폼 열기",
                .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold),
                .FlatStyle = FlatStyle.Flat,
                .BackColor = Color.FromArgb(70, 130, 190),
                .ForeColor = Color.White,
                .TextAlign = ContentAlignment.MiddleCenter,
                .Size = New Size(88, 30),
                .Location = New Point(CARD_W - 16 - 88, CARD_H - 30 - 12),
                .Cursor = Cursors.Hand
            }
            btnOpen.FlatAppearance.BorderSize = 0
            ' Local copy captured by the click handler, as with the apply button.
            Dim ok As String = openKey
            AddHandler btnOpen.Click, Sub(s, e2) OnOpenKey(ok)
            card.Controls.Add(btnOpen)
        End If

        Return card
    End Function

    ''' <summary>
    ''' Draws a 1-pixel border along the same rounded shape as the clip region.
    ''' </summary>
    Private Sub Card_Paint(sender As Object, e As PaintEventArgs)
        Dim c As Panel = CType(sender, Panel)
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
        ' The rectangle is shortened by one pixel so the right and bottom strokes fall inside the
        ' clipped panel area.
        Using path = RoundedRect(New Rectangle(0, 0, c.Width - 1, c.Height - 1), 12)
            Using pen As New Pen(Color.FromArgb(223, 230, 238), 1.0F)
                e.Graphics.DrawPath(pen, path)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Builds a rounded rectangle clockwise from the top-left corner with four quarter arcs. For
    ''' radius 12 each arc box is 24 × 24, and CloseFigure adds the left edge.
    ''' </summary>
    Private Shared Function RoundedRect(ByVal r As Rectangle, ByVal radius As Integer) As GraphicsPath
        Dim d As Integer = radius * 2
        Dim path As New GraphicsPath()
        path.AddArc(r.X, r.Y, d, d, 180, 90)
        path.AddArc(r.Right - d, r.Y, d, d, 270, 90)
        path.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
        path.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
        path.CloseFigure()
        Return path
    End Function

    ''' <summary>
    ''' Safe lookup into the prefetched ShareInfo map; returns Nothing when Prefetch did not run or
    ''' that key's read failed.
    ''' </summary>
    Private Function PInfo(ByVal key As String) As SchoolShareState.ShareInfo
        If pfInfo IsNot Nothing AndAlso pfInfo.ContainsKey(key) Then Return pfInfo(key)
        Return Nothing
    End Function

    Private Sub LoadInfo()
        Try
            ' Replaces the pending owner text StartLoad put in this label.
            Dim myTxt = AppSettings.gTeacher & " (" & AppSettings.외부아이디() & ")"
            infoLabel.Text = "내 신분: " & myTxt & "     ·     학교자료 담당자: " & pfOwnerText
        Catch : End Try
    End Sub

    ' ── 상태 채우기: 파란 글씨 = 적용 상태 + [적용: 주체] + 적용시간 ──
    ' 적용 주체는 웹 감사 이력(GetShareAuditRecent(300))의 가장 최신 레코드에서 가져온다.
    Private Sub LoadStatus()
        ' Wait cursor during the label pass; the Finally restores it even after an error.
        Cursor = Cursors.WaitCursor
        Try
            ' 감사 이력: itemKey별 최신 레코드, itemKey|학반(classId)별 최신 시간
            Dim latestByItem As New Dictionary(Of String, String())
            ' Keyed "itemKey|trimmed element 2" and holding the greatest element-0 string seen for
            ' that key.
            Dim bigyoLatestByClass As New Dictionary(Of String, String)() ' key=itemKey|classId → time
            Try
                Dim audits = pfAudit
                If audits IsNot Nothing Then
                    For Each r In audits
                        ' Rows with fewer than two elements lack an item key and are skipped.
                        If r Is Nothing OrElse r.Length < 2 Then Continue For
                        Dim itm = r(1)
                        If Not latestByItem.ContainsKey(itm) Then
                            latestByItem(itm) = r
                        Else
                            ' Uses ordinal-style string comparison, so "latest" depends on element
                            ' 0 being a time string that sorts in date order.
                            If String.Compare(r(0), latestByItem(itm)(0)) > 0 Then latestByItem(itm) = r
                        End If
                        Dim classId = If(r.Length > 2, r(2), "")
                        If classId <> "" Then
                            Dim ck As String = itm & "|" & classId.Trim()
                            ' For two rows with the same key and times "10:05" and "09:30", the
                            ' entry keeps "10:05" whatever the row order.
                            If Not bigyoLatestByClass.ContainsKey(ck) OrElse String.Compare(r(0), bigyoLatestByClass(ck)) > 0 Then
                                bigyoLatestByClass(ck) = r(0)
                            End If
                        End If
                    Next
                End If
            Catch : End Try
            ' Formats the newest row for an item from its elements 2 and 3: both present give "A
            ' (B)", one present gives just that value, and none or no row gives "", letting
            ' callers fall back to ShareInfo.Sharer.
            Dim latestTime = Function(itm As String) As String
                                 If Not latestByItem.ContainsKey(itm) Then Return ""
                                 Dim t = latestByItem(itm)
                                 Dim s As String = If(t.Length > 2, t(2), "")
                                 Dim date_ As String = If(t.Length > 3, t(3), "")
                                 If s <> "" AndAlso date_ <> "" Then Return s & " (" & date_ & ")"
                                 If s <> "" Then Return s
                                 Return date_
                             End Function
            ' Fallbacks to empty sets let the loop run even when Prefetch timed out before
            ' assigning these fields.
            Dim jeondamShared = If(pfSharedJeondam, New HashSet(Of String)())
            Dim bigyoOwners = If(pfSharedBigyo, New HashSet(Of String)())
            For Each ref In cardRefs
                Dim itemKey = ref.ItemKey
                Dim lbl = ref.Lbl
                Dim line1 As String = ""
                Dim line2 As String = ""
                Dim line3 As String = ""
                Dim c As Color = green
                Select Case itemKey
                    ' These items are shared as soon as they are saved, so the card shows a fixed
                    ' message instead of a looked-up state.
                    Case "related", "textbook", "schoolclass", "dept"
                        line1 = "⚡ 자동 적용 중"
                        line2 = "저장하면 곧바로 공유"
                        c = green
                    Case "tuk"
                        line1 = "🏫 별도 프로그램"
                        line2 = "[폼 열기]로 특별실 배정 실행"
                        c = Color.FromArgb(90, 100, 115)
                    Case "jeondam"
                        ' A placeholder teacherName beginning with "(" marks the "none registered"
                        ' card made by AddJeondamCards.
                        If ref.TeacherName.StartsWith("(") Then
                            line1 = "등록된 전담 없음"
                            line2 = "전담 시간표 등록 후 표시"
                            c = Color.FromArgb(140, 148, 160)
                        Else
                            Dim isShared As Boolean = jeondamShared.Contains(ref.TeacherName.Trim())
                            Dim dkey = "jeondam|" & ref.TeacherName.Trim()
                            Dim sharer = If(bigyoLatestByClass.ContainsKey(dkey), bigyoLatestByClass(dkey), "")
                            If isShared Then
                                line1 = "✅ 공유함"
                                line2 = If(sharer <> "", sharer, "웹에 반영됨")
                                c = green
                            Else
                                line1 = "⛔ 아직 공유 안함"
                                ' The hint depends on ownership: the owner is told to write, check
                                ' and then share, and others are told the owner must share.
                                line2 = If(ref.IsMine, "작성·확인 후 공유", "본인이 공유해야 함")
                                c = redish
                            End If
                        End If
                    Case "bigyo"
                        ' The bigyo placeholder has an empty class id and a teacherName beginning
                        ' with "(".
                        If ref.ClassId = "" AndAlso ref.TeacherName.StartsWith("(") Then
                            line1 = "등록된 비교과 없음"
                            line2 = "비교과 신분 등록 후 표시"
                            c = Color.FromArgb(140, 148, 160)
                        Else
                            ' Shared state comes from the web class-id set, while the time line is
                            ' looked up under "bigyo|teacher name".
                            Dim isClassShared As Boolean = bigyoOwners.Contains(ref.ClassId.Trim())
                            Dim kk = "bigyo|" & ref.TeacherName.Trim()
                            Dim sharer = If(bigyoLatestByClass.ContainsKey(kk), bigyoLatestByClass(kk), "")
                            If isClassShared Then
                                line1 = "✅ 공유함"
                                line2 = If(sharer <> "", sharer, "웹에 반영됨")
                                c = green
                            Else
                                line1 = "⛔ 아직 공유 안함"
                                line2 = If(ref.IsMine, "작성·확인 후 공유", "본인이 공유해야 함")
                                c = redish
                            End If
                        End If
                    Case "haksagong"
                        Dim hSI = PInfo("haksa")
                        Dim gSI = PInfo("gonghyu")
                        Dim hHas As Boolean = hSI IsNot Nothing AndAlso hSI.HasShare
                        Dim gHas As Boolean = gSI IsNot Nothing AndAlso gSI.HasShare
                        Dim sharer As String = latestTime("haksa")
                        ' The sharer comes from the haksa audit entry, then the gonghyu audit
                        ' entry, then each ShareInfo.Sharer in turn.
                        If sharer = "" Then sharer = latestTime("gonghyu")
                        If sharer = "" AndAlso hHas AndAlso hSI.Sharer <> "" Then sharer = hSI.Sharer
                        If sharer = "" AndAlso gHas AndAlso gSI.Sharer <> "" Then sharer = gSI.Sharer
                        ' Both parts applied is green, one part is amber and names the missing
                        ' part, and neither is red.
                        If hHas AndAlso gHas Then
                            line1 = "✅ 적용됨 (학사·공휴)"
                            line2 = If(sharer <> "", "적용: " & sharer, "")
                            line3 = hSI.Stamp
                            c = green
                        ElseIf hHas OrElse gHas Then
                            line1 = "△ 일부만 적용"
                            line2 = If(hHas, "공휴 안됨", "학사 안됨")
                            c = Color.FromArgb(190, 120, 0)
                        Else
                            line1 = "⛔ 아직 적용 안됨"
                            c = redish
                        End If
                    Case Else
                        ' Used by sisu, schoolhangsa and hangsa, whose keys match the ShareInfo
                        ' keys fetched in Prefetch.
                        Dim shareInfo = PInfo(itemKey)
                        Dim sharer As String = latestTime(itemKey)
                        If sharer = "" AndAlso shareInfo IsNot Nothing AndAlso shareInfo.Sharer <> "" Then sharer = shareInfo.Sharer
                        If shareInfo IsNot Nothing AndAlso shareInfo.HasShare Then
                            line1 = "✅ 적용됨"
                            line2 = If(sharer <> "", "적용: " & sharer, "")
                            line3 = shareInfo.Stamp
                            c = green
                        Else
                            line1 = "⛔ 아직 적용 안됨"
                            c = redish
                        End If
                End Select
                ' 빈 줄 제외
                Dim parts As New List(Of String)()
                If line1 <> "" Then parts.Add(line1)
                If line2 <> "" Then parts.Add(line2)
                If line3 <> "" Then parts.Add(line3)
                ' Blank lines are dropped, so a card with only line1 shows a single line with no
                ' trailing breaks.
                lbl.Text = String.Join(vbCrLf, parts)
                lbl.ForeColor = c
            Next
            ' Overwrites the loading text only once every label has been filled; an error puts its
            ' message here instead.
            footerLabel.Text = "적용하려면 본인 비밀번호가 필요합니다"
        Catch ex As Exception
            footerLabel.Text = "상태 조회 오류: " & ex.Message
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ' ── 카드(키)별 실시간 적용 — 각 자료의 기존 실시간 적용 메커니즘을 따른다 ──
    Private Sub OnApplyKey(ByVal key As String)
        Dim name As String = key
        For Each it In ITEMS
            ' Display name taken from ITEMS; the raw key is used when no row matches.
            If it(0) = key Then name = it(1) : Exit For
        Next
        Dim hint As String = "· 지금 저장돼 있는 " & name & "을(를) 학교 전체에 곧바로(실시간) 적용합니다." & vbCrLf &
                             "· 방금 고쳤다면 먼저 해당 폼에서 [저장]을 누르세요." & vbCrLf &
                             "· 학교 공통자료라 '담당자' 본인만 적용할 수 있습니다." & vbCrLf &
                             "· 누가·언제·어디서(IP) 적용했는지 기록이 남습니다."

        Dim ok As Boolean
        If key = "haksagong" Then
            ' Applies the haksa and gonghyu data as one bundle, since a single card stands for
            ' both.
            ok = SchoolCommonShare.ForceShareBundleWithGate(Me,
                New String() {"haksa", "gonghyu"},
                "학사일정·공휴일 학교 전체 실시간 적용",
                "학사일정과 공휴일을 함께 학교 전체에 실시간으로 적용할까요?",
                hint)
        ElseIf key = "hangsa" Then
            ' The grade value is read when the button is clicked and is used in the text and in
            ' the call.
            Dim haknyun As Integer = AppSettings.gHaknyun
            Dim hintHk As String = "· 지금 저장돼 있는 " & CStr(haknyun) & "학년 행사를 같은 학년 전체에 곧바로(실시간) 적용합니다." & vbCrLf &
                                   "· 방금 고쳤다면 먼저 학년행사 폼에서 [저장]을 누르세요." & vbCrLf &
                                   "· 같은 학년 담임 선생님 홈 화면에 자동으로 반영됩니다." & vbCrLf &
                                   "· 누가·언제·어디서(IP) 적용했는지 기록이 남습니다."
            ok = SchoolCommonShare.ForceShareHangsaGrade(Me, haknyun,
                CStr(haknyun) & "학년 행사 실시간 적용",
                CStr(haknyun) & "학년 행사를 같은 학년 전체에 실시간으로 적용할까요?",
                hintHk)
        ElseIf key = "jeondam" Then
            Dim hintJeondam As String = "· 지금 저장돼 있는 전담연간시간표를 해당 학반에 곧바로(실시간) 적용합니다." & vbCrLf &
                                  "· 방금 고쳤다면 먼저 전담연간시간표 폼에서 [저장]을 누르세요." & vbCrLf &
                                  "· 해당 학반 담임 선생님 화면에 자동으로 반영됩니다." & vbCrLf &
                                  "· 누가·언제·어디서(IP) 적용했는지 기록이 남습니다."
            ok = SchoolCommonShare.ForceShareJeondam(Me,
                "전담연간시간표 실시간 적용",
                "전담연간시간표를 해당 학반에 실시간으로 적용할까요?",
                hintJeondam)
        ElseIf key = "bigyo" Then
            Dim hintBigyo As String = "· 지금 저장돼 있는 내 비교과행사를 해당 학반에 곧바로(실시간) 공유합니다." & vbCrLf &
                                  "· 저장만으로는 공유되지 않습니다. 작성·확인 후 이 버튼으로 공유하세요." & vbCrLf &
                                  "· 해당 학반 담임 선생님 연간시간표에 자동으로 반영됩니다." & vbCrLf &
                                  "· 누가·언제·어디서(IP) 공유했는지 기록이 남습니다."
            ok = SchoolCommonShare.ForceShareBigyo(Me,
                "비교과 실시간 공유",
                "내 비교과행사를 해당 학반에 실시간으로 공유할까요?",
                hintBigyo)
        Else
            ' The general school-wide path covers the remaining apply items: sisu and
            ' schoolhangsa.
            ok = SchoolCommonShare.ForceShareWithGate(Me, key,
                name & " 학교 전체 실시간 적용",
                name & "을(를) 학교 전체에 실시간으로 적용할까요?",
                hint)
        End If
        If ok Then EduMsg.Show(name & " 실시간 적용(공유) 완료." & vbCrLf & "카드 상태가 바뀝니다.", "적용 완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ' Refreshes even when the share was cancelled or failed, so the cards always show the
        ' current state.
        StartLoad()
    End Sub

    ' ── [폼 열기]: 기존 폼을 그대로 연다 ──
    Private Sub OnOpenKey(ByVal openKey As String)
        Try
            If openKey = "haksa_gong" Then
                ' The combined card opens both editors, one after the other, each as a modal
                ' dialog.
                Using f As New HaksaForm() : f.ShowDialog(Me) : End Using
                Using g As New GonghyuForm() : g.ShowDialog(Me) : End Using
            Else
                ' 특별실 배정(tuk) — WinForms 아님, Tukexe.exe 실행
                If openKey = "tuk" Then
                    Dim tukexe = System.IO.Path.Combine(Application.StartupPath, "Tukexe.exe")
                    If System.IO.File.Exists(tukexe) Then
                        Process.Start(tukexe)
                    Else
                        EduMsg.Show("특별실 프로그램(Tukexe.exe)을 찾을 수 없습니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    ' Returns before the final StartLoad, so starting the external program does
                    ' not refresh the cards.
                    Return
                End If
                Dim frm As Form = Nothing
                Select Case openKey
                    Case "sisu" : frm = New SiganpyoAdjustForm()
                    Case "schoolhangsa" : frm = New HangsaAllForm()
                    Case "hangsa" : frm = New HangsaGradeForm()
                    Case "jeondam" : frm = New JeondamYearTimetableForm()
                    Case "bigyo" : frm = New BigyoHangsaForm()
                    Case "related" : frm = New RelatedAreaForm()
                    Case "textbook" : frm = New TextbookSelectForm()
                    Case "schoolclass" : frm = New SchoolClassForm()
                    Case "dept" : frm = New DeptInputForm()
                End Select
                If frm IsNot Nothing Then
                    frm.ShowDialog(Me)
                    frm.Dispose()
                End If
            End If
        Catch ex As Exception
            EduMsg.Show("폼을 열 수 없습니다: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        ' Reloads after the editor closes, since the user may have saved changes that affect the
        ' shared state.
        StartLoad()
    End Sub

    ' 카드의 레퍼런스 데이터
    Private Class CardRef
        ''' <summary>
        ''' Card key; LoadStatus chooses the status rule by this value.
        ''' </summary>
        Public ItemKey As String
        ''' <summary>
        ''' Teacher name for jeondam and bigyo cards; a value beginning with "(" marks the
        ''' placeholder card.
        ''' </summary>
        Public TeacherName As String
        Public ClassId As String       ' 비교과 카드용 (학반 아이디)
        ''' <summary>
        ''' Picks the hint text for cards that are not yet shared.
        ''' </summary>
        Public IsMine As Boolean
        ''' <summary>
        ''' The card's status label that LoadStatus writes to; it is disposed with its card on the
        ''' next BuildCards.
        ''' </summary>
        Public Lbl As Label
    End Class
End Class
End Namespace

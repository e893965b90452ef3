' Two download flows run behind one form: a grade-level shared progress list and a whole personal
' database restore from a server backup. The constructor sets the header and calls BuildUI, which
' stacks the school and personal sections with AddSection and passes a running y coordinate from
' one step to the next. On Load the toggle colours are set and LoadShareList queries the server on
' a background task. Each result comes back through BeginInvoke, and the shareLoading,
' shareReloadPending and shareApplying flags are read and written only on the UI thread.
' OnPersonalDownload picks a backup slot, downloads it to a temp file, checks its size, copies the
' current local DB into the backup folder, then overwrites the DB and restarts the application.
Imports System.IO
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms
Public Class DataDownloadForm
    Inherits EduXtraForm

    Private ReadOnly basePath As String = AppSettings.GetBasePath()
    ''' <summary>
    ''' The window icon comes from the first manifest resource whose name ends with the icon file
    ''' name. If that lookup fails, the error is swallowed and the form still opens with its default
    ''' icon.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' 프레임 헤더 아이콘 — 전체 프로그램 통일 (EasyEdu.ico, exe와 동일 디자인)
        Try
            Dim asm = System.Reflection.Assembly.GetExecutingAssembly()
            For Each rn In asm.GetManifestResourceNames()
                ' EndsWith is used because manifest resource names carry a namespace prefix before
                ' the file name.
                If rn.EndsWith("EasyEdu.ico") Then
                    Using rs = asm.GetManifestResourceStream(rn)
                        Me.Icon = New System.Drawing.Icon(rs)
                    End Using
                    Exit For
                End If
            Next
        Catch : End Try

        ' 헤더 텍스트
        Dim schName As String = If(AppSettings.gSchool, "")
        ' The suffix is appended only to a non-empty name that lacks it, so "X" becomes "X초등학교",
        ' "X초등학교" stays unchanged and an empty name stays empty.
        If schName <> "" AndAlso Not schName.EndsWith("초등학교") Then schName &= "초등학교"
        headerLabel.Text = $"{schName}({AppSettings.gCity})  자료 다운로드"

        ' 학년자료 타이틀 (내 학년 진도 공유)
        lblGradeTitle.Text = $"■ 학년자료 다운로드 — {Math.Max(1, AppSettings.gHaknyun)}학년 진도 공유 받기"

        ' BuildUI reads mainPanel.Width, so it runs after InitializeComponent has sized the
        ' designer controls.
        BuildUI()
    End Sub

    ' ─── UI 구성 ───
    Private Sub BuildUI()
        ' y is the vertical layout cursor. Each block is placed at y, and the next position is
        ' computed from that block's Bottom or from AddSection's return value.
        Dim y As Integer = 10

        ' 안내
        Dim lblInfo As New Label With {
            .Text = "ⓘ 받은 자료는 확인한 뒤 내 작업본에 들어갑니다",
            .Font = New Font("맑은 고딕", 9), .ForeColor = Color.FromArgb(30, 90, 120),
            .BackColor = Color.FromArgb(227, 242, 249),
            .BorderStyle = BorderStyle.FixedSingle,
            .AutoSize = False, .Size = New Size(mainPanel.Width - 30, 34),
            .Location = New Point(15, y), .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right,
            .TextAlign = ContentAlignment.MiddleLeft,
            .Padding = New Padding(10, 0, 0, 0)
        }
        mainPanel.Controls.Add(lblInfo)
        y = lblInfo.Bottom + 12

        ' ─── 1. 학교자료 다운로드 ───
        Dim schoolItems() As String = {"학사일정", "공휴일", "학교행사", "시간배당"}
        ' gradePanel is a designer control, and it is moved to whatever y the school section
        ' returns. Reordering these lines would overlap the sections, because the personal section
        ' starts below gradePanel.Bottom.
        y = AddSection(y, "■ 학교자료 다운로드", "●학년교육과정 담당자(학년부장)만 다운로드 하세요.", schoolItems, AddressOf OnSchoolDownload)
        gradePanel.Location = New Point(15, y)
        y = gradePanel.Bottom + 14

        ' ─── 2. 개인자료 다운로드 ───
        Dim personalItems() As String = {"학사일정,공휴일,학교행사,학년행사,전학년시간배당",
                                         "1학기-진도표내용", "2학기-진도표내용",
                                         "기본,연간시간표,학년시간배당,기타항목"}
        ' The personal items wrap onto two rows. The first item has 26 characters, so it takes
        ' width 316 and xPos becomes 356. The second item then ends xPos at 495, and the third
        ' gives 495+99=594, which is over 550, so it starts a new row 28px lower.
        y = AddSection(y, "■ 개인자료 다운로드", "", personalItems, AddressOf OnPersonalDownload)

        ' ─── 취소 버튼 ───
        Dim btnCancel As New SimpleButton With {
            .Text = "취소", .Font = New Font("맑은 고딕", 10, FontStyle.Bold),
            .Size = New Size(70, 35), .Location = New Point(mainPanel.Width - 100, y),
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right
        }
        btnCancel.Appearance.BackColor = Color.FromArgb(255, 165, 0)
        btnCancel.Appearance.ForeColor = Color.White
        btnCancel.Appearance.Options.UseBackColor = True : btnCancel.Appearance.Options.UseForeColor = True
        ' Cancel only closes the form. Downloads already started on a background task are not
        ' stopped by this.
        AddHandler btnCancel.Click, Sub(s, e) Me.Close()
        mainPanel.Controls.Add(btnCancel)
    End Sub

    ''' <summary>
    ''' Lays out one section: a bold title, an optional blue description on the same line, wrapped
    ''' checkboxes and a DN button wired to handler. It returns the y for the next section.
    ''' </summary>
    Private Function AddSection(y As Integer, title As String, desc As String,
                                items() As String, handler As EventHandler) As Integer
        ' 섹션 제목
        Dim lbl As New Label With {
            .Text = title, .Font = New Font("맑은 고딕", 11, FontStyle.Bold),
            .Location = New Point(15, y), .Size = New Size(300, 28)
        }
        mainPanel.Controls.Add(lbl)

        ' 설명 (파란색)
        If desc <> "" Then
            Dim descLbl As New Label With {
                .Text = desc, .Font = New Font("맑은 고딕", 9),
                .ForeColor = Color.Blue,
                .Location = New Point(320, y + 3), .Size = New Size(500, 22)
            }
            mainPanel.Controls.Add(descLbl)
        End If
        ' The item row starts 32px below the title whether or not a description was drawn.
        y += 32

        ' 체크박스 항목들 (가로 배치)
        Dim xPos As Integer = 30
        For Each itemText In items
            ' The wrap test uses an estimated text width of 11px per character, not the checkbox's
            ' actual width. For example, "학사일정" at xPos 30 gives 30+44=74, so it stays on the row.
            If xPos + itemText.Length * 11 > 550 Then
                ' 줄바꿈
                xPos = 30 : y += 28
            End If
            Dim chk As New CheckBox With {
                .Text = itemText, .Checked = True, .Font = New Font("맑은 고딕", 9),
                .Location = New Point(xPos, y), .Size = New Size(Math.Max(120, itemText.Length * 11 + 30), 22)
            }
            mainPanel.Controls.Add(chk)
            xPos += chk.Width + 10
        Next

        ' DN 버튼
        Dim btnDN As New SimpleButton With {
            .Text = "DN ↓", .Font = New Font("맑은 고딕", 9, FontStyle.Bold),
            .Size = New Size(70, 35), .Location = New Point(560, y - 5)
        }
        btnDN.Appearance.BackColor = Color.FromArgb(41, 171, 226)
        btnDN.Appearance.ForeColor = Color.White
        btnDN.Appearance.Options.UseBackColor = True : btnDN.Appearance.Options.UseForeColor = True
        btnDN.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        AddHandler btnDN.Click, handler
        mainPanel.Controls.Add(btnDN)

        ' The extra 50px clears the 35px DN button, whose top sits 5px above the last row.
        Return y + 50
    End Function

    ' ─── 학교자료 다운로드 (서버 미구현 — 안내만) ───
    Private Sub OnSchoolDownload(sender As Object, e As EventArgs)
        statusLabel.Text = "  학교자료 다운로드 준비중... (추후 구현)"
        EduMsg.Show("학교자료 다운로드 기능은 서버 연동 후 구현됩니다.", "안내",
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ' ─── 로드 ───
    Private Sub DataDownloadForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' 학년자료(진도 공유) — 학기 토글 초기값(1학기) 적용 후 목록 조회
        UpdateShareToggles()
        ' The toggles are drawn first so the initial "1학기" and own-school state is visible while
        ' the first query runs.
        LoadShareList()
    End Sub

    ' ─── 진도 공유(학년자료) ───
    Private scopeOurs As Boolean = True    ' 토글: True=우리학교(동학년·우리학교), False=다른학교(전국) — 기본 ON
    Private selHakki As String = "1학기"   ' 기본값 1학기 (좌측 토글 선택 학기)
    ''' <summary>
    ''' FillShareGrid copies rows into this table in the same order they are placed in the grid.
    ''' OnApplyShare can therefore use the grid's active row index directly as an index into this
    ''' table.
    ''' </summary>
    Private shareRows As DataTable = Nothing   ' 현재 그리드에 보이는 공유 목록(선택 행 인덱스로 사용)
    ''' <summary>
    ''' Both flags are touched only from UI event handlers and BeginInvoke callbacks, so no locking
    ''' is needed between them.
    ''' </summary>
    Private shareLoading As Boolean = False    ' 조회 중 중복 호출 방지
    Private shareReloadPending As Boolean = False   ' 조회 중 토글 변경 시 끝난 뒤 다시 조회
    Private shareApplying As Boolean = False   ' 적용(다운로드) 중 중복 실행 방지

    ' 좌측 토글(우리학교/다른학교, 1학기/2학기) 활성 색 적용 — ON=파랑·OFF=흰색
    Private Sub UpdateShareToggles()
        Dim activeColor As Color = Color.FromArgb(47, 111, 180)
        Dim inactiveColor As Color = Color.FromArgb(90, 100, 110)
        ' An active button is filled blue with white text and no border. An inactive button is
        ' white with grey text and a 1px border.
        Dim apply = Sub(btn As Button, active As Boolean)
                        btn.BackColor = If(active, activeColor, Color.White)
                        btn.ForeColor = If(active, Color.White, inactiveColor)
                        btn.FlatAppearance.BorderSize = If(active, 0, 1)
                        btn.FlatAppearance.BorderColor = Color.FromArgb(180, 190, 200)
                    End Sub
        ' The two buttons in each pair get opposite states, so exactly one scope button and one
        ' semester button look selected.
        apply(btnScopeOurs, scopeOurs)
        apply(btnScopeAll, Not scopeOurs)
        apply(btnHakki1, selHakki = "1학기")
        apply(btnHakki2, selHakki = "2학기")
    End Sub

    ' 진도 공유 범위 토글([우리학교]=동학년+우리학교 / [다른학교(전국)]=동학년 전국) — 택1, 기본 우리학교
    Private Sub OnScopeOurs(sender As Object, e As EventArgs) Handles btnScopeOurs.Click
        ' Clicking the already-active toggle returns here, so it causes no redundant server query.
        If scopeOurs Then Return
        scopeOurs = True : UpdateShareToggles() : LoadShareList()
    End Sub

    Private Sub OnScopeAll(sender As Object, e As EventArgs) Handles btnScopeAll.Click
        If Not scopeOurs Then Return
        scopeOurs = False : UpdateShareToggles() : LoadShareList()
    End Sub

    ' 학기 선택(1학기/2학기) 후 목록 재조회
    Private Sub OnHakki1(sender As Object, e As EventArgs) Handles btnHakki1.Click
        ' Same guard as the scope toggles: only a real change of semester triggers a new query.
        If selHakki = "1학기" Then Return
        selHakki = "1학기" : UpdateShareToggles() : LoadShareList()
    End Sub

    Private Sub OnHakki2(sender As Object, e As EventArgs) Handles btnHakki2.Click
        If selHakki = "2학기" Then Return
        selHakki = "2학기" : UpdateShareToggles() : LoadShareList()
    End Sub

    ' 공유 목록 조회(백그라운드) — 학기+범위 옵션(우리학교=동학년+sido/school 한정, 다른학교=전국) → fpShare 채움
    Private Sub LoadShareList()
        ' The current rows are cleared first, so apply cannot use rows of the previous semester or
        ' scope. While a query is running, further calls only mark a reload, which runs when that
        ' query ends. The flag is cleared only on the UI thread in the BeginInvoke below.
        shareRows = Nothing
        fpShare_Sheet1.RowCount = 0
        ' Both statements after Then are conditional. If the semester and the scope are changed
        ' while a query runs, both clicks only set the pending flag, and one fresh query with the
        ' latest settings runs when the current one finishes.
        If shareLoading Then shareReloadPending = True : Return
        shareLoading = True
        ' The grade is clamped to 1..6, so a stored 0 queries grade 1 and a stored 7 queries grade
        ' 6.
        Dim hy As Integer = Math.Max(1, Math.Min(6, AppSettings.gHaknyun))
        ' All query parameters are copied into locals before Task.Run, so later toggle clicks
        ' cannot change what the running query sends.
        Dim yr As String = AppSettings.gYear
        ' 우리학교(scopeOurs) → sido/school 한정(동학년·우리학교) / 다른학교(전국) → 빈 문자열
        Dim sido As String = If(scopeOurs, If(AppSettings.gCity, ""), "")
        Dim school As String = If(scopeOurs, If(AppSettings.gSchool, ""), "")
        Dim hi As String = selHakki
        statusLabel.Text = "  학년자료(진도) 공유 목록 조회 중..."
        Task.Run(Sub()
                     Dim dt As System.Data.DataTable = Nothing
                     Try
                         ' Any exception leaves dt as Nothing, which FillShareGrid reports as a
                         ' failed lookup.
                         dt = EduApiClient.CurriShareList(hy, hi, yr, sido, school)
                     Catch
                     End Try
                     Try
                         ' The result is handed back to the UI thread. If the form's handle is
                         ' already gone, BeginInvoke throws and the catch below drops the result.
                         Me.BeginInvoke(Sub()
                                            shareLoading = False
                                            ' A pending reload discards this result, because it
                                            ' belongs to settings the user has since changed.
                                            If shareReloadPending Then
                                                shareReloadPending = False
                                                LoadShareList()
                                            Else
                                                FillShareGrid(dt)
                                            End If
                                        End Sub)
                     Catch
                     End Try
                 End Sub)
    End Sub

    ' dt(서버 응답)를 FarPoint 1행1과목 그리드에 채움
    Private Sub FillShareGrid(dt As System.Data.DataTable)
        Dim sheet As FarPoint.Win.Spread.SheetView = fpShare_Sheet1
        ' Nothing here means the server call failed. Clearing shareRows keeps OnApplyShare from
        ' acting on an empty grid.
        If dt Is Nothing Then
            shareRows = Nothing
            sheet.RowCount = 0
            statusLabel.Text = "  공유 목록 조회 실패 — 인터넷 연결을 확인하고 다시 시도하세요."
            Return
        End If

        dt.DefaultView.Sort = "time DESC"
        ' ToTable copies the rows in the view's sort order (newest time first), so grid row r and
        ' shareRows row r are the same record.
        shareRows = dt.DefaultView.ToTable()
        sheet.RowCount = shareRows.Rows.Count
        Dim mySchool As String = If(AppSettings.gSchool, "")
        Dim mySido As String = If(AppSettings.gCity, "")
        For r As Integer = 0 To shareRows.Rows.Count - 1
            Dim row As DataRow = shareRows.Rows(r)
            Dim rowSchool As String = row("school").ToString()
            sheet.Cells(r, 0).Value = "  " & rowSchool & "(" & row("sido").ToString() & ")"
            sheet.Cells(r, 1).Value = row("ban").ToString() & "반"
            Dim nm As String = row("name").ToString()
            ' An empty subject name falls back to the subject code, and OnApplyShare uses the same
            ' fallback.
            sheet.Cells(r, 2).Value = If(nm <> "", nm, row("code").ToString())
            sheet.Cells(r, 3).Value = row("rowCount").ToString() & "차시"
            sheet.Cells(r, 4).Value = row("down").ToString() & "회"
            Dim upTime As String = row("time").ToString()
            ' The time is cut to its first 16 characters, so "2025-03-05 13:27:06" shows as
            ' "2025-03-05 13:27".
            sheet.Cells(r, 5).Value = If(upTime.Length > 16, upTime.Substring(0, 16), upTime)
            ' Highlighting is applied only in the nationwide list, and a row counts as the user's
            ' own school only when both school and sido match. Every other row is explicitly set
            ' to white.
            If Not scopeOurs AndAlso rowSchool = mySchool AndAlso row("sido").ToString() = mySido Then
                sheet.Rows(r).BackColor = Color.FromArgb(232, 244, 255)   ' 전국 목록에서 우리학교 행 강조
            Else
                sheet.Rows(r).BackColor = Color.White
            End If
        Next

        ' When the own-school list is empty, the message also points to the nationwide toggle. The
        ' nationwide empty message adds nothing.
        If shareRows.Rows.Count = 0 Then
            statusLabel.Text = "  " & If(scopeOurs, "우리학교(동학년)", "전국(동학년)") & " " & selHakki & " 공유 자료가 아직 없습니다." &
                               If(scopeOurs, "  [다른학교(전국)]에서 찾아보세요.", "")
        Else
            statusLabel.Text = "  " & If(scopeOurs, "우리학교(동학년)", "전국(동학년)") & " " & selHakki & " 공유 " & shareRows.Rows.Count & "건 — 받을 과목(행)을 선택하고 [내려받아 적용]을 누르세요."
        End If
    End Sub

    ' [내려받아 적용] — 선택한 과목 행을 서버에서 받아 내 교육과정에 반영
    Private Sub OnApplyShare(sender As Object, e As EventArgs) Handles btnApply.Click
        ' A second click while an apply is running is ignored. The button is also disabled below.
        If shareApplying Then Return
        ' shareRows is Nothing while a query runs or after one fails, so Apply cannot use rows
        ' from an old semester or scope.
        If shareRows Is Nothing OrElse shareRows.Rows.Count = 0 Then
            EduMsg.Show("받을 공유 자료가 없습니다. 먼저 목록을 확인하세요.", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' ActiveRowIndex is -1 or past the end when nothing valid is selected. The check below
        ' rejects both cases.
        Dim sel As Integer = fpShare_Sheet1.ActiveRowIndex
        If sel < 0 OrElse sel >= shareRows.Rows.Count Then
            EduMsg.Show("목록에서 받을 과목(행)을 먼저 선택하세요.", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Dim row As DataRow = shareRows.Rows(sel)
        Dim hy As Integer = Math.Max(1, Math.Min(6, AppSettings.gHaknyun))
        ' The semester comes from the current toggle. It matches the listed rows because every
        ' toggle change clears the list first.
        Dim hi As String = selHakki
        Dim yr As String = AppSettings.gYear
        Dim sid As String = row("sido").ToString()
        Dim sch As String = row("school").ToString()
        Dim bn As String = row("ban").ToString()
        Dim cd As String = row("code").ToString()
        Dim nm As String = If(row("name").ToString() <> "", row("name").ToString(), cd)
        Dim confirm As String = sch & "(" & sid & ") " & bn & "반의 " & nm & "(" & row("rowCount").ToString() & "차시)을(를)" & vbCrLf &
                               "내 교육과정(" & hy & "학년 " & hi & " " & nm & ")에 덮어씁니다." & vbCrLf & vbCrLf &
                               "기존 내용은 사라집니다. 계속할까요?"
        ' Applying replaces the user's existing subject content, so nothing is downloaded unless
        ' Yes is chosen.
        Dim res = EduMsg.Show(confirm, "진도 공유 받기", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If res <> DialogResult.Yes Then Return
        shareApplying = True
        btnApply.Enabled = False
        Me.Cursor = Cursors.WaitCursor
        statusLabel.Text = "  " & nm & " 받는 중... (" & sch & " " & bn & "반)"
        Task.Run(Sub()
                     Dim applyResult As String
                     Try
                         ' The outcome comes back as text, and any exception is turned into an
                         ' "오류:" string. The UI callback therefore always has a message and treats
                         ' only a result starting with "적용" as success.
                         applyResult = CurriculumSeedBuilder.ShareJindoDownloadApply(sid, sch, bn, hy, hi, cd, nm, yr)
                     Catch ex As Exception
                         applyResult = "오류:" & ex.Message
                     End Try
                     Try
                         Me.BeginInvoke(Sub()
                                            ' The flag, the button and the cursor are restored on
                                            ' every outcome before the result is examined.
                                            shareApplying = False
                                            btnApply.Enabled = True
                                            Me.Cursor = Cursors.Default
                                            If applyResult.StartsWith("적용") Then
                                                statusLabel.Text = "  " & hi & " " & nm & " — 적용 완료. 교육과정편집에서 확인하세요."
                                                EduMsg.Show(nm & "(" & sch & " " & bn & "반)을(를) 내 교육과정에 적용했습니다.", "적용 완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                ' After a successful apply, the list is queried
                                                ' again so it reflects the server's current state.
                                                LoadShareList()
                                            Else
                                                statusLabel.Text = "  받기 실패 — " & applyResult
                                                EduMsg.Show("받기에 실패했습니다(" & applyResult & ") — 인터넷을 확인해 주세요.", "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                            End If
                                        End Sub)
                     Catch
                     End Try
                 End Sub)
    End Sub

    ' ─── 개인자료(DB) 다운로드 — 서버 백업 1개를 골라 통째 받아 로컬 DB와 교체합니다.
    ' 교체 전에 현재 로컬 DB를 DB백업에 한 벌 남기고, 교체 후 프로그램을 다시 시작합니다. ───
    Private Sub OnPersonalDownload(sender As Object, e As EventArgs)
        Dim eCity As String = AppSettings.gCity
        Dim eSchool As String = AppSettings.gSchool
        ' The user's own backup key. Every server slot name for this user either equals this key
        ' or starts with it followed by a suffix.
        Dim myBackup As String = BackupSlot()   ' 내 교사+과목+버전

        ' ① 서버 DB백업 보관본을 조회해 '백업 선택 목록'을 만든다(업로드 / 온라인(자동) / 이전 백업).
        Dim candidates As New List(Of Tuple(Of String, String))   ' (표시문, 서버slot)
        ' This listing call runs synchronously on the UI thread. Only the file download below is
        ' moved to a background task.
        Dim dbList = EduApiClient.ListDbSlots(eCity, eSchool, AppSettings.gYear, myBackup)
        If dbList IsNot Nothing Then
            Dim currentItem As Tuple(Of String, String) = Nothing   ' 이전 백업 — 맨 아래
            For Each r As DataRow In dbList.Rows
                Dim slotS As String = r("slot").ToString()
                ' The size is shown in megabytes to one decimal place, so 3145728 bytes displays
                ' as 3.0MB.
                Dim disp As String = $"{ShortTime(r("time").ToString())}  ({CLng(r("size")) / (1024.0 * 1024.0):0.0}MB)"
                ' An exact match is the previous backup, and the two prefixes mark uploaded and
                ' automatic online copies. Any other slot in the response is left out of the list.
                If slotS = myBackup Then
                    currentItem = Tuple.Create("(이전 백업)  " & disp, slotS)
                ElseIf slotS.StartsWith(myBackup & "-업로드-") Then
                    candidates.Add(Tuple.Create("업로드  " & disp, slotS))
                ElseIf slotS.StartsWith(myBackup & "-온라인-") Then
                    candidates.Add(Tuple.Create("온라인(자동)  " & disp, slotS))
                End If
            Next
            ' 이전 백업은 목록 맨 아래에 둡니다.
            If currentItem IsNot Nothing Then candidates.Add(currentItem)
        End If

        Dim targetSlot As String
        ' The picker appears only when there is something to choose. Otherwise the plain own-slot
        ' key is looked up directly.
        If candidates.Count > 0 Then
            targetSlot = PickBackupSlot(candidates)   ' 보관본 선택
            ' Nothing from the picker means the user cancelled, so nothing is changed.
            If targetSlot Is Nothing Then Return   ' 취소
        Else
            targetSlot = myBackup   ' 목록 없음 — 내 기본 slot으로 조회
        End If

        ' 선택한 백업의 정보 조회 (없으면 안내)
        Dim info As Tuple(Of String, Long, String) = EduApiClient.GetDbInfo(eCity, eSchool, targetSlot, AppSettings.gYear)
        ' Item1 of info is the backup time, Item2 its expected size in bytes, and Item3 the value
        ' passed to DownloadDbFile.
        If info Is Nothing Then
            EduMsg.Show("서버에 올려둔 개인자료(DB) 백업이 없습니다." & vbCrLf &
                        "먼저 다른 PC에서 '올리기'로 백업하세요.", "안내",
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Dim confirmMsg As String = $"{ShortTime(info.Item1)} 백업으로 바꾸고 다시 시작합니다. 계속할까요?"
        If EduMsg.Show(confirmMsg, "개인자료(DB) 내려받기", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return

        ' The sender may not be a SimpleButton. In that case there is simply no button to disable
        ' during the download.
        Dim btn = TryCast(sender, SimpleButton)
        If btn IsNot Nothing Then btn.Enabled = False
        statusLabel.Text = "  개인자료(DB) 받는 중..."

        Task.Run(Sub()
                     Dim baseDir As String = AppSettings.GetBasePath()
                     ' The temp file lives under the base path, so the download never writes to
                     ' the live DB directly.
                     Dim tempFile = System.IO.Path.Combine(baseDir, "프로그램자료", "Temp",
                                                           "EasyEdu" & AppSettings.gYear & "_download.db")
                     ' A failure to create the folder is ignored here. The download then fails and
                     ' is reported by the existence check below.
                     Try : System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(tempFile)) : Catch : End Try

                     Dim progress As Action(Of Long, Long) = Sub(got As Long, total As Long)
                                                                 Try
                                                                     Me.BeginInvoke(Sub()
                                                                                        ' Integer division gives whole percents, so 512 of
                                                                                        ' 2048 bytes shows 25%, and an unknown total of 0
                                                                                        ' shows 0%.
                                                                                        Dim pctP As Integer = If(total > 0, CInt(got * 100 \ total), 0)
                                                                                        statusLabel.Text = $"  개인자료(DB) 받는 중...  {pctP}%"
                                                                                    End Sub)
                                                                 Catch
                                                                 End Try
                                                             End Sub
                     Dim ok As Boolean = EduApiClient.DownloadDbFile(info.Item3, tempFile, progress)

                     ' ② 받은 백업 파일을 통째 복사해 로컬 DB와 교체합니다.
                     '   파일이 사용 중이면 다른 창을 닫으라 안내합니다.
                     Me.BeginInvoke(Sub()
                                        If btn IsNot Nothing Then btn.Enabled = True
                                        If Not ok OrElse Not System.IO.File.Exists(tempFile) Then
                                            statusLabel.Text = "  받기 실패"
                                            EduMsg.Show("받기에 실패했습니다. 잠시 후 다시 시도하세요.", "오류",
                                                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            Return
                                        End If

                                        ' 받은 파일 크기 검증 — 전송 중 끊긴 불완전 파일로 DB를
                                        ' 덮어쓰면 손상되므로, 서버 보고 크기와 다르면 폐기하고 중단.
                                        If info.Item2 > 0 AndAlso New System.IO.FileInfo(tempFile).Length <> info.Item2 Then
                                            Try : System.IO.File.Delete(tempFile) : Catch : End Try
                                            statusLabel.Text = "  받기 손상"
                                            EduMsg.Show("받은 파일이 손상되었습니다(크기 불일치). 다시 시도하세요.",
                                                        "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                            Return
                                        End If

                                        ' 백업 절대 보장: 덮어쓰기 전에 현재 로컬 DB를 DB백업에 먼저 한 벌 남깁니다.
                                        ' (이 백업이 성공해야만 교체합니다 — 어떤 경우에도 유실 방지)
                                        Dim curDbPath = DbFilePath()
                                        ' doBackup stays True when there is no current DB file,
                                        ' because nothing can be lost by overwriting it.
                                        Dim doBackup As Boolean = True
                                        Try
                                            Dim bdir As String
                                            Try
                                                ' If the configured backup folder cannot be
                                                ' resolved, a "DB백업" folder next to the current DB
                                                ' is used instead.
                                                bdir = EasyEduDb.GetBackupDir()
                                            Catch
                                                bdir = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(curDbPath), "DB백업")
                                            End Try
                                            System.IO.Directory.CreateDirectory(bdir)
                                            If System.IO.File.Exists(curDbPath) Then
                                                ' doBackup is set False before the copy and True
                                                ' only after it. An exception during the copy leaves
                                                ' it False, and the replacement is aborted.
                                                doBackup = False
                                                ' A timestamp down to the second gives each
                                                ' pre-download copy its own name, so earlier backups
                                                ' are not overwritten.
                                                Dim baks = "EasyEdu" & AppSettings.gYear & "_받기전_" & DateTime.Now.ToString("yyyyMMdd_HHmmss") & ".db"
                                                System.IO.File.Copy(curDbPath, System.IO.Path.Combine(bdir, baks), True)
                                                doBackup = True
                                            End If
                                        Catch : doBackup = False : End Try
                                        If Not doBackup Then
                                            Try : System.IO.File.Delete(tempFile) : Catch : End Try
                                            statusLabel.Text = "  백업 실패 — 받기 중단"
                                            EduMsg.Show("현재 자료 백업에 실패해 받기를 멈췄습니다." & vbCrLf &
                                                        "다른 창을 모두 닫고 다시 시도하세요.", "받기 중단",
                                                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                            Return
                                        End If

                                        ' 이제 덮어쓰기 — 서버에서 받은 백업과 동일하게 교체합니다.
                                        ' (백업은 위에서 먼저 한 벌 보존했습니다)
                                        ' 받은 DB로 프로그램을 다시 시작합니다.
                                        ' (파일이 사용 중이면 복사가 실패하므로 다른 창을 닫으라 안내합니다.)
                                        Try
                                            ' The overwrite throws if the DB file is locked. In
                                            ' that case the catch reports the failure and the
                                            ' application is not restarted.
                                            System.IO.File.Copy(tempFile, curDbPath, True)
                                            Try : System.IO.File.Delete(tempFile) : Catch : End Try
                                            EduMsg.Show("개인자료(DB)를 받았습니다." & vbCrLf &
                                                        "적용을 위해 프로그램을 다시 시작합니다.", "완료",
                                                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            ' The restart happens only after a successful copy, so
                                            ' the program reopens on the downloaded database.
                                            Application.Restart()
                                        Catch ex As Exception
                                            statusLabel.Text = "  교체 실패(사용 중)"
                                            EduMsg.Show("다른 창을 모두 닫고 다시 해 주세요.", "오류",
                                                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        End Try
                                    End Sub)
                 End Sub)
    End Sub

    ' 받을 개인자료(DB) 백업 1개 고르기 — 업로드 / 온라인(자동) / 이전 백업을 한 목록에서 선택합니다.
    Private Function PickBackupSlot(items As List(Of Tuple(Of String, String))) As String
        ' A modal chooser is built in code. It returns the slot string (Item2) of the chosen
        ' entry, or Nothing when the dialog is cancelled.
        Dim dlg As New DevExpress.XtraEditors.XtraForm()
        Try
            dlg.Text = "개인자료(DB) 보관본 선택"
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.FormBorderStyle = FormBorderStyle.FixedDialog
            dlg.MinimizeBox = False : dlg.MaximizeBox = False : dlg.ShowInTaskbar = False
            dlg.ClientSize = New Size(440, 352)
            dlg.Font = New Font("맑은 고딕", 9.5)

            Dim lb As New Label With {.Text = "복원할 보관본을 선택하세요. (최신순)" & ChrW(13) & ChrW(10) & "직접 올린 것 / 자동 보관",
                                       .Font = New Font("맑은 고딕", 9), .Location = New Point(14, 10), .AutoSize = True}
            dlg.Controls.Add(lb)

            Dim listBox As New ListBox With {.Location = New Point(14, 60), .Size = New Size(412, 228),
                                             .Font = New Font("맑은 고딕", 9.5),
                                             .ItemHeight = 26, .IntegralHeight = False}
            For Each t In items : listBox.Items.Add(t.Item1) : Next
            ' Selecting index 0 assumes at least one item, which the caller guarantees by calling
            ' this only when candidates is non-empty.
            listBox.SelectedIndex = 0
            dlg.Controls.Add(listBox)

            Dim btnOk As New SimpleButton With {.Text = "확인", .Font = New Font("맑은 고딕", 9.5, FontStyle.Bold),
                                                .Size = New Size(90, 34), .Location = New Point(244, 302),
                                                .DialogResult = DialogResult.OK}
            btnOk.Appearance.BackColor = Color.FromArgb(47, 111, 180)
            btnOk.Appearance.ForeColor = Color.White
            btnOk.Appearance.Options.UseBackColor = True : btnOk.Appearance.Options.UseForeColor = True
            dlg.Controls.Add(btnOk)
            Dim btnCancel As New SimpleButton With {.Text = "취소", .Font = New Font("맑은 고딕", 9.5),
                                                    .Size = New Size(80, 34), .Location = New Point(346, 302),
                                                    .DialogResult = DialogResult.Cancel}
            btnCancel.Appearance.BackColor = Color.FromArgb(255, 165, 0)
            btnCancel.Appearance.ForeColor = Color.White
            btnCancel.Appearance.Options.UseBackColor = True : btnCancel.Appearance.Options.UseForeColor = True
            dlg.Controls.Add(btnCancel)

            ' Enter confirms and Escape cancels through the two buttons' DialogResult values.
            dlg.AcceptButton = btnOk : dlg.CancelButton = btnCancel
            ' Setting DialogResult on a modal form closes it, so a double-click acts like pressing
            ' OK.
            AddHandler listBox.DoubleClick, Sub() dlg.DialogResult = DialogResult.OK
            ' List positions match positions in items because the entries were added in the same
            ' order.
            If dlg.ShowDialog(Me) = DialogResult.OK AndAlso listBox.SelectedIndex >= 0 Then Return items(listBox.SelectedIndex).Item2
            Return Nothing
        Finally
            ' The dialog is disposed on every return path, including when an exception occurs.
            If dlg IsNot Nothing Then dlg.Dispose()
        End Try
    End Function

    ' "2025-03-05 13:27:06" → "3/5 13:27"
    Private Function ShortTime(t As String) As String
        Dim dt As DateTime
        ' The quoted slash keeps "/" literal instead of using the culture's date separator. Text
        ' that does not parse is returned unchanged.
        If DateTime.TryParse(t, dt) Then Return dt.ToString("M'/'d HH:mm")
        Return t
    End Function

    ' 내 개인자료 DB 파일 경로(현재 활성 DB) — 받으면 이 파일이 교체됩니다.
    Friend Shared Function DbFilePath() As String
        Try
            If Not String.IsNullOrEmpty(EasyEduDb.DbPath) Then Return EasyEduDb.DbPath
        Catch
        End Try
        Return System.IO.Path.Combine(AppSettings.GetBasePath(), "0내자료",
                                      "EasyEdu" & AppSettings.gYear & "_My.db")
    End Function

    ' 내 DB백업 slot (내 교사+과목+버전) — 업로드/다운로드 키
    Private Function BackupSlot() As String
        ' The key joins year, grade, class and teacher with hyphens, so the values Y, 3, 2 and T
        ' give "Y-3-2-T".
        Return AppSettings.gYear & "-" & AppSettings.gHaknyun & "-" & AppSettings.gBan & "-" & AppSettings.gTeacher
    End Function

End Class
End Namespace

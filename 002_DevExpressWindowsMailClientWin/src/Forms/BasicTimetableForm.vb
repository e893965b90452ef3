Imports System.IO
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports Connector3
Imports System.Text.Json
Imports System.Data.SQLite
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime

Namespace Forms
Partial Public Class BasicTimetableForm
    Inherits EduXtraForm
    Private thak As Integer = 1, tban As Integer = 1, hakki As String = "1학기", tyear As String = AppSettings.gYear
    Private ReadOnly basePath As String
    ' =========================================================
    '  ★ 그리드 주소 상수 (NCell.Row / NCell.Col)
    ' =========================================================
    Private Const MAIN_ROWS As Integer = 10
    Private Const MAIN_COLS As Integer = 7
    Private Const ROW_HEADER As Integer = 0
    Private Const ROW_FIRST As Integer = 1
    Private Const ROW_LAST As Integer = 8
    Private Const ROW_TOTAL As Integer = 9

    Private Const COL_LABEL As Integer = 0
    Private Const COL_MON As Integer = 1
    Private Const COL_FRI As Integer = 5
    Private Const COL_NOTE As Integer = 6

    ' =========================================================
    ' ★ 학년별 과목 목록 (교내공통/배정특별실에서 사용)
    ' =========================================================
    ''' <summary>1~2학년 과목 목록</summary>
    Private subjects12 As String() =
        {"국어", "수학", "통합", "창체(자)", "창체(동)", "창체(진)", "학자(학)", "삭제"}

    ''' <summary>3~4학년 과목 목록</summary>
    Private subjects34 As String() =
        {"국어", "사회", "도덕", "수학", "과학", "체육", "음악", "미술", "영어", "창체(자)", "창체(동)", "창체(진)", "학자(학)", "삭제"}

    ''' <summary>5~6학년 과목 목록</summary>
    Private subjects56 As String() =
        {"국어", "사회", "도덕", "수학", "과학", "실과", "체육", "음악", "미술", "영어", "창체(자)", "창체(동)", "창체(진)", "학자(학)", "삭제"}

    ' =========================================================
    ' ★ Summary 과목 순서
    ' =========================================================
    Private summarySubjects12 As String() =
        {"국어", "수학", "통합", "창체", "학교"}

    Private summarySubjects34 As String() =
        {"국어", "사회", "도덕", "수학", "과학", "체육", "음악", "미술", "영어", "창체", "학교"}

    Private summarySubjects56 As String() =
        {"국어", "사회", "도덕", "수학", "과학", "실과", "체육", "음악", "미술", "영어", "창체", "학교"}

    ' =========================================================
    ' ★ 학교공통(교육과정 기준) 주당시수
    ' =========================================================
    Private kijun12 As Dictionary(Of String, Integer) =
        New Dictionary(Of String, Integer) From {
            {"국어", 7}, {"수학", 4}, {"통합", 11}, {"창체", 3}, {"학교", 1}}

    Private kijun34 As Dictionary(Of String, Integer) =
        New Dictionary(Of String, Integer) From {
            {"국어", 6}, {"사회", 3}, {"도덕", 1}, {"수학", 4}, {"과학", 3},
            {"체육", 3}, {"음악", 2}, {"미술", 2}, {"영어", 2}, {"창체", 3}, {"학교", 0}}

    Private kijun56 As Dictionary(Of String, Integer) =
        New Dictionary(Of String, Integer) From {
            {"국어", 6}, {"사회", 3}, {"도덕", 1}, {"수학", 4}, {"과학", 3},
            {"실과", 2}, {"체육", 3}, {"음악", 2}, {"미술", 2}, {"영어", 3}, {"창체", 3}, {"학교", 0}}

    ' =========================================================
    ' ★ 디자인 팔레트
    ' =========================================================
    Private ReadOnly clrSlate As Color = Color.FromArgb(45, 55, 72)
    Private ReadOnly clrSlateLight As Color = Color.FromArgb(95, 105, 125)
    Private ReadOnly clrSlateMid As Color = Color.FromArgb(140, 150, 165)

    Private ReadOnly clrHeader As Color = Color.FromArgb(47, 111, 180)
    Private ReadOnly clrHeaderText As Color = Color.White

    ' ★ 3곳 테두리 통일 색 (라벤더 테두리 제거)
    ' 좌측 상단 빈칸 / 첫 행 헤더 / 최상단 타이틀 라인 / 첫 행 라벤더 모두 동일
    Private ReadOnly clrColumnHeaderBg As Color = Color.FromArgb(47, 111, 180)  ' 기존 column header (월화수목금)와 같은 색
    Private ReadOnly clrColumnHeaderFg As Color = Color.White

    Private ReadOnly clrLabelBg As Color = Color.FromArgb(230, 238, 248)
    Private ReadOnly clrLabelFg As Color = Color.FromArgb(80, 100, 130)

    Private ReadOnly clrTotalBg As Color = Color.FromArgb(230, 238, 248)
    Private ReadOnly clrTotalFg As Color = Color.FromArgb(47, 111, 180)

    Private ReadOnly clrGridLine As Color = Color.FromArgb(190, 205, 220)

    Private ReadOnly clrSummaryBg As Color = Color.White
    Private ReadOnly clrCellBg As Color = Color.White
    Private ReadOnly clrCellFg As Color = Color.FromArgb(45, 55, 72)

    Private ReadOnly clrDiffOver As Color = Color.FromArgb(217, 70, 70)
    Private ReadOnly clrDiffUnder As Color = Color.FromArgb(60, 130, 200)

    Private ReadOnly clrMonBg As Color = Color.White
    Private ReadOnly clrTueBg As Color = Color.White
    Private ReadOnly clrWedBg As Color = Color.White
    Private ReadOnly clrThuBg As Color = Color.White
    Private ReadOnly clrFriBg As Color = Color.White

    Private isDirty As Boolean = False
    Private isDirty2 As Boolean = False

    ' 전담 칸 좌표: 양식을 열 때마다 채운다 (로컬 전용) — 로드용/감사용
    Private ReadOnly _jCell1 As New Dictionary(Of Point, String)
    Private ReadOnly _jCell2 As New Dictionary(Of Point, String)

    Private isLoading As Boolean = True
    Private isDualMode As Boolean = False
    Private activeSemForSummary As Integer = 0
    Private _infoDefault As String = ""
    Private _infoTemp As Boolean = False
    Private Const INFO_JEONDAM As String = "이 시간은 전담 수업입니다 — 고치려면 [특별실 / 전담]에서 전담 기본시간표를 여세요"

    ' ★ 팔레트 (리본 대신 그리드 위 빠른 선택 패널)
    Private palettePanel As Panel = Nothing
    Private paletteRow As Integer = -1
    Private paletteCol As Integer = -1
    Private paletteTargetFp As FpSpread = Nothing   ' 팔레트가 속한 그리드 (fpMain | fpMain2)
    Private paletteJeondamMode As Boolean = False   ' True면 팔레트에 전담 모드로 띄움 (과목=바탕색 찍기, 전담 자동)

    ' ★ 전담 칸 지시선 색 (MAIN_GRID_DESIGN.md 표 참고). 기본시간표는 로컬 전용(저장되지 않음).
    Private ReadOnly _jeondamLocalFore As Color = Color.FromArgb(0, 132, 62)

    ' ★ DB rooms (rowIdx, colIdx) → 별칭. 폼 로드 때 1회 읽어서 그리드에 대고 그려준다 (백지에서 찾느라 헤매지 않게).
    Private _rooms1 As Dictionary(Of Tuple(Of Integer, Integer), String) = Nothing
    Private _rooms2 As Dictionary(Of Tuple(Of Integer, Integer), String) = Nothing
    Private _roomsLoading As Boolean = False

    Private skipped창체 As Integer = 0  ' 창체 잘린 칸 수

    ' 화면자체의 크기조절 유지
    Private ReadOnly REG_KEY As String = "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings"

    Private components As System.ComponentModel.IContainer = Nothing

    Friend WithEvents headerPanel As Panel
    Friend WithEvents lblTitle As Label
    Friend WithEvents btnHwp As Button
    Friend WithEvents filterPanel As Panel
    Friend WithEvents btnSem1 As Button
    Friend WithEvents btnSem2 As Button
    Friend WithEvents btnSem12 As Button
    Friend WithEvents chkChangcheSplit As CheckBox
    Friend WithEvents btnGradePromise As Button
    Friend WithEvents pnlChangcheMode As Panel
    Friend WithEvents lblGrade As Label
    Friend WithEvents mainPanel As Panel
    Friend WithEvents pnlSem1 As Panel
    Friend WithEvents fpMain As FarPoint.Win.Spread.FpSpread
    Friend WithEvents lblSem1 As Label
    Friend WithEvents pnlSem2 As Panel
    Friend WithEvents fpMain2 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents lblSem2 As Label
    Friend WithEvents summaryPanel As Panel
    Friend WithEvents pnlSummary1 As Panel
    Friend WithEvents fpSummary1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents pnlSummary2 As Panel
    Friend WithEvents fpSummary2 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents toolbarPanel As Panel
    Friend WithEvents btnSaveAs As Button
    Friend WithEvents btnOtherSchool As Button
    Friend WithEvents btnCopy1To2 As Button
    Friend WithEvents btnAutoFit As Button
    Friend WithEvents btnSpecialRoom As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents footerPanel As Panel
    Friend WithEvents lblInfo As Label
    Friend WithEvents lblRooms As Label

    Private Sub BasicTimetableForm_학년약속(sender As Object, e As EventArgs) Handles Me.Shown
        ' ★ 시간배당 기본설정 학년약속(학년도·학교·본인가입학년도·학년·반·학기+Tag 스냅샷)이 바뀌었으면 자동 반영.
        '    dialog 는 submodal(ShowDialog 없음) — 배너 무시하고 바로 편집 가능 (DESIGN.md)
        GradeAgreement.CheckAsync(Me, Sub(keys As List(Of String))
                                          Try
                                              EduToast.Show(Me, "시간배당 기본설정에 맞췄습니다 — 창을 다시 열면 완전히 적용됩니다", 1500)
                                          Catch
                                          End Try
                                      End Sub)

        ' ★ 자가 검증 시뮬: 환경변수 EASYEDU_PALETTE=1 이면 열자마자 첫 셀 더블클릭 → 팔레트 → 과목 클릭 자동 수행 (GUI 없이 회귀 확인용)
        Me.자가검증_팔레트()
    End Sub

    ' ★ 자가 검증 시뮬: EASYEDU_PALETTE=1 일 때만 타이머로 돈다 (평소엔 비용 0)
    Private Sub 자가검증_팔레트()
        Try
            If Environment.GetEnvironmentVariable("EASYEDU_PALETTE") <> "1" Then Return
            Dim tm As New Timer() With {.Interval = 2500}
            AddHandler tm.Tick, Sub()
                                    tm.Stop() : tm.Dispose()
                                    Try
                                        System.Diagnostics.Debug.Print("[검증팔레트] 시뮬 시작 — 첫 시간 셀 더블클릭")
                                        fpMain.ActiveSheet.SetActiveCell(1, 1)
                                        Dim args As New EditModeEventArgs(fpMain.ActiveSheet, 1, 1)
                                        Me.fpMain_EditModeOn(fpMain, args)     ' → 팔레트 뜸
                                        Dim p = FindPalettePanel(Me) : Dim grid As FpSpread = fpMain
                                        If p Is Nothing Then p = FindPalettePanel(Me.fpMain2) : grid = fpMain2
                                        If p Is Nothing Then System.Diagnostics.Debug.Print("[검증팔레트] FAIL: 팔레트 안 뜸") : Return
                                        Dim don = TryCast(p.Tag, System.Tuple(Of Integer, Integer, Integer))
                                        System.Diagnostics.Debug.Print($"[검증팔레트] 팔레트 뜸 grid={(If(grid Is fpMain, "1", "2"))} 칸=({If(don Is Nothing, "?", don.Item1)},{If(don Is Nothing, "?", don.Item2)}) — 과목 클릭")
                                        Me.팔레트에서과목(p, "국어", mallInControl:=False)   ' 경로1 시뮬: 클릭 시점 마우스 위치 안 쓰도록
                                        Dim toll = SafeGet(grid.ActiveSheet, 1, 1)
                                        System.Diagnostics.Debug.Print($"[검증팔레트] PASS? 첫 칸 값 = ""{toll}"" (기대: 국어)")
                                    Catch ex As Exception
                                        System.Diagnostics.Debug.Print("[검증팔레트] 예외: " & ex.Message & " | " & ex.StackTrace)
                                    End Try
                                End Sub
            tm.Start()
        Catch
        End Try
    End Sub

    ' =========================================================
    '  ★ 학년 약속 버튼 클릭 → 팝업 열기 (닫혀도 화면 유지)
    ' =========================================================
    Private Sub btnGradePromise_Click(sender As Object, e As EventArgs) Handles btnGradePromise.Click
        Try
            Using popup As New Forms.GradePromiseForm()
                popup.ShowDialog(Me)   ' 부모 설정 → X로 닫혀도 BasicTimetable 유지
            End Using
            ' ★ 창체 분리 = 학년 약속 → 기본창 체크박스 동기화
            If Me.chkChangcheSplit.Checked <> AppSettings.gChangcheSplit Then Me.chkChangcheSplit.Checked = AppSettings.gChangcheSplit
        Catch
        End Try
    End Sub

    ' =========================================================
    '  Form Lifecycle
    ' =========================================================
    Public Sub New()
        InitializeComponent()

        ' 디자인 보강 배지의 기본 문구 기억 (전담 칸 안내 때문에 임시로 바꿨다가 되돌린다)
        Try : _infoDefault = Me.lblInfo.Text : Catch : End Try

        ' 타이틀바 창 로고 — EasyEdu.ico 를 매니페스트 리소스에서 찾아 자기 폼의 Icon에 세팅.
        '   (partial 설계기 InitializeComponent 는 건드리지 않는다 — 폼마다 들어감)
        Try
            Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            For Each rn In asm.GetManifestResourceNames()
                If rn.EndsWith("EasyEdu.ico") Then
                    Using stm As IO.Stream = asm.GetManifestResourceStream(rn)
                        Me.Icon = New System.Drawing.Icon(stm)
                    End Using
                    Exit For
                End If
            Next
        Catch : End Try

        ' ★ 순서: thak/tban/hakki/tyear를 먼저 할당한 후 path 계산
        thak = AppSettings.gHaknyun
        tban = AppSettings.gBan
        hakki = If(AppSettings.gHakki <> "", AppSettings.gHakki, "1학기")
        tyear = AppSettings.gYear

        basePath = AppSettings.GetBasePath()
        Try
            If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(basePath)
        Catch ex As Exception
            Debug.WriteLine("EasyEduDb 초기화 실패: " & ex.Message)
        End Try

        ' HWP 로고 버튼 (디자인 테마에서 결정된 색)
        EasyEduDesign.ApplyHwpButton(btnHwp, Nothing)

        isDualMode = True
        UpdateSemesterButtons()
        UpdateTitleText()
    End Sub

    ' =========================================================
    '  Form Load
    ' =========================================================
    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)

        ' ★ 전담자 분기: 전담 기본시간표 화면(JeondamBasicTukForm)으로 넘어감.
        '   이 폼을 숨기고 새 폼을 모달로 띄운 다음, 새 폼이 닫히면 이 폼도 닫는다.
        If AppSettings.Is전담() Then
            BeginInvoke(CType(Sub()
                                  Try
                                      Hide()
                                      Using jt As New Forms.JeondamBasicTukForm()
                                          jt.ShowDialog()
                                      End Using
                                  Catch
                                  End Try
                                  Close()
                              End Sub, MethodInvoker))
            Return
        End If

        ' ★ 비교과전담자: 담임용 기본시간표 화면이 없다 — 본인 양식이 곧 수업시간표.
        If AppSettings.Is비교과() Then
            EduMsg.Show("이 화면은 담임 기본시간표입니다.", "기본시간표", MessageBoxButtons.OK, MessageBoxIcon.Information)
            BeginInvoke(CType(Sub() Close(), MethodInvoker))
            Return
        End If

        isLoading = True

        ' 화면자체의 크기조절 유지
        RestoreFormBounds()

        ApplyDualLayout()
        Me.PerformLayout()   ' splitter 측정 강제 실행

        ' Grid 초기화 (1학기 + 2학기)
        InitMainGrid()
        InitMain2Grid()
        InitSummaryGrid(fpSummary1)
        InitSummaryGrid(fpSummary2)

        ' ★ UI 안정화 후 강제 Layout
        Try
            lblSem1.SendToBack()
            fpMain.BringToFront()

            lblSem2.SendToBack()
            fpMain2.BringToFront()

            If lblSem1.Parent IsNot Nothing Then lblSem1.Parent.PerformLayout()
            If lblSem2.Parent IsNot Nothing Then lblSem2.Parent.PerformLayout()
            If fpMain.Parent IsNot Nothing Then fpMain.Parent.PerformLayout()
            If fpMain2.Parent IsNot Nothing Then fpMain2.Parent.PerformLayout()
        Catch : End Try

        ' ★ 전담 칸 먼저 깔아놓고 DB 로드 — 선생님 덮어쓰면 사라진다.
        Apply전담칸(fpMain, "", _jCell1)   ' ★ 기본시간표=로컬전용 → eduGrade="" — 1학기 페이지 전담 칸 = 학년 무시
        Apply전담칸(fpMain2, "", _jCell2)  ' → 2학기 페이지 전담 칸

        ' ★ 배정 특별실(체육관·컴퓨터실 등) 먼저 깐다
        Apply배정특별실()

        ' ★ 로컬 전용 전담 적용 후 DB 로드
        로컬전담적용(fpMain, "")
        로컬전담적용(fpMain2, "")
        Dim times = LoadFromDb("1학기", fpMain, _jCell1) + LoadFromDb("2학기", fpMain2, _jCell2)

        ' ★ 로드 직후 — 활성 모드에 맞춰 창체 셀 사전 처리
        Try
            Apply창체모드ToGrid(fpMain)
            Apply창체모드ToGrid(fpMain2)
        Catch : End Try

        RefreshSummary(1)
        RefreshSummary(2)

        ' ★ 전담 셀 어긋남 안내 — DB 로드·전담 덮어쓰기 끝난 뒤 딱 한 번 (렌더 경로엔 토스트를 걸지 않아 화면 깜빡 없음)
        Notify전담어긋남(times)

        ' ★ 창체 분리 체크박스 상태 로드 (DB 값 → CheckBox)
        '    (CheckBox가 로드의 source of truth — SaveToDb가 이 상태대로 저장)
        Try
            chkChangcheSplit.Checked = (EasyEduDb.Read창체분리() = "1")
        Catch
        End Try

        ' ★ 체크박스 상태 로드 후 Summary 한 번 더 (status bar 정확히)
        Try
            RefreshSummary(1)
            RefreshSummary(2)
        Catch : End Try

        isLoading = False
        isDirty = False
        isDirty2 = False
    End Sub

    ''' <summary>
    ''' 그리드의 창체 셀을 활성 모드에 맞춰 사전 처리:
    '''   - 영역 미정 + 분리(ON) 모드 → "창체(자)"
    '''   - 자율·동아리·진로 + 기본(OFF) 모드 → "창체"
    '''   - 그 외는 그대로 둠
    ''' Returns: 변경된 셀 수
    ''' </summary>
    Private Function Apply창체모드ToGrid(fp As FpSpread) As Integer
        If fp Is Nothing OrElse fp.Sheets.Count = 0 Then Return 0
        Dim sv = fp.ActiveSheet
        Dim changed As Integer = 0

        For r As Integer = 1 To 8
            For c As Integer = 1 To 5
                Dim cur As String = SafeGet(sv, r, c).Trim()
                If cur = "" Then Continue For

                ' 값의 영역에 따라 기대되는 값 계산
                Dim expected As String = ""
                Select Case ChangcheRule.영역판정(cur)
                    Case 창체영역.미정
                        If AppSettings.gChangcheSplit Then
                            expected = "창체(자)"
                        Else
                            expected = ""   ' 바꾸지 않음
                        End If
                    Case 창체영역.자율, 창체영역.동아리, 창체영역.진로
                        ' 창체 위치 — 기본창(OFF)이면 "창체"로 맞추고, 분리창(ON)이면 그대로 둔다.
                        If AppSettings.gChangcheSplit Then
                            expected = ""
                        Else
                            expected = "창체"
                        End If
                    Case Else
                        ' 창체 영역 아닌 곳 — 삭제 등 그대로 둠
                        Continue For
                End Select

                If expected <> "" AndAlso expected <> cur Then
                    sv.Cells(r, c).Value = expected
                    changed += 1
                End If
            Next
        Next
        Return changed
    End Function

    ' ★ 주간(weektime)별 도메인 "기타" 과목코드 칸 수
    Private Function 기타과목칸수() As Integer
        Dim n As Integer = 0
        Try
            Dim weeks = YearGridDbReader.ReadWeeks(thak, tban, "연간", tyear, "연간")
            If weeks Is Nothing Then Return 0
            For Each gw In weeks
                For r As Integer = 0 To 5
                    For c As Integer = 0 To 9
                        Dim tag = If(gw.Tags(r, c), "")
                        If tag = "holiday" OrElse tag = "vacation" OrElse tag = "eventday" Then Continue For
                        Dim v = If(gw.Cells(r, c), "").Trim()
                        If v = "" OrElse v.Length > 4 Then Continue For
                        If ChangcheRule.기타과목코드(v) <> "" Then n += 1
                    Next
                Next
            Next
        Catch
        End Try
        Return n
    End Function

End Class
End Namespace

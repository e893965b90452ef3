Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam

Namespace Forms
Partial Public Class JeondamBasicTukForm
    Inherits EduXtraForm


    Private ReadOnly sido As String
    Private ReadOnly schoolFull As String
    Private tyear As String                       ' 학년도
    Private hakki As String        ' 1학기 / 2학기 (화면)
    Private teachers As List(Of TeacherRow)        ' 좌측 명단(전체)
    Private curIdx As Integer                 ' 현재 선택된 행

    Private _잘못칸 As List(Of Integer())
    Private _모자람 As Integer
    Private _refit시험됨 As Boolean

    ' ── 권한
    Private myName As String
    Private unlockedTeachers As HashSet(Of String)
    Private declinedTeachers As HashSet(Of String)
    Private editAllowed As Boolean

    Private dirty As Boolean
    Private loadingGrid As Boolean        ' 화면 채울 때는 dirty 사건을 막는 창


    '=== 격자: 5일 × 6교시
    Private Const DAYS As Integer = 5    ' 요일 수
    Private Const PERIODS As Integer = 6   ' 교시 수
    Dim hiddenSem As Dictionary(Of String, List(Of Dictionary(Of String, String)))

    Private _배당T2 As Dictionary(Of String, List(Of Dictionary(Of String, String)))  ' 새주인
    Private _subjectListSem As Dictionary(Of String, HashSet(Of String))

    Private _sem2접힘 As Boolean  'F4 2학기 숨김 상태

    Private _배당펼침 As Boolean

    Private _sideMap As List(Of Integer)
    ' 우측의 각 줄 ↔ 원본 배당표의 선생님 번호 (숨긴 줄 건너뜀)
    Private _sideUpdating As Boolean
    Private _activeGrid As FarPoint.Win.Spread.FpSpread
    ' 현재 쓰는 격자 (값이 없으면 1학기 격자로 간주)

    ' 요일 순서: 월화수목금
    Private ReadOnly dayNames() As String

    ' ── 격자 열 구조: 한 줄 = 한 학급, 열로 교시가 뻗는다 ──
    '   열 0  교시(세로)   열 1 선생님   열 2 과목   열 3 학년   열 4 교실
    '   학년 묶음 = 1학년(열5~12) / 2학년(열13~20) / 3학년(열21~28)
    '              4학년(열29~36) / 5학년(열37~44) / 6학년(열45~52)
    '   열 53 교시수합   열 54 총교시   열 55 작성자   열 56 수정시각   열 57 설명
    Private Const LC_SLOT As Integer = 0   ' 열 0  교시(세로)
    Private Const LC_NAME As Integer = 1   ' 열 1 선생님
    Private Const LC_SUBJ As Integer = 2   ' 열 2 과목
    Private Const LC_GRADE As Integer = 3   ' 열 3 학년
    Private Const LC_ROOM As Integer = 4   ' 열 4 교실
    ''' <summary>
    ''' This sets the width of every grade block. Six blocks of 8 fill columns 5 to 52.
    ''' </summary>
    Private Const MAX_BAN As Integer = 8   ' 한학년 최대반수
    Private Const LC_BAN_BASE As Integer = 5   ' 열 5~52
    ''' <summary>
    ''' This is 4 + 8 * 6 + 1 = 53, the column right after the last class column, and it follows
    ''' MAX_BAN. LC_GRAND through LC_COUNT are fixed numbers, so changing MAX_BAN means moving them
    ''' by hand as well.
    ''' </summary>
    Private Const LC_SUM As Integer = 4 + MAX_BAN * 6 + 1 ' 열53 교시수합
    Private Const LC_GRAND As Integer = 54  ' 열54 총교시
    Private Const LC_MAKENAME As Integer = 55  ' 열55 작성자
    Private Const LC_MAKETIME As Integer = 56  ' 열56 수정시각
    Private Const LC_DESC As Integer = 57  ' 열57 설명
    ''' <summary>
    ''' This is one more than the last column index, LC_DESC.
    ''' </summary>
    Private Const LC_COUNT As Integer = 58
    ''' <summary>
    ''' This equals LC_BAN_BASE, so the frozen part ends exactly where the class columns begin.
    ''' </summary>
    Private Const LC_FROZEN As Integer = 5   ' 고정 열 5개(0~4)

    ' ── 못 고침 칸 색 ────────
    Private ReadOnly clr못고침 As Color
    Private ReadOnly clr못고침글 As Color
    Private ReadOnly clr고침테두리 As Color

    ' 설정창 격자
    Private _반목록 As Dictionary(Of Integer, List(Of Integer)) ' 1학년:{1101,1102...}
    Private _배당 As Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, Integer)))
    ' "선생번호" → 슬롯 → 반번호 → 방번호

    Private _기본방 As Dictionary(Of String, String)  ' "선생번호|슬롯" → 기본방

    Private ReadOnly HeadBlue As Color   ' 타이틀용
    Private ReadOnly DayBlue As Color   ' 요일 칸용


    Private cboYear088 As ComboBox
    ' ── 미리보기 모드
    Private _preview As 미리보기상태
    ' 미리보기 재실행 시도 횟수
    Private _재시도씨앗 As Integer

    Private ReadOnly clr미리보기 As Color

    Private _배당학기 As String
    ' 화면에 보여주는 학기 1학기/2학기
    Private ReadOnly _경고줄 As Dictionary(Of Integer, List(Of Integer))
    Private _방이름 As String()
    ' ── 짤린 과목 색
    Private ReadOnly clr짤과목 As Color

    ' ── 학기 요약 캐시
    Private ReadOnly _학기요약캐시 As Dictionary(Of String, Tuple(Of String, String))
    ' ── 1학기, 2학기 요약
    Private _sem1요약 As String
    Private _sem2요약 As String
    ' ── 학기가 가진 줄(과목) 목록 캐시
    Private ReadOnly _학기줄캐시 As Dictionary(Of String, List(Of Tuple(Of String, String, String(), Integer)))

    ' ── 학기 눌러서 펼쳐진 미니표 원본
    Private ReadOnly _미니표원본 As Dictionary(Of Integer, String())

    Private _학기보임갱신중 As Boolean

    ' ── 미니표에 나타나는 과목(줄) ──────
    Private _subjectList As HashSet(Of String)

    Private _자리보기켬 As Boolean
    Private _색재료 As JeondamAutoPlan.재료
    Private _색재료학기 As String
    Private _자리풍선 As ToolTip   ' 자리보기 색칠 칸 풍선
    ' ── 자리보기 색
    Private ReadOnly clr놓을수있음 As Color
    Private ReadOnly clr다른반가능 As Color
    Private ReadOnly clr겹침 As Color
    Private ReadOnly clr특별실 As Color
    Private ReadOnly clr수업밖 As Color
    Private _hwpMenu As ContextMenuStrip
    Private _잠금말 As String
    Private _gridMenu As ContextMenuStrip

    Private components As System.ComponentModel.IContainer
    Friend WithEvents headerPanel As Panel
    Friend WithEvents btnHwpTop As Button
    Friend WithEvents lblTitle As Label
    Friend WithEvents toolPanel As Panel
    Friend WithEvents lblSelect As Label
    Friend WithEvents cboHakki As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btnQuery As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents listPanel As Panel
    Friend WithEvents fpList As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpList_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents btnBar As Panel
    Friend WithEvents pnlPreview As Panel
    Friend WithEvents lblPreview As Label
    Friend WithEvents lblPreviewYear As Label
    Friend WithEvents btnPreviewApply As Button
    Friend WithEvents btnPreviewRetry As Button
    Friend WithEvents btnPreviewCancel As Button
    Friend WithEvents btnYear As Button
    Friend WithEvents lblWho As Label
    Friend WithEvents lblCheck As Label
    Friend WithEvents btnNew As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnAutoPlan As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRefit As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnShowFree As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblFreeLegend As Label
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCopy As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnHwpAll As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnLoadOther As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents gridPanel As Panel
    Friend WithEvents fpGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpGrid_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents pnlSide As Panel
    Friend WithEvents lstTeachers As ListBox
    Friend WithEvents pnlSemPick As Panel
    Friend WithEvents chkShowSem1 As CheckBox
    Friend WithEvents chkShowSem2 As CheckBox
    Friend WithEvents pnlInfo As Panel
    Friend WithEvents lblInfoMain As Label
    Friend WithEvents btnAllocDetail As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblHakkiNow As Label
    Friend WithEvents fpGrid2 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpGrid2_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents lblSem1 As Label
    Friend WithEvents lblSem2 As Label
    Friend WithEvents summaryPanel As Panel
    Friend WithEvents lblSummary As Label
    Friend WithEvents fpSummary As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpSummary_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents footerPanel As Panel
    Friend WithEvents footerLabel As Label

    ' 현재 쓰는 격자 (값이 없으면 1학기 격자)
    Private Function 활성그리드() As FarPoint.Win.Spread.FpSpread
        ' When _activeGrid is Nothing this falls back to the 1st-semester grid, so callers never
        ' get Nothing back.
        Return If(_activeGrid, fpGrid)
    End Function

    Private Function GridHakki(g As FarPoint.Win.Spread.FpSpread) As String
        ' Any grid other than fpGrid2 counts as 1학기, including Nothing or a non-semester grid such
        ' as fpList.
        Return If(g Is fpGrid2, "2학기", "1학기")
    End Function

    ' 학년 g, 반 b 의 열 번호
    Private Shared Function 반열(g As Integer, b As Integer) As Integer
        ' Each grade takes MAX_BAN columns starting at LC_BAN_BASE, so grade 2 class 3 is 5 + 8 +
        ' 2 = 15 and grade 6 class 8 is 52. Nothing checks that g is 1 to 6 or that b is 1 to
        ' MAX_BAN, so a value out of range lands in another grade's block or in the sum columns.
        Return LC_BAN_BASE + (g - 1) * MAX_BAN + (b - 1)
    End Function

    Private Shared Function 학년시작열인가(c As Integer) As Boolean
        ' This returns True only for columns 5, 13, 21, 29, 37 and 45, the first class column of
        ' each grade. The bound 6 must match the number of grade blocks.
        For a As Integer = 1 To 6
            If c = 반열(a, 1) Then Return True
        Next
        Return False
    End Function

End Class
End Namespace

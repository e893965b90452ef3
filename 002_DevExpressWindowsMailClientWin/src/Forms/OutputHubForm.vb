' A designer-backed partial form where the user picks a document from a list, sets its conditions
' in a right-hand panel and previews it. The constructor builds the controls and attaches a
' one-shot Shown handler. After the first display, that handler rounds two buttons, starts the
' preview, applies any document, form and conditions passed in from a home-screen shortcut, and
' then applies environment-variable selections. Paint handlers draw the header gradient and the
' right panel's dividers, and a shared helper builds rounded-rectangle paths.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports Font = System.Drawing.Font
Imports Point = System.Drawing.Point

#Disable Warning BC42105, BC42106, BC42353, BC42356, BC42358, BC42610, BC42640
Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class OutputHubForm
    Inherits EduXtraForm


    ' 같은 곳에서 다루는 문서들

    Private ReadOnly 목록 As New List(Of 문서)
    Private isLoading As Boolean = True
    ' 현재 탭(학부모 / 공식)
    Private _페이지 As String = "학부모"
    ' 홈화면 바로가기로 들어온 예약: 열면서 그 문서·양식을 바로 골라 미리 채운다
    Private _예약문서 As String = ""
    ''' <summary>
    ''' These shortcut fields only take effect when _예약문서 is non-empty, because OnShownOnce checks
    ''' that field before using the rest.
    ''' </summary>
    Private _예약양식 As String = ""
    Private _예약학년 As Integer = 0
    Private _예약반 As Integer = 0
    Private _예약학기 As String = ""
    Private _예약과목 As String = ""
    ' 교과 갈래 칸 고른 것: 과목 → "과목>갈래" 모음
    Private _갈래고른것 As New System.Collections.Generic.Dictionary(Of String, String)(System.StringComparer.OrdinalIgnoreCase)
    Private _고르기옮기는중 As Boolean = False
    Private _학부모용없음안내한코드 As String = ""
    Private Const 전과목표시 As String = "[전과목]"
    Private _진도체크본디 As Dictionary(Of Control, Integer) = Nothing
    Private Const 진도체크내림 As Integer = 74
    Private _조건칸높이 As Integer = 158
    Private _증배초안 As Dictionary(Of String, JeungBaeDoc.초안단원) = Nothing
    Private _증배초안열쇠 As String = ""
    Private _문서옵션갈래 As String = ""
    Private _진도학부모 As Boolean = False
    Private _디자인 As String = "pastel"
    Private _용지 As String = "A4"
    Private Const 옵션키 As String = "Software\EasyEdu2026\출력옵션"
    Private Const 얼개그리기 As Boolean = False
    Private _얼개열캐시 As New Dictionary(Of String, String())
    Private _크게보기요청 As Boolean = False
    ''' <summary>
    ''' Declared WithEvents so Handles clauses can bind to the timer once one is assigned; it starts
    ''' as Nothing.
    ''' </summary>
    Private WithEvents _그리기타이머 As Timer = Nothing
    Private _준비막대 As ProgressBar = Nothing
    Private _준비글 As Label = Nothing
    Private _준비시작 As DateTime = Date.MinValue
    Private WithEvents _준비타이머 As Timer = Nothing
    Private _힌트원래 As String = ""

    Private Const 줄나눔표 As String = "¶"

    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlHeader As Panel
    Friend WithEvents lblTitle As Label
    Friend WithEvents lblSub As Label
    Friend WithEvents pnlLeft As Panel
    Friend WithEvents lblDocCap As Label
    Friend WithEvents lstDoc As ListBox
    Friend WithEvents pnlRight As Panel
    Friend WithEvents lblCondCap As Label
    Friend WithEvents lblGrade As Label
    Friend WithEvents cboGrade As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblBan As Label
    Friend WithEvents cboBan As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblHakki As Label
    Friend WithEvents cboHakki As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblSubject As Label
    Friend WithEvents cboSubject As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblForm As Label
    Friend WithEvents cboForm As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblHint As Label
    Friend WithEvents btnPreview As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents btnBundle As Button
    Friend WithEvents btnAiForm As Button
    Friend WithEvents btnFormBox As Button
    Friend WithEvents btnHwpAsm As Button
    Friend WithEvents pnlFooter As Panel
    Friend WithEvents pnlPreview As Panel
    Friend WithEvents lblPreviewCap As Label

    Friend WithEvents pnl과목열 As FlowLayoutPanel
    Friend WithEvents lblFillCap As Label
    Friend WithEvents chk성취 As CheckBox
    Friend WithEvents chk평가 As CheckBox
    Friend WithEvents chk관련 As CheckBox

    ''' <summary>
    ''' Shared across every instance of the form and fixed at type load.
    ''' </summary>
    Private Shared ReadOnly 학부모용있는문서() As String =
        {"haksa", "jindo", "jindoall", "jindomonth", "jindoweek", "jindohak", "weeklyplan"}

    ''' <summary>
    ''' Shared cache that starts as Nothing, so any state it holds is shared by every open instance
    ''' of this form.
    ''' </summary>
    Private Shared _전담교사캐시 As List(Of String) = Nothing

    ''' <summary>
    ''' Each inner array pairs a design code at index 0 with its display label at index 1; the
    ''' default _디자인 value "pastel" is the first code in this list.
    ''' </summary>
    Private Shared ReadOnly 디자인목록()() As String =
        {New String() {"pastel", "파스텔 알림장"}, New String() {"animal", "동물 친구"}, New String() {"grid", "깔끔 모눈"}, New String() {"board", "칠판 분필"}}
    Private Shared ReadOnly 학사디자인목록()() As String =
        {New String() {"letter", "가정통신문"}, New String() {"cal", "한눈에 달력"}, New String() {"flow", "학기 흐름 띠"}, New String() {"table", "표 정갈형"}, New String() {"card", "카드 묶음"}}
    Private Shared ReadOnly 진도디자인목록()() As String =
        {New String() {"month", "월별 한 장"}, New String() {"wcard", "주별 카드"}, New String() {"flow", "단원 흐름표"}, New String() {"home", "가정 연계형"}, New String() {"letter", "가정통신문형"}}
    Private Shared ReadOnly 행사디자인목록()() As String =
        {New String() {"join", "참여 강조형"}, New String() {"mcard", "월별 카드형"}, New String() {"cal", "달력 위 행사형"}, New String() {"two", "두 줄 나란히형"}, New String() {"letter", "가정통신문형"}, New String() {"plain", "기본 표로"}}

    ''' <summary>
    ''' Friend Shared, so any code in the assembly can set it, and the setting applies to all
    ''' instances.
    ''' </summary>
    Friend Shared _조용히 As Boolean = False

    Public Sub New()
        InitializeComponent()
        ' Shown fires after the window is first displayed, so the selection and preview steps run
        ' against a laid-out form.
        AddHandler Me.Shown, AddressOf OnShownOnce
    End Sub
    Private Sub OnShownOnce(sender As Object, e As EventArgs)
        ' Detaching first keeps the handler one-shot even if a later step throws.
        RemoveHandler Me.Shown, AddressOf OnShownOnce
        ' Each step has its own Try, so one failing step does not stop the steps after it.
        Try
            RoundControl(btnPreview, 18)
            RoundControl(btnClose, 18)
        Catch
        End Try
        Try
            미리보기예약()
        Catch
        End Try

        ' 진단: 환경변수 EASYEDU_OUTMTX=1이면 창을 열면서 전체 진도 문서를 골라 둔다
        If Environment.GetEnvironmentVariable("EASYEDU_OUTMTX") = "1" Then
            Try : 문서골라두기("jindoall") : Catch : End Try
        End If

        ' 홈화면 바로가기: 들어온 예약(문서·양식)이 있으면 그 문서를 골라 미리 채운다
        If _예약문서 <> "" Then
            ' Order matters: the document is chosen first so its forms exist, then the form is
            ' chosen, and then the conditions are matched to that selection.
            Try
                문서골라두기(_예약문서)
                If _예약양식 <> "" Then 양식골라두기(_예약양식)
                예약조건맞추기()
            Catch
            End Try
        End If

        ' 진단/자동화: 문서 하나 골라두기 (환경변수 EASYEDU_OUTPICK=종류값)
        Dim 골라 = Environment.GetEnvironmentVariable("EASYEDU_OUTPICK")
        ' GetEnvironmentVariable returns Nothing for an unset variable, so the value is normalized
        ' to "" before comparing.
        If 골라 Is Nothing Then 골라 = ""
        If 골라 <> "" Then
            Try : 문서골라두기(골라) : Catch : End Try
        End If
        ' 진단: 한 번의 미리보기 호출로 처음부터 끝까지(화면 1~끝장) 확인
        If Environment.GetEnvironmentVariable("EASYEDU_PREVSWEEP") = "1" Then
            ' BeginInvoke posts the sweep to the message queue, so it runs after this Shown
            ' handler has returned.
            Try : BeginInvoke(New Action(AddressOf 미리보기전수확인)) : Catch : End Try
        End If

        ' 진단/자동화: "학부모용으로 출력" 체크 (환경변수 EASYEDU_OUTPARENT=1)
        ' → 학부모형 양식 출력 검증
        If Environment.GetEnvironmentVariable("EASYEDU_OUTPARENT") = "1" Then
            Try
                ' Finds the option checkbox by its Tag rather than its name; only the first match
                ' is checked.
                For Each 콘ElementV As Control In pnl문서옵션.Controls
                    Dim 체크 = TryCast(콘ElementV, CheckBox)
                    If 체크 IsNot Nothing AndAlso 체크.Tag IsNot Nothing AndAlso 체크.Tag.ToString() = "학부모용" Then
                        체크.Checked = True
                        Exit For
                    End If
                Next
            Catch
            End Try
        End If

        ' 진단/자동화: 문서별 옵션 디자인 칸에서 디자인 하나 고르기
        ' (환경변수 EASYEDU_OUTDESIGN=디자인부호, 예 board·pastel·month)
        Dim 디자인골라 = Environment.GetEnvironmentVariable("EASYEDU_OUTDESIGN")
        If 디자인골라 Is Nothing Then 디자인골라 = ""
        If 디자인골라 <> "" Then
            Try
                For Each 콘ElementD As Control In pnl문서옵션.Controls
                    Dim 버튼D = TryCast(콘ElementD, Button)
                    ' A design button is matched by Tag against the requested code and triggered
                    ' by calling its click handler directly with EventArgs.Empty.
                    If 버튼D IsNot Nothing AndAlso 버튼D.Tag IsNot Nothing AndAlso 버튼D.Tag.ToString() = 디자인골라 Then
                        디자인고름(버튼D, EventArgs.Empty)
                        Exit For
                    End If
                Next
            Catch
            End Try
        End If
    End Sub
    Private Sub pnlHeader_Paint(sender As Object, e As PaintEventArgs) Handles pnlHeader.Paint
        Dim r = pnlHeader.ClientRectangle
        ' A zero-size client area, such as when minimized, exits early because a gradient brush
        ' cannot be built over an empty rectangle.
        If r.Width <= 0 OrElse r.Height <= 0 Then Exit Sub
        ' Vertical gradient from the lighter blue at the top to the darker blue at the bottom,
        ' filling the whole header.
        Using lb = New LinearGradientBrush(r, Color.FromArgb(38, 106, 176), Color.FromArgb(18, 66, 126), LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(lb, r)
        End Using
        Using ln = New Pen(Color.FromArgb(86, 150, 210))
            ' One-pixel lighter line along the top edge, drawn after the fill so it stays visible.
            e.Graphics.DrawLine(ln, 0, 0, r.Width, 0)
        End Using
    End Sub
    Private Sub pnlRight_Paint(sender As Object, e As PaintEventArgs) Handles pnlRight.Paint
        Try
            Dim g = e.Graphics
            ' 오른쪽 칸 칼럼의 안쪽 줄(오른쪽 경계)
            Using lnE = New Pen(Color.FromArgb(221, 229, 236))
                ' Width - 1 is the last visible pixel column, so the border lands inside the
                ' panel.
                g.DrawLine(lnE, pnlRight.Width - 1, 0, pnlRight.Width - 1, pnlRight.Height)
            End Using
            ' 단계(구역) 사이 옅은 구분선
            Using lnD = New Pen(Color.FromArgb(236, 241, 246))
                ' Each divider sits 10 pixels above its section caption, so the lines follow the
                ' labels if the layout moves them.
                Dim 선들 = New Integer() {lblFillCap.Top - 10, lblShapeCap.Top - 10, lblPaperCap.Top - 10}
                For Each 선y In 선들
                    ' Dividers are inset from x = 26 to 34 pixels short of the right edge.
                    g.DrawLine(lnD, 26, 선y, pnlRight.Width - 34, 선y)
                Next
            End Using
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Builds a closed rounded rectangle and returns it to the caller, who owns the path and
    ''' disposes it.
    ''' </summary>
    Private Shared Function 둥근사각(r As Rectangle, rad As Integer) As GraphicsPath
        Dim p As New GraphicsPath()
        ' d is the corner diameter; for example, rad 18 gives 36 by 36 arc boxes, so the rectangle
        ' should be at least 36 wide and tall or the corners overlap.
        Dim d = rad * 2
        ' Arcs go clockwise from the top-left corner (start 180°), top-right (270°), bottom-right
        ' (0°) to bottom-left (90°), each sweeping 90°; GraphicsPath joins consecutive arcs with
        ' straight edges.
        p.AddArc(r.X, r.Y, d, d, 180, 90)
        p.AddArc(r.Right - d, r.Y, d, d, 270, 90)
        p.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
        p.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
        ' CloseFigure adds the final left edge back to the first arc.
        p.CloseFigure()
        Return p
    End Function

End Class
End Namespace

#Enable Warning BC42105, BC42106, BC42353, BC42356, BC42358, BC42610, BC42640

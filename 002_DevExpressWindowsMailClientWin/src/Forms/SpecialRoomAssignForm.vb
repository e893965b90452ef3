' Partial WinForms form whose code sets up a special-room assignment screen. The constructor reads
' city, school, school year and semester from AppSettings and normalises them. It then fills the
' semester and year combos under the isLoading flag, wires the FarPoint grid's edit and click
' events, lines up extra buttons to the right of btnLoad, and calls LoadAll last. 하루띠자리만들기 lazily
' builds a timetable button and a painted day panel under the help panel's visible content.
Imports System.Runtime.InteropServices
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Namespace Forms
Partial Public Class SpecialRoomAssignForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Fixed column and period counts for the assignment sheet; grid code that indexes cells relies
    ''' on these positions staying in step with the sheet layout.
    ''' </summary>
    Private Const COL_TIME As Integer = 0
    Private Const COL_ROOM As Integer = 1
    Private Const COL_MON As Integer = 2
    Private Const COL_HIDE As Integer = 7
    Private Const PERIODS As Integer = 8

    ' 시도·학교·학년도·학기는 전역 설정(AppSettings)에서 읽어온다.
    Private ReadOnly hiddenRooms As New HashSet(Of String)
    Private ReadOnly validBans As New HashSet(Of String)

    ' ---- EasyEdu 스타일 화면 팔레트 (파랑 테마 헤더/라벨) ----
    Private ReadOnly clrHeaderBg As Color = Color.FromArgb(47, 111, 180)
    Private ReadOnly clrLabelBg As Color = Color.FromArgb(230, 238, 248)
    Private ReadOnly clrGridLine As Color = Color.FromArgb(190, 205, 220)
    Private sido As String = ""
    Private schoolFull As String = ""
    Private tyear As String = AppSettings.gYear
    Private hakki As String = "1학기"
    Private isLoading As Boolean = True
    Private dirty As Boolean = False
    Private rooms As New List(Of Tuple(Of String, Integer))
    Private _btnSijeong As System.Windows.Forms.Button = Nothing
    Private _강조방 As String = ""
    ''' <summary>
    ''' Keyed by an integer, each entry stores two colours and a font, enough to restore a cell's
    ''' look after it is highlighted.
    ''' </summary>
    Private ReadOnly _강조원래 As New System.Collections.Generic.Dictionary(Of Integer, System.Tuple(Of System.Drawing.Color, System.Drawing.Color, System.Drawing.Font))
    Private pnlDay As System.Windows.Forms.Panel
    Private _띠방 As String = ""
    Private _띠요일 As Integer = 0
    Private components As System.ComponentModel.IContainer = Nothing

    Friend WithEvents btnHwp As System.Windows.Forms.Button
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents gridHost As System.Windows.Forms.Panel
    Friend WithEvents fpAssign As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpAssign_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents helpPanel As System.Windows.Forms.Panel
    Friend WithEvents helpLabel As System.Windows.Forms.Label
    Friend WithEvents helpExample As System.Windows.Forms.Label
    Friend WithEvents helpGreen As System.Windows.Forms.Label
    Friend WithEvents helpAfter As System.Windows.Forms.Label
    Friend WithEvents helpDupTitle As System.Windows.Forms.Label
    Friend WithEvents helpDupSwatch As System.Windows.Forms.Panel
    Friend WithEvents helpDupText As System.Windows.Forms.Label
    Friend WithEvents helpBusySwatch As System.Windows.Forms.Panel
    Friend WithEvents helpTimeSwatch As System.Windows.Forms.Panel
    Friend WithEvents helpTimeText As System.Windows.Forms.Label
    Friend WithEvents helpBusyText As System.Windows.Forms.Label
    Friend WithEvents helpFoot As System.Windows.Forms.Label
    Friend WithEvents cboYear As System.Windows.Forms.ComboBox
    Friend WithEvents lblYearCap As System.Windows.Forms.Label
    Friend WithEvents footerPanel As System.Windows.Forms.Panel
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnUndo As System.Windows.Forms.Button

    ''' <summary>
    ''' P/Invoke to the DWM window-attribute call: the attribute id and its value are passed with
    ''' the value's byte size, and it returns an HRESULT-style integer.
    ''' </summary>
    Private Declare Function DwmSetWindowAttribute Lib "dwmapi.dll" (hwnd As IntPtr, attr As Integer, ByRef attrValue As Integer, attrSize As Integer) As Integer

    Public Sub New()
        ' 이 호출은 디자이너에 필요합니다.
        InitializeComponent()

        Try
        Catch : End Try
        Try : Me.Icon = EduAppIcon.앱아이콘(32) : Catch : End Try

        ' 시도/학교는 EasyEdu 전역 설정(AppSettings)에서 읽어온다.
        sido = If(AppSettings.gCity, "")
        schoolFull = If(AppSettings.gSchool, "")
        ' The school name is forced to end with the elementary-school suffix, so the bare short
        ' name and the full name give the same string; an empty name stays empty.
        If schoolFull <> "" AndAlso Not schoolFull.EndsWith("초등학교") Then schoolFull &= "초등학교"
        ' 학년도·학기는 EasyEdu 전역 설정에서 읽어온다.
        tyear = AppSettings.gYear
        hakki = If(AppSettings.gHakki <> "", AppSettings.gHakki, "1학기")
        ' Any semester other than the two known values falls back to the first semester, so the
        ' combo index chosen below is always 0 or 1.
        If hakki <> "1학기" AndAlso hakki <> "2학기" Then hakki = "1학기"

        ' 콤보 초기화
        isLoading = True
        cboHakki.Items.Add("1학기")
        cboHakki.Items.Add("2학기")
        cboHakki.SelectedIndex = If(hakki = "2학기", 1, 0)
        Dim _curY As Integer
        ' If the stored year is not a number or is below 2000, the current calendar year is used
        ' instead. For a parsed year Y, the list below holds Y, Y-1 and Y-2 with the school-year
        ' suffix, and Y is selected.
        If Not Integer.TryParse(tyear, _curY) OrElse _curY < 2000 Then _curY = DateTime.Now.Year
        For _i As Integer = 0 To 2
            cboYear.Items.Add((_curY - _i).ToString() & "학년도")
        Next
        cboYear.SelectedIndex = 0
        isLoading = False

        ' EasyEdu 스타일 창 제목
        Try
            Me.Text = "특별실 전체 배정"
        Catch
        End Try

        ' 그리드 이벤트
        AddHandler fpAssign.EditModeOff, AddressOf OnAssignEdited
        AddHandler fpAssign.CellClick, AddressOf OnAssignCellClick
        AddHandler fpAssign.CellDoubleClick, AddressOf OnAssignCellDouble

        ' ── 한글 단추를 불러오기 단추 바로 오른쪽에 붙인다 ──
        Try
            ' Placing btnHwp relative to btnLoad.Right means btnLoad must already be laid out. Any
            ' styling or layout failure is swallowed, and the rest of construction goes on.
            EasyEduDesign.ApplyHwpButton(btnHwp, Nothing)
            ' 폼 상단(여백 12)에 맞춰 불러오기 단추와 한 줄로 맞춘다.
            btnHwp.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            btnHwp.Location = New Point(btnLoad.Right + 12, 12)
        Catch
        End Try

        ' ── '학급 시정표' 단추 ──
        Try
            ' The button takes its background from btnHwp's parent. If btnHwp has no parent, the
            ' NullReferenceException is caught and the button is never added.
            _btnSijeong = New Button() With {
                .Text = "학급 시정표",
                .Size = New Size(124, 36),
                .Anchor = AnchorStyles.Top Or AnchorStyles.Right,
                .BackColor = btnHwp.Parent.BackColor,
                .ForeColor = Color.White,
                .FlatStyle = FlatStyle.Flat,
                .Cursor = Cursors.Hand,
                .Font = New Font("맑은 고딕", 10, FontStyle.Bold),
                .TextAlign = ContentAlignment.MiddleCenter}
            With _btnSijeong
                .FlatAppearance.BorderSize = 1
                .FlatAppearance.BorderColor = Color.FromArgb(150, 190, 226)
                .FlatAppearance.MouseOverBackColor = Color.FromArgb(28, 102, 164)
                ' btnHwp 오른쪽에 배치
                .Location = New Point(btnHwp.Right + 12, 12)
                AddHandler .Click, AddressOf ShowTimetableSafe
                btnHwp.Parent.Controls.Add(_btnSijeong)
                _btnSijeong.BringToFront()
            End With
        Catch
        End Try

        ' Loading runs only after the settings are read and all grid handlers are attached, so
        ' edits made during the load reach those handlers.
        LoadAll()
    End Sub
    ' ======================= 1) 하루띠 자리 잡기 =======================
    Private Sub 하루띠자리만들기()
        Try
            ' 이미 만들어져 있으면 그냥 둔다
            If pnlDay IsNot Nothing Then Exit Sub
            ' 보이는 컨트롤 가운데 가장 아래 위치를 찾는다
            Dim y As Integer = 12
            For Each c As System.Windows.Forms.Control In helpPanel.Controls
                ' Hidden controls are ignored. If no visible control lies lower than 12 pixels,
                ' the layout starts at y = 12.
                If c.Visible AndAlso c.Bottom > y Then y = c.Bottom
            Next
            y += 12 ' 설명 내용 아래에 여유 칸을 둔다
            ' 시정표를 여는 한 줄 단추
            Dim btn As New System.Windows.Forms.Button()
            btn.Text = "학급·학년 시정표 열기  ▸"
            btn.Location = New System.Drawing.Point(12, y)
            ' The 12-pixel left margin plus this width leaves 14 pixels on the right, and the
            ' right anchor keeps that gap when the panel resizes.
            btn.Size = New System.Drawing.Size(helpPanel.Width - 26, 32)
            btn.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
            btn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            btn.BackColor = System.Drawing.Color.FromArgb(238, 245, 252)
            btn.ForeColor = System.Drawing.Color.FromArgb(28, 79, 128)
            btn.Cursor = System.Windows.Forms.Cursors.Hand
            btn.Font = New System.Drawing.Font("맑은 고딕", 9.5F, System.Drawing.FontStyle.Bold)
            btn.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            btn.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(180, 205, 230)
            AddHandler btn.Click, AddressOf ShowTimetableGuarded
            helpPanel.Controls.Add(btn)
            y = btn.Bottom + 12

            pnlDay = New System.Windows.Forms.Panel()
            pnlDay.Name = "pnlDay"
            pnlDay.Location = New System.Drawing.Point(12, y)
            ' The height fills the space left below the button minus 14 pixels, but never drops
            ' under 120. For example, a panel 500 tall with y = 300 gives 186, while y = 420 gives
            ' 120 even though the panel then runs past the bottom.
            pnlDay.Size = New System.Drawing.Size(helpPanel.Width - 26, System.Math.Max(120, helpPanel.Height - y - 14))
            pnlDay.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
            pnlDay.BackColor = System.Drawing.Color.White
            ' The panel holds no child controls; all of its content comes from this paint handler,
            ' and the four-way anchor stretches it with helpPanel.
            AddHandler pnlDay.Paint, AddressOf 하루띠그리기
            helpPanel.Controls.Add(pnlDay)
        Catch
        End Try
    End Sub

End Class
End Namespace

' Part of a form for editing how related areas map to subjects for one grade and school year. The
' constructor builds the window step by step and logs each step to StartupTimer. It reads the
' grade (thak) and year from AppSettings and makes sure a local master list exists, pulling it
' from the web first if the list is empty. The fields hold lookup tables for subject labels, fixed
' column positions for two grids, colors and fonts, and flags such as _suspendLoad and
' _suspendCombo that event handlers can check to skip work while the form fills its own controls.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class RelatedAreaMapperForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Stays 1 unless AppSettings.gHaknyun lies between 1 and 6; the constructor replaces any other
    ''' value, such as 0 or 7, with 1.
    ''' </summary>
    Private thak As Integer = 1
    Private tyear As String = AppSettings.gYear
    Private _selectedAreaName As String = ""
    Private _subjectCodeMap As New Dictionary(Of String, String)()
    ''' <summary>
    ''' Starts True and becomes False only as the last step of a constructor that ran without an
    ''' exception, so a failed setup leaves it True.
    ''' </summary>
    Private _suspendLoad As Boolean = True
    Private _dirtyCurri As Boolean = False
    Private _suspendCombo As Boolean = False  ' 0.22.3: 콤보 자동채움 시 handler 무력화용

    ' 과목 라벨 (2022 개정 교육과정 단위학교)
    Private ReadOnly codes12() As String = {"국", "수", "통", "종", "학", "자", "동", "진"}
    ''' <summary>
    ''' codes34 holds every label in codes12 plus seven more; codes56 is codes34 with 실 added,
    ''' giving 16 labels.
    ''' </summary>
    Private ReadOnly codes34() As String = {"국", "사", "도", "수", "과", "체", "음", "미", "영", "통", "종", "학", "자", "동", "진"}
    Private ReadOnly codes56() As String = {"국", "사", "도", "수", "과", "실", "체", "음", "미", "영", "통", "종", "학", "자", "동", "진"}

    ''' <summary>
    ''' Has exactly one entry for each of the 16 labels in codes56, so every label in the three
    ''' arrays resolves to a full subject name.
    ''' </summary>
    Private ReadOnly subjectNames As New Dictionary(Of String, String)() From {
        {"국", "국어"}, {"사", "사회"}, {"도", "도덕"}, {"수", "수학"}, {"과", "과학"},
        {"실", "실과"}, {"체", "체육"}, {"음", "음악"}, {"미", "미술"}, {"영", "영어"},
        {"통", "통합교과"}, {"종", "창체"}, {"자", "자율"}, {"동", "동아리"},
        {"진", "진로"}, {"학", "학교자율(학)"}
    }

    ' ── 인덱스 ───────────────────────────────────────────
    Private Const CH_SUN As Integer = 0
    ''' <summary>
    ''' The CH_ constants cover positions 0 through 19 with no gaps, including ColumnMajorUnit at
    ''' 17.
    ''' </summary>
    Private Const CH_HAKKI As Integer = 1
    Private Const CH_AREA As Integer = 2
    Private Const CH_DATE As Integer = 3
    Private Const CH_SUBJ As Integer = 4
    Private Const CH_UNIT As Integer = 5
    Private Const CH_CHASI As Integer = 6
    Private Const CH_TOPIC As Integer = 7
    Private Const CH_R1 As Integer = 8
    Private Const CH_R2 As Integer = 9
    Private Const CH_R3 As Integer = 10
    Private Const CH_SISU As Integer = 11
    Private Const CH_ID As Integer = 12
    Private Const CH_SRC As Integer = 13
    Private Const CH_ACH As Integer = 14
    Private Const CH_ACT As Integer = 15
    Private Const CH_CODE As Integer = 16
    Private Const ColumnMajorUnit As Integer = 17
    Private Const CH_PAGE As Integer = 18
    ' 0.21.23: 관리자 메모 열
    Private Const CH_MEMO As Integer = 19

    ''' <summary>
    ''' The AD_ set is a separate numbering from 0 to 16 and orders its fields differently from CH_;
    ''' for example, the date is AD_DATE = 2 but CH_DATE = 3.
    ''' </summary>
    Private Const AD_SUN As Integer = 0
    Private Const AD_ADDED As Integer = 1
    Private Const AD_DATE As Integer = 2
    Private Const AD_SUBJ As Integer = 3
    Private Const AD_BIG As Integer = 4
    Private Const AD_UNIT As Integer = 5
    Private Const AD_CHASI As Integer = 6
    Private Const AD_TOPIC As Integer = 7
    Private Const AD_PAGE As Integer = 8
    Private Const AD_ACH As Integer = 9
    Private Const AD_R1 As Integer = 10
    Private Const AD_R2 As Integer = 11
    Private Const AD_R3 As Integer = 12
    Private Const AD_HAKKI As Integer = 13
    Private Const AD_SISU As Integer = 14
    Private Const AD_ID As Integer = 15
    Private Const AD_SRC As Integer = 16

    ''' <summary>
    ''' Uses ordinal comparison, so keys match only on identical characters, with no case or culture
    ''' folding.
    ''' </summary>
    Private _areaBuho As New Dictionary(Of String, String)(StringComparer.Ordinal)

    Private _syncingSel As Boolean = False
    Private ReadOnly clrBlue As Color = Color.FromArgb(47, 111, 180)
    ''' <summary>
    ''' Both header colors are the same RGB value (47, 111, 180).
    ''' </summary>
    Private ReadOnly clrDarkHeader As Color = Color.FromArgb(47, 111, 180)
    Private ReadOnly clrRowAlt As Color = Color.White
    Private ReadOnly clrHighlight As Color = Color.FromArgb(243, 243, 245)
    Private ReadOnly clrSumBg As Color = Color.FromArgb(240, 240, 242)
    Private ReadOnly fontEmphKijun As New Font("맑은 고딕", 10.5F, FontStyle.Bold)
    Private ReadOnly fontSelRow As New Font("맑은 고딕", 10.5F, FontStyle.Bold)
    Private ReadOnly clrSelText As Color = Color.FromArgb(15, 60, 120)
    Private Const MASTER_ROW_H As Integer = 26
    ''' <summary>
    ''' A selected master row is 12 pixels taller than a normal row (38 versus 26).
    ''' </summary>
    Private Const MASTER_SEL_ROW_H As Integer = 38
    ''' <summary>
    ''' Starts at -1, which is not a valid row index.
    ''' </summary>
    Private _selMasterRow As Integer = -1

    Private ReadOnly clrBigoPlus As Color = Color.FromArgb(192, 0, 0)
    Private ReadOnly clrBigoMinus As Color = Color.FromArgb(33, 100, 180)
    Private ReadOnly clrBigoZero As Color = Color.Black
    Private ReadOnly fontBigo As New Font("맑은 고딕", 10.5F, FontStyle.Bold)

    Friend VerifySilent As Boolean = False

    Private ReadOnly ss9Dir As String = System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료")
    ''' <summary>
    ''' Points to a key under HKEY_CURRENT_USER, built from AppSettings.RegRoot with FormSettings
    ''' appended.
    ''' </summary>
    Private ReadOnly REG_KEY As String = "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings"

    ' 0.22.25: 다른학교샘플 사이클 제거. 옹고집 복사 버튼 미사용 → 노출 봉쇄.
    Private Const 다른학교샘플보임 As Boolean = False

    Public Sub New()
        StartupTimer.Reset("055 관련영역편집")
        StartupTimer.Log("055 관련영역편집", "시작")

        Try
            InitializeComponent()
            StartupTimer.Log("055 관련영역편집", "InitializeComponent")
        Catch ex As Exception
            EduMsg.Show("InitializeComponent error: " & ex.Message & Environment.NewLine & ex.ToString())
            ' Leaves the constructor before any other setup, so the form opens with only its
            ' designer state and _suspendLoad still True.
            Return
        End Try

        ' Always hides the button, whatever the 다른학교샘플보임 constant says; a failure here is ignored.
        Try : btnOtherSample.Visible = False : Catch : End Try

        RestoreFormBounds()

        Try
            Try
                ' Looks for the first embedded resource whose name ends in EasyEdu.ico and uses it
                ' as the window icon; if it is not found or cannot be loaded, the default icon
                ' stays.
                Dim asm = System.Reflection.Assembly.GetExecutingAssembly()
                Dim names = asm.GetManifestResourceNames()
                Dim i = 0
                Do While i < names.Length
                    Dim nm = names(i)
                    If nm.EndsWith("EasyEdu.ico") Then
                        Using s = asm.GetManifestResourceStream(nm)
                            Me.Icon = New System.Drawing.Icon(s)
                        End Using
                        Exit Do
                    End If
                    i = i + 1
                Loop
            Catch
            End Try

            thak = AppSettings.gHaknyun
            If thak < 1 OrElse thak > 6 Then thak = 1
            tyear = AppSettings.gYear
            If tyear = "" Then tyear = AppSettings.gYear
            ' Opens the database at the base path only when no path is set yet; an error while
            ' opening is swallowed, and later steps run anyway.
            If EasyEduDb.DbPath = "" Then
                Try
                    EasyEduDb.Initialize(AppSettings.GetBasePath())
                Catch
                End Try
            End If
            Try
                ' With an empty local list, the web fetch runs synchronously so data is present
                ' before setup continues; otherwise the refresh runs on a background thread and
                ' does not hold up startup.
                If RelatedAreaService.GetMasterList(thak).Rows.Count = 0 Then
                    RelatedAreaService.EnsureMasterFromWeb(thak)
                    StartupTimer.Log("055 관련영역편집", "웹 정본 당김(빈 로컬)")
                Else
                    ' 0.22.25: 기동 경로에서 웹 다운 포함 전건 free 순환을 백그라운드로 —
                    ' 빈 로컬이 아니면 기동을 막지 않는다(가져오기 dp_305 묶음 패턴).
                    Dim th As New System.Threading.Thread(Sub()
                                                              Try
                                                                  ' Reads thak when the thread runs, not when it was
                                                                  ' started; any exception is discarded.
                                                                  RelatedAreaService.EnsureMasterFromWeb(thak)
                                                              Catch
                                                              End Try
                                                          End Sub)
                    ' As a background thread, it does not keep the process alive after the last
                    ' form closes.
                    th.IsBackground = True
                    th.Start()
                End If
            Catch
            End Try
            ' Builds the subtitle from the year, the grade, the class display text from
            ' AppSettings.반표시(), and the city and school names.
            headerSubLabel.Text = tyear & "년  " & CStr(thak) & "학년 " & AppSettings.반표시() & "  |  " & AppSettings.gCity & " " & AppSettings.gSchool
            EasyEduDesign.ApplyHwpButton(btnHwp, Nothing)

            cboHakki.Items.Clear()
            cboHakki.Items.AddRange(New Object() {"전체", "1학기", "2학기"})
            ' Index 0 selects 전체, meaning both semesters.
            cboHakki.SelectedIndex = 0
            StartupTimer.Log("055 관련영역편집", "머리글·학기 콤보")

            BuildSubjectCombo()
            StartupTimer.Log("055 관련영역편집", "과목 콤보")

            InitF1()
            StartupTimer.Log("055 관련영역편집", "표1 준비(InitF1)")
            InitChu()
            StartupTimer.Log("055 관련영역편집", "추천표 준비(InitChu)")

            InitAddPanel()
            StartupTimer.Log("055 관련영역편집", "수동추가 칸")

            ' Starts with the lower-right panel hidden.
            splitRight.Panel2Collapsed = True

            AddHandler headerPanel.Paint, AddressOf HeaderPanel_Paint
            AddHandler headerPanel.Resize, Sub(ss, ee) RedrawHeader()
            ' Gives each listed button rounded corners with radius 8.
            For Each bt In New Control() {btnClear, btnAutoAdd, btnManualAdd, btnDelete, btnHwpEdit, btnHwpSisu, btnSave, btnRefresh, btnSearch, btnAddPanelClose, btnOpenMaster, btnOpenEdu, btnOtherSample, btnUnsetFix}
                RoundControl(bt, 8)
            Next
            ' KeyPreview lets the form's KeyDown handler see Escape before the focused control
            ' does, so Escape closes the form from any field.
            KeyPreview = True
            AddHandler Me.KeyDown, Sub(ss, ee)
                                       If ee.KeyCode = Keys.Escape Then Me.Close()
                                   End Sub

            _suspendLoad = False
            StartupTimer.Log("055 관련영역편집", "단추 다듬기")
            StartupTimer.Log("055 관련영역편집", "── 창 준비 끝(자료는 뒤에서)")
        Catch ex As Exception
            EduMsg.Show("Constructor error: " & ex.Message & Environment.NewLine & ex.ToString())
        End Try
    End Sub

    Private _firstLoadStarted As Boolean = False
    Private _chuSpanAnchors As New List(Of Integer)()
    Private _chuView As New List(Of DataRow)()
    Private _chuRenderArea As String = ""
    Private _chuDupCount As Integer = 0
    Private _addPanelTotal As Integer = 0
    Private _addPanelMapped As Integer = 0

    Private components As System.ComponentModel.IContainer = Nothing

End Class
End Namespace

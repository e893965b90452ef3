''' <summary>
''' LanleNix 통합 색상/폰트/크기 상수 모듈.
''' 전 화면에서 동일한 값을 참조하여 UI 일관성을 유지합니다.
''' </summary>
Public Module LanleNixColors

    ' —— 크기 ——
    Public Const HeaderHeight As Integer = 62
    ''' <summary>
    ''' Const values are copied into each caller when it compiles, so a changed value takes effect
    ''' only after the code that uses it is rebuilt.
    ''' </summary>
    Public Const FilterHeight As Integer = 50
    Public Const ToolbarHeight As Integer = 44
    Public Const FooterHeight As Integer = 30
    Public Const RowHeight As Integer = 52
    ''' <summary>
    ''' Eight units taller than RowHeight (60 against 52).
    ''' </summary>
    Public Const RowHeightJeondam As Integer = 60
    Public Const HwpBtnSize As Integer = 46

    ' —— 색상 ——
    Public ReadOnly HeaderBg As Color = Color.FromArgb(47, 111, 180)
    ''' <summary>
    ''' ReadOnly only stops the field from being reassigned. Several colors hold identical values:
    ''' HeaderBg, BtnBlue, Primary and GridHeaderBg are all (47, 111, 180). Each is still a separate
    ''' field, so changing one leaves the others unchanged.
    ''' </summary>
    Public ReadOnly PrimaryDeep As Color = Color.FromArgb(29, 78, 134)
    Public ReadOnly Accent As Color = Color.FromArgb(232, 131, 12)
    Public ReadOnly FilterBg As Color = Color.FromArgb(240, 245, 252)
    Public ReadOnly ToolbarBg As Color = Color.FromArgb(230, 238, 248)
    Public ReadOnly FooterBg As Color = Color.FromArgb(45, 55, 72)
    Public ReadOnly FooterText As Color = Color.FromArgb(180, 195, 215)
    Public ReadOnly BtnBlue As Color = Color.FromArgb(47, 111, 180)
    Public ReadOnly BtnGreen As Color = Color.FromArgb(92, 184, 92)
    Public ReadOnly BtnRed As Color = Color.FromArgb(220, 80, 80)
    Public ReadOnly BtnGold As Color = Color.FromArgb(228, 183, 105)
    Public ReadOnly HwpText As Color = Color.FromArgb(41, 171, 226)
    Public ReadOnly Primary As Color = Color.FromArgb(47, 111, 180)
    Public ReadOnly PrimaryAccent As Color = Color.FromArgb(61, 130, 196)
    Public ReadOnly PrimaryLight As Color = Color.FromArgb(232, 240, 249)
    Public ReadOnly AltRow As Color = Color.FromArgb(245, 249, 253)
    Public ReadOnly GridHeaderBg As Color = Color.FromArgb(47, 111, 180)
    Public ReadOnly GridHeaderSkyBg As Color = Color.FromArgb(201, 224, 240)
    Public ReadOnly GridHeaderSkyFg As Color = Color.FromArgb(28, 62, 104)
    Public ReadOnly GridLine As Color = Color.FromArgb(190, 205, 220)
    Public ReadOnly GridGrayArea As Color = Color.FromArgb(245, 248, 252)
    Public ReadOnly GridLabelBg As Color = Color.FromArgb(230, 238, 248)
    ''' <summary>
    ''' Same RGB as FooterBg, but kept as its own field.
    ''' </summary>
    Public ReadOnly CellText As Color = Color.FromArgb(45, 55, 72)
    Public ReadOnly LabelText As Color = Color.FromArgb(80, 100, 130)
    Public ReadOnly SpreadBorder As Color = Color.FromArgb(80, 160, 215)
    Public ReadOnly Dark As Color = Color.FromArgb(50, 50, 55)
    Public ReadOnly DarkAccent As Color = Color.FromArgb(80, 80, 88)
    Public ReadOnly Body As Color = Color.FromArgb(245, 248, 252)
    Public ReadOnly Text As Color = Color.FromArgb(40, 50, 65)
    Public ReadOnly TextLabel As Color = Color.FromArgb(60, 70, 80)
    Public ReadOnly TextMeta As Color = Color.FromArgb(200, 200, 210)
    Public ReadOnly Gold As Color = Color.FromArgb(228, 183, 105)
    Public ReadOnly Danger As Color = Color.FromArgb(200, 80, 80)

    ' —— 주간표(WEEK) 달력 색상 ——
    Public ReadOnly HolidayLight As Color = Color.FromArgb(255, 235, 235)
    ''' <summary>
    ''' Each calendar category pairs a pale background field with a darker text field of a matching
    ''' hue.
    ''' </summary>
    Public ReadOnly HolidayText As Color = Color.FromArgb(180, 40, 40)
    Public ReadOnly VacationLight As Color = Color.FromArgb(250, 250, 235)
    Public ReadOnly VacationText As Color = Color.FromArgb(140, 110, 30)
    Public ReadOnly YearDaysLight As Color = Color.FromArgb(255, 245, 230)
    Public ReadOnly YearDaysText As Color = Color.FromArgb(192, 100, 0)
    Public ReadOnly StudyDayLight As Color = Color.FromArgb(230, 242, 255) ' 학사일정 배경 - 연한 파랑

    ' —— 편차리포트 전용 ——
    Public ReadOnly DiffOver As Color = Color.FromArgb(217, 70, 70)
    Public ReadOnly DiffUnder As Color = Color.FromArgb(60, 130, 200)

    ' —— 폰트 ——
    Public ReadOnly FontTitle As New Font("맑은 고딕", 16, FontStyle.Bold)
    ''' <summary>
    ''' Each Font object is created once and shared by every screen that reads it. A caller that
    ''' disposes one leaves it unusable for all other users.
    ''' </summary>
    Public ReadOnly FontHeader As New Font("맑은 고딕", 10, FontStyle.Bold)
    Public ReadOnly FontData As New Font("맑은 고딕", 10)
    Public ReadOnly FontBtn As New Font("맑은 고딕", 9, FontStyle.Bold)
    Public ReadOnly FontHwp As New Font("맑은 고딕", 7, FontStyle.Bold)
    ''' <summary>
    ''' The F suffix makes 8.5 a Single, the type the Font size parameter takes.
    ''' </summary>
    Public ReadOnly FontFooter As New Font("맑은 고딕", 8.5F)
    Public ReadOnly FontFilter As New Font("맑은 고딕", 9, FontStyle.Bold)

    ' —— 하위호환용 ——
    Public ReadOnly REG_KEY As String = "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings"

    ''' <summary>
    ''' Packs HeaderBg into an Integer laid out as 0x00BBGGRR, the Win32 COLORREF byte order, and
    ''' drops alpha. For (47, 111, 180) this gives (180&lt;&lt;16) + (111&lt;&lt;8) + 47 = 11824943,
    ''' or 0xB46F2F.
    ''' </summary>
    ReadOnly Property HeaderCaptionRef As Integer
        Get
            ' Each byte is widened with CInt before shifting. Visual Basic masks a Byte shift
            ' count to its low three bits, so a Byte shifted by 16 would not move at all.
            Return (CInt(HeaderBg.B) << 16) Or (CInt(HeaderBg.G) << 8) Or HeaderBg.R
        End Get
    End Property

End Module

' Declares the state of a partial form class built on EduXtraForm: the spreadsheet layout
' constants, cached lookup tables, snapshots of control fonts, positions and sizes, view and
' toggle buttons, and the controls declared WithEvents. It holds fields only, so every value here
' starts at Nothing, False or zero until set elsewhere in the class.
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports EasyEdu2027.EduModels.teacherDataSet1


Namespace Forms


    Partial Public Class YearTimetableForm
        Inherits EduXtraForm

        Private eventEditForm As Form
        ''' <summary>
        ''' COL_FROZEN and COL_MON are both 8, so the first day block starts right after the frozen
        ''' columns.
        ''' </summary>
        Private Const COL_FROZEN = 8
        Private Const ROW_FROZEN As Integer = 2
        Private Const MAX_PERIODS As Integer = 10
        Private Const PERIODS_PER_DAY As Integer = 10
        Private Const COL_MON = 8
        ''' <summary>
        ''' Day blocks step by PERIODS_PER_DAY: 8 + 10 = 18 for COL_TUE, and 18 + 10 = 28 for
        ''' COL_WED.
        ''' </summary>
        Private Const COL_TUE = 18
        Private Const COL_WED = 28
        ''' <summary>
        ''' With 6 days of 10 periods each starting at column 8, the day blocks cover columns 8
        ''' through 67.
        ''' </summary>
        Private Const DAY_COUNT = 6
        ''' <summary>
        ''' These indices run 0 to 10 without gaps, then jump to 14 and 18; no constant here names
        ''' 11–13 or 15–17.
        ''' </summary>
        Private Const CW_국 = 0
        Private Const CW_사 = 1
        Private Const CW_도 = 2
        Private Const CW_수 = 3
        Private Const CW_과 = 4
        Private Const CW_실 = 5
        Private Const CW_체 = 6
        Private Const CW_음 = 7
        Private Const CW_미 = 8
        Private Const CW_영 = 9
        Private Const CW_바 = 10
        Private Const CW_자 = 14
        Private Const CW_계 = 18
        Private Const COL_WEEKLY_MAX As Integer = 21

        Private dualPartner As Form
        ''' <summary>
        ''' Keeping the delegate in a field lets the same instance be passed to RemoveHandler, which
        ''' only detaches a handler equal to the one that was added.
        ''' </summary>
        Private dualPartnerClosedHandler As FormClosedEventHandler
        Private palettePanel As Panel
        Private lastSelections As FarPoint.Win.Spread.Model.CellRange()
        Private _겹침목록 As List(Of Modules.Hangsa.HangsaBigyoConflict.겹침)
        Private _학년과목글자캐시 As HashSet(Of String)

        ''' <summary>
        ''' Nullable, so Nothing is a third state apart from True and False.
        ''' </summary>
        Private _전담갱신답 As Boolean?

        Private _roomMap As Dictionary(Of String, String)
        Private _배정특별실 As Dictionary(Of String, String)

        Private _전담칸캐시 As Dictionary(Of String, Tuple(Of String, String, String))

        Private _마지막우클릭메뉴 As ContextMenuStrip
        Private _etcHintItem As ToolStripMenuItem

        Private _basicTT1 As String(,)
        Private _basicTT2 As String(,)
        Private _시수보루타이머 As Timer

        Private Const BAND_H_CLOSED As Integer = 47
        ''' <summary>
        ''' Each prefix (_hl, _hi, _hwp) pairs a location with a size, and the first two also keep a
        ''' font.
        ''' </summary>
        Private _hlFont As Font
        Private _hlLoc As Point
        Private _hlSize As Size
        Private _hiFont As Font
        Private _hiLoc As Point
        Private _hiSize As Size
        Private _hwpLoc As Point
        Private _hwpSize As Size
        Private _끌기칩 As Label
        ''' <summary>
        ''' Nullable like _전담갱신답, so Nothing is kept apart from False.
        ''' </summary>
        Private _시험Ctrl As Boolean?
        Private Const 되살리기최대 As Integer = 30
        Private btnHoursToggle As Button
        Private sisupyoFeeder As SisupyoForm
        Private _sisuWheelBlocker As SisuWheelBlocker
        Private toolPanel As Panel
        Private yearCalForm As HangsaCalendarForm
        Private _rowVisSnapshot As Dictionary(Of Integer, Boolean)

        Private weeklyCardsPanel As Panel
        Private btnCalToggle As Button
        Private btnWeekView As Button
        Private btnMonthAll As Button
        Private multiHost As MvPanel
        Private btnViewDay As Button, btnViewWeek As Button
        Private btnViewMonth As Button, btnViewYear As Button
        Private btnSettings As Button
        Private settingsPanel As Panel
        Private Const MvMaxWidth As Integer = 1500
        Private Const SNAP_MAX As Integer = 10
        Private restoreSnapFiles As List(Of String)
        Private preRestoreDisplay As List(Of CellShot)
        Private btnBigoRefill As Button
        Private sisuAdjustForm As SiganpyoAdjustForm
        Private _말제약 As Modules.YearTime.AiTalk.알아들은것
        Private Const CURVE_TAIL_WEEKS As Integer = 3
        Private Const CURVE_TAIL_STEP As Integer = 1
        ''' <summary>
        ''' AIFIT_MIN_DEFAULT of 3 lies inside the range from AIFIT_MIN_LO (2) to AIFIT_MIN_HI (7).
        ''' </summary>
        Private Const AIFIT_MIN_LO As Integer = 2
        Private Const AIFIT_MIN_HI As Integer = 7
        Private Const AIFIT_MIN_DEFAULT As Integer = 3

        ''' <summary>
        ''' Required designer variable.
        ''' </summary>
        Private components As System.ComponentModel.IContainer

        ''' <summary>
        ''' WithEvents lets Handles clauses bind to these controls, and assigning a new object to a
        ''' field moves those handlers to that object.
        ''' </summary>
        Friend WithEvents btnClose As Button
        Friend WithEvents lblEditHint As Label
        Friend WithEvents lblRefHint As Label
        Friend WithEvents footerPanel As Panel
        Friend WithEvents infoLabel As Label
        Friend WithEvents lblJeondamHours As Label
        Friend WithEvents lblBigyoHours As Label

        Friend WithEvents fpSaved As FarPoint.Win.Spread.FpSpread

        Friend WithEvents pnlHoursSummary As Panel
        Friend WithEvents fp1_Sheet1 As FarPoint.Win.Spread.SheetView

    End Class
End Namespace

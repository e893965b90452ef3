' Holds the state of an editing form derived from EduXtraForm: button maps for subject tabs and
' for assembly and semester-assembly choices, per-code lookup caches, undo position, zoom limits,
' the drag, collapse and hide flags of a floating tool window, and two Win32 entry points for
' window messages and child-window enumeration. The fields carry nothing between instances, so
' every value starts at its initializer or at the type default.
Imports System.Runtime.InteropServices

Namespace Forms
Partial Public Class EduCurriculumEditForm
    Inherits EduXtraForm

    Private relAreaForm As RelatedAreaStatusForm
    Private ReadOnly basePath As String
    Private activeSubjectBtn As DevExpress.XtraEditors.SimpleButton
    ''' <summary>
    ''' The dictionaries and sets here have no New initializer, so each stays Nothing until code
    ''' assigns it and must be created before the first lookup.
    ''' </summary>
    Private allTabButtons As Dictionary(Of String, DevExpress.XtraEditors.SimpleButton)
    Private _사용기타 As HashSet(Of String)
    Private cachedMasterByCode As Dictionary(Of String, List(Of String))
    Private cachedSchoolByCode As Dictionary(Of String, String)
    Private cachedAvailByCode As Dictionary(Of String, HashSet(Of String))

    ''' <summary>
    ''' WM_SETREDRAW is the standard Win32 message that turns a window's repainting off (wParam
    ''' zero) or back on (wParam nonzero). It is sent through the SendMessage declaration below.
    ''' </summary>
    Private Const WM_SETREDRAW As Integer = 11
    Private _redrawDepth As Integer

    Private viewOnlyRows As DataTable
    Private viewOnlyOpener As EduCurriculumEditForm
    Private _마우스필터 As 마우스추적필터
    ''' <summary>
    ''' Created empty here, so membership checks work before anything is added. Adding a code that
    ''' is already present leaves the set unchanged.
    ''' </summary>
    Private _lockedCodes As New HashSet(Of String)
    Private johoeLabel As Label
    Private _assemblyButtons As Dictionary(Of String, DevExpress.XtraEditors.SimpleButton)
    Private currentJohoe As String
    Private hakJohoeLabel As Label
    Private _semesterAssemblyButtons As Dictionary(Of String, DevExpress.XtraEditors.SimpleButton)
    Private currentHakJohoe As String
    Private johoeSpacer As Label

    ''' <summary>
    ''' Column indices in ascending order, 20 in all, with gaps: 21, 23, 26, 29, 33, 35 and 37 are
    ''' absent. Because the array is ReadOnly, the field cannot be pointed at another array, but its
    ''' elements can still be changed.
    ''' </summary>
    Private ReadOnly dataCols As Integer() = {20, 22, 24, 25, 27, 28, 30, 31, 32, 34, 36, 38, 39, 40, 41, 42, 43, 44, 45, 46}
    ''' <summary>
    ''' Eighteen indices: 0 through 13 without a break, then 15, 24, 25 and 35.
    ''' </summary>
    Private ReadOnly changcheDataCols As Integer() = {0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 15, 24, 25, 35}

    Private _blockRowSilent As Boolean
    Private _blockRowLastMsg As String
    Private _ctxRowMenu As ContextMenuStrip
    Private _miInsert As ToolStripMenuItem
    Private _miInsertDown As ToolStripMenuItem
    Private _miDelete As ToolStripMenuItem
    Private _알림타이머 As System.Windows.Forms.Timer
    Private _알림원문 As String

    Private undoIndex As Integer
    Private undoFolder As String

    Private _cellChangedSinceSnap As Boolean

    Private _flickerSw As System.Diagnostics.Stopwatch
    Private Const BIGO_MIRROR As Integer = 49

    Private stretchOrigW As New Dictionary(Of Integer, Single)
    Private _lastResizeW As Integer
    ''' <summary>
    ''' The zoom bounds enclose 1.0, so the allowed range runs from 60% to 160% of normal size.
    ''' </summary>
    Private Const ZOOM_MIN As Single = 0.6F
    Private Const ZOOM_MAX As Single = 1.6F

    Private Const Vb6Scale As Single = 1.5F

    Private _autoFillStarted As Boolean
    Private _entryGuardDone As Boolean
    Private _flickerDriveDone As Boolean
    Private toolForm As Form
    Private toolFlow As FlowLayoutPanel
    Private toolCaption As Label
    Private toolDragging As Boolean
    Private toolDragOffset As Point
    Private toolUserMoved As Boolean
    Private btn관련영역편집 As DevExpress.XtraEditors.SimpleButton
    Private coreBar As Panel
    Private btn출력 As DevExpress.XtraEditors.SimpleButton
    Private topFlowBar As FlowLayoutPanel
    Private _바재배치중 As Boolean
    Private toolCollapsed As Boolean
    Private toolHidden As Boolean
    Private toolExpandedHeight As Integer
    Private restoreInHeader As Boolean
    ''' <summary>
    ''' Uses the full-path form in which the first segment names the hive, as
    ''' Microsoft.Win32.Registry.GetValue and SetValue expect. It is built once per instance from
    ''' AppSettings.RegRoot.
    ''' </summary>
    Private ReadOnly ToolRK As String = "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings"
    Private toolShown As Boolean
    ''' <summary>
    ''' Two-level maps from an integer key to a map of integer keys to values of any type. The New
    ''' initializers mean neither is ever Nothing after construction.
    ''' </summary>
    Private _비교과원본 As New Dictionary(Of Integer, Dictionary(Of Integer, Object))
    Private _행사원본 As New Dictionary(Of Integer, Dictionary(Of Integer, Object))

    Private ReadOnly textbookSubjects As String() = {"사", "수", "과", "실", "체", "음", "미", "영"}
    ''' <summary>
    ''' Declared Friend, so code elsewhere in the assembly can read or replace the list. It has no
    ''' initializer and is Nothing until assigned.
    ''' </summary>
    Friend _jongSlots As List(Of (code As String, name As String, amount As Integer, raw As String, path As String))
    Private suppressSaveOnClose As Boolean
    Private _rowTrace As System.Text.StringBuilder

    Private _areaPopup As Panel
    Private _areaPopupRow As Integer
    Private _areaPopupCol As Integer

    Private suppressChangeReentry As Boolean
    Private _종합저장조용 As Boolean

    Private _hakAutoFilter As Integer

    Private _timeSw As System.Diagnostics.Stopwatch
    Private _timeLast As Long
    Private savedTopic As String

    Private _시간표과목캐시 As Dictionary(Of String, String)

    Private _전담상세캐시 As Dictionary(Of String, Tuple(Of String, String))

    Private _녹색진단 As System.Text.StringBuilder
    Private _전담반영기록 As String

    Private _수업없는시각캐시 As HashSet(Of String)

    Private _겹침알림함 As Boolean
    Private _겹침목록 As List(Of DevExpress.WindowsMailClient.Win.Modules.Hangsa.HangsaBigyoConflict.겹침)
    Private _겹침점검대기 As Boolean

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these are WithEvents, assigning a new button to one of them detaches its
    ''' Handles-bound event handlers from the old button and attaches them to the new one.
    ''' </summary>
    Friend WithEvents tab정 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab보 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab한 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab외 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab문 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab입 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents tab기 As DevExpress.XtraEditors.SimpleButton

    Friend WithEvents publisherPanel As FlowLayoutPanel
    Friend WithEvents lblPublisherLabel As Label
    Friend WithEvents lblPubNotice As Label

    Friend WithEvents btnPubBasic As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn입력 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn삭제 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn위로 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn아래로 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn증배 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn감축 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn되살리기 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn되살리기우 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbl자료복원 As Label
    Friend WithEvents btn저장적용 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn고정시간 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn고정해제 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn고정보기 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn업무부서 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn차시사이트 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn관련영역현황 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSs7가져오기 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnFontDown As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnFontUp As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btn닫기 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents chk축소 As CheckBox

    ''' <summary>
    ''' Returns the window procedure's result as IntPtr. With WM_SETREDRAW, the lParam is unused.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SendMessage")>
    Private Shared Function SendMessage(hWnd As IntPtr, msg As Integer, wParam As IntPtr, lParam As IntPtr) As IntPtr
    End Function

    ''' <summary>
    ''' Calls the callback once for each descendant window of hWndParent, passing lParam through
    ''' unchanged. The enumeration stops early if the callback returns False.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="EnumChildWindows")>
    Private Shared Function EnumChildWindows(hWndParent As IntPtr, cb As EnumChildProc, lParam As IntPtr) As Boolean
    End Function

End Class
End Namespace

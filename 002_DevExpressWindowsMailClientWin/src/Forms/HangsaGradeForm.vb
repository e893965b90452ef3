Imports System.Drawing
Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports DevExpress.XtraRichEdit
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class HangsaGradeForm
    Inherits EduXtraForm

    ' -- 상수 --
    Private Const COL_SEQ As Integer = 0
    ''' <summary>
    ''' Column indexes are positional in the grid. The simple-mode hide list holds raw numbers 8 and
    ''' 13 to 18, matching COL_TOPIC and COL_DEPT through COL_ACTIVITY, so renumbering columns means
    ''' updating that list too.
    ''' </summary>
    Private Const COL_DATE As Integer = 1
    Private Const COL_DAY As Integer = 2
    Private Const COL_EVENT As Integer = 3
    Private Const COL_START As Integer = 4
    Private Const COL_END As Integer = 5
    Private Const COL_SUBJECT As Integer = 6
    Private Const COL_AREA As Integer = 7
    Private Const COL_TOPIC As Integer = 8
    Private Const COL_REL1 As Integer = 9
    Private Const COL_REL2 As Integer = 10
    Private Const COL_REL3 As Integer = 11
    Private Const COL_BIGO As Integer = 12
    Private Const COL_DEPT As Integer = 13
    Private Const COL_CHASI As Integer = 14
    Private Const COL_PAGE As Integer = 15
    Private Const COL_PREP As Integer = 16
    Private Const COL_EVAL As Integer = 17
    Private Const COL_ACTIVITY As Integer = 18
    ''' <summary>
    ''' Must stay one more than the highest column index, COL_ACTIVITY = 18, so every column
    ''' constant stays inside the grid.
    ''' </summary>
    Private Const TOTAL_COLS As Integer = 19
    Private Const DATA_ROWS As Integer = 50
    Private Const MIN_TRAILING_EMPTY As Integer = 30

    ' -- 과목 배열 --

    ' -- 영역 배열 --

    ' -- 관련영역 선택 상태 --
    Private _relLastBlock As FarPoint.Win.Spread.Model.CellRange

    ' -- 상태 변수 --

    ' -- 팔레트 --

    ' -- 레지스트리 키 --

    ' -- 학년 버튼 색 --

    ' -- 독립 창 + 연계 창 --
    Private relAreaForm As RelatedAreaStatusForm
    Private hangsaCalForm As HangsaCalendarForm

    ' -- 툴 패널 --
    Private toolPanel As Panel

    ' -- 편집버튼 전용 색상 --
    ' -- 달력 팝업 --
    Private popupCalendar As MonthCalendar
    Private popupCancelBtn As Button
    ' -- 실행취소용 파일 인덱스 & 폴더 --

    Private _hsPopup As System.Windows.Forms.Panel

    Private components As System.ComponentModel.IContainer

    ' 간단히 모드에서 숨길 칸
    Private Shared ReadOnly 간단히숨길칸 As Integer() = {8, 13, 14, 15, 16, 17, 18}
    ''' <summary>
    ''' Simple mode hides columns 8 and 13 to 18 by literal index. These must match the column
    ''' constants above.
    ''' </summary>
    Private Shared ReadOnly AreaOffBg As Color = Color.FromArgb(242, 243, 245)

    Private Function GetBasePath() As String
        ' 1) 설정된 경로가 있으면 최우선 사용
        If AppSettings.gBasePath <> "" Then
            Return AppSettings.gBasePath
        End If

        ' 2) fallback: EXE 위치에서 "프로그램자료" 폴더가 보일 때까지 위로 탐색
        Dim dir As String = Application.StartupPath
        ' Checks seven folders at most: the startup folder and up to six of its parents. A deeper
        ' layout falls through to the startup folder.
        For i = 0 To 6
            If System.IO.Directory.Exists(System.IO.Path.Combine(dir, "프로그램자료")) Then
                ' Returns the folder that contains "프로그램자료", not that folder itself, so callers
                ' add the subfolder name themselves.
                Return dir
            End If
            Dim parent = System.IO.Path.GetDirectoryName(dir)
            ' GetDirectoryName returns Nothing at a drive root, so this stops the walk there
            ' instead of looping on the same path.
            If parent Is Nothing OrElse parent = dir Then Exit For
            dir = parent
        Next
        ' Reached when no parent holds "프로그램자료" or the root was hit. The startup path is returned
        ' anyway, so callers cannot tell that the search failed.
        Return Application.StartupPath
    End Function
End Class
End Namespace

' Decides which timetable columns the spreadsheet shows and how wide they are, converts subject
' names to one-character abbreviations, and fills lesson cells that lack class details from the
' basic timetable. ApplyPeriodVisibility sets the baseline: Monday–Friday periods below
' _maxPeriods are shown and Saturday is hidden. ApplyCompactView builds on that baseline, hiding
' further period columns and the weekly-hours columns. The compact flag lives in _compactView and
' is stored in the current user's registry; the period limit is saved through LanleNixDb, and both
' change handlers re-run ApplyCompactView after updating their field. Columns are addressed as
' dayCols(d) + p, with d 0–4 for Monday–Friday and p 0–9 for the period.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits EduXtraForm

    ' ── 최대 교시 ─────────────────────────────────

    ' ── 열 인덱스 상수 ──────────────────

    ' ── 전담 매핑 사전 ──────────────────────────────────────────────────

    ' ── 간편화면 (주별시수 숨기기) ──


    ' ================================================================
    '  Kijun 시수 로드 (DB 우선 → 코드 fallback)
    ' ================================================================
    Private Function GetKijunHours() As Dictionary(Of String, Integer)
        ' Hands the current grade and SubjectToShort, as the name converter, to the shared helper,
        ' and returns its dictionary unchanged.
        Return 연간시수공용.기준시수(selectedGrade, AddressOf SubjectToShort)
    End Function

    ' 과목명 → 약칭 변환
    Private Function SubjectToShort(ByVal fullName As String) As String
        Dim name = fullName.Trim()
        ' Exact matches are tried first on the trimmed name, so " 바른 생활 " trims to "바른 생활" and
        ' yields "바", and "융" maps to "학".
        Select Case name
            Case "국어", "국" : Return "국"
            Case "수학", "수" : Return "수"
            Case "바른생활", "바른 생활", "바생", "바" : Return "바"
            Case "슬기", "슬기로운생활", "슬기로운 생활", "슬생", "슬" : Return "슬"
            Case "즐거운생활", "즐거운 생활", "즐거운", "즐생", "즐" : Return "즐"
            Case "창체", "창의적체험활동", "창의적 체험활동", "봉사", "특활", "창" : Return "창"
            Case "도덕", "도" : Return "도"
            Case "사회", "사" : Return "사"
            Case "과학", "과" : Return "과"
            Case "체육", "체" : Return "체"
            Case "음악", "음" : Return "음"
            Case "미술", "미" : Return "미"
            Case "영어", "외국어", "영" : Return "영"
            Case "실과", "실" : Return "실"
            Case "통합", "통" : Return "통"
            Case "학자시간", "학", "학자", "학교자율", "학교자율시간", "학교자율과정", "융" : Return "학"
        End Select
        ' 부분 매칭
        If name.StartsWith("창") Then Return "창"
        ' Like the 창 prefix check, this catches longer variants, e.g. "학교자율시간(융합)" → "학"; a name
        ' that is still unmatched returns an empty string.
        If name.StartsWith("학자") OrElse name.StartsWith("학교자율") Then Return "학"
        Return ""
    End Function

    ' ================================================================
    '  최대 교시 열 숨기기/표시
    ' ================================================================
    Private Sub ApplyPeriodVisibility()
        ' Does nothing until a sheet exists, so callers may invoke it before the timetable loads.
        If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return
        Dim s As SheetView = SpreadView.ActiveSheet
        ' 요일별 교시 열 (토요일 제외)
        For d = 0 To 4
            For p = 0 To 9
                Dim c = dayCols(d) + p
                ' Each weekday has ten period columns; with _maxPeriods = 6, p = 0–5 are shown and
                ' p = 6–9 are hidden. The bound check skips columns a narrower sheet lacks.
                If c < s.ColumnCount Then s.Columns(c).Visible = (p < _maxPeriods)
            Next
        Next
        ' 토요일 숨기기
        For p = 0 To 9
            Dim c As Integer = COL_SAT + p
            ' Saturday's ten columns are hidden whatever _maxPeriods is.
            If c < s.ColumnCount Then s.Columns(c).Visible = False
        Next
    End Sub

    Private Function ReadCompactRegistry() As String
        Try
            ' OpenSubKey returns Nothing when the key has never been written, which falls through
            ' to the default.
            Using key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(CompactRegKey)
                If key IsNot Nothing Then
                    ' GetValue supplies "0" when the key exists but the value does not.
                    Return CStr(key.GetValue(CompactRegName, "0"))
                End If
            End Using
        Catch
        End Try
        ' A registry error also yields "0", so a failed read looks the same as a setting that was
        ' never saved.
        Return "0"
    End Function

    Private Sub SaveCompactRegistry(v As String)
        Try
            ' CreateSubKey opens the key or creates it on first save; a failure is swallowed, so
            ' the choice is simply not stored.
            Using key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(CompactRegKey)
                key.SetValue(CompactRegName, v)
            End Using
        Catch
        End Try
    End Sub

    Private Sub chkCompact_CheckedChanged(sender As Object, e As EventArgs) Handles chkCompact.CheckedChanged
        ' The flag lets code set chkCompact.Checked without saving or re-applying the view.
        If _suppressCompactEvent Then Return
        ' The field is updated before ApplyCompactView runs, because that method reads
        ' _compactView rather than the checkbox.
        _compactView = chkCompact.Checked
        SaveCompactRegistry(If(_compactView, "1", "0"))
        ApplyCompactView()
    End Sub

    ' ================================================================
    '  간편(축소) 화면: 전담시간만 표시
    ' ================================================================
    Private Sub ApplyCompactView()
        If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return
        Dim s As SheetView = SpreadView.ActiveSheet
        ' Layout is suspended across the many visibility changes and resumed in Finally, which
        ' also runs on the early Return below.
        SpreadView.SuspendLayout()
        Try
            ' Resets the period columns to the _maxPeriods baseline first, so columns hidden by an
            ' earlier compact pass reappear before filtering.
            ApplyPeriodVisibility()

            If Not _compactView Then
                ' 간편화면 해제: 주별시수 열 다시 표시
                Try : ApplyWeeklyColumnVisibility() : Catch : End Try
                Return
            End If

            ' 전담시간이 있는 교시만 표시 (학년 셀이 있거나, 전담위치 딕셔너리 매칭)
            Dim hasDict = (_periodDayToGrade IsNot Nothing AndAlso _periodDayToGrade.Count > 0)
            ' A non-empty _periodDayToGrade switches the test from cell contents to a lookup whose
            ' keys are "period,day", e.g. "5,2" for Wednesday's sixth period.
            For d = 0 To 4
                For p = 0 To 9
                    Dim c = dayCols(d) + p
                    ' Already hidden columns, the periods at or beyond _maxPeriods, stay hidden
                    ' and are not re-tested.
                    If c >= s.ColumnCount OrElse Not s.Columns(c).Visible Then Continue For
                    ' The first four periods of each day always stay visible; only periods five to
                    ' ten can be removed.
                    If p < 4 Then
                        Continue For
                    End If
                    Dim hasData = False
                    If hasDict Then
                        ' 전담 모드: 전담시간 위치만 표시
                        hasData = _periodDayToGrade.ContainsKey($"{p},{d}")
                    Else
                        ' 비전담 모드: 데이터가 있는 행이 있으면 표시
                        For r As Integer = 2 To s.RowCount - 1
                            Dim cval As String = ""
                            ' The scan starts at row 2 and stops at the first non-blank cell; a
                            ' cell that throws on read counts as blank.
                            Try : cval = s.Cells(r, c).Text : Catch : End Try
                            If cval IsNot Nothing AndAlso cval.Trim() <> "" Then
                                hasData = True
                                Exit For
                            End If
                        Next
                    End If
                    ' A period column is hidden only when its test found nothing for that day and
                    ' period.
                    If Not hasData Then s.Columns(c).Visible = False
                Next
            Next
            ' 토요일 숨기기
            For p = 0 To 9
                Dim c As Integer = COL_SAT + p
                If c >= s.ColumnCount OrElse Not s.Columns(c).Visible Then Continue For
                ' 토요일 전담 위치가 있을 때만 표시
                Dim hasSatContent As Boolean = hasDict AndAlso _periodDayToGrade.ContainsKey($"{p},5")
                If Not hasSatContent Then
                    s.Columns(c).Visible = False
                End If
            Next
            ' 주별시수 열 숨김
            For c As Integer = COL_WEEKLY_START To Math.Min(COL_WEEKLY_END, s.ColumnCount - 1)
                ' Math.Min in the loop bound keeps the weekly-hours range inside a sheet with
                ' fewer columns than COL_WEEKLY_END.
                s.Columns(c).Visible = False
            Next

        Finally
            SpreadView.ResumeLayout(True)
        End Try
    End Sub

    ' ================================================================
    '  열 너비 설정
    ' ================================================================
    Private Sub ApplyColumnWidths()
        If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return
        Dim s As SheetView = SpreadView.ActiveSheet

        ' 번호, 요일, 교시
        s.Columns(0).Width = 34 : s.Columns(1).Width = 100 : s.Columns(2).Width = 34

        ' 더미 열 완전 숨기기 (3~7)
        For c = 3 To 7 : s.Columns(c).Width = 0 : s.Columns(c).Visible = False : Next

        ' 각 요일 10열 (8~67)
        For c = 8 To 67 : s.Columns(c).Width = 55 : Next
        ' Columns 8–67 form six blocks of ten period columns, Monday through Saturday; the remarks
        ' width is set only when the sheet reaches COL_BIGO.
        If COL_BIGO < s.ColumnCount Then s.Columns(COL_BIGO).Width = 60

        ' 모든 수업 셀 CellType (줄바꿈 허용)
        Dim textType As New TextCellType() : textType.WordWrap = True
        ' One wrapping TextCellType is shared by all 60 lesson columns, so multi-line entries,
        ' such as the line-feed-joined text from ReformatOldCells, wrap inside the cell.
        For c = 8 To 67
            s.Columns(c).CellType = textType
        Next
    End Sub

    ' ================================================================
    '  학반 정보가 없는 기존 셀 → 기본시간표의 학반 포맷으로 변환
    ' ================================================================
    Private Sub ReformatOldCells()
        Dim s As SheetView = SpreadView.ActiveSheet
        If s Is Nothing Then Return

        ' ── 0단계: 기본시간표에서 학년/반 정보 포함 맵 구축 ──
        Dim grades As New Dictionary(Of String, String)
        ' An error while reading rows ends the build, but entries already added are kept.
        Try
            ' Day names map to the same 0–4 indices as dayCols; Saturday rows find no entry and
            ' are dropped.
            Dim dayMap = New Dictionary(Of String, Integer) From {
                {"월", 0}, {"화", 1}, {"수", 2}, {"목", 3}, {"금", 4}}
            ' Both semesters feed one map, so a slot taught in each semester gets both entries.
            For Each sem In {"1학기", "2학기"}
                Dim dtBasic = GetBasicTimetableRows(sem)
                If dtBasic Is Nothing OrElse dtBasic.Rows.Count = 0 Then Continue For
                For Each r As DataRow In dtBasic.Rows
                    Dim dy = r("요일").ToString().Trim()
                    ' An unparsable period leaves pr at 0, which the 1–10 range check below
                    ' rejects.
                    Dim pr As Integer = 0 : Integer.TryParse(r("교시").ToString(), pr)
                    Dim sj = r("과목").ToString().Trim()
                    ' When the column is missing or the value is empty, the current grade and
                    ' class are used.
                    Dim gr As Integer = If(dtBasic.Columns.Contains("대상학년"), ToIntOrDefault(r("대상학년"), selectedGrade), selectedGrade)
                    Dim bn As Integer = If(dtBasic.Columns.Contains("대상반"), ToIntOrDefault(r("대상반"), selectedBan), selectedBan)
                    If dayMap.ContainsKey(dy) AndAlso pr >= 1 AndAlso pr <= 10 Then
                        ' Keys here are "day,period" with a zero-based period, e.g. Tuesday 3교시 →
                        ' "1,2".
                        Dim key = $"{dayMap(dy)},{pr - 1}"
                        Dim val = FormatCellText(sj, gr, bn)
                        ' Later rows for the same slot are appended after a line feed instead of
                        ' replacing the first, e.g. two classes in the same period.
                        If Not grades.ContainsKey(key) Then
                            grades(key) = val
                        Else
                            grades(key) &= vbLf & val
                        End If
                    End If
                Next
            Next
        Catch
        End Try

        ' With no basic timetable data, every cell is left as it is.
        If grades.Count = 0 Then Return

        ' ── 1단계: 학반 정보 없는 수업 셀 변환 ──
        For r As Integer = 2 To s.RowCount - 1
            For d As Integer = 0 To 4
                ' Only periods within _maxPeriods are converted; cells beyond that keep their old
                ' text.
                For p As Integer = 0 To _maxPeriods - 1
                    Dim c As Integer = dayCols(d) + p
                    If c >= s.ColumnCount Then Continue For

                    Dim tag As String = ""
                    Try : tag = If(s.Cells(r, c).Tag?.ToString(), "") : Catch : End Try
                    ' 공휴일/행사/방학 셀은 건너뜀
                    If tag = "holiday" OrElse tag = "event" OrElse tag = "vacation" Then Continue For

                    Dim cv = SafeGetText(s, r, c).Trim()
                    If cv = "" Then Continue For
                    Dim subj As String = "" : Dim gr As Integer : Dim bn As Integer
                    ' ParseJeondamKey returns subject, grade and class through its ByRef
                    ' arguments, and gr alone decides the skip below.
                    ParseJeondamKey(cv, subj, gr, bn)
                    ' 이미 학반 포맷이면 건너뜀
                    If gr > 0 Then Continue For
                    ' 행사/행사열 셀은 건너뜀 (수업이 아닌 단일 문자)
                    If cv = "휴" OrElse cv = "행" OrElse cv = "대" OrElse cv = "재" Then Continue For
                    If cv.Length > 2 Then Continue For ' 여러 글자 = 행사명/토요일 텍스트

                    Dim key As String = $"{d},{p}"
                    ' Only short one- or two-character text reaches here; e.g. "과" in Tuesday's
                    ' third period takes the map's "1,2" text, and slots absent from the map stay
                    ' unchanged.
                    If grades.ContainsKey(key) Then
                        s.Cells(r, c).Value = grades(key)
                    End If
                Next
            Next

        Next
    End Sub

    Private Function ToIntOrDefault(v As Object, fallback As Integer) As Integer
        ' Nothing, DBNull and blank text fall back, so an empty 대상학년 uses selectedGrade.
        If v Is Nothing OrElse IsDBNull(v) OrElse v.ToString().Trim() = "" Then Return fallback
        ' Non-numeric text makes Convert.ToInt32 throw; inside ReformatOldCells that exception
        ' lands in its Catch and stops the map build.
        Return Convert.ToInt32(v)
    End Function

    Private Sub cboMaxPeriod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboMaxPeriod.SelectedIndexChanged
        Dim sel = cboMaxPeriod.SelectedItem
        If sel Is Nothing Then Return
        Dim val As Integer = 0
        ' Only 6 through 10 are accepted; any other or non-numeric item leaves _maxPeriods
        ' unchanged and saves nothing.
        If Integer.TryParse(sel.ToString(), val) AndAlso val >= 6 AndAlso val <= 10 Then
            _maxPeriods = val
            ' This re-applies the period limit whether compact mode is on or not, because
            ' ApplyCompactView calls ApplyPeriodVisibility before checking _compactView.
            ApplyCompactView()
            ' Saving runs after the view update and a failure is ignored, so the new limit still
            ' applies for this session.
            Try : LanleNixDb.SetSetting("MaxPeriods", _maxPeriods.ToString()) : Catch : End Try
        End If
    End Sub
End Class
End Namespace

' Builds a five-row text table of lesson-hour statistics on a spread sheet, and keeps footer slot
' names and footer offsets in the current user's registry. FillSisuTable gathers counts from
' several sources: the current week's lessons, a database table of adjustment hours, and
' accumulated counts from WeeklyMode. When WeeklyMode returns nothing, it rescans each saved week
' instead, and BasicFitEngine supplies a fallback. Every subject is normalised to a one-character
' column code through SubNameToCode and 시수열코드. Each row becomes one string of right-aligned
' fixed-width fields. The footer methods share the footerOffsets dictionary, which
' LoadFooterOffsets fills and SaveFooterOffsets writes back.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Basic
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports FarPoint.Win.Spread
Imports Microsoft.Win32

Namespace Forms
Partial Public Class WeeklyPlanForm
    Inherits EduXtraForm
#Region "시간표(학기 기준 충족)"

    ' ─────────────────────────────────────────────
    ' 시수 통계 표 채우기
    ' 행구성: 0과목명, 1학기 기준, 2작성, 3누가, 4전체 기준
    ' ─────────────────────────────────────────────
    Private Sub FillSisuTable(s As SheetView, startRow As Integer)
        ' Rows startRow through startRow+4 must all exist. If the sheet is shorter, nothing at all
        ' is written.
        If startRow + 4 >= s.RowCount Then Return
        ' 초=7칼럼, 중=11칼럼, 고=12칼럼 (표시 순서)
        Dim subjects As String()
        ' The thak value picks the column set: 2 or less gives 7 columns, 3 to 4 gives 11, and
        ' anything larger gives 12. This order is the display order of every row below.
        If thak <= 2 Then
            subjects = {"국", "수", "바", "슬", "즐", "창", "학"}
        ElseIf thak <= 4 Then
            subjects = {"국", "도", "사", "수", "과", "체", "음", "미", "영", "창", "학"}
        Else
            subjects = {"국", "도", "사", "수", "과", "실", "체", "음", "미", "영", "창", "학"}
        End If

        ' ── 2행 작성시수: 현재 작성된 과목수·교과수 계산 ──────────
        ' 교과수: 이 주차 수업에 등장하는 고유 과목코드 수
        ' 과목수: 전체 수업 건수 (교시 1개 = 1과목)
        Dim writtenSubCount As New Dictionary(Of String, Integer)
        ' The total counts each non-empty lesson with a non-blank code. Codes outside the
        ' displayed set still add to the total even though they get no column.
        Dim writtenTotalCount As Integer = 0
        If currentData IsNot Nothing AndAlso currentData.Lessons IsNot Nothing Then
            For Each l In currentData.Lessons
                If l Is Nothing OrElse l.IsEmpty Then Continue For
                Dim sc = 시수열코드(l.SubjectCode)
                If sc = "" Then Continue For
                If writtenSubCount.ContainsKey(sc) Then
                    writtenSubCount(sc) += 1
                Else
                    writtenSubCount(sc) = 1
                End If
                writtenTotalCount += 1
            Next
        End If

        ' ── 1행 기준시수: DB ──────────────────
        Dim baseSisu    As New Dictionary(Of String, Integer)
        Dim baseTotalPeriod As New Dictionary(Of String, Integer)
        Try
            ' Each database row's 기준시수 adds to row 4, and the semester column chosen by hakki adds
            ' to row 1. Several rows naming the same subject are summed. Any failure leaves both
            ' dictionaries empty or partly filled.
            Dim dt = EasyEduDb.Get시수조정(thak, tyear)
            If dt IsNot Nothing Then
                For Each row As DataRow In dt.Rows
                    Dim sub1 = SubNameToCode(row("교과명").ToString())
                    If sub1 = "" Then Continue For
                    Dim tv As Integer = If(row.IsNull("기준시수"), 0, Convert.ToInt32(row("기준시수")))
                    Dim tb As Integer = 0
                    Try
                        ' If hakki contains "1", the first-semester column is used; anything else
                        ' uses the second. A value that cannot convert to an integer leaves tb at
                        ' 0 through the empty Catch, while that row's 기준시수 still counts.
                        If hakki.Contains("1") Then
                            tb = Convert.ToInt32(If(row("일학기시수"), 0))
                        Else
                            tb = Convert.ToInt32(If(row("이학기시수"), 0))
                        End If
                    Catch
                    End Try
                    If Not baseTotalPeriod.ContainsKey(sub1) Then baseTotalPeriod(sub1) = 0
                    baseTotalPeriod(sub1) += tv

                    If Not baseSisu.ContainsKey(sub1) Then baseSisu(sub1) = 0
                    baseSisu(sub1) += tb
                Next
            End If
        Catch
        End Try

        ' 3행: 교시별 누적 수업

        Dim periodRows = WeeklyMode.FixedAccumUpTo(thak, hakki, tyear, If(currentData IsNot Nothing, currentData.EndMd, ""), tban)

        ' ── 교시별 수업을 못 읽은 경우 → 각 주차 파일을 직접 스캔해서 재누적 ──
        If periodRows.Count = 0 AndAlso currentWeek > 0 Then
            ' This rescan runs only when WeeklyMode returned an empty map and a week is open.
            ' Weeks 1 through currentWeek are recounted: the current week uses the in-memory data,
            ' so unsaved edits count, and the other weeks come from repo.LoadWeek. An exception
            ' stops the rescan but keeps whatever was counted so far.
            Try
                For w = 1 To currentWeek
                    Dim scanData As WeeklyPlanData = If(w = currentWeek, currentData, repo.LoadWeek(thak, tban, hakki, tyear, w))
                    If scanData Is Nothing OrElse scanData.Lessons Is Nothing Then Continue For
                    For Each l In scanData.Lessons
                        If l Is Nothing OrElse l.IsEmpty Then Continue For
                        Dim sc = 시수열코드(l.SubjectCode)
                        If sc = "" Then Continue For
                        periodRows(sc) = If(periodRows.ContainsKey(sc), periodRows(sc), 0) + 1
                    Next
                Next
            Catch
            End Try
        Else
            ' ── 과목명 → 열(칼럼) 코드로 변환 ──────────────────────────────
            Dim periodRowsByCol As New Dictionary(Of String, Integer)
            ' The accumulated map may be keyed by subject names, so entries that fold together are
            ' merged. For example, 자 3 and 동 2 both become 창 5. Keys with no code are kept as they
            ' are.
            For Each kv In periodRows
                Dim colCode = 시수열코드(kv.Key)
                If colCode = "" Then colCode = kv.Key
                periodRowsByCol(colCode) = If(periodRowsByCol.ContainsKey(colCode), periodRowsByCol(colCode), 0) + kv.Value
            Next
            periodRows = periodRowsByCol
        End If

        ' ── baseSisu 폴백 ────────────────────────────
        ' 학교기준 데이터 없는 경우 학기별 기준으로 대체
        Dim totalPeriod As Integer = periodRows.Values.Sum()
        ' The fallback runs only when row 1's semester figures sum to zero, whether the database
        ' had no rows, failed, or held zeros. Row 4 has no fallback. Names are tried through
        ' SubNameToCode first, then through 시수열코드.
        If baseSisu.Values.Sum() = 0 Then
            Try
                Dim wanPeriods = BasicFitEngine.학기기준시수(thak, If(hakki.Contains("1"), 1, 2))
                For Each kv2 In wanPeriods
                    Dim c2 = SubNameToCode(kv2.Key)
                    If c2 = "" Then c2 = 시수열코드(kv2.Key)
                    If c2 = "" Then Continue For
                    baseSisu(c2) = If(baseSisu.ContainsKey(c2), baseSisu(c2), 0) + kv2.Value
                Next
            Catch
            End Try
        End If

        ' ── 헤더행 ──────────────────────────────────────────
        Dim headerCells As New List(Of String)
        For Each sub1 In subjects
            headerCells.Add(SubCodeName(sub1))
        Next
        ' Column 1 of each row receives a single string holding every field plus a total. The
        ' fields line up only under the width rule in DispWidth.
        s.Cells(startRow, 1).Value = BuildSisuRow(headerCells, "합계")

        ' 1행 기준수업시간
        Dim r2Cells As New List(Of String)
        ' This total sums only the displayed columns, as does row 4's. The totals of rows 2 and 3
        ' include every counted code.
        Dim r2Total As Integer = 0
        For Each sub1 In subjects
            Dim v As Integer = If(baseSisu.ContainsKey(sub1), baseSisu(sub1), 0)
            r2Cells.Add(SisuVal(v))
            r2Total += v
        Next
        s.Cells(startRow + 1, 1).Value = BuildSisuRow(r2Cells, r2Total.ToString())

        ' 2행 주차별 작성시수 (과목수 기준)
        Dim r3Cells As New List(Of String)
        For Each sub1 In subjects
            Dim v As Integer = If(writtenSubCount.ContainsKey(sub1), writtenSubCount(sub1), 0)
            r3Cells.Add(SisuVal(v))
        Next
        s.Cells(startRow + 2, 1).Value = BuildSisuRow(r3Cells, writtenTotalCount.ToString())

        ' 3행 누적시수
        Dim r5Cells As New List(Of String)
        For Each sub1 In subjects
            Dim v As Integer = If(periodRows.ContainsKey(sub1), periodRows(sub1), 0)
            r5Cells.Add(SisuVal(v))
        Next
        ' totalPeriod was summed over every key in periodRows, including codes with no column.
        s.Cells(startRow + 3, 1).Value = BuildSisuRow(r5Cells, totalPeriod.ToString())
        ' 4행 전체 기준시수
        Dim r6Cells As New List(Of String)
        Dim r6Total As Integer = 0
        For Each sub1 In subjects
            Dim v As Integer = If(baseTotalPeriod.ContainsKey(sub1), baseTotalPeriod(sub1), 0)
            r6Cells.Add(SisuVal(v))
            r6Total += v
        Next
        s.Cells(startRow + 4, 1).Value = BuildSisuRow(r6Cells, r6Total.ToString())
    End Sub

    ' 수업 코드 → 시수열 코드 변환
    ' 교과명이면 SubNameToCode 로 먼저 변환
    ' 창체 소분류(자/동/진/입/종)는 창으로 처리
    Private Function 시수열코드(code As String) As String
        ' Nothing becomes empty. Only strings longer than one character go through SubNameToCode,
        ' so one-character codes pass unchanged. For example, "창체(진)" becomes "진" and then "창". An
        ' unknown name such as "행사" comes back trimmed but otherwise unchanged, so callers' empty
        ' checks drop only blank codes.
        Dim c = If(code, "").Trim()
        ' 교과명이면 먼저 변환
        If c.Length > 1 Then
            Dim converted = SubNameToCode(c)
            If converted <> "" Then c = converted
        End If
        ' 창체 소분류는 창
        If c = "자" OrElse c = "동" OrElse c = "진" OrElse c = "입" OrElse c = "종" Then Return "창"
        Return c
    End Function

    ' ── 시수 셀 표시: 0이면 "·", 아니면 숫자 ────────────────────────────
    Friend Shared Function SisuVal(n As Integer) As String
        ' A zero shows as a middle dot so empty cells still read as a value.
        Return If(n = 0, "·", n.ToString())
    End Function

    ' ── 화면 표시 폭 계산 ─────────────
    ' 한글·한자 등 비ASCII 문자 = 2, 영문·숫자 등 ASCII 문자 = 1
    Private Shared Function DispWidth(txt As String) As Integer
        Dim w As Integer = 0
        For Each c As Char In txt
            ' Any char above code 127 counts as 2. For example, "국어" is 4 wide and "12" is 2 wide.
            w += If(AscW(c) > 127, 2, 1)
        Next
        Return w
    End Function

    ' ── 고정폭 패딩: 전각문자 화면폭 고려 ───────────────────────────────
    ' target 폭 기준, 우측정렬
    Private Shared Function PadDisp(txt As String, target As Integer) As String
        ' Pads on the left up to the target width. For example, "창체" (width 4) in width 7 gets 3
        ' spaces. Text wider than the target is not cut, so it pushes later fields to the right.
        Dim padding As Integer = target - DispWidth(txt)
        If padding < 0 Then padding = 0
        Return New String(" "c, padding) & txt
    End Function
    ''' <summary>
    ''' Every field, the total included, is 7 display columns wide. A row of 11 subjects plus its
    ''' total therefore takes at least 84 columns.
    ''' </summary>
    Friend Shared Function BuildSisuRow(cells As List(Of String), totalText As String) As String
        Dim sb As New System.Text.StringBuilder()
        For Each c In cells
            sb.Append(PadDisp(c, 7))
        Next
        sb.Append(PadDisp(totalText, 7))
        Return sb.ToString()
    End Function

    ' 교과명 → 시수 내부 약칭
    Private Function SubNameToCode(name As String) As String
        ' Both full names and short forms are mapped. The 창체 sub-kinds get their own codes, which
        ' 시수열코드 later folds into "창". Unknown names return empty; FillSisuTable either skips them
        ' or retries them through 시수열코드.
        Select Case name
            Case "국어" : Return "국"
            Case "수학" : Return "수"
            Case "바른생활", "바생" : Return "바"
            Case "슬기로운생활", "슬생" : Return "슬"
            Case "즐거운생활", "즐생" : Return "즐"
            Case "창의적체험활동", "창체" : Return "창"
            Case "창체종합", "창체(종합)" : Return "종"
            Case "창체(자)" : Return "자"
            Case "창체(동)" : Return "동"
            Case "창체(진)" : Return "진"
            Case "입학초기적응", "입학초기적응활동" : Return "입"
            Case "통합", "통합교과" : Return "통"
            Case "통합(바)" : Return "바"
            Case "통합(슬)" : Return "슬"
            Case "통합(즐)" : Return "즐"
            Case "학교자율", "학교자율시간", "학자" : Return "학"
            Case "도덕" : Return "도"
            Case "사회" : Return "사"
            Case "과학" : Return "과"
            Case "실과" : Return "실"
            Case "체육" : Return "체"
            Case "음악" : Return "음"
            Case "미술" : Return "미"
            Case "영어" : Return "영"
            Case Else : Return ""
        End Select
    End Function

    ' 시수 약칭 → 교과명
    Friend Shared Function SubCodeName(code As String) As String
        ' This maps the other way, for header labels. Unknown codes come back unchanged, and "바",
        ' "슬", "즐" and "학" give short forms rather than full names.
        Select Case code
            Case "국" : Return "국어"
            Case "수" : Return "수학"
            Case "바" : Return "바생"
            Case "슬" : Return "슬생"
            Case "즐" : Return "즐생"
            Case "창" : Return "창체"
            Case "종" : Return "창체종합"
            Case "자" : Return "창체(자)"
            Case "동" : Return "창체(동)"
            Case "진" : Return "창체(진)"
            Case "입" : Return "입학초기적응"
            Case "통" : Return "통합"
            Case "학" : Return "학자"
            Case "도" : Return "도덕"
            Case "사" : Return "사회"
            Case "과" : Return "과학"
            Case "실" : Return "실과"
            Case "체" : Return "체육"
            Case "음" : Return "음악"
            Case "미" : Return "미술"
            Case "영" : Return "영어"
            Case "행" : Return "행사"
            Case Else : Return code
        End Select
    End Function
#End Region

#Region "레지스트리 푸터 슬롯"


    ''' <summary>
    ''' Reads a comma list, trims each entry, and drops blanks and the "(없음)" placeholder. At most
    ''' MAX_FOOTER_SLOTS entries are kept. A missing or non-string value, an empty result, or any
    ''' error falls back to FooterCategory.분류10.
    ''' </summary>
    Private Function LoadFooterSlots() As String()
        Try
            Dim saved = TryCast(Registry.GetValue(
                "HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether\WeeklyHoriz",
                "FooterSlots", ""), String)
            If Not String.IsNullOrEmpty(saved) Then
                Dim arr = saved.Split(","c).Where(Function(p) Not String.IsNullOrWhiteSpace(p) AndAlso p.Trim() <> "(없음)").Select(Function(p) p.Trim()).Take(MAX_FOOTER_SLOTS).ToArray()
                If arr.Length >= 1 Then Return arr
            End If
        Catch
        End Try
        Return FooterCategory.분류10.ToArray()
    End Function
    Private Sub SaveFooterSlots(slots As String())
        Try
            ' Names are joined with commas as they are, and LoadFooterSlots splits on commas, so a
            ' name must not contain one. Write errors are swallowed.
            Registry.SetValue(
                "HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether\WeeklyHoriz",
                "FooterSlots", String.Join(",", slots))
        Catch
        End Try
    End Sub
#End Region
#Region "푸터 오프셋 레지스트리"
    Private Function GetFooterOffset(cat As String) As Integer
        Dim v As Integer
        ' A category not in footerOffsets, for example after a failed or empty load, reads as 0.
        If footerOffsets.TryGetValue(cat, v) Then Return v
        Return 0
    End Function

    Private Sub LoadFooterOffsets()
        ' The dictionary is cleared first, so a missing or unreadable value leaves no offsets.
        ' Items must be exactly name:integer; other items are skipped, and a repeated name keeps
        ' its last value.
        footerOffsets.Clear()
        Try
            Dim saved = TryCast(Registry.GetValue(
                "HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether\WeeklyHoriz",
                "FooterOffsets", ""), String)
            If String.IsNullOrEmpty(saved) Then Return
            For Each item In saved.Split(","c)
                Dim parts = item.Split(":"c)
                If parts.Length = 2 Then
                    Dim offset As Integer
                    If Integer.TryParse(parts(1), offset) Then
                        footerOffsets(parts(0)) = offset
                    End If
                End If
            Next
        Catch
        End Try
    End Sub

    Private Sub SaveFooterOffsets()
        Try
            Dim items As New List(Of String)
            For Each kv In footerOffsets
                ' Zero offsets are left out because GetFooterOffset already returns 0 for an
                ' absent category. For example, {"A":3, "B":0} saves as "A:3".
                If kv.Value <> 0 Then items.Add(kv.Key & ":" & kv.Value)
            Next
            Registry.SetValue(
                "HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether\WeeklyHoriz",
                "FooterOffsets", String.Join(",", items))
        Catch
        End Try
    End Sub
#End Region

End Class
End Namespace

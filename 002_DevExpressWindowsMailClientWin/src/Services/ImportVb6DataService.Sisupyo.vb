' Reads spreadsheet .dat files from a grade-by-grade folder tree under basePath and stores them
' through EasyEduDb. Import종합시수표 builds one hours table per grade 1–6, and Import기본시간표 builds one
' weekly grid per grade, class folder and semester. For the hours table, ParseSisupyoHorizontal is
' tried first, and the row-by-row reader runs only when it returns 0, so its three-way return
' value steers control. CleanWs, ParseIntLoose and NormalizeSisuSubject support that parser, while
' FixedShortToFull and FixedDisplayLetter convert subject names between short and full forms. Both
' import routines report through Log and UpdateProgress and add to the shared successCount and
' failCount, catching exceptions per grade or per semester so one bad file does not stop the loop.
Imports FarPoint.Win.Spread
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Services
Partial Public Class ImportVb6DataService

    ' ════════════════════════════════════════════════════════
    '  종합시수표 가져오기
    '════════════════════════════════════════════════════════
    Private Sub Import종합시수표()
        Log("── 종합시수표 (시수조정) 가져오기 ──")
        For hak = 1 To 6
            UpdateProgress("종합시수표", $"{hak}학년")
            Try
                ' 파일 찾기: 반 폴더 첫 번째, 학년 공통, 학교자료 순
                Dim sisuFile As String = ""
                ' Each later candidate is tested only while sisuFile is still empty, so the first
                ' existing path wins in this order: class folder, 종합시수표2, 종합시수표, {hak}1종합시수표,
                ' 학교자료. For example, grade 3 with none of the first three present tries
                ' eduDir\31종합시수표-{tyear}.dat fourth.
                Dim eduDir = Path.Combine(basePath, $"{hak}학년교육과정")

                ' 1순위: 반 폴더 안
                Dim classFolders = GetClassFolders(hak)
                ' Only classFolders(0) is examined, so a 종합시수표2 file in any later class folder is
                ' not picked up by this search.
                If classFolders.Count > 0 Then
                    Dim f = Path.Combine(classFolders(0).Item1, $"종합시수표2-{tyear}.dat")
                    If File.Exists(f) Then sisuFile = f
                End If

                ' 2순위: 학년 공통 종합시수표2
                If String.IsNullOrEmpty(sisuFile) Then
                    Dim f = Path.Combine(eduDir, $"종합시수표2-{tyear}.dat")
                    If File.Exists(f) Then sisuFile = f
                End If

                ' 3순위: 학년 공통 종합시수표
                If String.IsNullOrEmpty(sisuFile) Then
                    Dim f = Path.Combine(eduDir, $"종합시수표-{tyear}.dat")
                    If File.Exists(f) Then sisuFile = f
                End If

                ' 4순위: 1종합시수표 (반별)
                If String.IsNullOrEmpty(sisuFile) Then
                    Dim f = Path.Combine(eduDir, $"{hak}1종합시수표-{tyear}.dat")
                    If File.Exists(f) Then sisuFile = f
                End If

                ' 5순위: 학교자료 폴더 전체 시수조정표 (단일학급 학교 대비)
                If String.IsNullOrEmpty(sisuFile) Then
                    ' This school-wide path is the same for every grade, so all grades that fall
                    ' through to it read the same sheet.
                    Dim f = Path.Combine(basePath, "학교자료", $"종합시수표학교-{tyear}.dat")
                    If File.Exists(f) Then
                        sisuFile = f
                        Log($"  {hak}학년: 학교 전체 시수조정표 사용")
                    End If
                End If

                ' A grade with no file is logged and skipped without touching failCount; only a
                ' load failure or an exception counts as a failure.
                If String.IsNullOrEmpty(sisuFile) Then
                    Log($"  {hak}학년: 종합시수표 파일 없음")
                    Continue For
                End If

                Dim s = LoadSpreadFile(sisuFile)
                If s Is Nothing Then
                    Log($"  {hak}학년: 로드 실패")
                    failCount += 1
                    Continue For
                End If

                ' Both parsers fill this same table, so the eight column names and types here must
                ' match what ParseSisupyoHorizontal writes into it.
                Dim dt As New DataTable()
                dt.Columns.Add("학기구분", GetType(String))
                dt.Columns.Add("교과명", GetType(String))
                dt.Columns.Add("기준시수", GetType(Integer))
                dt.Columns.Add("증감시수", GetType(Integer))
                dt.Columns.Add("편성시수", GetType(Integer))
                dt.Columns.Add("일학기시수", GetType(Integer))
                dt.Columns.Add("이학기시수", GetType(Integer))
                dt.Columns.Add("비례모드", GetType(String))
                Dim cnt = 0
                ' ★ 교과 × 학기 가로형 (종합시수표2) 파싱 시도
                Dim horizontalCount = ParseSisupyoHorizontal(s, hak, dt)
                ' A positive count saves the horizontal rows and skips the vertical reader
                ' entirely for this grade.
                If horizontalCount > 0 Then
                    EasyEduDb.Save시수조정(hak, tyear, dt)
                    Log($"  {hak}학년: 가로형 {horizontalCount}건 저장")
                    successCount += 1
                    Continue For
                ElseIf horizontalCount < 0 Then
                    ' ★ 0=구조 불일치(행 단위 폴백) / -1=가로형 헤더·자기 블록은 있으나 비어 있음(절대 다른 블록 안 타고 종료)
                    EasyEduDb.Save시수조정(hak, tyear, dt)
                    ' In the -1 case the parser returns before adding any rows, so the table
                    ' passed to Save시수조정 is empty, and successCount is not raised.
                    Log($"  {hak}학년: 가로형(내 학년 블록 비어 있음) — 저장 생략·기존 행 정리")
                    Continue For
                End If

                ' 세로형 (기존 종합시수표): 각 행 = 교과×학기
                For row = 0 To s.RowCount - 1
                    ' Vertical layout: column 1 holds the subject, and columns 2 to 5 hold the
                    ' base, change, scheduled and proportional values.
                    Dim subj = SafeGet(s, row, 1)
                    If String.IsNullOrWhiteSpace(subj) Then Continue For
                    ' 총합/소계 행 스킵
                    If subj.Contains("교과") OrElse subj.Contains("합계") OrElse subj.Contains("총") Then Continue For
                    If subj = "교과명" Then Continue For

                    ' Rows are split by position, not content: with 40 rows, rows 0–19 are tagged
                    ' 1학기 and rows 20–39 are tagged 2학기.
                    Dim hakMid = s.RowCount \ 2 ' 전반부=1학기, 후반부=2학기
                    Dim semester = If(row < hakMid, "1학기", "2학기")

                    ' 가로 배열: 교과명/기준시수/증감시수/편성시수/비례계산
                    Dim gijunTxt = SafeGet(s, row, 2)
                    Dim jeungTxt = SafeGet(s, row, 3)
                    Dim pyeonseonTxt = SafeGet(s, row, 4)
                    Dim biraeTxt = SafeGet(s, row, 5)

                    ' Blank or non-numeric cells leave the value at 0 instead of throwing.
                    Dim gijun = 0 : Integer.TryParse(gijunTxt, gijun)
                    Dim jeung = 0 : Integer.TryParse(jeungTxt, jeung)
                    Dim pyeon = 0 : Integer.TryParse(pyeonseonTxt, pyeon)
                    ' A missing scheduled value is derived: base 5 and change -1 with a blank
                    ' column 4 give 4.
                    If pyeon = 0 Then pyeon = gijun + jeung

                    Dim nr = dt.NewRow()
                    nr("학기구분") = semester
                    nr("교과명") = subj
                    nr("기준시수") = gijun
                    nr("증감시수") = jeung
                    nr("편성시수") = pyeon
                    nr("일학기시수") = 0
                    nr("이학기시수") = 0
                    ' Only the text "1" or "true" in any letter case marks the row as 비례; anything
                    ' else stores an empty string.
                    nr("비례모드") = If(biraeTxt = "1" OrElse biraeTxt.ToLower() = "true", "비례", "")
                    dt.Rows.Add(nr)
                    cnt += 1
                Next
                ' A sheet that yields no rows is logged but is neither saved nor counted as a
                ' success or a failure.
                If cnt > 0 Then
                    EasyEduDb.Save시수조정(hak, tyear, dt)
                    Log($"  {hak}학년: {cnt}건 저장")
                    successCount += 1
                Else
                    Log($"  {hak}학년: 데이터 없음")
                End If
            Catch ex As Exception
                Log($"  {hak}학년 오류: {ex.Message}")
                failCount += 1
            End Try
        Next
    End Sub

    ''' <summary>
    ''' 종합시수표2 가로형 파서 (교과 × 학기).
    ''' 시트 구조:
    '''   rowIdx N   : 구분 | 과목 | 1학년 | 2학년 | ... | 총계
    '''   rowIdx N+1 : (교사) 본교 기준시수 | 해당 없음  ← 서브헤더
    '''   rowIdx N+2 : <국> 교과부 기준시수       3       3      ...
    '''   rowIdx N+3 : <수> 교과부 기준시수       4       4      ...
    ''' 반환:
    '''   > 0 : 해당 학년 그룹에서 파싱된 행 수 (성공)
    '''   = 0 : 구조 불일치 — 세로형 등 다른 형식, 행 단위 폴백 가능
    '''   < 0 : 가로형(헤더 있음)이나 해당 학년 자기 블록이 없거나 값이 전부 비어 있음 — 폴백 금지
    ''' </summary>
    Friend Function ParseSisupyoHorizontal(s As SheetView, hak As Integer, dt As DataTable) As Integer
        ' Any exception returns 0, which lets the caller fall back to the vertical reader.
        Try
            ' 1) "구분/과목" 헤더 행 찾기 (상위 10행 범위)
            Dim hdrRow As Integer = -1
            ' Only the first ten rows, or fewer on a short sheet, are searched. Column 1 must
            ' contain both 구분 and 과목 in the same cell.
            Dim earlyMax As Integer = Math.Min(9, s.RowCount - 1)
            Dim ri As Integer
            For ri = 0 To earlyMax
                Dim nm = SafeGet(s, ri, 1)
                If nm.Contains("구분") AndAlso nm.Contains("과목") Then hdrRow = ri : Exit For
            Next
            If hdrRow < 0 Then Return 0

            ' 2) 학년 블록 열 찾기: hdrRow 의 idx5 열부터 총계 전까지 (최대 idx30)
            '    → [(colIdx, hakName)] 리스트
            Dim hakCols As New List(Of Tuple(Of Integer, String))
            Dim ci As Integer
            ' Header columns 5 through 30 are scanned left to right. A cell containing 총계 ends the
            ' scan and blanks are skipped. Each kept header text later becomes the 교과명 of one
            ' output row.
            For ci = 5 To Math.Min(s.ColumnCount - 1, 30)
                Dim hv = CleanWs(SafeGet(s, hdrRow, ci))
                If hv.Contains("총계") Then Exit For
                If hv = "" Then Continue For
                hakCols.Add(Tuple.Create(ci, hv))
            Next
            If hakCols.Count = 0 Then Return 0

            ' 3) 학년 블록의 서브 헤더 행 찾기
            '    idx4 열 셀에 "교과부 기준시수" 문자열이 있으면 서브헤더로 판단
            Dim secRows As New List(Of Integer)
            ' 헤더 바로 다음 행부터 찾되, 이전 블록 침범 방지 위해 hdrRow+1 ~ 끝까지
            For ri = hdrRow + 1 To s.RowCount - 1
                ' Every row after the header whose column 4 contains both 교과부 and 기준시수 is
                ' collected, so several grade blocks can appear in one sheet.
                Dim tok = CleanWs(SafeGet(s, ri, 4))
                If tok.Contains("기준시수") AndAlso tok.Contains("교과부") Then
                    secRows.Add(ri)
                End If
            Next
            If secRows.Count = 0 Then Return 0

            ' 해당 학년에 맞는 서브헤더 행 선택
            '   우선 순위: idx2 열이 "{hak}학년"으로 시작하는 행 → 없으면 홀수 학년=0번째, 짝수 학년=1번째 블록
            Dim targetSecRow As Integer = -1
            ' A block whose column 2 starts with the grade label wins. Otherwise parity picks the
            ' block: grade 3 takes secRows(0) and grade 4 takes secRows(1). Grade 4 with only one
            ' block gets none and returns 0.
            For Each sr In secRows
                Dim bName = CleanWs(SafeGet(s, sr, 2))
                If bName.StartsWith($"{hak}학년") Then targetSecRow = sr : Exit For
            Next
            If targetSecRow < 0 Then
                Dim idxOrder = If(hak Mod 2 = 1, 0, 1)
                If idxOrder < secRows.Count Then targetSecRow = secRows(idxOrder)
            End If
            If targetSecRow < 0 Then Return 0

            ' 4) 본교/증감 행 찾기 (targetSecRow ~ +4)
            Dim subjRow As Integer = targetSecRow
            Dim bongyoRow As Integer = -1
            Dim jeungRow As Integer = -1
            ' The sub-header row itself supplies the base values. The window is that row plus the
            ' four rows below it, clipped to the sheet. A later matching label overwrites an
            ' earlier one, and a label mentioning 비율 is not taken as the change row.
            For ri = targetSecRow To Math.Min(targetSecRow + 4, s.RowCount - 1)
                Dim lbl = CleanWs(SafeGet(s, ri, 4))
                If lbl.Contains("본교") Then bongyoRow = ri
                If lbl.Contains("증감") AndAlso Not lbl.Contains("비율") Then jeungRow = ri
            Next

            ' 5) 유효 블록? 기준시수 행 또는 본교 행에 값이 하나라도 있으면 유효
            Dim hasValue = False
            ' A block counts as present if any header column has text in the base row or, when
            ' found, in the 본교 row; the change row alone does not qualify.
            For Each hc In hakCols
                If SafeGet(s, subjRow, hc.Item1).Trim() <> "" Then hasValue = True : Exit For
                If bongyoRow >= 0 AndAlso SafeGet(s, bongyoRow, hc.Item1).Trim() <> "" Then hasValue = True : Exit For
            Next
            If Not hasValue Then Return -1 ' 가로형 헤더는 있으나 해당 학년 블록 비어 있음 → 폴백 금지

            ' 6) 학년 블록 열마다 기준/증감/편성 시수를 dt에 추가
            Dim semester As String = If(hak Mod 2 = 1, "홀수학년", "짝수학년")
            Dim cnt = 0
            ' 학기구분 here carries grade parity, 홀수학년 or 짝수학년, rather than a semester. One row is
            ' emitted per header column, even when that column's cells are blank.
            For Each hc In hakCols
                Dim baseVal = ParseIntLoose(SafeGet(s, subjRow, hc.Item1))
                Dim bongyoVal = If(bongyoRow >= 0, ParseIntLoose(SafeGet(s, bongyoRow, hc.Item1)), 0)
                Dim jeungVal = If(jeungRow >= 0, ParseIntLoose(SafeGet(s, jeungRow, hc.Item1)), 0)
                ' An empty or zero 본교 value is derived: base 3 with change "+1" gives 4, since
                ' ParseIntLoose drops the plus sign.
                If bongyoVal = 0 Then bongyoVal = baseVal + jeungVal
                Dim nr = dt.NewRow()
                nr("학기구분") = semester
                nr("교과명") = NormalizeSisuSubject(hc.Item2, hak)
                nr("기준시수") = baseVal
                nr("증감시수") = jeungVal
                nr("편성시수") = bongyoVal
                nr("일학기시수") = 0
                nr("이학기시수") = 0
                nr("비례모드") = ""
                dt.Rows.Add(nr)
                cnt += 1
            Next
            Return cnt
        Catch
            Return 0
        End Try
    End Function

    ''' <summary>다중행/공백 정리</summary>
    Private Shared Function CleanWs(v As String) As String
        ' Nothing becomes an empty string, so callers can use Contains and StartsWith on the
        ' result.
        If v Is Nothing Then Return ""
        ' Line breaks and ASCII spaces are removed anywhere in the text, so a header written as "총
        ' 계" or split over two lines still matches 총계. Trim then drops any remaining leading or
        ' trailing whitespace, such as tabs.
        Return v.Replace(vbCrLf, "").Replace(vbLf, "").Replace(vbCr, "").Replace(" ", "").Trim()
    End Function

    Private Shared Function ParseIntLoose(v As String) As Integer
        If v Is Nothing Then Return 0
        Dim n = 0
        ' Every plus sign is removed before parsing, so "+2" gives 2 and "-2" stays -2. Text such
        ' as "3시간" or a blank fails TryParse and yields 0.
        Integer.TryParse(v.Trim().Replace("+", ""), n)
        Return n
    End Function

    ''' <summary>시간표 과목 약어를 정식 교과명으로 변환</summary>
    Friend Shared Function FixedShortToFull(sh As String) As String
        ' Short and full forms map to one canonical name. The three 창체 sub-activities get
        ' bracketed names that FixedDisplayLetter turns back into 자, 동 and 진.
        Select Case sh
            Case "국어", "국"
                Return "국어"
            Case "수학", "수"
                Return "수학"
            Case "바생", "바", "바른생활"
                Return "바른생활"
            Case "슬생", "슬", "슬기로운생활"
                Return "슬기로운생활"
            Case "즐생", "즐", "즐거운생활"
                Return "즐거운생활"
            Case "사회"
                Return "사회"
            Case "도덕"
                Return "도덕"
            Case "과학"
                Return "과학"
            Case "실과"
                Return "실과"
            Case "체육"
                Return "체육"
            Case "음악"
                Return "음악"
            Case "미술"
                Return "미술"
            Case "영어"
                Return "영어"
            Case "통합", "통"
                Return "통합"
            Case "창체", "창"
                Return "창체"
            Case "자율", "자율자치", "자율자치활동"
                Return "창체(자율)"
            Case "동아리", "동아리활동"
                Return "창체(동아리)"
            Case "진로", "진로활동"
                Return "창체(진로)"
        End Select
        ' Any other text starting with 창 falls back to plain 창체, and every remaining value returns
        ' an empty string.
        If sh.StartsWith("창") Then
            Return "창체"
        Else
            Return ""
        End If
    End Function

    ''' <summary>정식 교과명을 표시용 한 글자로 변환 (없으면 fallbackCode, 그것도 없으면 교과명)</summary>
    Friend Shared Function FixedDisplayLetter(fullSubj As String, fallbackCode As String) As String
        Select Case fullSubj
            Case "국어"
                Return "국"
            Case "수학"
                Return "수"
            Case "바른생활"
                Return "바"
            Case "슬기로운생활"
                Return "슬"
            Case "즐거운생활"
                Return "즐"
            Case "사회"
                Return "사"
            Case "도덕"
                Return "도"
            Case "과학"
                Return "과"
            Case "실과"
                Return "실"
            Case "체육"
                Return "체"
            Case "음악"
                Return "음"
            Case "미술"
                Return "미"
            Case "영어"
                Return "영"
            Case "통합"
                Return "통"
            Case "창체"
                Return "창"
            Case "창체(자율)"
                Return "자"
            Case "창체(동아리)"
                Return "동"
            Case "창체(진로)"
                Return "진"
        End Select
        ' An unmatched name returns fallbackCode when it is non-empty. VB's <> treats Nothing as
        ' equal to "", so a Nothing fallback also returns fullSubj.
        Return If(fallbackCode <> "", fallbackCode, fullSubj)
    End Function

    ''' <summary>
    ''' 3학년 이상에서 창의적체험활동/학교자율시간 교과명을 줄임 표기로 통일.
    ''' </summary>
    Private Shared Function NormalizeSisuSubject(nm As String, hak As Integer) As String
        ' Grades 1 and 2 keep the header text unchanged. From grade 3 on, the long 창의적체험활동 header
        ' is shortened and both 학교자율 spellings are unified.
        If hak >= 3 Then
            If nm = "창의적체험활동" Then Return "창체"
            If nm = "학교자율시간" OrElse nm = "학교자율" Then Return "학교자율"
        End If
        Return nm
    End Function

    ' ════════════════════════════════════════════════════════
    '  기본시간표 가져오기
    ' ════════════════════════════════════════════════════════
    Private Sub Import기본시간표()
        Log("── 기본시간표 가져오기 ──")
        For hak = 1 To 6
            ' Unlike Import종합시수표, every class folder is processed here, with Item1 as its
            ' directory and Item2 as the ban value passed to Save기본시간표.
            Dim classFolders = GetClassFolders(hak)
            If classFolders.Count = 0 Then
                Log($"  {hak}학년: 반 폴더 없음")
                Continue For
            End If

            For Each classInfo In classFolders
                Dim classDir = classInfo.Item1
                Dim ban = classInfo.Item2

                For hakgi = 1 To 2
                    Dim hakgiStr = $"{hakgi}학기"
                    UpdateProgress("기본시간표", $"{hak}학년 {ban}반 {hakgiStr}")
                    Try
                        Dim timeFile = Path.Combine(classDir, $"{hakgiStr}기본시간표.dat")
                        ' Continue For here moves on to the next semester; a missing file is
                        ' neither logged nor counted as a failure.
                        If Not File.Exists(timeFile) Then Continue For

                        Dim s = LoadSpreadFile(timeFile)
                        ' A load failure is counted in failCount but produces no log line.
                        If s Is Nothing Then
                            failCount += 1
                            Continue For
                        End If

                        Dim dt As New DataTable()
                        dt.Columns.Add("요일", GetType(String))
                        dt.Columns.Add("교시", GetType(Integer))
                        dt.Columns.Add("과목명", GetType(String))

                        Dim cnt = 0
                        ' The grid is fixed: rows 4–11 are periods 1–8, and columns 3–7 map to the
                        ' five entries of DayNames. For example, the cell at row 6, column 5
                        ' becomes period 3 on DayNames(2).
                        For period = 0 To 7
                            Dim actualRow = 4 + period
                            For day = 0 To 4
                                Dim actualCol = 3 + day
                                Dim val = SafeGet(s, actualRow, actualCol)
                                If String.IsNullOrWhiteSpace(val) Then Continue For

                                Dim nr = dt.NewRow()
                                nr("요일") = DayNames(day)
                                nr("교시") = period + 1
                                nr("과목명") = val
                                dt.Rows.Add(nr)
                                cnt += 1
                            Next
                        Next

                        ' A grid with no filled cells is neither saved nor counted.
                        If cnt > 0 Then
                            EasyEduDb.Save기본시간표(hak, ban, hakgiStr, tyear, dt)
                            Log($"  {hak}학년 {ban}반 {hakgiStr}: {cnt}건")
                            successCount += 1
                        End If
                    Catch ex As Exception
                        Log($"  {hak}학년 {ban}반 {hakgiStr} 오류: {ex.Message}")
                        failCount += 1
                    End Try
                Next
            Next
        Next
    End Sub

End Class
End Namespace

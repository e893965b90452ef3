' Shared helpers for the import service, which reads Spread-format sheets from per-grade,
' per-class folders and normalizes what it reads. Files are opened through LoadSpreadFile, cells
' are read through SafeGet, and DetectCurriLayout picks a layout tag from the column count and
' label cells. Dates go through FormatDate and then 해옮김 when yearShift is non-zero. 요일맞춤 and
' 주말공휴일피하기 then correct weekday letters and move dates off weekends and holidays, recording each
' move in 옮김점검. The holiday set loads lazily once per instance, and progress is the count of
' UpdateProgress calls measured against totalSteps.
Imports System.Data
Imports System.IO
Imports System.Text.RegularExpressions
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Services
    Partial Public Class ImportVb6DataService

        Public Property WebSido As String = ""
        Public Property WebSchool As String = ""
        ''' <summary>
        ''' UpdateProgress divides currentStep by this; leaving it at 0 makes every reported
        ''' percentage 0.
        ''' </summary>
        Private totalSteps As Integer = 0
        Private currentStep As Integer = 0
        Private successCount As Integer = 0
        Private failCount As Integer = 0
        Private ReadOnly emptyFiles As New List(Of String)

        ' 과목약자 → 과목명
        Private ReadOnly SubjectCodes12 As String() = {"국", "수", "통", "바", "슬", "즐", "창", "종", "융", "자", "동", "봉", "진", "정", "보", "한", "독", "환", "외", "안", "인", "문", "입"}
        ''' <summary>
        ''' GetSubjectCodes picks one of the three code rows by grade: this one for grades 3–4, the
        ''' previous one for grades 1–2, and the next one for grade 5 and above.
        ''' </summary>
        Private ReadOnly SubjectCodes34 As String() = {"국", "수", "사", "과", "도", "체", "음", "미", "영", "창", "종", "융", "통", "자", "동", "봉", "진", "정", "보", "한", "독", "환", "외", "안", "인", "문"}
        Private ReadOnly SubjectCodes56 As String() = {"국", "수", "사", "과", "도", "실", "체", "음", "미", "영", "창", "종", "융", "통", "자", "동", "봉", "진", "정", "보", "한", "독", "환", "외", "안", "인", "문"}
        ''' <summary>
        ''' GetSubjectName falls back to the code itself when a code has no entry here.
        ''' </summary>
        Private ReadOnly SubjectMap As New Dictionary(Of String, String) From {
        {"국", "국어"}, {"수", "수학"}, {"사", "사회"}, {"과", "과학"},
        {"도", "도덕"}, {"실", "실과"}, {"체", "체육"}, {"음", "음악"},
        {"미", "미술"}, {"영", "영어"}, {"바", "바른생활"}, {"슬", "슬기로운생활"},
        {"즐", "즐거운생활"}, {"창", "창체"}, {"종", "창체(종합)"}, {"학", "학자(학교자율)"},
        {"자", "창체(자율)"}, {"동", "창체(동아리)"}, {"봉", "창체(봉사)"}, {"진", "창체(진로)"},
        {"안", "안전"}, {"환", "환경"}, {"독", "독서"}, {"인", "인성"},
        {"통", "통합"}, {"정", "정보"}, {"보", "보건"}, {"한", "한자"},
        {"외", "외국어"}, {"문", "문화"}, {"입", "입학초기"}
    }
        ''' <summary>
        ''' Five offsets spaced eight columns apart.
        ''' </summary>
        Private ReadOnly YearlyColOffsets As Integer() = {16, 24, 32, 40, 48}
        Private ReadOnly DayNames As String() = {"월", "화", "수", "목", "금"}
        ''' <summary>
        ''' It is set only by the three-argument constructor, so the parameterless constructor never
        ''' shifts dates.
        ''' </summary>
        Private ReadOnly yearShift As Integer = 0      ' 0=변환없음(원양식), N=날짜를 N년 옮김

        ''' <summary>옮김 점검 목록 ― 사용자가 봐야 할 점검.
        ''' 주말·공휴일에 걸려 옮겨진 날짜와 옮길 자리를 찾지 못한 날짜.
        ''' 주말공휴일피하기()가 날짜를 옮기거나 못 옮길 때마다 여기에 한 줄 쌓인다.</summary>
        Public ReadOnly 옮김점검 As New List(Of String)()

        Public Sub New()
            basePath = AppSettings.GetBasePath()
            tyear = AppSettings.gYear
        End Sub

        Public Sub New(customBasePath As String, customYear As String, Optional yearShiftIn As Integer = 0)
            basePath = customBasePath
            ' The two-argument If substitutes AppSettings.gYear only when customYear is Nothing.
            tyear = If(customYear, AppSettings.gYear)
            yearShift = yearShiftIn
        End Sub

        '═══════════════════════════════════════════════════
        ' Spread 헬퍼
        '═══════════════════════════════════════════════════
        Private Function SafeGet(s As SheetView, row As Integer, col As Integer) As String
            Try
                ' Null sheets, negative indexes and out-of-range indexes all yield an empty
                ' string, so callers can probe cells past the sheet edge without checking bounds.
                If s Is Nothing OrElse row >= s.RowCount OrElse col >= s.ColumnCount OrElse row < 0 OrElse col < 0 Then Return ""
                Dim val = s.Cells(row, col).Value
                If val Is Nothing Then Return ""
                Return val.ToString().Trim()
            Catch
                Return ""
            End Try
        End Function

        ' 이관 검증용 ― 원본 파일을 열어 시트를 반환한다.
        Friend Function LoadSpreadFileForVerify(filePath As String) As SheetView
            Return LoadSpreadFile(filePath)
        End Function

        ' Spread 파일 로드 (캐시 없이 직접)
        Private Function LoadSpreadFile(filePath As String) As SheetView
            If Not File.Exists(filePath) Then Return Nothing
            Dim sp As FpSpread = Nothing
            Try
                sp = New FpSpread()
                ' A small hidden control is enough because it only serves to load the file and is
                ' never shown.
                sp.Size = New Size(10, 10)
                sp.Visible = False
                sp.Open(filePath)
                If sp.Sheets.Count = 0 Then
                    ' The control is disposed on the failure paths only; on success the returned
                    ' sheet stays attached to it.
                    sp.Dispose()
                    Return Nothing
                End If
                Return sp.ActiveSheet
            Catch ex As Exception
                If sp IsNot Nothing Then sp.Dispose()
                Log($"  [오류] 파일 로드 실패: {filePath} - {ex.Message}")
                Return Nothing
            End Try
        End Function

        '═══════════════════════════════════════════════════
        ' 학반기본경로 스캔 — 폴더 목록 반환 (학반순 정렬)
        '═══════════════════════════════════════════════════
        Private Function GetClassFolders(학년 As Integer) As List(Of Tuple(Of String, Integer))
            Dim result As New List(Of Tuple(Of String, Integer))
            Dim gradeFolder = Path.Combine(basePath, $"{학년}학년교육과정")
            If Not Directory.Exists(gradeFolder) Then Return result

            ' Only subfolders whose names start with the grade prefix are examined, and a folder
            ' whose class number comes back as 0 is dropped.
            Dim dirs = Directory.GetDirectories(gradeFolder, $"{학년}학년*")
            For Each dir As String In dirs
                Dim folderName = Path.GetFileName(dir)
                Dim num = ExtractBanNumber(folderName, 학년)
                If num > 0 Then
                    result.Add(Tuple.Create(dir, num))
                End If
            Next
            ' Sorting by the extracted number gives class order, e.g. numbers 10, 2, 1 come out as
            ' 1, 2, 10, unlike a plain name sort.
            result.Sort(Function(a, b) a.Item2.CompareTo(b.Item2))
            Return result
        End Function

        Private Function ExtractBanNumber(folderName As String, 학년 As Integer) As Integer
            ' For grade 3, "3학년2반" captures 2 and "3학년12" captures 12.
            Dim m = Regex.Match(folderName, $"{학년}학년(\d+)반?")
            If m.Success Then
                Dim n As Integer
                If Integer.TryParse(m.Groups(1).Value, n) Then Return n
            End If
            ' With no number, the grade prefix and "반" are stripped, and what remains decides the
            ' value.
            Dim sfx = folderName.Replace($"{학년}학년", "").Replace("반", "").Trim()
            ' The suffix "t" is fixed at 90.
            If sfx = "t" Then Return 90
            ' Any other suffix starting with a non-digit maps into 91–99, taken from its string
            ' hash modulo 9 plus 91; a suffix starting with a digit, or an empty one, gives 0 and
            ' the folder is skipped.
            If sfx.Length > 0 AndAlso Not Char.IsDigit(sfx(0)) Then Return 90 + (Math.Abs(sfx.GetHashCode()) Mod 9) + 1
            Return 0
        End Function

        '═══════════════════════════════════════════════════
        ' 과목 코드 행 선택
        '═══════════════════════════════════════════════════
        Private Function GetSubjectCodes(학년 As Integer) As String()
            If 학년 <= 2 Then Return SubjectCodes12
            If 학년 <= 4 Then Return SubjectCodes34
            Return SubjectCodes56
        End Function

        Private Function GetSubjectName(code As String) As String
            If SubjectMap.ContainsKey(code) Then Return SubjectMap(code)
            Return code
        End Function

        '═══════════════════════════════════════════════════
        ' 교육과정 양식 감지
        '   열 60개 이상 → P81
        '   열 40개 이상: (1) 4열이 「n / m」 꼴이거나 5열이 「활동」으로 끝나면 → C50
        '                 (2) 1열·3열 라벨이 「버튼 부호변경」 양식과 다르면 → C50
        '   그 외 → LEGACY
        '═══════════════════════════════════════════════════
        Friend Function DetectCurriLayout(s As SheetView) As String
            ' A missing sheet is treated as the LEGACY layout.
            If s Is Nothing Then Return "LEGACY"

            ' Only the first 121 rows at most are examined for label evidence.
            Dim scanMax As Integer = Math.Min(s.RowCount - 1, 120)
            ' Any sheet with 60 or more columns is reported as P81, whatever its cells contain.
            If s.ColumnCount >= 60 Then
                For row = 0 To scanMax
                    If SafeGet(s, row, 22).Trim() <> "" OrElse SafeGet(s, row, 24).Trim() <> "" OrElse SafeGet(s, row, 31).Trim() <> "" Then
                        Return "P81"
                    End If
                Next
                Return "P81"
            End If

            If s.ColumnCount >= 40 Then
                ' (1) 4열이 「n / m」 꼴이거나 5열이 「활동」으로 끝나면 C50
                For row = 0 To scanMax
                    Dim c4 As String = SafeGet(s, row, 4).Trim()
                    Dim c5 As String = SafeGet(s, row, 5).Trim()
                    ' A cell like "3 / 5" in column 4, or a column-5 text ending in "활동", marks
                    ' C50 on the first such row.
                    If Regex.IsMatch(c4, "^\d+\s*/\s*\d+$") OrElse c5.EndsWith("활동") Then
                        Return "C50"
                    End If
                Next
                ' (2) 1열이나 3열 라벨이 「버튼 부호변경」 양식이 아니면 C50
                For row = 0 To scanMax
                    Dim c1 As String = SafeGet(s, row, 1).Trim()
                    Dim c3 As String = SafeGet(s, row, 3).Trim()
                    ' Column 1 may be blank or contain the label; column 3 must be blank or
                    ' contain it. The first row breaking either condition marks C50.
                    If Not (c1 = "" OrElse c1.Contains("버튼 부호변경")) OrElse
                       (c3 <> "" AndAlso Not c3.Contains("버튼 부호변경")) Then
                        Return "C50"
                    End If
                Next
            End If
            Return "LEGACY"
        End Function

        ' 날짜 문자열을 yyyy-MM-dd로 맞춘 뒤 해옮김()으로 넘긴다.
        '   • 8자리 숫자(구분자 -, /, . 제거 후) → yyyy-MM-dd
        '   • 이미 yyyy-MM-dd 꼴이면 그대로
        '   • 그 밖에 날짜로 읽히면 yyyy-MM-dd로
        '   • 날짜로 읽히지 않으면 원문(앞뒤 공백 제거)을 돌려준다.
        Private Function FormatDate(raw As String) As String
            If String.IsNullOrWhiteSpace(raw) Then Return ""
            ' Separators are stripped only to test for an 8-digit form: "2024.03.02" becomes
            ' "20240302", which is rebuilt as "2024-03-02" and then shifted.
            Dim d = raw.Replace("-", "").Replace("/", "").Replace(".", "").Trim()
            ' Eight digits always fit in Integer, so the TryParse fails only on non-digit
            ' characters.
            If d.Length = 8 AndAlso Integer.TryParse(d, Nothing) Then
                Return 해옮김($"{d.Substring(0, 4)}-{d.Substring(4, 2)}-{d.Substring(6, 2)}")
            End If
            ' 이미 yyyy-MM-dd 꼴이면 그대로 통과
            If raw.Length = 10 AndAlso raw(4) = "-"c AndAlso raw(7) = "-"c Then Return 해옮김(raw)
            Dim f As DateTime
            ' Other readable forms are reformatted through DateTime.TryParse using the current
            ' culture.
            If DateTime.TryParse(raw.Trim(), f) Then Return 해옮김(f.ToString("yyyy-MM-dd"))
            Return raw.Trim()
        End Function

        ' 날짜를 yearShift 해만큼 옮긴다(OverlapGuard.요일중심해옮김).
        ' yearShift=0 이거나 날짜로 읽히지 않으면 그대로 돌려준다.
        Private Function 해옮김(s As String) As String
            If yearShift = 0 Then Return s
            Dim d As Date
            If Not Date.TryParse(s, d) Then Return s
            ' The shift itself is delegated to OverlapGuard, with the working year from
            ' AppSettings.gYearInt.
            Return DevExpress.WindowsMailClient.Win.Modules.Hangsa.OverlapGuard.요일중심해옮김(d, yearShift, AppSettings.gYearInt).ToString("yyyy-MM-dd")
        End Function

        ' yearShift가 있으면 옮긴 날짜의 요일 글자를 돌려준다.
        ' 날짜로 읽히지 않으면 원래 요일을 유지한다.
        Private Function 요일맞춤(dateStr As String, origDay As String) As String
            If yearShift = 0 Then Return origDay
            Dim d As Date
            ' DayOfWeek counts from Sunday = 0, so it indexes this seven-letter string directly.
            If Date.TryParse(dateStr, d) Then Return "일월화수목금토"(d.DayOfWeek).ToString()
            Return origDay
        End Function

        ' 공휴일 목록을 한 번만 읽어 둔다. 옮긴 날짜가 주말·공휴일에 떨어지면
        ' 주말공휴일피하기()가 가까운 평일로 옮길 때 쓴다.
        Private Sub 공휴일셋확보()
            ' The set is built once and reused on later calls.
            If _공휴일셋 IsNot Nothing Then Return
            ' The set is created before the database read, so a failed read leaves it empty and
            ' the load is not retried.
            _공휴일셋 = New HashSet(Of Date)()
            Try
                Dim dt = EasyEduDb.Get공휴일(1)
                If dt IsNot Nothing Then
                    For Each row As DataRow In dt.Rows
                        Dim d As Date
                        ' Dots in the stored 날짜 value are turned into dashes before parsing, and
                        ' only the date part is kept.
                        If Date.TryParse(Convert.ToString(row("날짜")).Trim().Replace(".", "-"), d) Then _공휴일셋.Add(d.Date)
                    Next
                End If
            Catch
            End Try
        End Sub
        Private Function 주말공휴일피하기(dateVal As String, name As String) As String
            ' With no year shift, dates are never moved, because only shifted dates can land on a
            ' weekend or holiday.
            If yearShift = 0 Then Return dateVal
            Try
                Dim d As Date
                If Not Date.TryParse(dateVal, d) Then Return dateVal
                공휴일셋확보()
                Dim 주말공휴일 = Function(x As Date) (x.DayOfWeek = DayOfWeek.Saturday OrElse x.DayOfWeek = DayOfWeek.Sunday OrElse _공휴일셋.Contains(x.Date))
                If 주말공휴일(d) = False Then Return dateVal
                Dim 주말 As String = If(d.DayOfWeek = DayOfWeek.Saturday OrElse d.DayOfWeek = DayOfWeek.Sunday, "주말", "공휴일")
                Dim 범위시작 As New Date(AppSettings.gYearInt, 3, 1)
                Dim 범위끝 As New Date(AppSettings.gYearInt + 1, 2, Date.DaysInMonth(AppSettings.gYearInt + 1, 2))
                ' The search alternates outward, later before earlier at each distance. A Saturday
                ' first tries Sunday, which is still a weekend, then the Friday before it, which
                ' wins unless it is a holiday.
                For 간격 As Integer = 1 To 30
                    For Each x As Date In {d.AddDays(간격), d.AddDays(-간격)}
                        ' Candidates must stay within March 1 of the working year through the last
                        ' day of the following February; DaysInMonth covers leap years.
                        If x < 범위시작 OrElse x > 범위끝 Then Continue For
                        If 주말공휴일(x) = False Then
                            ' Each move is logged as one line, and the log stops growing at 200
                            ' entries.
                            If 옮김점검.Count < 200 Then 옮김점검.Add(d.ToString("M.dd") & "(" & "일월화수목금토"(d.DayOfWeek) & ") " & name & " — " & 주말 & " → " & x.ToString("M.dd") & "(" & "일월화수목금토"(x.DayOfWeek) & ")로 옮김")
                            Return x.ToString("yyyy-MM-dd")
                        End If
                    Next
                Next
                ' After 30 days each way with no weekday found, the date is left unchanged and
                ' flagged for manual correction.
                If 옮김점검.Count < 200 Then 옮김점검.Add(d.ToString("M.dd") & "(" & "일월화수목금토"(d.DayOfWeek) & ") " & name & " — " & 주말 & " (옮길 자리 없음 — 날짜를 손봐 주세요)")
            Catch
            End Try
            ' Unparsable input and any exception also return the original string.
            Return dateVal
        End Function

        Private Sub Log(message As String)
            RaiseEvent LogMessage(message)
        End Sub

        Private Sub UpdateProgress(category As String, detail As String)
            currentStep += 1
            ' Integer division truncates: with totalSteps 7 and currentStep 3, 300 \ 7 gives 42.
            ' The result is capped at 100 if calls exceed totalSteps, and is 0 when totalSteps is
            ' 0.
            Dim pct = If(totalSteps > 0, Math.Min(100, currentStep * 100 \ totalSteps), 0)
            RaiseEvent ProgressChanged(category, detail, pct)
        End Sub
    End Class
End Namespace

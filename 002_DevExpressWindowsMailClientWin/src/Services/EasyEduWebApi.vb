Imports System.Data
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Services
    ''' <summary>
    ''' 학교 공유 자료의 웹 저장/불러오기(학년·학교 행사, 학사일정·공휴일, 관련영역, 시수, 기본·연간·전담 시간표,
    ''' 비교과, 주간학습, 통계, 공유 기록) — EduApiClient 호출을 지금 학교(AppSettings)·학년도로 묶는다.
    ''' Save*ToWeb 은 성공 "OK"(기본시간표 "저장 완료", 비교과 "n건 웹 공유 저장"), 아니면 사유 문구.
    ''' </summary>
    Public Class EasyEduWebApi
        ''' <summary>
        ''' Protected keeps outside code from creating instances, since every member is Shared,
        ''' while still letting LanleNixWebApi derive from this class.
        ''' </summary>
        Protected Sub New()
        End Sub

        ''' <summary>전담 연간 공유본 행들. 학기("연간"/"1학기"/"2학기")로도 골라 볼 수 있다.</summary>
        Public NotInheritable Class JeondamYearRows
            Inherits List(Of Dictionary(Of String, String))

            ''' <summary>
            ''' The given rows are copied into the list as they are. A Nothing row is kept as an
            ''' element, and 학기값 then reads its semester as "".
            ''' </summary>
            Public Sub New(rows As IEnumerable(Of Dictionary(Of String, String)))
                MyBase.New(rows)
            End Sub

            ''' <summary>
            ''' True when at least one row's 학기 text equals the argument exactly. A row without the
            ''' key counts as "", so ContainsKey("") matches rows that have no semester.
            ''' </summary>
            Public Function ContainsKey(학기 As String) As Boolean
                Return Me.Any(Function(r) 학기값(r) = 학기)
            End Function

            ''' <summary>
            ''' Overloads sits beside List's integer indexer, so rows("1학기") filters by semester
            ''' while rows(0) still returns the first row. A new list is built on each read. An
            ''' unknown semester gives an empty list, not a KeyNotFoundException as a Dictionary
            ''' would.
            ''' </summary>
            Default Public Overloads ReadOnly Property Item(학기 As String) As List(Of Dictionary(Of String, String))
                Get
                    Return Me.Where(Function(r) 학기값(r) = 학기).ToList()
                End Get
            End Property

            ''' <summary>
            ''' Null-safe semester read: a Nothing row, a missing "학기" key and a stored Nothing
            ''' value all give "".
            ''' </summary>
            Private Shared Function 학기값(r As Dictionary(Of String, String)) As String
                Dim v As String = Nothing
                Return If(r IsNot Nothing AndAlso r.TryGetValue("학기", v), If(v, ""), "")
            End Function
        End Class

        ''' <summary>
        ''' Region from settings. Nothing becomes "" and surrounding spaces are trimmed, so the Save
        ''' methods never pass Nothing as the region.
        ''' </summary>
        Private Shared Function Sido() As String
            Return If(AppSettings.gCity, "").Trim()
        End Function

        ''' <summary>
        ''' The settings school goes through EduApiClient.FullSchool, the same form that most Load
        ''' methods build from their school argument, so saves and loads address the same school
        ''' name.
        ''' </summary>
        Private Shared Function School() As String
            Return EduApiClient.FullSchool(AppSettings.gSchool)
        End Function

        ''' <summary>
        ''' LastServerError is read when this runs, so the call must come right after the failing
        ''' request. For example, an error text "E" gives "서버 저장 실패 (E)", and an empty one gives
        ''' just "서버 저장 실패".
        ''' </summary>
        Private Shared Function 실패문구() As String
            Return "서버 저장 실패" & If(EduApiClient.LastServerError <> "", " (" & EduApiClient.LastServerError & ")", "")
        End Function

        ''' <summary>
        ''' Both Nothing (no answer) and False count as failure. Only True gives "OK".
        ''' </summary>
        Private Shared Function 결과(ok As Boolean?) As String
            Return If(ok.GetValueOrDefault(), "OK", 실패문구())
        End Function

        ''' <summary>
        ''' An empty column name, a column the table lacks, or DBNull all give "". Callers can
        ''' therefore list columns a table may not have without checking first.
        ''' </summary>
        Private Shared Function 칸(r As DataRow, c As String) As String
            If c = "" OrElse Not r.Table.Columns.Contains(c) OrElse IsDBNull(r(c)) Then Return ""
            Return r(c).ToString()
        End Function

        ''' <summary>
        ''' Each row becomes a column name → text dictionary built through 칸. A Nothing table gives
        ''' an empty list, so Save연간시간표ToWeb can add counts without null checks.
        ''' </summary>
        Private Shared Function 행목록(dt As DataTable) As List(Of Dictionary(Of String, String))
            Dim lst As New List(Of Dictionary(Of String, String))
            If dt Is Nothing Then Return lst
            For Each r As DataRow In dt.Rows
                lst.Add(dt.Columns.Cast(Of DataColumn)().ToDictionary(Function(c) c.ColumnName, Function(c) 칸(r, c.ColumnName)))
            Next
            Return lst
        End Function

#Region "학년행사 · 학교행사"
        Public Shared Function Load학년행사FromWeb(sido As String, school As String, grade As Integer, year As String) As List(Of Dictionary(Of String, String))
            ' The school argument is expanded with FullSchool before the request; the year is the
            ' caller's, not the settings year.
            Return EduApiClient.LoadHangsa2(sido, EduApiClient.FullSchool(school), grade, year)
        End Function

        ''' <summary>학년 행사 전체를 학교 공유본으로 교체.</summary>
        Public Shared Function Save학년행사ToWeb(grade As Integer, dt As DataTable, force As Boolean) As String
            ' Each row becomes a list ordered by SchoolShareState.학년행사칸, so position, not column
            ' name, carries meaning on the server side. A Nothing table still sends an empty row
            ' list.
            Dim rows As New List(Of List(Of String))
            If dt IsNot Nothing Then
                For Each r As DataRow In dt.Rows
                    rows.Add(SchoolShareState.학년행사칸.Select(Function(c) 칸(r, c)).ToList())
                Next
            End If
            ' Region, school and year come from AppSettings; force reaches the request only
            ' through SchoolShareState.NewStamp.
            Return 결과(EduApiClient.SaveHangsa2(Sido(), School(), AppSettings.gYear, grade, SchoolShareState.NewStamp(force), rows))
        End Function

        Public Shared Function Load학교행사FromWeb(sido As String, school As String, year As String) As List(Of Dictionary(Of String, String))
            Return EduApiClient.LoadHangsa(sido, school, year)
        End Function

        ''' <summary>내 학교행사 전체를 학교 공유본으로.</summary>
        Public Shared Function Save학교행사ToWeb(force As Boolean) As String
            ' Each row is keyed "x1", "x2", … in the order of SchoolShareState.학교행사칸. For example,
            ' the third listed column is sent as "x3", and a column the table lacks is sent as "".
            Dim items As New List(Of Dictionary(Of String, String))
            For Each r As DataRow In EasyEduDb.Get학교행사().Rows
                Dim d As New Dictionary(Of String, String)
                For i = 0 To SchoolShareState.학교행사칸.Length - 1
                    d("x" & (i + 1)) = 칸(r, SchoolShareState.학교행사칸(i))
                Next
                items.Add(d)
            Next
            ' Same stamp rule as the grade-event save. The rows come from the local database, not
            ' from a caller's table.
            Return 결과(EduApiClient.SaveHangsa(Sido(), School(), AppSettings.gYear, SchoolShareState.NewStamp(force), items))
        End Function

        Public Shared Function Load학교행사인기통계(year As String, sido As String, hak As Integer, month As Integer) As Tuple(Of Integer, Double, List(Of Tuple(Of String, Integer, Integer)))
            ' The statistics and search calls in this region pass their arguments through
            ' unchanged. The tuple shapes are whatever EduApiClient returns.
            Return EduApiClient.LoadHangsaTopStat(year, sido, hak, month)
        End Function

        Public Shared Function Load학교행사월별분포(year As String, name As String, sido As String, hak As Integer) As List(Of Tuple(Of Integer, Integer))
            Return EduApiClient.LoadHangsaMonthDist(year, name, sido, hak)
        End Function

        Public Shared Function Search학교행사사례(year As String, keyword As String, sido As String, hak As Integer) As List(Of Dictionary(Of String, String))
            Return EduApiClient.SearchHangsaCases(year, keyword, sido, hak)
        End Function
#End Region

#Region "학사일정 · 공휴일"
        Public Shared Function Load학사일정FromWeb(sido As String, school As String, year As String, kind As String) As List(Of Dictionary(Of String, String))
            Return EduApiClient.LoadHaksa(sido, EduApiClient.FullSchool(school), year, kind)
        End Function

        ''' <summary>학사일정(항목명·날짜·요일)과 수업일수정보를 학교 공유본으로.</summary>
        Public Shared Function Save학사일정ToWeb(grade As Integer, year As String, schoolCode As String,
                                             items As List(Of Dictionary(Of String, String)), susilsu As String, force As Boolean) As String
            ' Region and school come from settings, but the year is the caller's argument, unlike
            ' Save학년행사ToWeb, which uses AppSettings.gYear.
            Return 결과(EduApiClient.SaveHaksa(Sido(), School(), year, items, susilsu, SchoolShareState.NewStamp(force)))
        End Function

        ''' <summary>작업 중인 학사일정(공유 전 견본).</summary>
        Public Shared Function Save학사일정샘플ToWeb(year As String, items As List(Of Dictionary(Of String, String)), susilsu As String) As String
            ' This is the same request as Save학사일정ToWeb, with an extra "sample" tag and a stamp
            ' built with force False.
            Return 결과(EduApiClient.SaveHaksa(Sido(), School(), year, items, susilsu, SchoolShareState.NewStamp(False), "sample"))
        End Function

        Public Shared Function Load공휴일FromWeb(sido As String, school As String, year As String, kind As String) As List(Of Dictionary(Of String, String))
            Return EduApiClient.LoadGong(sido, EduApiClient.FullSchool(school), year, kind)
        End Function

        Public Shared Function Save공휴일ToWeb(grade As Integer, year As String, schoolCode As String,
                                           items As List(Of Dictionary(Of String, String)), force As Boolean) As String
            ' Holidays follow the same pattern as the schedule save: caller's year, settings
            ' region and school, and a stamp from force.
            Return 결과(EduApiClient.SaveGong(Sido(), School(), year, items, SchoolShareState.NewStamp(force)))
        End Function

        Public Shared Function Save공휴일샘플ToWeb(year As String, items As List(Of Dictionary(Of String, String))) As String
            ' A sample upload: tagged "sample", with a stamp built with force False.
            Return 결과(EduApiClient.SaveGong(Sido(), School(), year, items, SchoolShareState.NewStamp(False), "sample"))
        End Function

        ''' <summary>그 해 기본 공휴일(날짜·휴일명). 받지 못하면 빈 목록.</summary>
        Public Shared Function Load기본공휴일FromWeb(year As String) As List(Of Dictionary(Of String, String))
            ' A Nothing answer becomes an empty list, so callers can loop without a null check.
            ' This means "not received" and "no holidays" look the same to callers.
            Return If(EduApiClient.LoadDefaultGong(year), New List(Of Dictionary(Of String, String)))
        End Function

        Public Shared Function Save기본공휴일ToWeb(year As String, items As List(Of Dictionary(Of String, String))) As String
            ' Default holidays are sent by year alone, with no region or school.
            Return 결과(EduApiClient.SaveDefaultGong(year, items))
        End Function

        ''' <summary>기본 공휴일을 서버에 올릴 수 있는 본사 계정인가.</summary>
        Public Shared Function IsDefaultHolidayAdmin() As Boolean
            ' Either the HQ role or the super-admin role is enough.
            Return AppSettings.IsHQ() OrElse AppSettings.IsSuperAdmin()
        End Function

        Public Shared Function Load참고학교목록(domain As String, sido As String, hak As Integer, year As String, nationwide As Boolean, kind As String) As List(Of String())
            Return EduApiClient.RefSchools(domain, sido, hak, year, nationwide, kind)
        End Function

        Public Shared Function Load학사항목통계(item As String, sido As String, year As String, nationwide As Boolean) As List(Of Tuple(Of String, String, String, Integer))
            ' Nationwide sends "" in place of the region. The parameter order also changes here:
            ' the year goes before the region in the client call.
            Return EduApiClient.LoadItemStat(item, year, If(nationwide, "", sido))
        End Function

        Public Shared Function Load재량휴업일수분포(year As String, sido As String) As List(Of Tuple(Of Integer, Integer))
            Return EduApiClient.LoadGongDayDist(year, sido)
        End Function

        Public Shared Function Load수업일수분포(year As String, sido As String) As Tuple(Of List(Of Tuple(Of Integer, Integer)), List(Of Tuple(Of Integer, Integer)), List(Of Tuple(Of Integer, Integer)), List(Of Tuple(Of Integer, Integer, Integer)))
            Return EduApiClient.LoadSusilsuDist(year, sido)
        End Function

        Public Shared Function Load개교기념일통계(year As String, sido As String) As Tuple(Of Integer, Integer, List(Of Tuple(Of Integer, Integer)))
            Return EduApiClient.LoadGaegyoStat(year, sido)
        End Function
#End Region

#Region "관련영역 · 시수"
        Public Shared Function Load관련영역FromWeb(sido As String, school As String, hak As String) As List(Of Dictionary(Of String, String))
            Return EduApiClient.LoadKkan(sido, EduApiClient.FullSchool(school), hak)
        End Function

        Public Shared Function Save관련영역ToWeb(hak As String, items As List(Of Dictionary(Of String, String))) As String
            ' The year is taken from settings, and "" is sent as the fifth argument.
            Return 결과(EduApiClient.SaveKkan(Sido(), School(), AppSettings.gYear, hak, "", items))
        End Function

        ''' <summary>올라온 시수(x1 홀수학년, x2 짝수학년, x3 비례라벨). yearKey = 학년도 또는 "학년도-G학년". 없으면 Nothing.</summary>
        Public Shared Function Load시수FromWeb(yearKey As String) As Tuple(Of String, String, String)
            ' The result is the client's tuple, or Nothing when nothing has been uploaded under
            ' that key.
            Return EduApiClient.LoadSisu(Sido(), School(), yearKey)
        End Function

        Private Shared Function 시수올리기(yearKey As String, force As Boolean) As String
            ' Allocations are read for AppSettings.gYear, even when yearKey is the per-grade key,
            ' so both shares upload the same serialized data.
            Dim t = EasyEduDb.Load시수직렬(AppSettings.gYear)
            ' Nothing means no saved allocation exists. The user is told to save in [시간배당] first,
            ' and the server is not contacted.
            If t Is Nothing Then Return "올릴 시수가 없습니다 — [시간배당]에서 먼저 저장하세요."
            Dim ok = EduApiClient.SaveSisu(Sido(), School(), yearKey, t.Item1, t.Item2, t.Item3)
            ' The stamp is written only after the hours save succeeds. If the stamp write then
            ' fails, the result is a failure message even though the hours were already stored.
            If ok.GetValueOrDefault() Then ok = EduApiClient.SaveSisuStamp(Sido(), School(), yearKey, SchoolShareState.NewStamp(force))
            Return 결과(ok)
        End Function

        ''' <summary>학교 시수배당(전학년)을 학교 공유본으로.</summary>
        Public Shared Function Save시수공유ToWeb(force As Boolean) As String
            ' The school-wide share uses the bare year as its key.
            Return 시수올리기(AppSettings.gYear, force)
        End Function

        ''' <summary>내 학년 시수배당을 학년 공유본("학년도-G학년")으로.</summary>
        Public Shared Function Save시수학년공유ToWeb() As String
            ' The key gets the suffix "-G" plus the grade, e.g. grade 3 gives "<year>-G3". force
            ' is fixed to False here.
            Return 시수올리기(AppSettings.gYear & "-G" & AppSettings.gHaknyun, False)
        End Function
#End Region

#Region "기본 · 연간 · 전담 시간표"
        ''' <summary>기본시간표(요일·교시·과목) → 요일마다 "요일^1교시^…^8교시". 성공 "저장 완료".</summary>
        Public Shared Function Save기본시간표ToWeb(hak As Integer, ban As Integer, hakki As String, year As String,
                                              cells As List(Of Tuple(Of String, Integer, String))) As String
            ' Only Monday–Friday are built. Cells whose day text is anything else are ignored.
            Dim week = {"월", "화", "수", "목", "금"}
            Dim x(4) As String
            For d = 0 To 4
                ' Nine slots: index 0 holds the day name and 1–8 hold the periods, so a period
                ' number is used directly as the index.
                Dim parts(8) As String
                parts(0) = week(d)
                For p = 1 To 8 : parts(p) = "" : Next
                ' Periods outside 1–8 are dropped. When two cells share a day and period, the
                ' later one overwrites the earlier.
                For Each c In cells.Where(Function(t) t.Item1 = week(d) AndAlso t.Item2 >= 1 AndAlso t.Item2 <= 8)
                    parts(c.Item2) = c.Item3
                Next
                ' For example, Monday with only period 2 = "국어" gives "월^^국어^^^^^^": the day, then
                ' eight fields joined by eight carets.
                x(d) = String.Join("^", parts)
            Next
            Dim ok = EduApiClient.SaveSigan(Sido(), School(), CStr(hak), CStr(ban), hakki, year, x(0), x(1), x(2), x(3), x(4))
            ' Success is reported as "저장 완료" here, not the "OK" that 결과 returns.
            Return If(ok.GetValueOrDefault(), "저장 완료", 실패문구())
        End Function

        Public Shared Function Load연간시간표BySemFromWeb(sido As String, school As String, year As String, semester As String) As List(Of Dictionary(Of String, String))
            Return EduApiClient.LoadYearSigan(sido, EduApiClient.FullSchool(school), year, semester)
        End Function

        Public Shared Function Load연간시간표AllFromWeb(sido As String, school As String, year As String) As List(Of Dictionary(Of String, String))
            ' An empty semester asks the client for every semester at once.
            Return EduApiClient.LoadYearSigan(sido, EduApiClient.FullSchool(school), year, "")
        End Function

        ''' <summary>한 반의 공유본: 학기("연간"/"1학기"/"2학기"/"고정1학기"/"고정2학기") → 데이터. 실패 Nothing.</summary>
        Public Shared Function Load연간시간표OneFromWeb(sido As String, school As String, year As String, grade As Integer, ban As Integer) As Dictionary(Of String, String)
            ' Built on the all-semester load. A Nothing result passes through as Nothing, which
            ' tells failure apart from an empty map.
            Dim rows = Load연간시간표AllFromWeb(sido, school, year)
            If rows Is Nothing Then Return Nothing
            Dim map As New Dictionary(Of String, String)
            ' Rows must carry the 학년, 반, 학기 and 데이터 keys. Grade and class are compared as text, so
            ' 3 matches "3" but not "03". A later row for the same semester overwrites an earlier
            ' one.
            For Each r In rows.Where(Function(x) x("학년") = CStr(grade) AndAlso x("반") = CStr(ban))
                map(r("학기")) = r("데이터")
            Next
            Return map
        End Function

        ''' <summary>한 반의 연간시간표(연간·1·2학기)와 고정 칸(학기별 {"교과고정":[…],"고정시간":[…]})을 올린다.</summary>
        Public Shared Function Save연간시간표ToWeb(grade As Integer, ban As Integer, year As String) As String
            Dim items As New List(Of Dictionary(Of String, String))
            ' The lambda adds to items and captures grade and ban. A Nothing teacher name is sent
            ' as "".
            Dim add = Sub(학기 As String, data As String)
                          items.Add(New Dictionary(Of String, String) From {
                              {"hak", CStr(grade)}, {"ban", CStr(ban)}, {"semester", 학기}, {"teacher", If(AppSettings.gTeacher, "")}, {"data", data}})
                      End Sub
            For Each 학기 In {"연간", "1학기", "2학기"}
                Dim data = EasyEduDb.Get연간시간표2(grade, ban, 학기, year)
                ' An empty string means nothing is stored for that semester, so no item is added.
                If data <> "" Then add(학기, data)
            Next
            For Each 학기 In {"1학기", "2학기"}
                ' The two database calls take grade, class and semester in different argument
                ' orders.
                Dim 교과 = 행목록(EasyEduDb.Get교과고정시간(grade, 학기, year, ban))
                Dim 고정 = 행목록(EasyEduDb.Get고정시간(grade, ban, 학기, year))
                ' Fixed slots are uploaded under the semester "고정1학기" or "고정2학기" as one JSON
                ' object holding both lists. They are sent only when at least one list has rows.
                If 교과.Count + 고정.Count > 0 Then
                    add("고정" & 학기, System.Text.Json.JsonSerializer.Serialize(New Dictionary(Of String, Object) From {{"교과고정", 교과}, {"고정시간", 고정}}))
                End If
            Next
            ' When there is nothing to send, a message is returned and the server is not
            ' contacted.
            If items.Count = 0 Then Return "올릴 연간시간표가 없습니다"
            ' The stamp is built with force False; this save has no force parameter.
            Return 결과(EduApiClient.SaveYearSigan(Sido(), School(), year, SchoolShareState.NewStamp(False), items))
        End Function

        ''' <summary>전담 연간 공유본(교사명·교사id·학기·데이터). 실패 Nothing.</summary>
        Public Shared Function Load전담연간FromWeb(sido As String, school As String, year As String) As JeondamYearRows
            Dim rows = EduApiClient.LoadJeondamYear(sido, school, year)
            ' The rows are wrapped so callers can filter them by semester. Nothing stays Nothing
            ' to signal failure.
            Return If(rows Is Nothing, Nothing, New JeondamYearRows(rows))
        End Function

        Public Shared Function Load전담연간ViewerFromWeb(sido As String, school As String, year As String) As List(Of Dictionary(Of String, String))
            Return EduApiClient.LoadYearSiganJeondam(sido, school, year)
        End Function

        ''' <summary>이 PC 의 전담 교사별 연간 자료(연간·1·2학기)를 학교에 올린다.</summary>
        Public Shared Function Save전담연간ToWeb(force As Boolean) As String
            Dim items As New List(Of Dictionary(Of String, String))
            For Each 학기 In {"연간", "1학기", "2학기"}
                For Each t In EasyEduDb.GetAllJeondamTeachers(학기, AppSettings.gYear)
                    ' Blank teacher names are skipped. The trimmed name is used both as the
                    ' teacher and in teacherId, e.g. " 음악 " gives teacher "음악" and teacherId
                    ' "전-음악".
                    If t.Item1.Trim() = "" Then Continue For
                    ' hak and ban are sent empty because these rows belong to a specialist
                    ' teacher, not to a class.
                    items.Add(New Dictionary(Of String, String) From {
                        {"hak", ""}, {"ban", ""}, {"semester", 학기}, {"teacher", t.Item1.Trim()}, {"data", t.Item2}, {"teacherId", "전-" & t.Item1.Trim()}})
                Next
            Next
            If items.Count = 0 Then Return "올릴 전담 연간시간표가 없습니다"
            Return 결과(EduApiClient.SaveJeondamYear(Sido(), School(), AppSettings.gYear, SchoolShareState.NewStamp(force), items))
        End Function
#End Region

#Region "비교과 · 주간학습 · 공유 기록"
        ''' <summary>그 학반아이디의 비교과 행사를 웹에 공유. 성공 "n건 웹 공유 저장".</summary>
        Public Shared Function Save비교과ToWeb(hakban As String) As String
            ' The array order fixes the x-keys: "순번" is sent as x1, "행사명" as x6, and "적용과목" as
            ' x16.
            Dim map = {"순번", "날짜", "요일", "대상학년", "대상반", "행사명", "시작시간", "종료시간", "학습주제", "관련영역1", "관련영역2", "관련영역3", "시수", "비고", "담당", "적용과목"}
            Dim rows As New List(Of Dictionary(Of String, String))
            ' The lookup uses the trimmed hakban (Nothing becomes ""), but the untrimmed argument
            ' is the one passed to BigyoSave.
            For Each r As DataRow In EasyEduDb.Get비교과행사ByOwner(If(hakban, "").Trim()).Rows
                Dim d As New Dictionary(Of String, String)
                For i = 0 To map.Length - 1 : d("x" & (i + 1)) = 칸(r, map(i)) : Next
                rows.Add(d)
            Next
            Dim ok = EduApiClient.BigyoSave(Sido(), School(), AppSettings.gYear, hakban, rows)
            ' The count is the number of rows sent, so zero rows can still report "0건 웹 공유 저장".
            ' The failure text does not include LastServerError.
            Return If(ok.GetValueOrDefault(), rows.Count & "건 웹 공유 저장", "웹 저장 실패(서버)")
        End Function

        ''' <summary>웹에 비교과를 올린 학반아이디들. 실패 Nothing.</summary>
        Public Shared Function Get공유된비교과학반() As List(Of String)
            Dim rows = EduApiClient.BigyoLoadRaw(Sido(), School(), AppSettings.gYear)
            If rows Is Nothing Then Return Nothing
            ' The "owner" of each row is trimmed, blanks are dropped and duplicates are removed,
            ' with the first order kept.
            Return rows.Select(Function(r) If(r("owner"), "").Trim()).Where(Function(o) o <> "").Distinct().ToList()
        End Function

        ''' <summary>주간학습 PDF 를 웹에 올린다. 결과 안내 문구.</summary>
        Public Shared Function SaveWeeklyToWeb(hak As Integer, ban As Integer, hakki As String, year As String, week As Integer,
                                               pdfPath As String, type As String) As String
            ' The whole file is read into memory and Base64-encoded. A missing file throws from
            ' File.ReadAllBytes instead of returning a message. Only the file name, without its
            ' folder, is sent.
            Dim b64 = Convert.ToBase64String(File.ReadAllBytes(pdfPath))
            Dim ok = EduApiClient.SaveWeekly(Sido(), School(), hak, ban, hakki, year, week, type, b64, Path.GetFileName(pdfPath))
            Return If(ok.GetValueOrDefault(), week & "주차 주간학습을 웹에 올렸습니다.", 실패문구())
        End Function

        ''' <summary>공유 기록 한 건(항목, 범위 school/grade/class, 학년, 공인 IP).</summary>
        Public Shared Sub WriteShareAudit(item As String, scope As String, grade As Integer, ip As String)
            ' The same external id is passed twice, in the two uploader-id slots of the audit
            ' call.
            Dim me_ = AppSettings.외부아이디()
            ' The time is local and formatted "yyyy-MM-dd HH:mm:ss", and the flag is the constant
            ' "Y".
            EduApiClient.WriteShareAudit(Sido(), School(), AppSettings.gYear, item, scope, grade, me_, me_, If(AppSettings.gTeacher, ""),
                                         "Y", ip, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
        End Sub

        ''' <summary>최근 공유 기록 n 건(시각, 항목, 올린이, 학반, IP). 실패 Nothing.</summary>
        Public Shared Function GetShareAuditRecent(n As Integer) As List(Of String())
            ' Rows are passed through from the client, which returns Nothing on failure.
            Return EduApiClient.GetShareAuditRecent(Sido(), School(), AppSettings.gYear, n)
        End Function
#End Region

    End Class

    ''' <summary>EasyEduWebApi 의 옛 이름(같은 기능).</summary>
    Public NotInheritable Class LanleNixWebApi
        Inherits EasyEduWebApi
        ''' <summary>
        ''' The private constructor blocks instances. The Shared members are reached through
        ''' inheritance, so calls made through this class run the same code as EasyEduWebApi.
        ''' </summary>
        Private Sub New()
        End Sub
    End Class
End Namespace

' Builds the list of progress rows (진도행) for one grade, class, term, year and subject code, one
' row per timetable entry. Build reads week data through YearGridDbReader, flattens it to entries
' and sorts them by date and then period. It pairs each entry with a curriculum seed row from
' LoadCurriRows, which scans stored JSON for its "rows" array, and fills fields through MC using a
' column-key map. Slots found in the 비교과 or 전담 maps then overwrite the content, and 잔재비우기 clears
' leftover cells. Any exception inside Build returns an empty list.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam

Namespace Modules.Tallall

Public Module JindoRowProvider

    ''' <summary>
    ''' Membership in this set turns on 창체 mode, and for code "창" every member is added to the
    ''' lookup codes. It holds "창" and "종" but not "학", while the per-area list used for seed
    ''' loading has "학" and lacks both.
    ''' </summary>
    Private ReadOnly 창체집합 As String() = {"창", "종", "자", "동", "봉", "진", "안", "환", "독", "인", "기", "정", "보", "한", "외", "문"}

    ' ══════════════════════════════════════════════════════════════════
    '  진도행 리스트 생성
    '
    '  목차의 진도행과 1:1 매핑되는 진도행 리스트를 반환합니다.
    '
    '  과목 코드 "종"은 "창"으로 바꿔 조회하고,
    '  창체의 시드 행은 "종" 코드로 읽습니다.
    ' ══════════════════════════════════════════════════════════════════
    Public Function Build(hak As Integer, ban As Integer, hakki As String,
                          year As String,
                          과목코드 As String) As List(Of 진도행)
        ' Stays empty on the early exits, when there are no weeks or no matching entries.
        Dim result As New List(Of 진도행)
        Try
            Dim 과목코드1 As String = 과목코드
            ' After this step "종" and "창" take the same path, except that seeds are read back
            ' under "종".
            If 과목코드1 = "종" Then 과목코드1 = "창"

            ' 창체 여부 판단: 창체 과목 코드이거나 "학"이면 영역 기반 셀 매핑
            Dim 창체 As Boolean = 창체집합.Contains(과목코드1) OrElse 과목코드1 = "학"

            ' ── 공통 DB 주(Week) 읽기 ───────────────────────────────────
            Dim codeSet As New HashSet(Of String) From {과목코드1}
            ' "학" and "융" pull in each other's entries, so either code collects both.
            If 과목코드1 = "학" Then codeSet.Add("융")
            If 과목코드1 = "융" Then codeSet.Add("학")

            ' 창체 조회 시 창체 관련 과목 코드를 모두 포함
            If 과목코드1 = "창" Then
                ' codeSet is a HashSet, so adding "창" again does not duplicate it.
                For Each c In 창체집합
                    codeSet.Add(c)
                Next
            End If

            ' 통합(통) 과목: 바생·슬생·즐생 행을 포함
            If 과목코드1 = "통" AndAlso hak <= 2 Then
                ' Applies only when hak is 2 or less.
                codeSet.Add("바")
                codeSet.Add("슬")
                codeSet.Add("즐")
            End If

            Dim weeks = YearGridDbReader.ReadWeeks(hak, ban, hakki, year, "")
            If weeks Is Nothing OrElse weeks.Count = 0 Then Return result

            Dim entries = YearGridDbReader.FlattenEntries(weeks, codeSet, True)
            ' 정규화된 순서: 날짜 오름차순 → 같은 날짜 안에서 교시 오름차순
            entries.Sort(Function(a, b)
                             ' Orders by date first and then by period, so periods 3 and 1 on the
                             ' same date end up as 1, 3. List.Sort is not stable, so entries that
                             ' tie on both keys have no guaranteed order.
                             Dim dc = a.EntryDate.CompareTo(b.EntryDate)
                             If dc <> 0 Then Return dc
                             Return a.Period.CompareTo(b.Period)
                         End Function)
            ' Checked after FlattenEntries because weeks can exist while no entry matches codeSet.
            If entries.Count = 0 Then Return result

            ' ── 교육과정 시드 행 목록 로드 ──────────────────────────────
            ' 창체: 시드 행은 과목코드 '종'으로 읽음
            Dim 시드코드 As String = If(과목코드1 = "창", "종", 과목코드1)
            ' 창체 전체 조회 여부 (영역별 시드 사용)
            Dim 창체전체 As Boolean = 과목코드1 = "창"

            ' Matched by position: outside the per-area path, the Nth sorted entry takes the Nth
            ' seed row.
            Dim curriRows As List(Of String()) = LoadCurriRows(hak, hakki, 시드코드, year)

            ' ── 열 인덱스 맵 ─────────────────────────────────────────
            Dim colMap = If(CurriculumSeedBuilder.IsChangcheCode(시드코드),
                            CurriculumSeedBuilder.CurriChangcheColMap,
                            CurriculumSeedBuilder.CurriSubjectColMap)

            ' ── 영역별 시드 행 사전 로드 (DB 항목 영역으로 시드 선택) ──
            Dim 영역시드행들 As New Dictionary(Of String, List(Of String()))
            ' One read cursor per area, so each area uses up its own seed rows in order.
            Dim 영역시드인덱스 As New Dictionary(Of String, Integer)
            If 창체전체 Then
                ' Areas that load no rows are left out of the dictionary, and their entries fall
                ' back to curriRows.
                Dim 영역명들() As String = {"자", "동", "봉", "진", "안", "환", "독", "인", "학", "기", "정", "보", "한", "외", "문"}
                For Each r As String In 영역명들
                    Dim 영역행들 As List(Of String()) = LoadCurriRows(hak, hakki, r, year)
                    If 영역행들.Count > 0 Then
                        영역시드행들(r) = 영역행들
                        영역시드인덱스(r) = 0
                    End If
                Next
            End If

            ' ── 전담/비교과 시각 맵 ──────────────────
            Dim 진도년도 As Integer = CInt(Val(If(year <> "", year, Date.Now.Year.ToString())))
            ' Val turns a non-numeric year into 0 instead of throwing; an empty year uses the
            ' current year.
            Dim 전담맵 As Dictionary(Of String, Tuple(Of String, String)) = YearTimetableForm.전담시각맵(hak, ban, 진도년도)
            Dim 비교과맵 As Dictionary(Of String, Tuple(Of String, String, String)) = YearTimetableForm.비교과시각맵(hak, ban)

            ' ── 주(Entry)별 1:1 매핑 ─────────────────────────────────
            Dim 주인덱스 As Integer = 0
            ' 누계 is a 1-based running count. 주인덱스 also advances when a row comes from an area
            ' list, so curriRows stays aligned with entry position.
            Dim 누계 As Integer = 0

            For Each e In entries
                Dim cells As String() = Nothing

                ' Takes the area key from the entry value. "창(동)" gives "동" and "봉사" gives "봉".
                ' "창(" is shorter than 4 characters and gives "창".
                Dim 영역명 As String = If(e.Value, "").Trim()
                If 영역명.StartsWith("창(") AndAlso 영역명.Length >= 4 Then
                    영역명 = 영역명.Substring(2, 1)
                ElseIf 영역명.Length >= 1 Then
                    영역명 = 영역명.Substring(0, 1)
                End If

                ' When an area's list runs out, cells stays Nothing and MC returns "" for every
                ' column.
                If 창체전체 AndAlso 영역시드행들.ContainsKey(영역명) Then
                    Dim 영역행들 As List(Of String()) = 영역시드행들(영역명)
                    Dim 영역순번 As Integer = 영역시드인덱스(영역명)
                    If 영역순번 < 영역행들.Count Then
                        cells = 영역행들(영역순번)
                        영역시드인덱스(영역명) = 영역순번 + 1
                    End If

                Else
                    ' Entries beyond the seed count get no cells, so their content fields come out
                    ' empty.
                    If 주인덱스 < curriRows.Count Then cells = curriRows(주인덱스)
                End If
                주인덱스 += 1
                누계 += 1

                Dim r As New 진도행
                r.주 = e.WeekNo
                r.기간 = If(e.WeekPeriod, "").Trim()
                r.날짜 = e.DateStr
                r.요일 = e.DayOfWeek     ' 요일 열도 동일하게 채움
                r.교시 = e.Period
                r.날짜값 = e.EntryDate
                r.태그 = If(e.Tag, "")
                r.누계 = 누계

                If 창체 Then
                    ' 창체: 영역 / 단원 / 학습내용
                    Dim 영역서브 As String = If(e.Value, "").Trim()
                    ' Unlike 영역명, only the "창(" form is cut down here. A plain value such as "봉사"
                    ' stays whole and 영역이름 returns "", so the seed's "chang" cell and then the
                    ' fixed label are used.
                    If 영역서브.StartsWith("창(") AndAlso 영역서브.Length >= 4 Then 영역서브 = 영역서브.Substring(2, 1)
                    Dim 영역이름순 As String = 영역이름(영역서브)
                    Dim cellArea As String = MC(cells, colMap, "chang")
                    r.영역 = If(영역이름순 <> "", 영역이름순, If(cellArea <> "", cellArea, "창의적체험활동"))
                    r.단원 = MC(cells, colMap, "de")
                    r.학습내용 = MC(cells, colMap, "ju")
                    r.차시 = MC(cells, colMap, "cha")
                    r.쪽수 = MC(cells, colMap, "jok")
                    r.관련1 = MC(cells, colMap, "k1")
                    r.관련2 = MC(cells, colMap, "k2")
                    r.관련3 = MC(cells, colMap, "k3")
                    r.평가계획 = MC(cells, colMap, "py")
                    r.비고 = MC(cells, colMap, "bigo")
                    r.성취기준 = MC(cells, colMap, "haek")

                    ' Event rows with no seed unit get "행사" so they still show a unit.
                    If r.태그 = "event" AndAlso r.단원 = "" Then
                        r.단원 = "행사"
                    End If
                Else
                    ' 교과: 대주제 / 소주제 / 학습주제 / 학습내용
                    r.대주제 = MC(cells, colMap, "de")
                    r.소주제 = MC(cells, colMap, "so")
                    r.차시 = MC(cells, colMap, "cha")
                    r.학습주제 = MC(cells, colMap, "ju")
                    r.학습내용 = MC(cells, colMap, "hal")
                    r.쪽수 = MC(cells, colMap, "jok")
                    r.관련1 = MC(cells, colMap, "k1")
                    r.관련2 = MC(cells, colMap, "k2")
                    r.관련3 = MC(cells, colMap, "k3")
                    r.평가계획 = MC(cells, colMap, "py")
                    r.성취기준 = MC(cells, colMap, "haek")
                    r.비고 = MC(cells, colMap, "bigo")

                    ' 통합(통) 과목: 바생·슬생·즐생 행은 교과명 지정
                    If 과목코드1 = "통" AndAlso hak <= 2 Then
                        ' Matches the whole trimmed value, so any value other than these three
                        ' leaves 교과 unset.
                        Dim 통합셀키 As String = If(e.Value, "").Trim()
                        Select Case 통합셀키
                            Case "바"
                                r.교과 = "바생"
                            Case "슬"
                                r.교과 = "슬생"
                            Case "즐"
                                r.교과 = "즐생"
                        End Select
                    End If

                    ' For an event with no seed data, 학습주제 is copied into 소주제 so both topic
                    ' columns are filled.
                    If r.태그 = "event" AndAlso r.대주제 = "" Then
                        r.대주제 = "행사"
                        r.소주제 = r.학습주제
                    End If
                End If

                ' 관련영역
                r.관련영역 = If(r.관련1 <> "", r.관련1, If(r.관련2 <> "", r.관련2, r.관련3))

                ' ── 전담·비교과 날짜/교시 우선 매핑 ────────────────────────────────────
                ' 날짜와 교시로 전담·비교과 시각을 찾아 행 속성 설정
                Dim 교시키 As String = r.날짜 & "|" & CStr(r.교시)
                ' The key is the date string, "|" and the period, so period 3 on a date gives
                ' "<날짜>|3". 비교과 is checked first and wins when both maps hold the key.
                If 비교과맵.ContainsKey(교시키) Then
                    r.태그 = "bigyo"
                    Dim 비교과정보 = 비교과맵(교시키)  ' (단원, 학습주제, 담당교사)
                    ' The teacher suffix is added only when Item3 is non-empty.
                    Dim 담당명 As String = If(비교과정보.Item3 <> "", "  (담당: " & 비교과정보.Item3 & ")", "")
                    If 창체 Then
                        r.단원 = 비교과정보.Item1
                        r.학습내용 = 비교과정보.Item2 & 담당명
                    Else
                        r.대주제 = 비교과정보.Item1
                        r.소주제 = 비교과정보.Item1
                        r.학습주제 = 비교과정보.Item2 & 담당명
                        r.학습내용 = ""
                    End If
                    잔재비우기(r)
                ElseIf 전담맵.ContainsKey(교시키) Then
                    r.태그 = "jeondam"
                    Dim 전담정보 = 전담맵(교시키)  ' (선생님성명, "전담과목|교시")
                    Dim 전담정보문자열 As String = ""
                    Dim 전담교시_ As String = ""
                    ' Item2 is passed to JeondamCell.Split, and the 전담정보문자열 it fills becomes the
                    ' bracketed subject name below.
                    JeondamCell.Split(전담정보.Item2, 전담정보문자열, 전담교시_)
                    ' 단원으로 전담과목명을 표시한다.
                    Dim 과목명 As String = "전담 수업" & If(전담정보문자열 <> "", " (" & 전담정보문자열 & ")", "")
                    ' Only Item1 is used in the teacher phrase.
                    Dim 학습사항 As String = "전담 " & 전담정보.Item1 & " 선생님 수업"
                    If 창체 Then
                        r.단원 = 과목명
                        r.학습내용 = 학습사항
                    Else
                        r.대주제 = 과목명
                        r.소주제 = 과목명
                        r.학습주제 = 학습사항
                        r.학습내용 = ""
                    End If
                    잔재비우기(r)
                End If

                ' Each sorted entry adds exactly one row, so a completed result has the same count
                ' as entries.
                result.Add(r)
            Next

        Catch
            ' 읽다 만 줄들은 온전한 진도로 보이지 않게 버린다.
            Return New List(Of 진도행)
        End Try
        Return result
    End Function

    ' 전담/비교과 덮어쓴 행의 이전 셀 잔재(차시·쪽수·평가계획 등) 제거
    Private Sub 잔재비우기(r As 진도행)
        ' Clears only the seed-derived detail fields; the unit and content fields just set by
        ' Build are kept. 관련영역 must be cleared because it was computed from the seed before the
        ' override.
        r.차시 = "" : r.쪽수 = "" : r.평가계획 = ""
        r.성취기준 = "" : r.관련1 = "" : r.관련2 = "" : r.관련3 = "" : r.관련영역 = ""
    End Sub

    ' ── 영역 코드 → 창체 영역명 변환 ──────────────────────────────
    Private Function 영역이름(subCode As String) As String
        ' Codes not listed here, such as "기" or "정", return "", which sends Build to its
        ' fallbacks.
        Select Case subCode
            Case "자" : Return "자율자치활동"
            Case "동" : Return "동아리활동"
            Case "봉" : Return "봉사활동"
            Case "진" : Return "진로활동"
            Case "안" : Return "안전교육"
            Case "환" : Return "환경교육"
            Case "독" : Return "독서교육"
            Case "인" : Return "인성교육"
            Case "학" : Return "학교자율"
            Case Else : Return ""
        End Select
    End Function

    ' ── 공통: 시드 행 목록 로드 ─────────────────────────────────────
    Private Function LoadCurriRows(hak As Integer, hakki As String,
                                   curriCode As String, year As String) As List(Of String())
        Dim list As New List(Of String())
        Dim colMap = If(CurriculumSeedBuilder.IsChangcheCode(curriCode),
                        CurriculumSeedBuilder.CurriChangcheColMap,
                        CurriculumSeedBuilder.CurriSubjectColMap)
        Dim json As String = ""
        Try
            ' A failed fetch is swallowed, and json stays "", which leads to the empty-list return
            ' below.
            json = EasyEduDb.Get교육과정2(hak, hakki, curriCode, year)
        Catch
        End Try

        ' Text under 10 characters is treated as having no rows.
        If String.IsNullOrEmpty(json) OrElse json.Length < 10 Then Return list

        ' A plain text search, so the key must appear exactly as "rows":[ with no space before the
        ' bracket.
        Dim sentinel As String = """rows"":["
        Dim startIdx As Integer = json.IndexOf(sentinel)
        If startIdx < 0 Then Return list

        Dim pos As Integer = startIdx + sentinel.Length
        Dim rowIdx As Integer = 0

        While pos < json.Length
            ' Skips whitespace and commas between row objects.
            While pos < json.Length AndAlso
                  (json(pos) = " "c OrElse json(pos) = ","c OrElse
                   json(pos) = vbCr(0) OrElse json(pos) = vbLf(0) OrElse
                   json(pos) = vbTab(0))
                pos += 1
            End While
            If pos >= json.Length Then Exit While
            ' Scanning ends at the closing bracket or at any token that does not start an object.
            If json(pos) = "]"c Then Exit While
            If json(pos) <> "{"c Then Exit While

            ' A negative index means no matching brace, and scanning stops with the rows found so
            ' far.
            Dim closeIdx As Integer = CurriculumGridJson.FindMatchingBrace(json, pos)
            If closeIdx < 0 Then Exit While

            Dim objStr As String = json.Substring(pos, closeIdx - pos + 1)
            ' Moves past the object just cut out so the next loop starts after it.
            pos = closeIdx + 1

            Dim cells As String() = CurriculumGridJson.ExtractJsonArray(objStr, "cells")

            ' ci counts every object, including skipped ones, so the first object in the array is
            ' always dropped.
            Dim ci As Integer = rowIdx : rowIdx += 1

            ' 모든 과목 공통: 행 0은 건너뜀
            If ci = 0 Then
            Else
                ' cells 없거나 비어 있으면 건너뜀
                If cells Is Nothing OrElse cells.Length = 0 Then
                Else
                    ' 핵심 칸(학습주제·대주제·소주제) 중 하나라도 있으면 추가
                    Dim hasContent As Boolean = False
                    ' A row is kept when any one of "ju", "de" or "so" is non-empty; rows with
                    ' only other columns are dropped.
                    For Each k As String In {"ju", "de", "so"}
                        If MC(cells, colMap, k) <> "" Then
                            hasContent = True
                            Exit For
                        End If
                    Next
                    If Not hasContent Then
                    Else
                        list.Add(cells)
                    End If
                End If
            End If
        End While

        Return list
    End Function

    ' ── 특정 열 값 안전 추출 ────────────────────────────────────────
    Private Function MC(cells As String(), colMap As Dictionary(Of String, Integer),
                         key As String) As String
        If cells Is Nothing Then Return ""
        Dim ci As Integer = -1
        ' A missing key or an index outside the row gives "" instead of an exception.
        If Not colMap.TryGetValue(key, ci) OrElse ci < 0 OrElse ci >= cells.Length Then
            Return ""
        End If
        ' Concatenating with "" turns a Nothing cell into "" before Trim.
        Return (cells(ci) & "").Trim()
    End Function

End Module

End Namespace

' Controls which period and weekly-hours columns of the active timetable sheet are visible,
' shortens subject names to one character, and finds the unit sequence for the integrated subject.
' When the maximum-period combo changes, GetActualMaxPeriod checks the sheet before _maxPeriods is
' updated, ApplyPeriodVisibility applies it, and the value is saved as a setting. 기본시간표복원값 loads
' both semesters into _basicTT1/_basicTT2 once, through Ensure기본시간표캐시 and Fill기본시간표, and shortens
' the stored subject with SubjectToShort. Get통교과차례 tries the JSON curriculum, then the DB table,
' then an .ss7 file, and caches the result per hk.
Imports System.IO
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    ' ── 제한된 시간표 (Spread 시트) ──────────────────

    ' ── 주간수업시수 (Spread 시트) ────────────────────
    ' CW_슬=11, CW_즐=12, CW_통합=19, CW_학자시간=20 (배열 내 인덱스)

    ' ── 클래스레벨 ──────────────────────────────────

    ' 단원 차례 캐시 (hk 별로 1회만 DB/파일 접근)
    ' --- 통교과 읽기 진단 (기능에 영향 없음) ---

    ' 과목명 → 한 글자 약칭
    Private Function SubjectToShort(fullName As String) As String
        ' Matching is exact on the trimmed text, so " 슬생 " gives "슬". Names that are not listed
        ' but start with "창" still give "창". Everything else gives "", which 기본시간표복원값 replaces
        ' with the subject's first character.
        Dim s As String = fullName.Trim()
        Select Case s
            Case "국어", "국"
                Return "국"
            Case "수학", "수"
                Return "수"
            Case "바른생활", "바른 생활", "바생", "바"
                Return "바"
            Case "슬기", "슬기로운생활", "슬기로운 생활", "슬생", "슬"
                Return "슬"
            Case "즐거운생활", "즐거운 생활", "즐거운", "즐생", "즐"
                Return "즐"
            Case "창체", "창의적체험활동", "창의적 체험활동", "봉사", "특활", "창"
                Return "창"
            Case "도덕", "도"
                Return "도"
            Case "사회", "사"
                Return "사"
            Case "과학", "과"
                Return "과"
            Case "체육", "체"
                Return "체"
            Case "음악", "음"
                Return "음"
            Case "미술", "미"
                Return "미"
            Case "영어", "외국어", "영"
                Return "영"
            Case "실과", "실"
                Return "실"
            Case "통합", "통"
                Return "통"
            Case "학자시간", "학자", "학", "학교자율", "학교자율시간", "학교자율과정", "융"
                Return "학"
        End Select
        If s.StartsWith("창") Then
            Return "창"
        Else
            Return ""
        End If
    End Function

    ' 요일별 교시 열: 최대교시까지만 보이고, 토요일 열은 숨김
    Private Sub ApplyPeriodVisibility()
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
        Dim sv As SheetView = Spread.ActiveSheet

        ' Each weekday has ten period columns starting at dayCols(d). Column p (0-based) stays
        ' visible only while p < _maxPeriods, so with 7 the offsets 0–6 show and 7–9 hide. Columns
        ' past ColumnCount are skipped.
        For d = 0 To 4
            Dim startCol As Integer = dayCols(d)
            For p = 0 To 9
                Dim c As Integer = startCol + p
                If c < sv.ColumnCount Then sv.Columns(c).Visible = (p < _maxPeriods)
            Next
        Next

        ' The ten Saturday columns from COL_SAT are hidden whatever _maxPeriods is.
        For p = 0 To 9
            Dim c As Integer = COL_SAT + p
            If c < sv.ColumnCount Then sv.Columns(c).Visible = False
        Next
    End Sub

    ' 시간표에 실제로 데이터가 들어 있는 가장 늦은 교시
    Private Function GetActualMaxPeriod() As Integer
        ' The result starts at 1, so an empty sheet or any exception returns 1. Because the combo
        ' only accepts 6–10, that result never blocks a change.
        Dim maxP As Integer = 1
        Try
            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return maxP
            Dim sv As SheetView = Spread.ActiveSheet

            ' Scanning starts at row 2. Hidden rows and rows whose column-0 tag is summary or
            ' sem2_separator are skipped.
            For r = 2 To sv.RowCount - 1
                If Not sv.Rows(r).Visible Then Continue For

                Dim rowTag As String = ""
                Try
                    rowTag = If(sv.Cells(r, 0).Tag?.ToString(), "")
                Catch
                End Try
                If rowTag = "summary" OrElse rowTag = "sem2_separator" Then Continue For

                For d = 0 To 4
                    ' Each day is scanned from its last period backward. The first non-empty cell
                    ' not tagged holiday, eventday or vacation gives p+1, and Exit For ends that
                    ' day. For example, text at dayCols(2)+7 raises maxP to at least 8.
                    For p = 9 To 0 Step -1
                        Dim c As Integer = dayCols(d) + p
                        If c >= sv.ColumnCount Then Continue For
                        If SafeGetText(sv, r, c).Trim() = "" Then Continue For

                        Dim cellTag As String = ""
                        Try
                            cellTag = If(sv.Cells(r, c).Tag?.ToString(), "")
                        Catch
                        End Try
                        If cellTag = "holiday" OrElse cellTag = "eventday" OrElse cellTag = "vacation" Then Continue For

                        If p + 1 > maxP Then maxP = p + 1
                        Exit For
                    Next
                Next
            Next
        Catch
        End Try
        Return maxP
    End Function

    Private Sub cboMaxPeriod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboMaxPeriod.SelectedIndexChanged
        ' Returns at once while _restoringMaxPeriod is set.
        If _restoringMaxPeriod Then Return

        Dim selItem As Object = cboMaxPeriod.SelectedItem
        If selItem Is Nothing Then Return

        Dim newMax As Integer = 0
        ' Only integers from 6 to 10 are accepted; any other item leaves everything unchanged.
        If Not Integer.TryParse(selItem.ToString(), newMax) OrElse newMax < 6 OrElse newMax > 10 Then Return

        Dim actualMax As Integer = GetActualMaxPeriod()
        ' A value below the latest period that holds data is refused and the combo is put back to
        ' _maxPeriods. For example, with data in period 8, choosing 7 is refused and choosing 9 is
        ' applied.
        If newMax < actualMax Then
            EduMsg.Show(String.Format("시간표에 {0}교시까지 데이터가 있어 {1}교시로 줄일 수 없습니다.", actualMax, newMax), "최대교시", MessageBoxButtons.OK, MessageBoxIcon.Information)
            cboMaxPeriod.SelectedItem = _maxPeriods.ToString()
            Return
        End If

        ' The field is set before ApplyPeriodVisibility, which reads it. Failures while
        ' repositioning the panel or saving "MaxPeriods" are swallowed, so the new visibility
        ' stays.
        _maxPeriods = newMax
        ApplyPeriodVisibility()

        Try
            PositionToolPanel()
        Catch
        End Try

        Try
            EasyEduDb.SetSetting("MaxPeriods", _maxPeriods.ToString())
        Catch
        End Try
    End Sub

    ' 주간수업시수 열: 학년에 맞는 교과 열만 보임
    Private Sub ApplyWeeklyColumnVisibility()
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
        Dim sv As SheetView = Spread.ActiveSheet

        ' First hides weekly columns 0 through CW_즐 (12), then shows 0 and 3 for every grade.
        ' Columns above CW_즐, such as CW_통합 and CW_학자시간, are left as they are.
        For i = 0 To CW_즐
            Dim c As Integer = COL_WEEKLY_START + i
            If c < sv.ColumnCount Then sv.Columns(c).Visible = False
        Next

        For Each idx In {0, 3}
            Dim c As Integer = COL_WEEKLY_START + idx
            If c < sv.ColumnCount Then sv.Columns(c).Visible = True
        Next

        ' Grades up to 2 add CW_바, CW_슬 and CW_즐; grades 3–4 add 1, 2, 4 and 6–9; higher grades
        ' also add 5.
        If thak <= 2 Then
            For Each idx In {CW_바, CW_슬, CW_즐}
                Dim c As Integer = COL_WEEKLY_START + idx
                If c < sv.ColumnCount Then sv.Columns(c).Visible = True
            Next
        ElseIf thak <= 4 Then
            For Each idx In {2, 1, 4, 6, 7, 8, 9}
                Dim c As Integer = COL_WEEKLY_START + idx
                If c < sv.ColumnCount Then sv.Columns(c).Visible = True
            Next
        Else
            For Each idx In {2, 1, 4, 5, 6, 7, 8, 9}
                Dim c As Integer = COL_WEEKLY_START + idx
                If c < sv.ColumnCount Then sv.Columns(c).Visible = True
            Next
        End If
    End Sub

    Private Function IsTongVal(v As String) As Boolean
        ' Nothing is treated as "". The check is true for 통 and for 바, 슬 and 즐.
        Dim s As String = If(v, "").Trim()
        Return s = "통" OrElse s = "바" OrElse s = "슬" OrElse s = "즐"
    End Function

#Region "a) 셀처리 - 통교은 bar.슬로 했다가 즐거운 생활 다음 슬로 바뀜"

    Private Sub RelabelTong()
        ' 1~2학년이고 바/슬/즐 분리 설정이 아닐 때만 통 → 바/슬/즐 변환 후 시수 갱신
        If thak > 2 OrElse AppSettings.gBaSeulJeulSplit Then Exit Sub

        Try
            ConvertTongToBarSeulJeul()
        Catch
        End Try

        ' isLoading is forced to True during the recount and then set back to its earlier value
        ' rather than to False, so callers already loading keep their state.
        Dim prevLoading As Boolean = isLoading
        isLoading = True

        Try
            Call UpdateWeeklyHours()
        Catch
        End Try
        ' 시수(합계) 행 갱신
        UpdateHoursSummary(False)

        isLoading = prevLoading
    End Sub

#End Region
#Region "b) 셀처리[2행] - 48숫자(시수)"

    ' 기본시간표를 1회 조회해서 _basicTT1/_basicTT2 에 채운다.
    Private Sub Ensure기본시간표캐시()
        ' The flag is set before any DB read, so a failed read is not retried. Slots that were
        ' never filled stay Nothing, and 기본시간표복원값 turns them into "".
        If _basicTTLoaded Then Exit Sub
        _basicTTLoaded = True

        ' Both arrays are indexed (period 0–9, weekday 0–4).
        Dim tt1 = New String(9, 4) {}
        Dim tt2 = New String(9, 4) {}

        ' 1학기
        Try
            Dim dt1 = EasyEduDb.Get기본시간표(thak, tban, "1학기", AppSettings.gYear)
            Fill기본시간표(dt1, tt1)
        Catch
        End Try

        ' 2학기 (없으면 1학기 복사)
        Dim has2 As Boolean = False
        Try
            Dim dt2 = EasyEduDb.Get기본시간표(thak, tban, "2학기", AppSettings.gYear)
            If dt2 IsNot Nothing AndAlso dt2.Rows.Count > 0 Then
                Fill기본시간표(dt2, tt2)
                has2 = True
            End If
        Catch
        End Try
        ' If semester 2 returns no rows or throws, tt2 becomes a cell-by-cell copy of tt1.
        If Not has2 Then
            For p = 0 To 9
                For d = 0 To 4
                    tt2(p, d) = tt1(p, d)
                Next
            Next
        End If

        _basicTT1 = tt1
        _basicTT2 = tt2
    End Sub

#End Region
#Region "r) 셀처리0 - 셀 로드-도우미, 기본시간표로드, 등등"

    Private Shared Sub Fill기본시간표(dt As DataTable, arr As String(,))
        If dt Is Nothing Then Return

        ' Only 월 to 금 map to columns 0–4. Other days are dropped, and so are periods outside 1–10,
        ' including an unparsable 교시 that becomes 0. A later row for the same slot overwrites an
        ' earlier one.
        Dim DAY_IDX = New Dictionary(Of String, Integer) From {
            {"월", 0}, {"화", 1}, {"수", 2}, {"목", 3}, {"금", 4}
        }

        For Each row As DataRow In dt.Rows
            Dim day As String = row("요일").ToString().Trim()
            Dim Period As Integer = 0
            Integer.TryParse(row("교시").ToString(), Period)
            Dim Subject As String = row("과목명").ToString().Trim()

            If DAY_IDX.ContainsKey(day) AndAlso Period >= 1 AndAlso Period <= 10 Then
                arr(Period - 1, DAY_IDX(day)) = Subject
            End If
        Next
    End Sub

    ''' <summary>
    ''' 토글 OFF 시 기본시간표 원래 값으로 복원
    ''' </summary>
    Private Function 기본시간표복원값(dayIdx As Integer, period0 As Integer, sem As Integer) As String
        Try
            ' An out-of-range day or period gives "" before the cache is touched.
            If dayIdx < 0 OrElse dayIdx > 4 Then Return ""
            If period0 < 0 OrElse period0 > 9 Then Return ""

            Ensure기본시간표캐시()

            ' sem 2 selects the second-semester array; any other value selects the first.
            Dim tt As String(,) = If(sem = 2, _basicTT2, _basicTT1)
            If tt Is Nothing Then Return ""

            Dim Subject As String = tt(period0, dayIdx)
            If Subject Is Nothing OrElse Subject = "" Then Return ""

            ' Unknown names fall back to their first character, so a subject not listed in
            ' SubjectToShort, such as "독서", gives "독". Any exception gives "".
            Dim abbr As String = SubjectToShort(Subject)
            If abbr = "" AndAlso Subject.Length > 0 Then
                abbr = Subject.Substring(0, 1)
            End If
            Return abbr
        Catch
            Return ""
        End Try
    End Function
#End Region
#Region "통합교과 단원들을 필요할 때 가져온다"

    ' 통교과 단원 차례: 교육과정2(JSON) → DB 교육과정 표 → 옛 양식파일(.ss7) 순으로 찾는다
    Private Function Get통교과차례(hk As String, ByRef 출처 As String) As List(Of String)
        ' The key is hk alone. Results are stored even when empty, so repeated calls return the
        ' same list object and source label without reading again.
        Dim cacheKey As String = hk
        Dim cached As Tuple(Of List(Of String), String) = Nothing
        If _통차례캐시.TryGetValue(cacheKey, cached) Then
            출처 = cached.Item2
            Return cached.Item1
        End If

        Dim result As New List(Of String)
        출처 = ""

        ' 1) 교육과정2(JSON) [교과]열 c29
        Try
            Dim json As String = EasyEduDb.Get교육과정2(thak, hk, "통", AppSettings.gYear)
            ' The JSON is scanned by hand from the "rows":[ marker. Spaces, commas, CR, LF and
            ' tabs are skipped, and a ']' or any character other than '{' ends the loop.
            ' FindMatchingBrace gives each object's end, and pos moves past it.
            If Not String.IsNullOrEmpty(json) AndAlso json.Length > 10 Then
                Dim marker As String = """rows"":["
                Dim idx As Integer = json.IndexOf(marker)
                If idx >= 0 Then
                    Dim pos As Integer = idx + marker.Length
                    Dim rowNo As Integer = 0
                    While pos < json.Length
                        While pos < json.Length AndAlso (json(pos) = " "c OrElse json(pos) = ","c OrElse json(pos) = vbCr(0) OrElse json(pos) = vbLf(0) OrElse json(pos) = vbTab(0))
                            pos += 1
                        End While
                        If pos >= json.Length OrElse json(pos) = "]"c Then Exit While
                        If json(pos) <> "{"c Then Exit While

                        Dim closePos As Integer = CurriculumGridJson.FindMatchingBrace(json, pos)
                        If closePos < 0 Then Exit While

                        Dim rowJson As String = json.Substring(pos, closePos - pos + 1)
                        pos = closePos + 1

                        Dim cells As String() = CurriculumGridJson.ExtractJsonArray(rowJson, "cells")
                        Dim dbRow As Integer = rowNo
                        rowNo += 1
                        ' rowNo is increased before the header skip, so dbRow keeps the object's
                        ' position in the array.
                        If dbRow = 0 Then Continue While   ' 머리줄
                        If cells Is Nothing Then Continue While

                        ' A "미적용" in cell 19 is only recorded for diagnostics, with at most 10
                        ' positions. The row is still read.
                        Dim 통합값 As String = If(cells.Length > 19, If(cells(19), "").Trim(), "")
                        If 통합값 = "미적용" Then
                            진단올림(hk & "|미적용줄")
                            If _통미적용자리.Count < 10 Then _통미적용자리.Add(hk & "#" & CStr(dbRow))
                        End If

                        ' Cell 29 is converted by 통교과글자. If it is empty, cells 24, 27 and 31 are
                        ' logged for up to 20 rows. If it holds text that is not recognized, up to
                        ' 12 distinct values are kept.
                        Dim 교과값 As String = If(cells.Length > 29, If(cells(29), ""), "")
                        Dim 글자 As String = 통교과글자(교과값)
                        If 글자 <> "" Then
                            result.Add(글자)
                        Else
                            Dim raw As String = If(교과값, "").Trim()
                            If raw = "" Then
                                진단올림(hk & "|교과빈줄")
                                If _통빈줄.Count < 20 Then
                                    Dim 단원 As String = If(cells.Length > 24, If(cells(24), "").Trim(), "")
                                    Dim 차시 As String = If(cells.Length > 27, If(cells(27), "").Trim(), "")
                                    Dim 주제 As String = If(cells.Length > 31, If(cells(31), "").Trim(), "")
                                    _통빈줄.Add(String.Format("{0} DB{1}번째 · 단원[{2}] 차시[{3}] 주제[{4}]", hk, dbRow, 단원, 차시, 주제))
                                End If
                            Else
                                진단올림(hk & "|못알아본글자")
                                If _통못알아본.Count < 12 AndAlso Not _통못알아본.Contains(raw) Then _통못알아본.Add(raw)
                            End If
                        End If
                        진단올림(hk & "|훑은줄")
                    End While
                End If
            End If
        Catch
        End Try
        ' Each later source is tried only when the earlier ones gave nothing.
        If result.Count > 0 Then 출처 = "교육과정2(JSON) [교과]열 c29"

        ' 2) DB 교육과정 표
        If result.Count = 0 Then
            Try
                Dim dt As DataTable = EasyEduDb.Get교육과정(thak, hk, "통", AppSettings.gYear)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each row As DataRow In dt.Rows
                        Dim 유형 As String = ""
                        ' The 활동유형 column is used first, and 교과서활용 when 활동유형 is missing or empty.
                        If row.Table.Columns.Contains("활동유형") Then 유형 = row("활동유형").ToString().Trim()
                        If 유형 = "" AndAlso row.Table.Columns.Contains("교과서활용") Then 유형 = row("교과서활용").ToString().Trim()
                        Dim 글자 As String = 통교과글자(유형)
                        If 글자 <> "" Then result.Add(글자)
                    Next
                End If
            Catch
            End Try
            If result.Count > 0 Then 출처 = "DB 교육과정 표(활동유형)"
        End If

        ' 3) 옛 양식파일(.ss7)
        If result.Count = 0 Then
            Try
                ' The file is read from column 5, starting at row 1.
                Dim ss7Path As String = Path.Combine(GetBasePath(), CStr(thak) & "학년교육과정", "교육과정내용", CStr(thak) & hk & "통.ss7")
                If File.Exists(ss7Path) Then
                    Dim tmpSpread As New FpSpread()
                    Try
                        tmpSpread.Open(ss7Path)
                        Dim sv As SheetView = tmpSpread.ActiveSheet
                        For r = 1 To sv.RowCount - 1
                            Dim cellVal As String = ""
                            Try
                                cellVal = If(sv.Cells(r, 5).Value, "").ToString().Trim()
                            Catch
                            End Try
                            Dim 글자 As String = 통교과글자(cellVal)
                            If 글자 <> "" Then result.Add(글자)
                        Next
                    Catch
                    End Try
                    ' Dispose runs even after a failed Open or read, because the inner Catch
                    ' swallows those errors.
                    tmpSpread.Dispose()
                End If
            Catch
            End Try
            If result.Count > 0 Then 출처 = "옛 양식파일(.ss7)"
        End If

        ' An empty result is labelled this way and is still cached.
        If result.Count = 0 Then 출처 = "없음(진도 자료 비어 있음)"

        _통차례캐시(cacheKey) = Tuple.Create(result, 출처)
        Return result
    End Function

    ''' <summary>
    ''' Counts the exact matches of v; a Nothing list gives 0.
    ''' </summary>
    Private Shared Function 세기(lst As List(Of String), v As String) As Integer
        Dim n = 0
        If lst Is Nothing Then Return 0
        For Each s In lst
            If s = v Then n += 1
        Next
        Return n
    End Function

#End Region

End Class
End Namespace

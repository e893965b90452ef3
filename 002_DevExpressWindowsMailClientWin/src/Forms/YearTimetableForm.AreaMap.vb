' Works out which creative-activity area letter (자, 동, 봉 or 진) each timetable cell on the year
' sheet belongs to, and returns the result as a map keyed by "row_col". Resolve창체영역Map drives the
' work: it takes event-derived letters from BuildEventAreaMap and curriculum area sequences from
' GetReclassAreas, then fills cells semester by semester. GetReclassAreas keeps its lists in the
' shared reclassContentCache, so repeated calls for the same subject and semester skip the
' database. Every stage swallows exceptions and returns whatever it built so far. The region also
' holds small helpers that read a leading integer and bold a cell's font.
Imports DevExpress.Utils
Imports System.Web
Imports System.Text
Imports DevExpress.Data.Filtering

Imports System.Data.Odbc
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.XtraEditors

Imports System.IO
Imports System.Text.Json

Imports System.ComponentModel

Imports System.Security.Claims
Imports Connector3
Imports DevExpress.Mvvm.Native
Imports System.Windows
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

#Region "전역변수"
    ''' <summary>
    ''' The value 19 is the same cell position that GetReclassAreas reads as the applicability flag
    ''' for the 통 code.
    ''' </summary>
    Private Const CW_통합 As Integer = 19

#End Region

#Region "재구조화된 교육과정 — 행사/세션을 Spread 진도표에 반영"

    ''' <summary>
    ''' 학년 행사를 진도표의 (row, col) → 영역문자 매핑으로 변환
    ''' </summary>
    Private Function BuildEventAreaMap(ByVal s As FarPoint.Win.Spread.SheetView) As Dictionary(Of String, String)
        ' Keys take the form "row_col", for example "5_12", matching the keys that Resolve창체영역Map
        ' builds for sheet cells.
        Dim result As New Dictionary(Of String, String)()

        Try
            Dim dtEvents As DataTable = EasyEduDb.Get학년행사(thak)
            ' When there is no event table, the result is an empty map; any exception later in the
            ' loop leaves the entries added so far.
            If dtEvents Is Nothing Then Return result

            For Each row As DataRow In dtEvents.Rows
                Dim strDay As String = row("날짜").ToString().Trim()
                If strDay = "" Then Continue For

                Dim strName As String = row("행사명").ToString().Trim()
                If strName = "" Then Continue For

                Dim targetRow As Integer = FindRowByDate(strDay)
                ' Rows 0 and 1 can never receive event marks, because results below 2 are skipped.
                If targetRow < 2 Then Continue For

                Dim dayIdx As Integer = GetDayIndex(row, strDay)
                ' Only day indexes 0 through 4 are mapped; any other value drops the event.
                If dayIdx < 0 OrElse dayIdx > 4 Then Continue For

                ' 교시 범위 파싱
                Dim startH As Integer = 1
                Dim endH As Integer = 10
                If dtEvents.Columns.Contains("시작시간") AndAlso dtEvents.Columns.Contains("종료시간") Then
                    Dim sh As String = row("시작시간").ToString().Replace("교시", "").Trim()
                    Dim eh As String = row("종료시간").ToString().Replace("교시", "").Trim()
                    ' If both period fields are blank, the event is ignored. If the two columns
                    ' are absent, the event instead covers the whole day, periods 1 to 10.
                    If sh = "" AndAlso eh = "" Then Continue For
                    ' A failed TryParse writes 0. An unreadable start therefore becomes 0 and is
                    ' then clamped to 1, and an unreadable end becomes 0 and is raised to equal
                    ' the start.
                    If sh <> "" Then Integer.TryParse(sh, startH)
                    If eh <> "" Then Integer.TryParse(eh, endH)
                End If
                If startH < 1 Then startH = 1
                If endH > 10 Then endH = 10
                If endH < startH Then endH = startH

                ' 영역문자
                Dim areaChar As String = ""
                If dtEvents.Columns.Contains("영역") Then
                    Dim area As String = row("영역").ToString().Trim()
                    ' Only a first letter from 자, 동, 봉 or 진 is kept; any other area leaves the
                    ' letter empty.
                    If area <> "" AndAlso "자동봉진".Contains(area.Substring(0, 1)) Then
                        areaChar = area.Substring(0, 1)
                    End If
                End If

                Dim dayBaseCol As Integer = dayCols(dayIdx)
                ' Example: for periods "3교시" to "4교시", startH is 3 and endH is 4, so h runs 2..3
                ' and marks columns dayBaseCol+2 and dayBaseCol+3. Columns at or past COL_BIGO or
                ' the sheet width are skipped.
                For h As Integer = startH - 1 To endH - 1
                    Dim col As Integer = dayBaseCol + h
                    If col < s.ColumnCount AndAlso col < COL_BIGO Then
                        ' The cell is stored even when areaChar is empty; Resolve창체영역Map then
                        ' treats it as not fixed and queues it.
                        result(targetRow & "_" & col) = areaChar
                    End If
                Next
            Next
        Catch
        End Try

        Return result
    End Function

    Private Function GetReclassAreas(ByVal code As String, Optional ByVal hakki As String = "1학기") As List(Of String)
        ' The cache key joins subject code and semester, for example "창|1학기".
        Dim ckey As String = code & "|" & hakki
        Dim cached As List(Of String) = Nothing
        If reclassContentCache.TryGetValue(ckey, cached) Then Return cached

        Dim result As New List(Of String)()

        Try
            Dim rows As String = EasyEduDb.Get교육과정2(thak, hakki, code, AppSettings.gYear)
            ' A blank reply or one of 10 characters or fewer counts as no curriculum.
            If String.IsNullOrEmpty(rows) OrElse rows.Length <= 10 Then Return result

            Dim marker As String = """rows"":["
            Dim idx As Integer = rows.IndexOf(marker)
            If idx < 0 Then Return result
            idx += marker.Length

            Dim weekNum As Integer = 0
            ' Walks the "rows" array by hand, one brace-matched object at a time, skipping
            ' separators until ']' or a non-object character ends it.
            Do While idx < rows.Length
                Do While idx < rows.Length AndAlso (rows(idx) = " "c OrElse rows(idx) = ","c OrElse rows(idx) = vbCr(0) OrElse rows(idx) = vbLf(0) OrElse rows(idx) = vbTab(0))
                    idx += 1
                Loop
                If idx >= rows.Length OrElse rows(idx) = "]"c OrElse rows(idx) <> "{"c Then Exit Do

                Dim endIdx As Integer = CurriculumGridJson.FindMatchingBrace(rows, idx)
                If endIdx < 0 Then Exit Do

                Dim objStr As String = rows.Substring(idx, endIdx - idx + 1)
                idx = endIdx + 1

                Dim cells As String() = CurriculumGridJson.ExtractJsonArray(objStr, "cells")
                Dim rn As Integer = weekNum
                weekNum += 1
                ' The first object is skipped, but the counter advances even when the cells array
                ' is missing.
                If rn = 0 Then Continue Do
                If cells Is Nothing Then Continue Do

                ' 통합: 19번 칸 = 적용 여부, 29번 칸 = 창체 영역
                If code = "통" Then
                    Dim cw통합 As String = If(cells.Length > 19, If(cells(19), "").Trim(), "")
                    ' A "미적용" flag stops the whole scan, so only the rows before it contribute.
                    If cw통합 = "미적용" Then Exit Do
                    Dim cw As String = If(cells.Length > 29, If(cells(29), "").Trim(), "")
                    Select Case cw
                        Case "창체(자)" : result.Add("자")
                        Case "창체(동)" : result.Add("동")
                        Case "창체(봉)" : result.Add("봉")
                        Case "창체(진)" : result.Add("진")
                    End Select
                Else
                    ' 기타 과목: 5번 칸의 첫 글자
                    Dim c5 As String = If(cells.Length > 5, If(cells(5), "").Trim(), "")
                    ' Blank cells still add an empty entry, and the fill loops later step over
                    ' these entries.
                    result.Add(If(c5 = "", "", c5.Substring(0, 1)))
                End If
            Loop
        Catch
        End Try

        ' Empty results are not cached, so the next call queries again. A list filled before an
        ' exception is still cached.
        If result.Count > 0 Then
            reclassContentCache(ckey) = result
        End If
        Return result
    End Function

    ''' <summary>
    ''' Spread 창체 칸을 학기별로 영역에 배분한다.
    ''' 1) 행사로 자/동/진이 정해진 미정 칸 = 그 영역 확정.
    ''' 2) 나머지 미정 칸은 교육과정의 자/동/진 순서대로 채운다.
    ''' 3) 기타 과목 칸은 그 과목 교육과정의 자/동/진 순서대로 채운다.
    ''' Returns: "rowIndex_colIndex" → area
    ''' </summary>
    Private Function Resolve창체영역Map() As Dictionary(Of String, String)
        Dim result As New Dictionary(Of String, String)()
        Try
            ' A workbook with no sheets or no active sheet yields an empty map.
            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return result
            Dim s As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet

            Dim evMap As Dictionary(Of String, String) = BuildEventAreaMap(s)
            ' Without a separator, sepRow stays -1, every row counts as semester 1, and semester 2
            ' has no slots.
            Dim sepRow As Integer = -1
            For r As Integer = 2 To s.RowCount - 1
                If If(s.Cells(r, 0).Tag, "").ToString() = "sem2_separator" Then
                    sepRow = r : Exit For
                End If
            Next

            ' Setting EASYEDU_CHANGLOG to "1" collects trace lines that are written to a log file
            ' at the end.
            Dim dbg As Boolean = Environment.GetEnvironmentVariable("EASYEDU_CHANGLOG") = "1"
            Dim sb As New System.Text.StringBuilder()
            If dbg Then sb.AppendLine($"[Resolve] sepRow={sepRow} rows={s.RowCount} evMap={evMap.Count}")

            For semNum As Integer = 1 To 2
                Dim empty As New List(Of String)()
                For r As Integer = 2 To s.RowCount - 1
                    Dim rt As String = If(s.Cells(r, 0).Tag, "").ToString()
                    If rt = "summary" OrElse rt = "sem2_separator" Then Continue For
                    ' Rows after the separator belong to semester 2; all other data rows belong to
                    ' semester 1.
                    Dim isSem2 As Boolean = (sepRow >= 0 AndAlso r > sepRow)
                    If (semNum = 2) <> isSem2 Then Continue For
                    ' Only columns 8 through 67 are scanned, limited further by the sheet width.
                    For c As Integer = 8 To Math.Min(67, s.ColumnCount - 1)
                        Dim txt As String = SafeGetText(s, r, c).Trim()
                        If ChangcheRule.영역판정(txt) <> 창체영역.미정 Then Continue For
                        empty.Add(r & "_" & c)
                    Next
                Next
                If dbg Then sb.AppendLine($"  sem{semNum} slots={empty.Count}")
                If empty.Count = 0 Then Continue For

                ' 1) 행사 칸 → 영역 확정 (자/동/진). 나머지 칸은 대기열로.
                Dim rest As New List(Of String)()
                For Each key In empty
                    Dim ea As String = Nothing
                    ' Event letters 봉 or empty do not fix a cell, so such cells fall through to
                    ' the curriculum queue.
                    If evMap.TryGetValue(key, ea) AndAlso (ea = "자" OrElse ea = "동" OrElse ea = "진") Then
                        result(key) = ea
                    Else
                        rest.Add(key)
                    End If
                Next
                ' result.Count here is cumulative, so in semester 2 it includes the semester 1
                ' entries.
                If dbg Then sb.AppendLine($"  sem{semNum} 행사확정={result.Count} rest={rest.Count}")

                ' 2) 나머지 칸은 교육과정의 자/동/진 순서대로 채운다. 남는 칸은 미정으로 둔다.
                Dim reclass As List(Of String) = GetReclassAreas("창", semNum & "학기")
                Dim ri As Integer = 0
                For Each key In rest
                    ' Example: with rest [a,b,c] and reclass ["자","","봉","동"], a gets 자, b gets 동,
                    ' and c stays out of the map.
                    Do While ri < reclass.Count AndAlso reclass(ri) <> "자" AndAlso reclass(ri) <> "동" AndAlso reclass(ri) <> "진"
                        ri += 1
                    Loop
                    If ri >= reclass.Count Then Exit For
                    result(key) = reclass(ri)
                    ri += 1
                Next
                If dbg Then sb.AppendLine($"  sem{semNum} areas={reclass.Count} 진도배정후 map={result.Count}")
            Next
            ' 3) 기타 과목 칸은 그 과목 교육과정의 자/동/진 순서대로 채운다.
            For semNum As Integer = 1 To 2
                For Each gCode In ChangcheRule.기타과목코드들
                    Dim g목록 As New List(Of String)()
                    For r As Integer = 2 To s.RowCount - 1
                        Dim rt As String = If(s.Cells(r, 0).Tag, "").ToString()
                        If rt = "summary" OrElse rt = "sem2_separator" Then Continue For
                        Dim isSem2 As Boolean = (sepRow >= 0 AndAlso r > sepRow)
                        If (semNum = 2) <> isSem2 Then Continue For
                        For c As Integer = 8 To Math.Min(67, s.ColumnCount - 1)
                            Dim txt As String = SafeGetText(s, r, c).Trim()
                            ' Only short non-blank texts of at most 4 characters are tested
                            ' against each other-subject code.
                            If txt = "" OrElse txt.Length > 4 Then Continue For
                            If ChangcheRule.기타과목코드(txt) <> gCode Then Continue For
                            g목록.Add(r & "_" & c)
                        Next
                    Next
                    If g목록.Count = 0 Then Continue For
                    Dim 살린 As List(Of String) = GetReclassAreas(gCode, semNum & "학기")
                    Dim gi As Integer = 0, gj As Integer = 0
                    For Each key In g목록
                        Do While gi < 살린.Count AndAlso 살린(gi) <> "자" AndAlso 살린(gi) <> "동" AndAlso 살린(gi) <> "진"
                            gi += 1
                        Loop
                        If gi >= 살린.Count Then Exit For
                        ' The indexer overwrites any entry an earlier step set for the same key;
                        ' gj counts the assigned cells for the trace.
                        result(key) = 살린(gi) : gi += 1 : gj += 1
                    Next
                    If dbg Then sb.AppendLine($"  sem{semNum} 기타[{gCode}] 칸={g목록.Count} 자료={살린.Count} 살린줄={gj}")
                Next
            Next
            If dbg Then
                ' The log is appended to a relative path, and write failures are ignored.
                Try : System.IO.File.AppendAllText("changche_area_map.log", Date.Now.ToString("HH:mm:ss.f ") & sb.ToString()) : Catch : End Try
            End If
        Catch
        End Try
        ' After an exception, the map built up to that point is returned.
        Return result
    End Function
#End Region

#Region "스프레드 시트 초기화"

    ''' <summary>앞쪽 정수만 읽는다. "2(1)", " +3" 같은 형태를 앞 숫자로.</summary>
    Private Function 앞정수(ByVal o As Object) As Integer
        ' Example: "2(1)" gives 2, " +3" gives 3, and "12 hours" gives 12; unreadable text gives
        ' 0.
        If o Is Nothing Then Return 0
        Dim s As String = o.ToString().Trim()
        If s = "" Then Return 0
        Dim p As Integer = s.IndexOf("("c)
        ' Because the check is p > 0, a leading "(" is not stripped, so "(3)" fails to parse and
        ' yields 0.
        If p > 0 Then s = s.Substring(0, p).Trim()
        p = s.IndexOf(" "c)
        If p > 0 Then s = s.Substring(0, p).Trim()
        If s.StartsWith("+") Then s = s.Substring(1)
        Dim v As Integer = 0
        Integer.TryParse(s, v)
        Return v
    End Function

    Private Sub BoldZero(ByVal s As FarPoint.Win.Spread.SheetView, ByVal r As Integer, ByVal c As Integer)
        Try
            Dim f As Font = s.Cells(r, c).Font
            ' Falls back from the cell font to the sheet's default style font, and then to the
            ' font of fpHoursSummary.
            If f Is Nothing Then f = If(DirectCast(s.DefaultStyle, GrapeCity.Spreadsheet.Win.BaseStyleInfo).Font, fpHoursSummary.Font)
            If f Is Nothing Then Exit Sub
            ' A bold copy of the font found is assigned to the cell; any error leaves the cell
            ' unchanged.
            s.Cells(r, c).Font = New Font(f, FontStyle.Bold)
        Catch
        End Try
    End Sub

#End Region

End Class
End Namespace

' Builds the per-class timetable cards and the spreadsheet header and label cells of the
' all-school timetable form, and parses the weekly timetable JSON that feeds them.
' ParseSemesterJson walks the "weeks" array with the small scanners below (FindMatchingBrace,
' ExtractObject, ExtractJsonValue, ExtractJsonString, ExtractJsonArray) and turns each week object
' into a WeekData whose Days and Cats are keyed by position in dayKeys. Card building reads
' entries through DayEntries and turns raw subject codes into cell text through DisplaySubj, which
' calls TwoChar, which calls ShortName. The calendar handler maps a picked date to a week index
' and moves WeekComboBox to it, or re-syncs and re-renders directly when that index is already
' selected.
Imports System.Text
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType


Namespace Forms
Partial Public Class SchoolAllTimetableForm
    Inherits EduXtraForm

    ' ── 데이터 ────────────────────────────────────────────────────────────

    ' ── 색상 ─────────────────────────────────────────────────────────────


    ' ── Card View: 빌더 헬퍼 ─────────────────────────────────────────────
    ' ──────────────────────────────────────────────────────────────────

    Private Function BuildCard(ci() As Integer, wn As Integer, dc As Integer) As Panel
        ' Builds one card for a single class in week wn with dc day columns: a header with the
        ' year and class and the teacher name, over a mini grid of periods × days. ci(0) is shown
        ' as the year (학년) and ci(1) as the class (반). The key "year-class" is the lookup key for
        ' both teacherOf and DayEntries.
        Dim yr = ci(0) : Dim cl = ci(1), ckey = yr & "-" & cl

        ' Width is fixed so cards line up in a flowing layout; the height is set only after the
        ' mini grid's row count is known.
        Dim card As New Panel With {
            .Width = 246, .Margin = New Padding(7),
            .BackColor = Color.White, .BorderStyle = BorderStyle.FixedSingle
        }

        ' 카드 헤더 (Dock=Top, 34px)
        Dim hdr As New Panel With {
            .Dock = DockStyle.Top, .Height = 34,
            .BackColor = Color.FromArgb(235, 242, 250)
        }
        Dim lbl As New Label With {
            .Text = yr & "학년 " & cl & "반", .AutoSize = False,
            .Dock = DockStyle.Left, .Width = 120,
            .TextAlign = ContentAlignment.MiddleLeft,
            .Font = New Font("맑은 고딕", 12, FontStyle.Bold),
            .ForeColor = Color.FromArgb(28, 94, 142),
            .Padding = New Padding(10, 0, 0, 0)
        }
        ' 선생님 이름을 헤더 우측에 표시
        Dim tName As String = ""
        ' When no teacher is recorded, TryGetValue resets tName to Nothing, which VB compares
        ' equal to "", so the right-hand label stays blank.
        teacherOf.TryGetValue(ckey, tName)
        Dim tLbl As New Label With {
            .Text = If(tName <> "", tName & " 선생님", ""), .AutoSize = False,
            .Dock = DockStyle.Fill,
            .TextAlign = ContentAlignment.MiddleRight,
            .Font = New Font("맑은 고딕", 10.5),
            .ForeColor = Color.FromArgb(90, 105, 122),
            .Padding = New Padding(0, 0, 10, 0)
        }
        ' WinForms applies docking from the back of the z-order forward, so lbl, added last,
        ' claims the left 120px first and tLbl's Fill takes only the remaining width.
        hdr.Controls.Add(tLbl)
        hdr.Controls.Add(lbl)

        ' TableLayoutPanel: 최대 교시 수만큼의 행을 가진 미니 그리드
        Dim maxPeriod = 0
        ' The row count is the highest period number (e(0)) found on any day of the week, so a
        ' period that appears on only one day still gets a row on every day.
        For di = 0 To dc - 1
            For Each e In DayEntries(ckey, wn, di)
                maxPeriod = Math.Max(maxPeriod, CInt(e(0)))
            Next
        Next
        ' A class with no entries at all still gets one empty period row, so the grid never has
        ' zero rows.
        If maxPeriod = 0 Then maxPeriod = 1

        ' Column 0 holds period numbers and row 0 holds day names, hence the extra column and row.
        Dim tbl As New TableLayoutPanel With {
            .Dock = DockStyle.Top, .ColumnCount = 1 + dc, .RowCount = 1 + maxPeriod,
            .BackColor = Color.White, .Padding = New Padding(0), .Margin = New Padding(0)
        }
        tbl.ColumnStyles.Add(New ColumnStyle(SizeType.Absolute, 22))
        For di = 0 To dc - 1
            ' Day columns share the width left after the 22px label column equally; with dc = 5,
            ' each gets 20%.
            tbl.ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 100.0F / dc))
        Next

        ' Fixed row heights let the grid height be computed exactly. For example, maxPeriod = 6
        ' gives 18 + 6×20 + 2 = 140px.
        Dim rowH = 20   ' 행 높이 고정 20px
        tbl.RowStyles.Add(New RowStyle(SizeType.Absolute, 18))
        For r = 0 To maxPeriod - 1
            tbl.RowStyles.Add(New RowStyle(SizeType.Absolute, rowH))
        Next

        ' 강제로 높이 설정
        tbl.Height = 18 + (maxPeriod * rowH) + 2

        ' The top-left corner gets an empty header label so the header row is filled edge to edge.
        tbl.Controls.Add(MiniHdr(""), 0, 0)
        For di = 0 To dc - 1 : tbl.Controls.Add(MiniHdr(dayNames(di)), di + 1, 0) : Next

        ' 프리페치
        Dim wd(dc - 1) As Dictionary(Of Integer, Object())
        ' Each day's entries are indexed by period number once, instead of calling DayEntries for
        ' every cell. If a day lists the same period twice, the later entry wins.
        For di = 0 To dc - 1
            wd(di) = New Dictionary(Of Integer, Object())
            For Each e In DayEntries(ckey, wn, di) : wd(di)(CInt(e(0))) = e : Next
        Next

        For p = 1 To maxPeriod
            tbl.Controls.Add(MiniHdr(p.ToString()), 0, p)
            For di = 0 To dc - 1
                Dim en As Object() = Nothing
                ' Periods with no entry on a day still get a blank silver-on-white cell, so every
                ' grid slot has a control.
                If wd(di).TryGetValue(p, en) Then
                    ' en(1) is the raw subject text and en(2) its category. The category chooses
                    ' both the colours and whether one-letter codes are expanded in DisplaySubj.
                    Dim cat As String = CStr(en(2))
                    tbl.Controls.Add(MiniCell(DisplaySubj(CStr(en(1)), cat), CatColor(cat), SoftBg(cat)), di + 1, p)
                Else
                    tbl.Controls.Add(MiniCell("", Color.Silver, Color.White), di + 1, p)
                End If
            Next
        Next

        ' 고정 높이: 헤더(34) + TLP 높이 + 테두리 여유
        card.Height = 34 + tbl.Height + 2
        card.Controls.Add(tbl)    ' 먼저 추가 → 아래
        card.Controls.Add(hdr)    ' 나중에 추가 → 맨 위 (Top 도킹)
        tbl.BringToFront()        ' TLP를 앞으로 보내서 Fill 영역 할당 방지
        Return card
    End Function

    ''' <summary>
    ''' Label for every header slot of the mini grid: the blank corner, the day names and the period
    ''' numbers. It fills its cell with no margin.
    ''' </summary>
    Private Function MiniHdr(t As String) As Label
        Return New Label With {
            .Text = t, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter,
            .Font = New Font("맑은 고딕", 12, FontStyle.Bold),
            .ForeColor = Color.FromArgb(130, 145, 160),
            .Margin = New Padding(0), .BackColor = Color.White
        }
    End Function

    ''' <summary>
    ''' Label for one timetable slot. The text is bold only when it is non-empty and fg differs from
    ''' CINK. The 1px margin leaves a white gap that acts as a grid line between cells.
    ''' </summary>
    Private Function MiniCell(t As String, fg As Color, bg As Color) As Label
        Return New Label With {
            .Text = t, .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter,
            .Font = New Font("맑은 고딕", 10.5, If(Not fg.Equals(CINK) AndAlso t <> "", FontStyle.Bold, FontStyle.Regular)),
            .ForeColor = fg, .BackColor = bg, .Margin = New Padding(1)
        }
    End Function

    ''' <summary>
    ''' Returns 6 when any class that has parsed data for week wn has a non-blank entry at day index
    ''' 5, and 5 otherwise. Classes missing from parsed, or lacking that week, are skipped. A single
    ''' class with something scheduled at index 5 is enough to widen every card and row for that
    ''' week.
    ''' </summary>
    Private Function DayCountFor(wn As Integer) As Integer
        For Each ci In classList
            Dim ckey = ci(0) & "-" & ci(1)
            Dim wd As WeekData = Nothing
            Dim wm As Dictionary(Of Integer, WeekData) = Nothing
            If Not parsed.TryGetValue(ckey, wm) OrElse Not wm.TryGetValue(wn, wd) Then Continue For
            Dim sd() As String = Nothing
            If wd.Days.TryGetValue(5, sd) Then
                For Each s In sd
                    If s IsNot Nothing AndAlso s.Trim() <> "" Then Return 6
                Next
            End If
        Next
        Return 5
    End Function

    ''' <summary>
    ''' Fills row 0 with "학급" followed by dc day names. For dc = 5, the loop styles 6 cells, columns
    ''' 0 through 5.
    ''' </summary>
    Private Sub BuildHeaderRow(s As SheetView, dc As Integer)
        Dim hdrs As New List(Of String) From {"학급"}
        For j = 0 To dc - 1 : hdrs.Add(dayNames(j)) : Next
        s.Rows(0).Height = 32
        For j = 0 To dc : StyleHeader(s, 0, j, hdrs(j)) : Next
    End Sub

    ''' <summary>
    ''' Applies the shared header look (blue background, white bold centred text) to one cell and
    ''' sets it as plain text.
    ''' </summary>
    Private Sub StyleHeader(s As SheetView, r As Integer, c As Integer, txt As String)
        s.Cells(r, c).CellType = New TextCellType() : s.Cells(r, c).Value = txt
        s.Cells(r, c).BackColor = Color.FromArgb(47, 111, 180) : s.Cells(r, c).ForeColor = Color.White
        s.Cells(r, c).Font = New Font("맑은 고딕", 11.5, FontStyle.Bold)
        s.Cells(r, c).HorizontalAlignment = CellHorizontalAlignment.Center
        s.Cells(r, c).VerticalAlignment = CellVerticalAlignment.Center
    End Sub

    ''' <summary>
    ''' Writes the "year-class" label into column 0 of row r. For example, ci = {3, 2} shows "3-2".
    ''' </summary>
    Private Sub ClassLabelCell(s As SheetView, r As Integer, ci() As Integer)
        s.Cells(r, 0).Value = ci(0) & "-" & ci(1)
        s.Cells(r, 0).BackColor = Color.FromArgb(235, 242, 250)
        s.Cells(r, 0).Font = New Font("맑은 고딕", 11.5, FontStyle.Bold) : s.Cells(r, 0).ForeColor = Color.FromArgb(30, 60, 90)
        s.Cells(r, 0).HorizontalAlignment = CellHorizontalAlignment.Center
        s.Cells(r, 0).VerticalAlignment = CellVerticalAlignment.Center
    End Sub

    ''' <summary>
    ''' Shortens a timestamp to its date part. A leading year-month-day prefix is returned exactly
    ''' as written, with no zero padding added. Otherwise the text is parsed with the current
    ''' culture and reformatted as yyyy-MM-dd. If both fail, the trimmed input comes back. Nothing
    ''' is treated as "".
    ''' </summary>
    Private Shared Function StampShort(st As String) As String
        Try
            Dim m = System.Text.RegularExpressions.Regex.Match(If(st, ""), "^\s*(\d{4}-\d{1,2}-\d{1,2})")
            If m.Success Then Return m.Groups(1).Value
            Dim d As DateTime
            If DateTime.TryParse((If(st, "")).Trim(), d) Then Return d.ToString("yyyy-MM-dd")
        Catch : End Try
        Return (If(st, "")).Trim()
    End Function
    ''' <summary>
    ''' Three long names have fixed abbreviations; any other name longer than two characters is cut
    ''' to its first two. For example, "즐거운생활" becomes "즐거", while one- and two-character names pass
    ''' through unchanged.
    ''' </summary>
    Private Function ShortName(subj As String) As String
        If subj Is Nothing Then Return ""
        Select Case subj
            Case "현장체험학습" : Return "체험"
            Case "개교기념일" : Return "개교"
            Case "안전한생활" : Return "안전"
            Case Else : Return If(subj.Length > 2, subj.Substring(0, 2), subj)
        End Select
    End Function

    ''' <summary>
    ''' One-character codes in holiday and event cells are shown as they are, except event 자, 동 and
    ''' 진, which are expanded. Everything else goes through TwoChar. For example, "국" in a normal
    ''' cell becomes "국어".
    ''' </summary>
    Private Function DisplaySubj(subj As String, cat As String) As String
        If subj Is Nothing Then Return ""
        ' 1글자 과목
        If subj.Length = 1 Then
            Select Case cat
                Case "holiday", "event"
                    ' holiday/event: 1글자 그대로 표시 (단 event 의 자/동/진 은 풀어쓰기)
                    If cat = "event" AndAlso (subj = "자" OrElse subj = "동" OrElse subj = "진") Then
                        Return TwoChar(subj)
                    End If
                    Return subj
            End Select
        End If
        Return TwoChar(subj)
    End Function
    ''' <summary>
    ''' Expands a known one-letter subject code to its display form; an unknown single character is
    ''' returned unchanged. Longer names are handed to ShortName, so the result is at most two
    ''' characters except for the 창(…) forms.
    ''' </summary>
    Private Function TwoChar(subj As String) As String
        If subj Is Nothing Then Return ""
        If subj.Length = 1 Then
            Select Case subj
                Case "국" : Return "국어"
                Case "수" : Return "수학"
                Case "사" : Return "사회"
                Case "과" : Return "과학"
                Case "도" : Return "도덕"
                Case "체" : Return "체육"
                Case "음" : Return "음악"
                Case "미" : Return "미술"
                Case "영" : Return "영어"
                Case "실" : Return "실과"
                Case "창" : Return "창체"
                Case "바" : Return "바생"
                Case "슬" : Return "슬생"
                Case "즐" : Return "즐생"
                Case "통" : Return "통합"
                Case "학" : Return "학자"
                Case "자" : Return "창(자)"
                Case "동" : Return "창(동)"
                Case "진" : Return "창(진)"
                Case Else : Return subj
            End Select
        End If
        Return ShortName(subj)
    End Function

    ''' <summary>
    ''' Replaces the whole sheet with one wide, protected, centred message cell. Reset clears any
    ''' earlier rows, columns and styles first. The width is taken from SpreadGrid's current width,
    ''' minus 30.
    ''' </summary>
    Private Sub ClearGridWithMessage(msg As String)
        Dim s = SpreadGrid.ActiveSheet : s.Reset()
        s.RowHeader.Visible = False : s.ColumnHeader.Visible = False
        s.ColumnCount = 1 : s.RowCount = 1
        s.Columns(0).Width = SpreadGrid.Width - 30
        s.Cells(0, 0).Value = msg
        s.Cells(0, 0).Font = New Font("맑은 고딕", 11)
        s.Cells(0, 0).ForeColor = Color.FromArgb(120, 130, 145)
        s.Cells(0, 0).HorizontalAlignment = CellHorizontalAlignment.Center
        s.Rows(0).Height = 80
        s.Protect = True
    End Sub

    ' ── JSON 파싱 ─────────────────────────────────────────────────────────

    ' ── 동적 JSON 파싱: 학기 필터로 분할, 2학기 주차 자동 이어붙임 ──────
    Private Function ParseSemesterJson(json As String, Optional semWant As String = "") As Dictionary(Of Integer, WeekData)
        ' result is filled only after the full scan, so an exception while scanning returns an
        ' empty dictionary.
        Dim result As New Dictionary(Of Integer, WeekData)()
        Dim ordered As New List(Of Tuple(Of Integer, WeekData))()
        Try
            If String.IsNullOrEmpty(json) Then Return result
            ' The marker must appear exactly as "weeks":[ with no whitespace; any other spacing
            ' yields an empty result.
            Dim wi As Integer = json.IndexOf("""weeks"":[")
            If wi < 0 Then Return result
            wi = json.IndexOf("["c, wi) + 1
            Dim pos As Integer = wi
            While pos < json.Length
                Dim ob As Integer = json.IndexOf("{"c, pos)
                If ob < 0 Then Exit While
                ' Each week object is cut out by brace matching, so nested objects such as "tags"
                ' stay inside wj and are not mistaken for separate weeks.
                Dim cb As Integer = FindMatchingBrace(json, ob)
                If cb < 0 Then Exit While
                Dim wj As String = json.Substring(ob, cb - ob + 1)
                Dim wk As Integer = 0
                ' A missing or non-numeric "week" leaves wk at 0, and that object is skipped.
                Integer.TryParse(ExtractJsonValue(wj, "week"), wk)
                If wk > 0 Then
                    Dim wd As New WeekData()
                    wd.Period = ExtractJsonString(wj, "period")
                    Dim tagsJson As String = ExtractObject(wj, "tags")
                    ' Days absent from the object are simply not added to wd.Days. Cats is always
                    ' built with the same length as that day's subject array, even when there are
                    ' no tags, so the two stay index-aligned.
                    For di = 0 To dayKeys.Length - 1
                        Dim arr() As String = ExtractJsonArray(wj, dayKeys(di))
                        If arr IsNot Nothing Then
                            wd.Days(di) = arr
                            Dim tarr() As String = If(tagsJson <> "", ExtractJsonArray(tagsJson, dayKeys(di)), Nothing)
                            wd.Cats(di) = TagsToCats(tarr, arr.Length)
                        End If
                    Next
                    ordered.Add(Tuple.Create(wk, wd))
                End If
                pos = cb + 1
                Dim m As Integer = pos
                ' Skips spaces, commas and line breaks after an object. A closing ']' or the end
                ' of the text ends the week list.
                While m < json.Length AndAlso (json(m) = " "c OrElse json(m) = ","c OrElse json(m) = ControlChars.Cr OrElse json(m) = ControlChars.Lf)
                    m += 1
                End While
                If m >= json.Length OrElse json(m) = "]"c Then Exit While
            End While

            ' 주차 번호가 줄어드는 지점 = 2학기 시작
            Dim splitAt As Integer = -1
            ' The first week number that is not greater than the one before marks the second
            ' semester. For example, the sequence 1…20, 1…18 splits at index 20.
            For idx = 1 To ordered.Count - 1
                If Not (ordered(idx).Item1 > ordered(idx - 1).Item1) Then
                    splitAt = idx
                    Exit For
                End If
            Next

            If splitAt < 0 Then
                For Each t In ordered : result(t.Item1) = t.Item2 : Next
            ElseIf semWant = "1학기" Then
                For idx = 0 To splitAt - 1 : result(ordered(idx).Item1) = ordered(idx).Item2 : Next
            ElseIf semWant = "2학기" Then
                For idx = splitAt To ordered.Count - 1 : result(ordered(idx).Item1) = ordered(idx).Item2 : Next
            Else
                ' With no semester filter, second-semester weeks are renumbered after the last
                ' first-semester week. In the example above, offset = 20, so the second semester's
                ' week 1 is stored as 21, and so on up to 38.
                Dim offset As Integer = ordered(splitAt - 1).Item1
                For idx = 0 To splitAt - 1 : result(ordered(idx).Item1) = ordered(idx).Item2 : Next
                For idx = splitAt To ordered.Count - 1 : result(offset + ordered(idx).Item1) = ordered(idx).Item2 : Next
            End If
        Catch
        End Try
        Return result
    End Function


    ' tarr의 값을 n개짜리 cats 배열로 변환
    ' 태그 없는 칸은 "normal" 기본값 부여
    Private Function TagsToCats(tarr() As String, n As Integer) As String()
        ' Maps each slot's tag onto one of four categories; "vacation" folds into "holiday".
        ' Missing, null or unknown tags become "normal". For example, tarr = Nothing with n = 3
        ' gives {"normal","normal","normal"}.
        Dim r(n - 1) As String
        For k = 0 To n - 1
            Dim v As String = If(tarr IsNot Nothing AndAlso k < tarr.Length, If(tarr(k), ""), "")
            Select Case v
                Case "event" : r(k) = "event" : Continue For
                Case "holiday", "vacation" : r(k) = "holiday" : Continue For
                Case "fixed" : r(k) = "fixed" : Continue For
                Case Else : r(k) = "normal"   ' 태그 없음
            End Select
        Next
        Return r
    End Function


    ''' <summary>JSON 문자열에서 "key":{...} 오브젝트를 통째로 추출 (중괄호 매칭)</summary>
    Private Function ExtractObject(json As String, key As String) As String
        ' The key must be followed directly by :{ with no spaces. st points at that '{', so the
        ' returned text includes both braces.
        Dim k As String = """" & key & """:{"
        Dim idx As Integer = json.IndexOf(k)
        If idx < 0 Then Return ""
        Dim st As Integer = idx + k.Length - 1
        Dim ed As Integer = FindMatchingBrace(json, st)
        If ed < 0 Then Return ""
        Return json.Substring(st, ed - st + 1)
    End Function

    ''' <summary>중괄호 매칭(문자열 안 { } 무시)</summary>
    Private Shared Function FindMatchingBrace(json As String, start As Integer) As Integer
        ' start must point at a '{'. Braces inside string literals are ignored, and a backslash
        ' inside a string skips the next character so an escaped quote does not end the string.
        ' Returns -1 when the braces never balance.
        Dim depth As Integer = 0, inStr As Boolean = False
        For i As Integer = start To json.Length - 1
            Dim c As Char = json(i)
            If inStr Then
                If c = "\"c AndAlso i + 1 < json.Length Then i += 1 : Continue For
                If c = """"c Then inStr = False : Continue For
            Else
                If c = """"c Then inStr = True : Continue For
                If c = "{"c Then depth += 1
                If c = "}"c Then depth -= 1 : If depth = 0 Then Return i
            End If
        Next : Return -1
    End Function

    ''' <summary>JSON 단순 값 추출 (문자열 값이면 이스케이프를 풀어서 반환)</summary>
    Private Shared Function ExtractJsonValue(json As String, key As String) As String
        ' Matches the first occurrence of the key anywhere in json, including inside nested
        ' objects. Spaces after the colon are skipped. String values go through ExtractJsonString;
        ' bare values run up to the next ',', '}' or ']' and are trimmed. For example, "week": 12
        ' gives "12".
        Dim ks As String = """" & key & """:"
        Dim i As Integer = json.IndexOf(ks)
        If i < 0 Then Return ""
        i += ks.Length
        While i < json.Length AndAlso json(i) = " "c : i += 1 : End While
        If i >= json.Length Then Return ""
        If json(i) = """"c Then Return ExtractJsonString(json, key)
        Dim st As Integer = i
        While i < json.Length AndAlso json(i) <> ","c AndAlso json(i) <> "}"c AndAlso json(i) <> "]"c : i += 1 : End While
        Return json.Substring(st, i - st).Trim()
    End Function

    ''' <summary>JSON 단순 문자열 값 추출 (오직 문자열일 경우)</summary>
    Private Shared Function ExtractJsonString(json As String, key As String) As String
        Dim ks As String = """" & key & """:"""
        Dim i As Integer = json.IndexOf(ks)
        If i < 0 Then Return ""
        i += ks.Length
        Dim sb As New StringBuilder()
        Do While i < json.Length
            Dim c As Char = json(i)
            If c = "\"c AndAlso i + 1 < json.Length Then
                Select Case json(i + 1)
                    Case """"c : sb.Append(""""c)
                    Case "\"c : sb.Append("\"c)
                    Case "n"c : sb.Append(vbLf)
                    Case "t"c : sb.Append(vbTab)
                    Case Else : sb.Append("\"c) : sb.Append(json(i + 1))
                End Select
                i += 2 : Continue Do
            End If
            If c = """"c Then Exit Do
            sb.Append(c) : i += 1
        Loop
        Return sb.ToString()
    End Function

    ''' <summary>JSON 배열 추출 (문자열 배열로 반환, null 은 빈 문자열)</summary>
    Private Shared Function ExtractJsonArray(json As String, key As String) As String()
        ' Works in two passes: first bracket matching, skipping brackets inside strings, finds the
        ' closing ']'; then the text between the brackets is split into items. For example, ["국",
        ' null, "수"] becomes {"국", "", "수"}.
        Dim ks As String = """" & key & """:["
        Dim i As Integer = json.IndexOf(ks)
        If i < 0 Then Return Nothing
        i += ks.Length - 1 : Dim st As Integer = i
        Dim depth As Integer = 0 : Dim inStr As Boolean = False
        For j As Integer = i To json.Length - 1
            Dim c As Char = json(j)
            If inStr Then
                If c = "\"c AndAlso j + 1 < json.Length Then j += 1 : Continue For
                If c = """"c Then inStr = False
            Else
                Select Case c
                    Case """"c : inStr = True
                    Case "["c : depth += 1
                    Case "]"c : depth -= 1 : If depth = 0 Then i = j : Exit For
                End Select
            End If
        Next
        ' st is the '[' and i is its matching ']', so inner holds only the text between them.
        Dim inner As String = json.Substring(st + 1, i - st - 1)
        Dim items As New List(Of String)()
        Dim k As Integer = 0
        While k < inner.Length
            While k < inner.Length AndAlso (inner(k) = " "c OrElse inner(k) = ","c) : k += 1 : End While
            If k >= inner.Length Then Exit While
            If inner(k) = """"c Then
                Dim sb As New StringBuilder() : k += 1
                While k < inner.Length
                    Dim c As Char = inner(k)
                    If c = "\"c AndAlso k + 1 < inner.Length Then
                        Select Case inner(k + 1)
                            Case """"c : sb.Append(""""c)
                            Case "\"c : sb.Append("\"c)
                            Case "n"c : sb.Append(vbLf)
                            Case "t"c : sb.Append(vbTab)
                            Case Else : sb.Append("\"c) : sb.Append(inner(k + 1))
                        End Select
                        k += 2 : Continue While
                    End If
                    If c = """"c Then k += 1 : Exit While
                    sb.Append(c) : k += 1
                End While
                items.Add(sb.ToString())
            Else
                Dim itemStart As Integer = k
                ' Unquoted items run to the next comma; the literal null becomes "", and other
                ' bare values are kept as trimmed text.
                While k < inner.Length AndAlso inner(k) <> ","c : k += 1 : End While
                Dim val As String = inner.Substring(itemStart, k - itemStart).Trim()
                items.Add(If(val = "null", "", val))
            End If
        End While
        Return items.ToArray()
    End Function

    ''' <summary>
    ''' Runs only once: after calForm is assigned, later calls return at once. The DayPicked handler
    ''' is attached before embedding. A failure is only written to debug output, and if it happens
    ''' after construction, calForm stays set and setup is not retried.
    ''' </summary>
    Private Sub SetupLeftCalendar()
        If calForm IsNot Nothing Then Return
        Try
            calForm = New HangsaCalendarForm()
            AddHandler calForm.DayPicked, AddressOf OnCalDayPicked
            calForm.EmbedInSplitLeft(SpreadGrid, 232, "AllTTCalW")
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("SetupLeftCalendar(265): " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a picked calendar date into a week index and ignores dates outside the combo box's
    ''' range.
    ''' </summary>
    Private Sub OnCalDayPicked(d As Date, anchorScreenY As Integer)
        Try
            Dim w = WeekIndexContaining(d.Date)
            If w < 0 OrElse w >= WeekComboBox.Items.Count Then Return
            ' 주 선택 변경 시 calForm 이 다시 동기화되므로
            ' 인덱스가 같아 이벤트가 발화하지 않는 경우만 수동 동기화
            If WeekComboBox.SelectedIndex <> w Then
                ' Changing SelectedIndex lets the combo's own change handling re-sync the
                ' calendar. Re-picking the current week does not raise that event, so the else
                ' branch syncs and renders directly.
                WeekComboBox.SelectedIndex = w
            Else
                SyncCalToCurrentWeek()
                RenderWeek()
            End If
        Catch : End Try
    End Sub


End Class
End Namespace

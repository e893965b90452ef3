' Turns a form model written as JSON into a Hwpx문서 by walking its "블록들" array in order and adding
' one or more blocks per entry. Paragraph and user-table entries have their {학교명}/{학년반}/{담임}/{학년도}
' text slots replaced from AppSettings. Slot entries are expanded by 슬롯채움 into tables read from
' the database, or into a grey notice line when there is no data or reading fails. Every table
' goes through shared width logic that splits 본문폭 by relative weights, and the date-based tables
' share one month.day format and school-year sort key.
Imports System.Text
Imports System.Text.Json
Imports System.Text.RegularExpressions

Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Modules.Tallall
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime

Namespace Modules.Output
''' <summary>
''' 폼 모델(JSON) → Hwpx문서 – 자료 채움.
''' 문단은 글 슬롯({학교명}·{학년반}·{담임}·{학년도})을 치환하고,
''' 참조 슬롯(학사일정·시간표·행사·진도)은 자료 표로 채우며,
''' 채울 수 없는 슬롯은 안내 문단으로 둔다.
''' </summary>
Public NotInheritable Class FormSlotFiller

    ''' <summary>
    ''' Total that column widths are split from. Both user tables and data tables scale their
    ''' weights so the widths add up to about this value.
    ''' </summary>
    Private Const 본문폭 As Integer = 42520

    ''' <summary>
    ''' Private constructor, so the class cannot be instantiated; every member is Shared.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' 폼 모델 JSON → 채워진 Hwpx문서. 모델을 못 읽으면 Nothing.
    ''' </summary>
    Public Shared Function Build(modelJson As String, hak As Integer, ban As Integer,
                                 hakki As String) As Hwpx문서
        ' Any failure, including malformed JSON or an exception while building blocks, makes Build
        ' return Nothing instead of throwing.
        Try
            ' All JsonElement reads happen inside this Using block, because elements are only
            ' valid while the JsonDocument is alive.
            Using jdoc = JsonDocument.Parse(modelJson)
                Dim root As JsonElement = jdoc.RootElement
                Dim blocks As JsonElement = Nothing
                ' A model without a "블록들" array, or with "블록들" of another JSON kind, yields
                ' Nothing rather than an empty document.
                If Not root.TryGetProperty("블록들", blocks) OrElse
                   blocks.ValueKind <> JsonValueKind.Array Then Return Nothing

                Dim doc As New Hwpx문서()
                For Each b As JsonElement In blocks.EnumerateArray()
                    ' Entries whose "종류" is missing or not one of the three handled values are
                    ' skipped silently.
                    Select Case S(b, "종류")
                        Case "문단"
                            ' Missing fields fall back to defaults: size 10, not bold, black when
                            ' "색" is not #RRGGBB, LEFT alignment, and no page break.
                            doc.블록들.Add(New Hwpx문단() With {
                                .Text = 글슬롯치환(S(b, "글"), hak, ban),
                                .SizePt = CSng(N(b, "크기", 10)),
                                .Bold = 참(b, "굵게"),
                                .Color = 색(S(b, "색"), "#000000"),
                                .Align = 정렬(S(b, "정렬")),
                                .PageBreak = 참(b, "쪽나눔")
                            })
                        Case "슬롯"
                            ' A slot can expand to several blocks; 진도요약, for example, adds a
                            ' heading paragraph and then a table.
                            For Each obj In 슬롯채움(S(b, "슬롯"), hak, ban, hakki)
                                doc.블록들.Add(obj)
                            Next
                        Case "표"
                            Dim t = 표만들기(b, hak, ban)
                            ' A malformed table entry is dropped rather than aborting the whole
                            ' document.
                            If t IsNot Nothing Then doc.블록들.Add(t)
                    End Select
                Next
                ' A model whose entries all produced nothing is treated like an unreadable one.
                Return If(doc.블록들.Count > 0, doc, Nothing)
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>모델 JSON의 ‘이름’ (양식 이름). 읽을 수 없으면 빈 문자열.</summary>
    Public Shared Function 모델이름(modelJson As String) As String
        ' Returns "" both when the JSON cannot be parsed and when "이름" is absent or not a string.
        Try
            Using jdoc = JsonDocument.Parse(modelJson)
                Return S(jdoc.RootElement, "이름")
            End Using
        Catch
            Return ""
        End Try
    End Function

#Region " JSON 읽기 "

    ''' <summary>
    ''' Reads a string property. It returns "" when the key is missing, the value is not a JSON
    ''' string, or the value is null.
    ''' </summary>
    Private Shared Function S(el As JsonElement, key As String) As String
        Dim v As JsonElement = Nothing
        If el.TryGetProperty(key, v) AndAlso v.ValueKind = JsonValueKind.String Then
            Return If(v.GetString(), "")
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Reads a numeric property, or returns dft when the key is missing or the value is not a JSON
    ''' number. A quoted "12" therefore gives dft.
    ''' </summary>
    Private Shared Function N(el As JsonElement, key As String, dft As Double) As Double
        Dim v As JsonElement = Nothing
        If el.TryGetProperty(key, v) AndAlso v.ValueKind = JsonValueKind.Number Then
            Return v.GetDouble()
        End If
        Return dft
    End Function

    Private Shared Function 참(el As JsonElement, key As String) As Boolean
        Dim v As JsonElement = Nothing
        ' Only a JSON true counts. The string "true", the number 1 and a missing key all give
        ' False.
        If el.TryGetProperty(key, v) Then Return (v.ValueKind = JsonValueKind.True)
        Return False
    End Function

    ''' <summary>#RRGGBB 가 아니면 dft.</summary>
    Private Shared Function 색(v As String, dft As String) As String
        ' Requires exactly # followed by six hex digits. For example, "#1b5e8c" passes, while
        ' "#FFF" or "red" returns dft.
        Return If(Regex.IsMatch(If(v, ""), "^#[0-9A-Fa-f]{6}$"), v, dft)
    End Function

    Private Shared Function 정렬(v As String) As String
        Dim u As String = (If(v, "")).ToUpperInvariant()
        ' Gives "CENTER" or "RIGHT" in upper case whatever the input case, so "center" becomes
        ' "CENTER". Everything else, including Nothing, gives "LEFT".
        Return If(u = "CENTER" OrElse u = "RIGHT", v.ToUpperInvariant(), "LEFT")
    End Function

    ''' <summary>글 슬롯의 {학교명}·{학년반}·{담임}·{학년도} 치환.</summary>
    Private Shared Function 글슬롯치환(t As String, hak As Integer, ban As Integer) As String
        ' An empty or Nothing text short-circuits to "" so the Replace calls below never see
        ' Nothing.
        If (If(t, "")) = "" Then Return ""
        ' For example, with hak 3 the {학년반} slot becomes "3학년 " followed by whatever
        ' AppSettings.반라벨(ban) returns. Missing settings are replaced with "".
        Dim 결과 As String = t
        결과 = 결과.Replace("{학교명}", If(AppSettings.gSchool, ""))
        결과 = 결과.Replace("{학년반}", hak & "학년 " & AppSettings.반라벨(ban))
        결과 = 결과.Replace("{담임}", If(AppSettings.gTeacher, ""))
        결과 = 결과.Replace("{학년도}", If(AppSettings.gYear, ""))
        Return 결과
    End Function

#End Region

#Region " 사용자 표 / 슬롯 "

    ''' <summary>‘표’ 조각 → Hwpx표. 칸의 ‘글’은 문단 배열로 준다.</summary>
    Private Shared Function 표만들기(b As JsonElement, hak As Integer, ban As Integer) As Hwpx표
        Dim wEl As JsonElement = Nothing
        ' Column weights come first. Without a "열폭비" array there is no table at all.
        If Not b.TryGetProperty("열폭비", wEl) OrElse wEl.ValueKind <> JsonValueKind.Array Then Return Nothing
        Dim weights As New List(Of Double)()
        For Each p As JsonElement In wEl.EnumerateArray()
            ' Non-numeric, zero and negative weights are dropped without error, so the column
            ' count equals the number of positive weights.
            If p.ValueKind = JsonValueKind.Number AndAlso p.GetDouble() > 0 Then weights.Add(p.GetDouble())
        Next
        ' A table must have between 1 and 12 columns after filtering.
        If weights.Count = 0 OrElse weights.Count > 12 Then Return Nothing
        Dim total As Double = weights.Sum()

        Dim t As New Hwpx표() With {.바깥테두리색 = 색(S(b, "테두리"), "#000000")}
        Dim w(weights.Count - 1) As Integer
        For i As Integer = 0 To weights.Count - 1
            ' Each width is its share of 본문폭, rounded separately, so the total can differ from 본문폭
            ' by a few units. For example, weights {1, 2, 1} give total 4 and widths 10630, 21260
            ' and 10630.
            w(i) = CInt(본문폭 * weights(i) / total)
        Next
        t.열폭 = w

        Dim rowsEl As JsonElement = Nothing
        ' Rows are required. A table with weights but no "줄들" array is discarded.
        If Not b.TryGetProperty("줄들", rowsEl) OrElse rowsEl.ValueKind <> JsonValueKind.Array Then Return Nothing
        For Each r As JsonElement In rowsEl.EnumerateArray()
            ' A row height of 0 is used when "높이" is missing.
            Dim tr As New Hwpx표줄() With {.높이 = CInt(N(r, "높이", 0))}
            Dim cellsEl As JsonElement = Nothing
            If r.TryGetProperty("칸들", cellsEl) AndAlso cellsEl.ValueKind = JsonValueKind.Array Then
                For Each c As JsonElement In cellsEl.EnumerateArray()
                    ' A cell border falls back to the table's outer border colour. A background
                    ' that is not #RRGGBB becomes "". Span values below 1 are raised to 1.
                    Dim cell As New Hwpx표칸() With {
                        .배경 = 색(S(c, "배경"), ""),
                        .테두리색 = 색(S(c, "테두리"), t.바깥테두리색),
                        .가로정렬 = 정렬(S(c, "정렬")),
                        .ColSpan = Math.Max(1, CInt(N(c, "가로합침", 1))),
                        .RowSpan = Math.Max(1, CInt(N(c, "세로합침", 1)))
                    }
                    Dim glEl As JsonElement = Nothing
                    ' A cell's "글" must be an array of line objects. A plain string there leaves
                    ' the cell with no lines.
                    If c.TryGetProperty("글", glEl) AndAlso glEl.ValueKind = JsonValueKind.Array Then
                        For Each g As JsonElement In glEl.EnumerateArray()
                            cell.줄들.Add(New Hwpx칸줄() With {
                                .Text = 글슬롯치환(S(g, "글"), hak, ban),
                                .SizePt = CSng(N(g, "크기", 10)),
                                .Bold = 참(g, "굵게"),
                                .Color = 색(S(g, "색"), "#000000")})
                        Next
                    End If
                    tr.칸들.Add(cell)
                Next
            End If
            ' Rows without any cells are left out, and a table left with no rows returns Nothing.
            If tr.칸들.Count > 0 Then t.줄들.Add(tr)
        Next
        Return If(t.줄들.Count > 0, t, Nothing)
    End Function

    ''' <summary>‘슬롯’ 조각 → 채워진 블록 목록. 아직 채울 수 없으면 안내 문단.</summary>
    Private Shared Function 슬롯채움(슬롯 As String, hak As Integer, ban As Integer,
                                     hakki As String) As List(Of Object)
        ' Any exception from the data readers below is turned into a one-line notice, so a failing
        ' slot never stops the rest of the document.
        Try
            ' The slot name is trimmed before matching, so " 학사일정 " still resolves.
            Select Case (If(슬롯, "")).Trim()
                Case "학사일정" : Return 학사일정표(hak)
                Case "기본시간표" : Return 기본시간표표(hak, ban, hakki)
                Case "연간시간표" : Return 연간시간표표(hak, ban, hakki)
                Case "학년행사" : Return 학년행사표(hak)
                Case "학교행사" : Return 학교행사표()
                Case "진도요약" : Return 진도요약표(hak, ban, hakki)
                Case "시수표"
                    Return 안내한줄("시수표는 [출력 → 시수표]에서 뽑아 이 자리에 붙여 주세요.")
                Case Else
                    Return 안내한줄("(" & 슬롯 & " — 아직 채울 수 없는 슬롯입니다)")
            End Select
        Catch
            Return 안내한줄("(" & 슬롯 & " 자료를 읽지 못했습니다)")
        End Try
    End Function

    ''' <summary>
    ''' Returns a one-element list holding a centered 9pt grey paragraph, which is how every notice
    ''' appears in the document.
    ''' </summary>
    Private Shared Function 안내한줄(msg As String) As List(Of Object)
        Dim l As New List(Of Object)
        l.Add(New Hwpx문단() With {.Text = msg, .SizePt = 9, .Color = "#9AA5B1", .Align = "CENTER"})
        Return l
    End Function

    Private Shared Function 자료없음(무엇 As String) As List(Of Object)
        Return 안내한줄("(" & 무엇 & " 자료가 아직 없습니다)")
    End Function

    ''' <summary>자료 묶음 → 머리줄이 있는 표.</summary>
    Private Shared Function 자료표(머리() As String, 비율() As Double,
                                  줄값 As List(Of String())) As Hwpx표
        ' Builds a table with a header row. Its column count is fixed by 머리, and 비율 is expected to
        ' have the same length.
        Dim t As New Hwpx표() With {.바깥테두리색 = "#8A97A8"}
        Dim total As Double = 비율.Sum()
        Dim w(비율.Length - 1) As Integer
        ' Widths use the same proportional split as user tables. For example, {1, 0.7, 3.3} totals
        ' 5 and gives 8504, 5953 and 28063.
        For i As Integer = 0 To 비율.Length - 1 : w(i) = CInt(본문폭 * 비율(i) / total) : Next
        t.열폭 = w

        ' The header row is 1100 high, with bold white text on a dark blue fill.
        Dim head As New Hwpx표줄() With {.높이 = 1100}
        For Each h As String In 머리
            head.칸들.Add(New Hwpx표칸(h, 10, True, "#FFFFFF") With {.배경 = "#1B5E8C", .테두리색 = "#8A97A8"})
        Next
        t.줄들.Add(head)

        For Each vals As String() In 줄값
            Dim tr As New Hwpx표줄()
            For i As Integer = 0 To 머리.Length - 1
                ' Rows shorter than the header are padded with "", and values beyond the header's
                ' length are ignored.
                Dim v As String = If(i < vals.Length, (If(vals(i), "")), "")
                tr.칸들.Add(New Hwpx표칸(v, 10, False, "#2C3A49") With {.테두리색 = "#C7D3DE"})
            Next
            t.줄들.Add(tr)
        Next
        Return t
    End Function

    Private Shared Function 날짜약식(값 As String) As String
        Dim t As String = (If(값, "")).Trim()
        Dim d As Date
        ' Only the first ten characters are parsed, with dots turned into dashes, and the result
        ' is month.day without leading zeros. For example, month 3, day 5 becomes "3.5". Text that
        ' is too short or unparsable is returned trimmed and unchanged.
        If t.Length >= 10 AndAlso Date.TryParse(t.Substring(0, 10).Replace(".", "-"), d) Then
            Return d.Month & "." & d.Day
        End If
        Return t
    End Function

    ''' <summary>학사일정 → [날짜|요일|내용] 표. 구분 행(항목 없음/번호뿐)은 뺀다.</summary>
    Private Shared Function 학사일정표(hak As Integer) As List(Of Object)
        ' The 날짜 column is read without a Contains check. If that column is missing the lookup
        ' throws, and 슬롯채움 turns that into a notice.
        Dim dt As DataTable = EasyEduDb.Get학사일정(hak)
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return 자료없음("학사일정")
        Dim rows As New List(Of String())()
        Dim 겹침 As New HashSet(Of String)()
        For Each dr As DataRow In dt.Rows
            Dim 항목 As String = If(dt.Columns.Contains("항목명") AndAlso dr("항목명") IsNot DBNull.Value,
                                     dr("항목명").ToString().Trim(), "")
            ' 구분 행(항목 없음/번호뿐)은 뺀다
            Dim 번호뿐 As Boolean = 항목 = "" OrElse 항목.All(Function(ch) Char.IsDigit(ch))
            If 번호뿐 Then Continue For
            Dim 날 As String = If(dr("날짜") Is DBNull.Value, "", dr("날짜").ToString())
            Dim 요 As String = If(dt.Columns.Contains("요일") AndAlso dr("요일") IsNot DBNull.Value,
                                  dr("요일").ToString().Trim(), "")
            ' Duplicates are detected on the formatted month.day plus the item text. Two rows for
            ' the same day and item keep only the first one, even if their 요일 differs.
            If Not 겹침.Add(날짜약식(날) & "|" & 항목) Then Continue For
            rows.Add(New String() {날짜약식(날), 요, 항목})
        Next
        If rows.Count = 0 Then Return 자료없음("학사일정")
        ' Rows are ordered by school year, from March through to the following February, rather
        ' than by calendar month.
        rows.Sort(Function(a, b) 날짜정렬키(a(0)).CompareTo(날짜정렬키(b(0))))
        Dim l As New List(Of Object)
        l.Add(자료표({"날짜", "요일", "내용"}, {1, 0.7, 3.3}, rows))
        Return l
    End Function

    ''' <summary>학사일정 행 정렬용: 3월~이듬해 2월 순서로 매긴다.
    ''' 앞 두 숫자(월.일)만 보고, 읽을 수 없으면 맨 뒤로 보낸다.</summary>
    Private Shared Function 날짜정렬키(약식 As String) As Integer
        ' Converts a month.day string into a school-year order key.
        Dim parts() As String = (If(약식, "")).Split("."c)
        Dim m As Integer = 0, d As Integer = 0
        If parts.Length >= 2 AndAlso Integer.TryParse(parts(0), m) AndAlso Integer.TryParse(parts(1), d) Then
            ' March to December keep their month number, while January and February become 13 and
            ' 14. For example, "3.5" gives 305, "12.24" gives 1224 and "2.14" gives 1414.
            ' Unreadable values give 9999 and sort last.
            Dim 서열 As Integer = If(m >= 3, m, m + 12)
            Return 서열 * 100 + d
        End If
        Return 9999
    End Function

    ''' <summary>기본시간표 → [교시|월~금] 그리드 표. 교시·요일별 과목만 옮긴다.</summary>
    Private Shared Function 기본시간표표(hak As Integer, ban As Integer, hakki As String) As List(Of Object)
        ' "연간" and an empty or Nothing term both fall back to "1학기", because the basic timetable
        ' is per term.
        Dim hk As String = If(Not hakki = "연간" AndAlso Not (If(hakki, "")) = "", hakki, "1학기")
        Dim dt As DataTable = EasyEduDb.Get기본시간표(hak, ban, hk, AppSettings.gYear)
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return 자료없음("기본시간표")
        Dim 요일들 As String() = {"월", "화", "수", "목", "금", "토"}
        Dim 교시수 As Integer = 0, 토 As Boolean = False
        Dim 표 As New Dictionary(Of String, String)()
        For Each dr As DataRow In dt.Rows
            Dim 과목 As String = If(dt.Columns.Contains("과목명") AndAlso dr("과목명") IsNot DBNull.Value,
                                    dr("과목명").ToString().Trim(), "")
            If 과목 = "" Then Continue For
            Dim 교시 As Integer = 0
            Integer.TryParse(If(dr("교시") Is DBNull.Value, "0", dr("교시").ToString()), 교시)
            Dim 요 As String = If(dr("요일") Is DBNull.Value, "", dr("요일").ToString().Trim())
            ' Rows with a non-numeric or sub-1 period, or a weekday outside 월 to 토, are ignored.
            ' Later rows for the same weekday and period overwrite earlier ones.
            If 교시 < 1 OrElse Array.IndexOf(요일들, 요) < 0 Then Continue For
            If 교시 > 교시수 Then 교시수 = 교시
            If 요 = "토" Then 토 = True
            표(요 & 교시) = 과목
        Next
        If 교시수 = 0 Then Return 자료없음("기본시간표")
        ' A Saturday column appears only if at least one valid row is on 토. Otherwise the grid
        ' stops at 금.
        Dim 요일수 As Integer = If(토, 6, 5)
        ' The arrays have 요일수 + 1 slots because index 0 holds the period column. With Saturday,
        ' that makes 7 columns with weights 0.7, 1, 1, 1, 1, 1, 1.
        Dim 머리(요일수) As String : 머리(0) = "교시"
        For i As Integer = 1 To 요일수 : 머리(i) = 요일들(i - 1) : Next
        Dim 비율(요일수) As Double : 비율(0) = 0.7
        For i As Integer = 1 To 요일수 : 비율(i) = 1 : Next
        Dim rows As New List(Of String())()
        ' Every period from 1 to the highest one seen gets a row, and missing subjects show as
        ' empty cells.
        For 교 As Integer = 1 To 교시수
            Dim r(요일수) As String
            r(0) = 교 & "교시"
            For 요 As Integer = 1 To 요일수
                Dim v As String = Nothing
                r(요) = If(표.TryGetValue(요일들(요 - 1) & 교, v), v, "")
            Next
            rows.Add(r)
        Next
        Dim l As New List(Of Object)
        l.Add(자료표(머리, 비율, rows))
        Return l
    End Function

    ''' <summary>연간시간표 → [주|기간|월~금] 표. 한 주를 월~금 다섯 칸으로 간추린다
    ''' (한 글자 과목 칸만 이어 붙이고, 없으면서 쉬는 날이면 ‘휴일’).</summary>
    Private Shared Function 연간시간표표(hak As Integer, ban As Integer, hakki As String) As List(Of Object)
        ' Unlike the other readers, "연간" is passed through unchanged here, and only an empty term
        ' falls back to "1학기".
        Dim hk As String = If(Not (If(hakki, "")) = "", hakki, "1학기")
        Dim 주들 As List(Of YearGridWeek) = YearGridDbReader.ReadWeeks(hak, ban, hk, AppSettings.gYear, "")
        If 주들 Is Nothing OrElse 주들.Count = 0 Then Return 자료없음("연간시간표")
        Dim rows As New List(Of String())()
        For Each w As YearGridWeek In 주들
            Dim r(6) As String
            r(0) = w.WeekNo.ToString()
            ' "- " is replaced before "-", so a period written "a - b" becomes "a ~b" and "a-b"
            ' becomes "a~b".
            r(1) = (If(w.Period, "")).Replace("- ", "~").Replace("-", "~")
            For d As Integer = 0 To 4
                Dim sb As New StringBuilder()
                ' Each weekday has up to ten cells, indexed by day and then by cell position in
                ' Cells and Tags.
                For 칸 As Integer = 0 To 9
                    Dim tg As String = If(w.Tags(d, 칸), "")
                    ' Holiday and vacation cells are skipped. Only cells that are a single
                    ' character after trimming are kept, so "국", "수" and "영어" give "국수".
                    If tg = "holiday" OrElse tg = "vacation" Then Continue For
                    Dim c As String = (If(w.Cells(d, 칸), "")).Trim()
                    If c.Length = 1 Then sb.Append(c)
                Next
                ' When no cell is kept, the day shows "휴일" only if the whole day is tagged
                ' holiday; otherwise it is left blank.
                r(d + 2) = If(sb.Length > 0, sb.ToString(), If(w.DayTag(d) = "holiday", "휴일", ""))
            Next
            rows.Add(r)
        Next
        Dim l As New List(Of Object)
        l.Add(자료표({"주", "기간", "월", "화", "수", "목", "금"},
                     {0.5, 1.4, 1, 1, 1, 1, 1}, rows))
        Return l
    End Function

    ''' <summary>학년행사 → [날짜|행사명|적용과목] 표(학사일정과 같은 날짜별 정렬).</summary>
    Private Shared Function 학년행사표(hak As Integer) As List(Of Object)
        Dim dt As DataTable = EasyEduDb.Get학년행사(hak)
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return 자료없음("학년행사")
        Dim rows As New List(Of String())()
        Dim 겹침 As New HashSet(Of String)()
        For Each dr As DataRow In dt.Rows
            Dim 행사 As String = If(dt.Columns.Contains("행사명") AndAlso dr("행사명") IsNot DBNull.Value,
                                    dr("행사명").ToString().Trim(), "")
            If 행사 = "" Then Continue For
            Dim 날 As String = 날짜약식(If(dr("날짜") Is DBNull.Value, "", dr("날짜").ToString()))
            ' The date is formatted before the duplicate check, so two rows differing only in how
            ' the date is written collapse into one.
            If Not 겹침.Add(날 & "|" & 행사) Then Continue For
            Dim 과목 As String = If(dt.Columns.Contains("적용과목") AndAlso dr("적용과목") IsNot DBNull.Value,
                                    dr("적용과목").ToString().Trim(), "")
            rows.Add(New String() {날, 행사, 과목})
        Next
        If rows.Count = 0 Then Return 자료없음("학년행사")
        rows.Sort(Function(a, b) 날짜정렬키(a(0)).CompareTo(날짜정렬키(b(0))))
        Dim l As New List(Of Object)
        l.Add(자료표({"날짜", "행사명", "적용과목"}, {0.8, 2.6, 1.1}, rows))
        Return l
    End Function

    ''' <summary>학교행사 → [날짜|행사명|대상] 표.</summary>
    Private Shared Function 학교행사표() As List(Of Object)
        Dim dt As DataTable = EasyEduDb.Get학교행사()
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return 자료없음("학교행사")
        Dim rows As New List(Of String())()
        Dim 겹침 As New HashSet(Of String)()
        For Each dr As DataRow In dt.Rows
            Dim 행사 As String = If(dt.Columns.Contains("행사명") AndAlso dr("행사명") IsNot DBNull.Value,
                                    dr("행사명").ToString().Trim(), "")
            If 행사 = "" Then Continue For
            Dim 날 As String = 날짜약식(If(dr("날짜") Is DBNull.Value, "", dr("날짜").ToString()))
            ' Deduplication uses the same rule as the grade events, but the third column comes
            ' from 적용학년 and is shown under the heading 대상.
            If Not 겹침.Add(날 & "|" & 행사) Then Continue For
            Dim 대상 As String = If(dt.Columns.Contains("적용학년") AndAlso dr("적용학년") IsNot DBNull.Value,
                                    dr("적용학년").ToString().Trim(), "")
            rows.Add(New String() {날, 행사, 대상})
        Next
        If rows.Count = 0 Then Return 자료없음("학교행사")
        rows.Sort(Function(a, b) 날짜정렬키(a(0)).CompareTo(날짜정렬키(b(0))))
        Dim l As New List(Of Object)
        l.Add(자료표({"날짜", "행사명", "대상"}, {0.8, 2.6, 1.1}, rows))
        Return l
    End Function

    ''' <summary>진도요약 → [주|기간|단원|배우는 내용] 표.
    ''' 배우는 내용은 ‘주제1 · 주제2’, 주제 없는 주는 ‘앞의 내용을 이어서 배웁니다’.</summary>
    Private Shared Function 진도요약표(hak As Integer, ban As Integer, hakki As String) As List(Of Object)
        ' Uses the same term fallback as the basic timetable, and reads progress rows only for the
        ' subject key "국".
        Dim hk As String = If(Not hakki = "연간" AndAlso Not (If(hakki, "")) = "", hakki, "1학기")
        Dim 행들 As List(Of 진도행) = JindoRowProvider.Build(hak, ban, hk, AppSettings.gYear, "국")
        If 행들 Is Nothing OrElse 행들.Count = 0 Then Return 자료없음("진도(국어)")
        ' The flat progress rows are grouped into week records here. A week list that comes back
        ' empty is reported the same way as having no rows.
        Dim 주들 As List(Of JindoNoticeHtml.주묶음) = OutputHubForm.주묶음만들기(행들, "")
        If 주들 Is Nothing OrElse 주들.Count = 0 Then Return 자료없음("진도(국어)")
        Dim rows As New List(Of String())()
        For Each 주 As JindoNoticeHtml.주묶음 In 주들
            rows.Add(New String() {
                 주.주 & "주", If(주.기간, ""), If(주.단원, ""),
                 If(주.주제들.Count > 0, String.Join(" · ", 주.주제들), "앞의 내용을 이어서 배웁니다")})
        Next
        Dim l As New List(Of Object)
        ' A 12pt bold heading is placed before the table, which is why this slot returns two
        ' blocks.
        l.Add(New Hwpx문단() With {.Text = "국어 학습 안내", .SizePt = 12, .Bold = True, .Color = "#1B3A55"})
        l.Add(자료표({"주", "기간", "단원", "배우는 내용"}, {0.5, 1.1, 1.4, 3.5}, rows))
        Return l
    End Function

#End Region

End Class
End Namespace

Option Strict On
Option Explicit On

Imports System.Data
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules.Output

    '-----------------------------------------------------------------------------------------
    ' HwpDocMap — 문서/양식 자동 문서맵.
    '
    '  - 문서분석(): 작업공간 문서를 HWPML로 읽어 '제목성 문단 → 슬롯' 후보를 요약한다.
    '    문단 텍스트는 hwpmap 명령이 내보낸 HWPML을 그대로 쓴다(별도 파서 없음).
    '  - 표맵/슬롯별값: 기본시간표 등 슬롯에 DB 값을 채울 칸 목록을 만든다.
    '
    ' 제목→슬롯 매핑 규칙: 문서의 제목 문단 텍스트에 키워드가 포함되면 해당 슬롯.
    '-----------------------------------------------------------------------------------------
    Public NotInheritable Class HwpDocMap

        ''' <summary>제목 키워드 → 슬롯.</summary>
        Private Shared ReadOnly 규칙 As (슬롯 As String, 슬롯이름 As String, 키워드 As String())() = {
            ("기본시간표", "기본시간표", New String() {"기본시간표", "주간시간표", "기본일과표", "주간일과표"}),
            ("연간시간표", "연간시간표", New String() {"연간시간표", "연간시간운영", "연간수업시간표"}),
            ("학사일정", "학사일정", New String() {"학사일정", "연간학사일정", "학사력", "연간교육일정"}),
            ("학년행사", "학년행사", New String() {"학년행사", "학년별행사", "학년교육활동행사"}),
            ("학교행사", "학교행사", New String() {"학교행사", "학교교육활동행사"}),
            ("진도요약", "진도 요약", New String() {"교과진도", "진도표", "진도운영계획"})
        }

        Private Sub New()
        End Sub

        ''' <summary>마지막 호출의 오류 메시지. 성공 시 빈 문자열.</summary>
        Public Shared LastError As String = ""

        ''' <summary>결과 한 묶음: 제목을 단 슬롯 후보.</summary>
        Public Class 후보
            Public 제목 As String = ""
            Public 슬롯 As String = ""
            Public 슬롯이름 As String = ""
            ''' <summary>제목 문단 뒤(다음 제목 전까지) 안에 표(TABLE)가 있는지 — 표맵 가능 여부.</summary>
            Public 표있음 As Boolean = False
        End Class

        ''' <summary>작업공간에서 현재 열린 문서를 분석 → 슬롯 후보 목록 반환.</summary>
        Public Shared Function 문서분석() As List(Of 후보)
            LastError = ""
            Try
                Dim tmpDir = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp")
                Directory.CreateDirectory(tmpDir)
                Dim TmpFile = Path.Combine(tmpDir, "hwpmap_doc.xml")
                ' An old output file is removed first, so the File.Exists check only passes for
                ' output from this call.
                Try : File.Delete(TmpFile) : Catch : End Try
                ' hwpmap 명령 호출 — 현재 문서를 HWPML로 임시 파일에 저장.
                If Not HwpInsert.문서구조_PS헬퍼(TmpFile) OrElse Not File.Exists(TmpFile) Then
                    LastError = If(HwpInsert.LastError = "", "문서를 읽지 못했습니다", HwpInsert.LastError)
                    ' Failure returns Nothing, while a document without headings returns an empty
                    ' list, so callers can tell the two apart.
                    Return Nothing
                End If
                Dim xml = File.ReadAllText(TmpFile)
                Return 분석(xml)
            Catch ex As Exception
                LastError = ex.Message
                Return Nothing
            End Try
        End Function

        Public Shared Function 분석(hwpml As String) As List(Of 후보)
            ' 문단 차례: 본문 문단("글")과 표 구역을 문서 순서대로. 글 = 표 제외 본문 문단.
            Dim items = 문단차례(hwpml)
            Dim 결과 As New List(Of 후보)
            Dim 이미 As New HashSet(Of String)
            Dim 제목위치 As New List(Of Integer)
            For i = 0 To items.Count - 1
                If items(i).Item1 <> "글" Then Continue For
                Dim t = items(i).Item2.Trim()
                ' Empty paragraphs and those over 40 characters are not treated as headings.
                If t.Length = 0 OrElse t.Length > 40 Then Continue For
                Dim n = 정규화(t)
                For Each r As (슬롯 As String, 슬롯이름 As String, 키워드 As String()) In 규칙
                    ' Each slot is taken by the first paragraph that matches it. Later headings
                    ' with the same keywords are ignored.
                    If 이미.Contains(r.슬롯) Then Continue For
                    If r.키워드.Any(Function(k) n.Contains(k)) Then
                        결과.Add(New 후보 With {.제목 = t, .슬롯 = r.슬롯, .슬롯이름 = r.슬롯이름})
                        이미.Add(r.슬롯)
                        제목위치.Add(i)
                        ' A paragraph maps to at most one slot, so the order of 규칙 decides ties.
                        Exit For
                    End If
                Next
            Next
            ' 표맵 가능 여부 — 제목 문단 뒤(다음 제목 전까지, 마지막 제목은 최대 9개 문단)에 표가 있는지.
            For k = 0 To 결과.Count - 1
                Dim start = 제목위치(k)
                ' Items include blank paragraphs, so the last heading's window is the next 8 items
                ' whatever they hold. For example, a last heading at item 5 looks at items 6 to
                ' 13, or fewer when the list ends sooner.
                Dim [end] = If(k + 1 < 제목위치.Count, 제목위치(k + 1), Math.Min(items.Count, start + 9))
                For i = start + 1 To [end] - 1
                    If items(i).Item1 = "표" Then
                        결과(k).표있음 = True
                        Exit For
                    End If
                Next
            Next
            Return 결과
        End Function

        ''' <summary>표의 칸 하나(줄·칸·글). 표추출은 제목 문단 다음에 오는 첫 표(TABLE)를 찾아
        ''' 칸 목록으로 추출한다. 칸 좌표는 표 내부 순서대로의 인덱스. 병합(ColSpan/RowSpan≥2)이나
        ''' 중첩 표가 있으면 칸↔좌표 대응이 흩어지므로 병합있음으로 표시한다.</summary>
        Public Class 표칸정보
            Public 줄 As Integer
            Public 칸 As Integer
            Public 순번 As Integer ' 표 전체에서 순서대로의 칸 인덱스(0-base)
            Public 글 As String = ""
        End Class
        Public Class 표정보
            Public 칸들 As New List(Of 표칸정보)
            Public 줄수 As Integer
            Public 병합있음 As Boolean
        End Class
        Public Shared Function 표추출(hwpml As String, 제목 As String) As 표정보
            Try
                ' This is the first ordinal occurrence anywhere in the markup, so the table search
                ' starts after the earliest copy of this text.
                Dim p = hwpml.IndexOf(제목, StringComparison.Ordinal)
                If p < 0 Then Return Nothing
                Dim ts = hwpml.IndexOf("<TABLE", p, StringComparison.OrdinalIgnoreCase)
                If ts < 0 Then Return Nothing
                ' 표 시작~끝(중첩 표 대비 깊이 추적)
                Dim depth = 0 : Dim start = ts : Dim [end] = -1
                For Each tm As Match In New Regex("<TABLE[\s>]|</TABLE>").Matches(hwpml.Substring(ts))
                    If tm.Value.StartsWith("</") Then
                        ' tm.Index is relative to the substring starting at ts, so ts is added
                        ' back. [end] points just past the closing tag that brings depth back to
                        ' 0.
                        depth -= 1 : If depth = 0 Then [end] = ts + tm.Index + tm.Length : Exit For
                    Else
                        depth += 1
                    End If
                Next
                If [end] < 0 Then Return Nothing
                Dim v = hwpml.Substring(ts, [end] - ts)
                Dim out As New 표정보
                ' 첫 <TABLE ... >(외곽) 이후에 또 <TABLE>이 있으면 중첩 = 겹친 분리표 → 좌표 흩어짐, 제외.
                out.병합있음 = (v.IndexOf("<TABLE", 7, StringComparison.OrdinalIgnoreCase) >= 0)
                Dim kun = 0
                Dim rows = Regex.Matches(v, "<ROW\b.*?</ROW>", RegexOptions.Singleline)
                For ri = 0 To rows.Count - 1
                    Dim cc = 0
                    For Each cm As Match In Regex.Matches(rows(ri).Value, "<CELL\b[^>]*>.*?</CELL>", RegexOptions.Singleline)
                        ' Only the CELL's own opening tag is scanned for spans, so spans inside
                        ' the cell body are not read here.
                        Dim head = cm.Value.Substring(0, cm.Value.IndexOf(">"c) + 1)
                        For Each sm As Match In Regex.Matches(head, "(Col|Row)Span=""(\d+)""")
                            If Integer.Parse(sm.Groups(2).Value) > 1 Then out.병합있음 = True
                        Next
                        Dim sb As New StringBuilder()
                        For Each ch As Match In Regex.Matches(cm.Value, "<CHAR>([^<]*)</CHAR>")
                            sb.Append(WebUtility.HtmlDecode(ch.Groups(1).Value))
                        Next
                        ' 순번 keeps counting across rows (0-based), so it is the cell's position in
                        ' document order. The cell-filling step addresses cells by this value.
                        out.칸들.Add(New 표칸정보 With {.줄 = ri, .칸 = cc, .순번 = kun, .글 = sb.ToString().Trim()})
                        cc += 1 : kun += 1
                    Next
                Next
                out.줄수 = rows.Count
                ' A table with no cells is reported as not found.
                Return If(out.칸들.Count > 0, out, Nothing)
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>기본시간표 표 → 칸 채우기 목록. 요일 칸(월~토)이 3개 이상인 첫 행을 헤더(요일)로 보고,
        ''' 그 아래 행 중 '1교시'/숫자 칸이 있는 행을 교시행으로 본다. 요일별과목 맵의 (요일+교시) → 칸에 과목명.
        ''' 표는 완전 표(병합 없음)여야 칸 좌표가 신뢰된다 — 병합 있으면 Nothing(미지원).</summary>
        Public Class 칸지도항목
            Public 순번 As Integer
            Public 값 As String = ""
            Public 설명 As String = ""
        End Class
        Public Shared Function 기본시간표지도(표 As 표정보,
                                    과목칸 As Dictionary(Of String, String)) As List(Of 칸지도항목)
            Try
                If 표 Is Nothing OrElse 표.병합있음 Then Return Nothing
                Dim 요일들 = New String() {"월", "화", "수", "목", "금", "토"}
                ' 1) 요일 헤더 행 찾기 — 한 행에 요일 칸이 3개 이상인 첫 행.
                Dim 요일행 As Integer = -1 : Dim 요일칸 As New Dictionary(Of String, Integer)
                For ri = 0 To 표.줄수 - 1
                    Dim d As New Dictionary(Of String, Integer)
                    For Each c In 표.칸들.Where(Function(x) x.줄 = ri)
                        Dim k = c.글.Replace("요일", "").Trim()
                        ' "월요일" and "월" both become "월". Only the first cell for each day is kept,
                        ' and the stored value is its column index within the row.
                        If k.Length = 1 AndAlso 요일들.Contains(k) AndAlso Not d.ContainsKey(k) Then d(k) = c.칸
                    Next
                    If d.Count >= 3 Then 요일행 = ri : 요일칸 = d : Exit For
                Next
                If 요일행 < 0 Then Return Nothing
                Dim 결과 As New List(Of 칸지도항목)
                Dim 요일개수 = 표.칸들.Where(Function(x) x.줄 = 요일행).Count()
                ' 2) 교시 행 = '1교시'/숫자 칸이 있는 행. 해당 행의 칸들을 요일순으로 채운다.
                For ri = 요일행 + 1 To 표.줄수 - 1
                    Dim 행칸 = 표.칸들.Where(Function(x) x.줄 = ri).ToList()
                    ' One row whose cell count differs from the header row throws away the whole
                    ' map, not just that row, because column indexes would no longer line up with
                    ' days.
                    If 행칸.Count <> 요일개수 Then Return Nothing  ' 어긋나는 행 있으면 지도 신뢰 불가
                    Dim 교시 = 0
                    For Each c In 행칸
                        ' This accepts "3교시", "3 교시", "3교" and a bare "3". The first matching cell
                        ' in the row sets the period, and later cells are not checked.
                        Dim m = Regex.Match(c.글.Trim(), "^(\d{1,2})\s*교시?$|^(\d{1,2})$")
                        If m.Success Then Integer.TryParse(If(m.Groups(1).Value <> "", m.Groups(1).Value, m.Groups(2).Value), 교시) : Exit For
                    Next
                    ' Rows with no period label, or a period outside 1 to 10, are left unfilled.
                    If 교시 < 1 OrElse 교시 > 10 Then Continue For
                    For Each 요일 In 요일칸.Keys
                        Dim 값 As String = Nothing
                        ' Keys take the form day letter plus period, e.g. "월3", which is the form
                        ' 기본시간표값 builds from the DB 요일 and 교시 columns. A DB value such as "월요일"
                        ' would never match a header key.
                        If Not 과목칸.TryGetValue(요일 & CStr(교시), 값) OrElse (값 Is Nothing OrElse 값 = "") Then Continue For
                        Dim 셀 = 행칸.FirstOrDefault(Function(x) x.칸 = 요일칸(요일))
                        If 셀 IsNot Nothing Then
                            결과.Add(New 칸지도항목 With {.순번 = 셀.순번, .값 = 값,
                                .설명 = 요일 & " " & 교시 & "교시 → " & 값})
                        End If
                    Next
                Next
                Return If(결과.Count > 0, 결과, Nothing)
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>행사 기준에 따른 '행사명→행사날짜' 값 맵(날짜는 월.일 약식).
        ''' 슬롯: 학사일정은 '항목명' 열 사용, 학년/학교행사는 행사명.</summary>
        Public Shared Function 행사값(hak As Integer, 슬롯 As String) As Dictionary(Of String, String)
            Dim 결과 As New Dictionary(Of String, String)
            Try
                Dim dt As DataTable = Nothing
                Dim 이름열 As String = "" ' 행사명에 해당하는 열
                Select Case 슬롯
                    Case "학사일정" : dt = EasyEduDb.Get학사일정(hak) : 이름열 = "항목명"
                    Case "학년행사" : dt = EasyEduDb.Get학년행사(hak) : 이름열 = "행사명"
                    Case "학교행사" : dt = EasyEduDb.Get학교행사() : 이름열 = "행사명"
                End Select
                ' An unknown slot leaves dt as Nothing, so an empty map is returned.
                If dt Is Nothing Then Return 결과
                For Each r As DataRow In dt.Rows
                    ' If the name column is absent, every name is "" and the result stays empty.
                    Dim nm As String = If(dt.Columns.Contains(이름열) AndAlso r(이름열) IsNot DBNull.Value,
                                          r(이름열).ToString().Trim(), "")
                    ' 빈 행사명과 숫자로만 된 순번·항목번호(1. 2. 3. …)는 행사가 아니다 — 일정 앞쪽에 매겨진 번호라
                    ' '행사명→행사날짜' 짝짓기에 끌려들면 어긋난 날짜가 채워진다. 숫자뿐인 값은 버린다.
                    If nm = "" OrElse nm.All(Function(ch) Char.IsDigit(ch)) Then Continue For
                    ' If the 날짜 column is missing, this throws. The Catch then returns whatever
                    ' was collected so far.
                    Dim s = 날짜약식(If(r("날짜") Is DBNull.Value, "", r("날짜").ToString()))
                    ' Only the first date for a given event name is kept.
                    If s = "" OrElse 결과.ContainsKey(nm) Then Continue For
                    결과(nm) = s
                Next
            Catch
            End Try
            Return 결과
        End Function
        Private Shared Function 날짜약식(s As String) As String
            Dim t = If(s, "").Trim() : Dim d As Date
            ' Only the first 10 characters are parsed, with dots turned into dashes. March 4 gives
            ' "3.4", with no leading zeros. Shorter or unparsable text is returned trimmed as it
            ' is.
            If t.Length >= 10 AndAlso Date.TryParse(t.Substring(0, 10).Replace(".", "-"), d) Then
                Return d.Month & "." & d.Day
            End If
            Return t
        End Function

        ''' <summary>행사 표: 값 맵의 행사명을 정규화한 이름으로 표 칸들과 짝지어, 값(날짜)을 붙인다.
        ''' 행사 칸 바로 오른쪽의 빈 칸, 없으면 바로 왼쪽의 빈 칸을 날짜 칸으로 본다.</summary>
        Public Shared Function 행사지도(표 As 표정보, 값들 As Dictionary(Of String, String)) As List(Of 칸지도항목)
            Try
                If 표 Is Nothing OrElse 표.병합있음 OrElse 값들 Is Nothing OrElse 값들.Count = 0 Then Return Nothing
                Dim 결과 As New List(Of 칸지도항목)
                Dim 값칸 As New HashSet(Of Integer)
                For Each c In 표.칸들
                    Dim 정 = 정규화(c.글)
                    ' Cells that normalise to fewer than 2 characters are never matched against
                    ' event names.
                    If 정.Length < 2 Then Continue For
                    Dim 행사명 As String = Nothing
                    For Each k In 값들.Keys
                        ' Both sides are normalised and must be equal, not just contained. The
                        ' first key in dictionary order wins.
                        If 정규화(k) = 정 Then 행사명 = k : Exit For
                    Next
                    If 행사명 Is Nothing Then Continue For
                    ' 자료(날짜) 칸 = 오른쪽 빈칸 우선, 없으면 왼쪽 빈칸
                    Dim t = 표.칸들.FirstOrDefault(Function(x) x.줄 = c.줄 AndAlso x.칸 = c.칸 + 1 AndAlso x.글.Trim() = "")
                    If t Is Nothing Then t = 표.칸들.FirstOrDefault(Function(x) x.줄 = c.줄 AndAlso x.칸 = c.칸 - 1 AndAlso x.글.Trim() = "")
                    ' Each date cell is filled at most once. If a second event would land in the
                    ' same empty cell, it is skipped.
                    If t Is Nothing OrElse 값칸.Contains(t.순번) Then Continue For
                    값칸.Add(t.순번)
                    결과.Add(New 칸지도항목 With {.순번 = t.순번, .값 = 값들(행사명),
                                                   .설명 = 행사명 & " → " & 값들(행사명)})
                Next
                Return If(결과.Count > 0, 결과, Nothing)
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>기본시간표 슬롯 값 맵 생성: DB 기본시간표에서 키 = '요일+교시', 값 = 과목명.
        ''' 과목명이 빈 행은 건너뛰어 빈 칸으로 남김(쓸 곳만 채움).
        ''' 학기: 호출 전에 고른 학기를 hakki로 받고, '연간'이거나 비면 1학기(기본).</summary>
        Public Shared Function 기본시간표값(hak As Integer, ban As Integer, hakki As String) As Dictionary(Of String, String)
            Dim 결과 As New Dictionary(Of String, String)
            Try
                ' '연간'·빈값 → 1학기(기본; 일과가 같을 때 대표 학기)
                Dim 학기 = If(hakki Is Nothing OrElse hakki = "연간" OrElse hakki = "", "1학기", hakki)
                Dim dt = EasyEduDb.Get기본시간표(hak, ban, 학기, AppSettings.gYear)
                If dt Is Nothing Then Return 결과
                For Each r As DataRow In dt.Rows
                    Dim 과목 As String = If(dt.Columns.Contains("과목명") AndAlso r("과목명") IsNot DBNull.Value,
                                            r("과목명").ToString().Trim(), "")
                    If 과목 = "" Then Continue For
                    ' A non-numeric or null 교시 parses to 0, and the row is dropped on the next
                    ' line.
                    Dim 교시 As Integer = 0 : Integer.TryParse(If(r("교시") Is DBNull.Value, "0", r("교시").ToString()), 교시)
                    Dim 요일 As String = If(r("요일") Is DBNull.Value, "", r("요일").ToString().Trim())
                    If 교시 < 1 OrElse 요일 = "" Then Continue For
                    ' 같은 '요일+교시'가 여럿이면 마지막 값이 이김.
                    결과(요일 & CStr(교시)) = 과목
                Next
            Catch
            End Try
            Return 결과
        End Function

        ''' <summary>제목 키워드와 문서 문단을 맞추기 쉽게 정규화: 앞 번호표(①, 가., 2, Ⅲ. 등)와
        ''' 괄호·기호를 빼고, 모든 공백 제거. '기본 시간표' → '기본시간표'.</summary>
        Private Shared Function 정규화(s As String) As String
            Dim t = s.Trim()
            ' 앞의 번호표 + 구분자 제거(숫자/로마숫자/원문자/한글가나). 예: '1. ', '가.', '3) '
            t = Regex.Replace(t, "^\s*(?:[ⅠⅡⅢⅣⅤⅥⅦⅧⅨⅩ0-9①②③④⑤⑥⑦⑧⑨⑩]{1,3}|[가나다라마바사아자차])\s*[.)．、]\s*", "")
            ' 번호표가 점/구분자 없이 공백으로 바로 붙은 경우(예: 'Ⅰ 학급현황', '① 주요업무'). 원문자·로마숫자는
            ' 혼동할 일이 거의 없어, '로마숫자/원문자 + 공백 + 글' 으로 번호표를 본 것.
            t = Regex.Replace(t, "^\s*[ⅠⅡⅢⅣⅤⅥⅦⅧⅨⅩ①②③④⑤⑥⑦⑧⑨⑩]\s+", "")
            Dim sb As New StringBuilder()
            For Each ch In t
                If Char.IsWhiteSpace(ch) Then Continue For
                ' Brackets, separators, dashes, dots and bullet shapes are dropped so that
                ' decorated headings still contain the plain keyword.
                If "().[]〈〉<>【】「」『』-·:：、,．.□■○●◦▶".IndexOf(ch) >= 0 Then Continue For
                sb.Append(ch)
            Next
            Return sb.ToString()
        End Function

        ''' <summary>문단 순서 목록을 만든다. 문서 순서대로 ("글", 본문 문단 텍스트)와 ("표", "") 항목을 둔다.
        ''' 표 안의 문단은 본문 흐름에서 제외하고, 중첩 표는 바깥 표 하나로 센다.</summary>
        Private Shared Function 문단차례(xml As String) As List(Of Tuple(Of String, String))
            Dim 목록 As New List(Of Tuple(Of String, String))
            Dim re As New Regex("<TABLE[\s>]|</TABLE>|<P[\s>]|<CHAR>([^<]*)</CHAR>|<CHAR/>",
                                RegexOptions.Singleline)
            Dim tdepth = 0          ' 표 구역 깊이 — 0이면 본문, 1 이상이면 표 안.
            Dim 글 As StringBuilder = Nothing
            For Each m As Match In re.Matches(xml)
                Dim tok = m.Value
                If tok.StartsWith("<TABLE") Then
                    ' 표 구역이 이미 열려 있으면 같은 '표' 표식 하나만 두고 중첩은 무시.
                    If tdepth = 0 Then
                        ' Text collected before the table is flushed first, so paragraphs and
                        ' tables keep document order.
                        If 글 IsNot Nothing Then 목록.Add(Tuple.Create("글", 글.ToString())) : 글 = Nothing
                        목록.Add(Tuple.Create("표", ""))
                    End If
                    tdepth += 1
                ElseIf tok.StartsWith("</TABLE") Then
                    ' Clamping stops a stray closing tag from driving depth negative and hiding
                    ' later body text.
                    tdepth = Math.Max(0, tdepth - 1)
                ElseIf tok.StartsWith("<P") Then
                    ' After a table closes, 글 stays Nothing until the next <P>. Characters between
                    ' the two are not collected.
                    If tdepth = 0 Then
                        If 글 IsNot Nothing Then 목록.Add(Tuple.Create("글", 글.ToString()))
                        글 = New StringBuilder()
                    End If
                Else
                    ' <CHAR>text</CHAR> 또는 <CHAR/>. 표 구역은 건너뛰고 본문 텍스트만 거둔다.
                    If tdepth = 0 AndAlso 글 IsNot Nothing AndAlso m.Groups(1).Success Then
                        글.Append(WebUtility.HtmlDecode(m.Groups(1).Value))
                    End If
                End If
            Next
            ' The final paragraph has no following <P> to flush it.
            If 글 IsNot Nothing Then 목록.Add(Tuple.Create("글", 글.ToString()))
            Return 목록
        End Function

    End Class

End Namespace

Imports System.IO
Imports System.Text
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Sisubaedang
    ''' <summary>
    ''' sisustat — 다른 학교가 서버에 올린 시간배당 자료에서 증감 시수를 재어
    ''' '눈금'(참고 비율)으로 보여 준다.
    '''
    ''' ── 0원칙 ─────────────────────────────────────────────────────
    ''' ▶ 눈금은 **참고**이지 법이 아니다. 비율·최빈값·학교 수만 낸다.
    ''' ▶ 시간배당 칸은 행 4~34, 열 6~18. 과목명은 '구분-과목' 줄에서 읽고,
    '''   '총계' 열은 빼고 본다.
    ''' ▶ **읽기만** 한다. 다른 학교 자료를 바꾸거나 올리지 않는다.
    ''' ───────────────────────────────────────────────────────────
    '''
    ''' 목차:
    '''   1. 줄지도 — 양식(전학년시간배당학교자율.ss8) 기반 행 지도
    '''   2. 눈금재기 — 한 학년의 과목별 증감 분포
    '''   3. Run — 연도 단위 분포 통계 보고
    ''' ───────────────────────────────────────────────────────────
    ''' </summary>
    Public NotInheritable Class SisuStat

        ''' <summary>
        ''' Shared members only; no instance is made.
        ''' </summary>
        Private Sub New()
        End Sub

#Region "줄지도·눈금"
        ' 시간배당 칸: 행 4~34, 열 6~18.
        Private Const R_FIRST = 4, R_LAST = 34
        Private Const C_FIRST = 6, C_LAST = 18

        '블록 행(역할='구분-과목') → 그 행 아래 '과목줄'이 쓰는 과목명(열6~18).
        ' 줄마다 과목 구성이 다를 수 있으므로, '구분-과목' 행 자신이
        ' 그 아래 줄들의 과목명을 정한다.
        Private Shared _블록과목 As New Dictionary(Of Integer, String())

        '기본 틀 한 줄 — 행 번호와 역할·학년 태깅.
        Private Class RowInfo
            Public Row As Integer
            Public 역할 As String = ""      ' '구분-과목' / '증감시수' / '기준시수'
            Public 학년 As String = ""      '학년 열에 적힌 학년(비면 위에서 이어받기)
        End Class

        '양식에서 줄 지도 + 과목명을 읽는다. 과목명은 '구분-과목' 행에서.
        Private Shared Function 줄지도(basePath As String, ByRef 과목명 As String()) _
            As List(Of RowInfo)
            Dim q As New List(Of RowInfo)()
            ' 13 slots for columns 6~18, with column 6 at index 0.
            ReDim 과목명(12)                     ' C_FIRST~C_LAST, 열6→인덱스0
            ' This is shared and reset on every 줄지도 call. 그블록과목 reads it, so it always reflects
            ' the template read last.
            _블록과목 = New Dictionary(Of Integer, String())()
            Try
                Dim ssPath = Path.Combine(basePath, "프로그램자료",
                                          "전학년시간배당학교자율.ss8")
                If Not File.Exists(ssPath) Then Return q
                Using sp As New FpSpread()
                    sp.Open(ssPath)
                    If sp.Sheets.Count = 0 Then Return q
                    Dim sv As SheetView = sp.ActiveSheet
                    Dim prevGrade As String = ""
                    For r As Integer = R_FIRST To R_LAST
                        ' Template numbers are 1-based and sheet cells 0-based, so row 4 is index
                        ' 3. Columns take the same −1 where the subject names are read below.
                        Dim ri = r - 1
                        If Not (ri < sv.RowCount) Then Exit For
                        Dim role = CStr(If(sv.Cells(ri, 4).Value, "")).Replace(" ", "").Trim()
                        ' 학년 열(1~3)에서 이 줄의 학년을 찾는다. 병합으로 비어 있으면
                        ' 위에 적힌 학년을 이어받는다.
                        Dim grade As String = ""
                        For c As Integer = 1 To 3
                            Dim g As String = CStr(If(sv.Cells(ri, c).Value, "")).Trim()
                            ' When several grade columns are filled, the rightmost one wins.
                            If g <> "" Then grade = g
                        Next
                        ' This runs even for rows with no role, so a grade written on an
                        ' unlabelled row carries down to the rows below.
                        If grade = "" Then grade = prevGrade
                        prevGrade = grade
                        If role = "" Then Continue For
                        Dim rin As New RowInfo() With {.Row = r, .역할 = role, .학년 = grade}
                        q.Add(rin)
                        If role = "구분-과목" Then
                            ' 이 블록 행이 (자기 아래부터) 쓰는 과목명 — 열6~18.
                            Dim seg(12) As String
                            For c As Integer = C_FIRST To C_LAST
                                Dim nm = CStr(If(sv.Cells(ri, c - 1).Value, "")) _
                                    .Replace(vbLf, "").Replace(" ", "").Trim()
                                seg(c - C_FIRST) = nm
                                ' 과목명 keeps the last non-empty name per column across all blocks
                                ' and is the fallback when no block row lies above. seg keeps only
                                ' this block's names, blanks included.
                                If nm <> "" Then 과목명(c - C_FIRST) = nm
                            Next
                            _블록과목(r) = seg
                        End If
                    Next
                End Using
            Catch
            End Try
            Return q
        End Function

        '과목줄이 어느 블록 행(가장 가까이 위의 '구분-과목' 행)을 쓰는지
        Private Shared Function 그블록과목(row As Integer, 과목줄 As List(Of RowInfo),
                               기본 As String()) As String()
            Try
                Dim bu As Integer = -1
                For Each x In 과목줄
                    ' A block row counts for itself (<=). Rows start at 4, so bu stays -1 only
                    ' when no block row is at or above.
                    If x.Row <= row AndAlso x.Row > bu Then bu = x.Row
                Next
                If bu > 0 AndAlso _블록과목.ContainsKey(bu) Then Return _블록과목(bu)
            Catch
            End Try
            Return 기본
        End Function

        'x1 문자열 → {row,col: 값}
        Private Shared Function x1풀기(x1 As String) As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String)()
            If String.IsNullOrEmpty(x1) Then Return d
            Dim p = x1.Split("^"c)
            Dim idx = 1
            For r As Integer = R_FIRST To R_LAST
                For c As Integer = C_FIRST To C_LAST
                    ' Field 0 is skipped. Fields 1 to 403 fill rows 4~34 × columns 6~18 row by
                    ' row, so row 5 column 6 is field 14. A short string leaves later keys
                    ' missing, and callers read those as 0.
                    If idx < p.Length Then d(r & "," & c) = p(idx).Trim()
                    idx += 1
                Next
            Next
            Return d
        End Function

        '숫자 → int (빈칸/.은 0, 앞의 '+'는 떼고 읽는다)
        Private Shared Function 숫자(v As String) As Integer
            Dim s = If(v, "").Trim()
            If s = "" OrElse s = "." Then Return 0
            s = s.Replace("+", "")
            Dim n As Integer = 0
            ' A failed parse leaves n at 0, so "1.5" or text reads as 0. Every '+' is removed, not
            ' only a leading one.
            Integer.TryParse(s, n)
            Return n
        End Function

        ''' <summary>
        ''' 눈금결과 — 다른 학교가 증감 시수를 실제로 어떻게 썼는가.
        ''' 눈금은 '선택'이 아니다. 표본 안에서 그 값을 쓰는 학교가 몇%인지만
        ''' 말해 주고, 판단은 사람 몫이다.
        ''' </summary>
        Public Class 눈금결과
            Public 표본 As Integer = 0                 ' 자료를 받은 학교 수
            Public 증감쓴학교 As Integer = 0           ' 증감 칸을 0이 아닌 값으로 채운 학교
            ' 분포(과목 → {증감값: 학교 수}) — 증감 시수 줄만
            Public 분포 As New Dictionary(Of String, Dictionary(Of Integer, Integer))()
            Public 말 As String = ""
            Public Function 드묾(과목 As String, 값 As Integer) As String
                If 표본 = 0 OrElse Not 분포.ContainsKey(과목) Then Return ""
                If 값 = 0 Then
                    '값 0은 '그대로 둔 학교'이므로 나머지로 세면 엉뚱한 비율이 나온다.
                    Dim 그대로 As Integer = If(분포(과목).ContainsKey(0), 분포(과목)(0), 0)
                    Return $"그대로 두는 학교 {If(표본 > 0, 그대로 * 100 \ Math.Max(1, 표본), 0)}%"
                End If
                Dim 같은부호 = 분포(과목).Where(
                    Function(kv) If(값 > 0, kv.Key >= 값, kv.Key <= 값)).Sum(Function(kv) kv.Value)
                ' Integer division floors, so 2 of 3 schools gives 66%.
                Dim pct As Integer = 같은부호 * 100 \ Math.Max(1, 표본)
                Return $"이만큼 {If(값 > 0, "늘리는", "줄이는")} 학교 {pct}%"
            End Function
        End Class

        ''' <summary>
        ''' 눈금재기 — 한 학년 증감시수 줄의 과목별 값을 다른 학교 자료에서 센다.
        ''' 서버 목록을 읽기만 하고 자료는 바꾸지 않는다.
        ''' </summary>
        Public Shared Function 눈금재기(basePath As String, 연도 As String, 학년 As Integer,
                                        Optional maxSchools As Integer = 120) As 눈금결과
            Dim r As New 눈금결과()
            Try
                Dim 과목명 As String() = Nothing
                Dim 줄지도 = SisuStat.줄지도(basePath, 과목명)
                If 줄지도.Count = 0 Then
                    r.말 = "양식을 못 읽어 눈금을 못 냈습니다"
                    Return r
                End If

                '학년 번호 → 증감시수 줄 행
                Dim 증감행 = 줄지도.Where(Function(x) x.역할 = "증감시수") _
                               .OrderBy(Function(x) x.Row).ToList()
                ' 학년 must lie between 1 and the number of 증감시수 rows.
                If 학년 < 1 OrElse 학년 > 증감행.Count Then
                    r.말 = "그 학년 줄을 못 찾았습니다"
                    Return r
                End If
                ' Grade n is the nth 증감시수 row by row number, not the 학년 text in the template.
                Dim rin = 증감행(학년 - 1)
                Dim 구분줄 = 줄지도.Where(Function(x) x.역할 = "구분-과목") _
                               .OrderBy(Function(x) x.Row).ToList()
                Dim 블록 = 그블록과목(rin.Row, 구분줄, 과목명)

                Dim 목록 = EduApiClient.ListSisu(연도, "")
                If 목록 Is Nothing OrElse 목록.Count = 0 Then
                    r.말 = "서버에서 다른 학교 자료를 받지 못했습니다"
                    Return r
                End If
                ' 0 or less means all schools; otherwise the first maxSchools in server order are
                ' used.
                Dim 쓸목록 = If(maxSchools <= 0 OrElse 목록.Count <= maxSchools,
                                 목록, 목록.Take(maxSchools).ToList())
                For Each row In 쓸목록
                    Dim got = EduApiClient.LoadSisu(row(0), row(1), 연도)
                    ' Schools with no data are skipped and do not count toward 표본.
                    If got Is Nothing OrElse String.IsNullOrEmpty(got.Item1) Then Continue For
                    r.표본 += 1
                    Dim map = x1풀기(got.Item1)
                    Dim 증감씀 As Boolean = False
                    For c As Integer = C_FIRST To C_LAST
                        Dim ms = 블록(c - C_FIRST)
                        If ms = "" OrElse ms = "총계" Then Continue For
                        Dim v As Integer = If(map.ContainsKey(rin.Row & "," & c),
                                              숫자(map(rin.Row & "," & c)), 0)
                        ' One non-zero cell marks the whole school as using 증감 for this grade.
                        If v <> 0 Then 증감씀 = True
                        Dim 이름 = SisuRules.이름맞춤(ms)
                        If Not r.분포.ContainsKey(이름) Then _
                            r.분포(이름) = New Dictionary(Of Integer, Integer)()
                        If Not r.분포(이름).ContainsKey(v) Then _
                            r.분포(이름)(v) = 0
                        r.분포(이름)(v) += 1
                    Next
                    If 증감씀 Then r.증감쓴학교 += 1
                Next
                If r.표본 = 0 Then
                    r.말 = "받은 자료가 없습니다"
                Else
                    ' The share is floored: 37 of 120 gives 30%. The 300 note depends on the list
                    ' length only, not on maxSchools.
                    r.말 = $"다른 학교 {r.표본}곳 기준 · 이 학년에서 증감을 쓰는 학교 " _
                        & $"{r.증감쓴학교 * 100 \ r.표본}%" _
                        & If(목록.Count >= 300,
                             "  (서버 목록이 300곳에서 잘려 앞 시도로 치우친 표본입니다)", "")
                End If
            Catch ex As Exception
                r.말 = "눈금을 못 냈습니다 — " & ex.Message
            End Try
            Return r
        End Function

#End Region

        ''' <summary>
        ''' sisustat 통계 — 보기 전용. 서버 자료를 읽기만 한다.
        ''' </summary>
        Public Shared Function Run(basePath As String, 연도 As String,
                                   Optional maxSchools As Integer = 0) As String
            Dim 보고 As New StringBuilder()
            보고.AppendLine("=== 다른 학교 시간배당 분포 (sisustat) === " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
            보고.AppendLine("연도=" & 연도 & "  (서버 읽기만 — 자료를 바꾸지 않습니다)")
            보고.AppendLine()

            ' 열·행은 양식에서 읽는다. 줄텍스트('증감시수'/'기준시수'/'구분-과목')로 역할을 판정한다.
            Dim 과목명 As String() = Nothing
            Dim 줄지도 = SisuStat.줄지도(basePath, 과목명)
            If 줄지도.Count = 0 Then
                보고.AppendLine("[FAIL] 양식(전학년시간배당학교자율.ss8)에서 줄 지도를 못 읽었습니다.")
                Return 보고.ToString()
            End If
            ' 학년은 증감시수 줄의 순서로 태깅한다.
            ' ※ 학년 태깅은 순서 가정 — 학교 수가 차면 손으로 짚어 확인한다.
            Dim 증감행 = 줄지도.Where(Function(x) x.역할 = "증감시수") _
                           .OrderBy(Function(x) x.Row).ToList()
            Dim 학년순 = 증감행
            ' This overwrites the 학년 read from the sheet on the same RowInfo objects that 줄지도
            ' holds. Grades come from row order only: the nth 증감시수 row is grade n.
            For i = 0 To 학년순.Count - 1 : 학년순(i).학년 = (i + 1) & "학년" : Next

            Dim 기준행 = 줄지도.Where(Function(x) x.역할 = "기준시수") _
                           .OrderBy(Function(x) x.Row).ToList()
            Dim 과목행 = 줄지도.Where(Function(x) x.역할 = "구분-과목") _
                           .OrderBy(Function(x) x.Row).ToList()
            보고.AppendLine($"[줄 지도] 전체 {줄지도.Count}줄 · 기준시수 {기준행.Count}줄 · 증감시수 {학년순.Count}줄")
            보고.AppendLine($"  증감 줄: " & String.Join(" / ",
                            학년순.Select(Function(x) "r" & x.Row & "=" & x.학년)))
            보고.AppendLine($"  과목 열: " & String.Join(" ",
                            과목명.Select(Function(n, i) ((C_FIRST + i) & ":" & If(n = "", "-", n)))))
            보고.AppendLine()

            Dim 목록 = EduApiClient.ListSisu(연도, "")
            ' Nothing means the list call failed. An empty list is a separate case, reported after
            ' the region counts.
            If 목록 Is Nothing Then
                보고.AppendLine("[FAIL] 서버 목록(/api/sisu/list)을 받지 못했습니다 — 서버가 꺼져 있거나 길이 막혔습니다.")
                Return 보고.ToString()
            End If
            보고.AppendLine($"[학교] 올려놓은 학교 {목록.Count}곳")
            ' Entries are grouped by their first field, shown as 시도. An empty one is printed as
            ' (시도없음).
            For Each 시도 In 목록.GroupBy(Function(r) r(0)).OrderByDescending(Function(g) g.Count())
                보고.AppendLine($"  {If(시도.Key = "", "(시도없음)", 시도.Key)} {시도.Count()}곳")
            Next
            If 목록.Count = 0 Then
                보고.AppendLine()
                보고.AppendLine("→ 표본이 없습니다. 030 저장은 로컬에만 남고, 웹에는 **250 학교공유폼에서 공유해야** 올라갑니다.")
                Return 보고.ToString()
            End If
            보고.AppendLine()

            ' 각 학교 자료를 받아 증감 시수 줄만 뽑는다
            Dim 쓸목록 = If(maxSchools > 0, 목록.Take(maxSchools).ToList(), 목록)
            Dim ok As Integer = 0, fail As Integer = 0
            ' 학년(줄) → 열 → 값 분포; 증감이 하나도 없는 학교 세기
            Dim 분포 As New Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, Integer)))()
            Dim 온전 As Integer = 0
            ' 학년 → 조합문자열(칸 값을 ','로 잇기) → 학교 수
            Dim 조합별 As New Dictionary(Of String, Dictionary(Of String, Integer))()
            For Each row In 쓸목록
                Dim got = EduApiClient.LoadSisu(row(0), row(1), 연도)
                If got Is Nothing OrElse String.IsNullOrEmpty(got.Item1) Then fail += 1 : Continue For
                ok += 1
                Dim map = x1풀기(got.Item1)
                ' This is set when any counted cell is non-zero. 온전 counts schools where it stays
                ' false, meaning every named cell is 0.
                Dim 온전_이번학교 As Boolean = False
                ' 증감시수 줄마다 과목 칸의 값을 센다
                For Each ri In 학년순
                    If Not 분포.ContainsKey(ri.학년) Then 분포(ri.학년) = New Dictionary(Of Integer, Dictionary(Of Integer, Integer))()
                    ' 이 증감시수 줄이 쓰는 과목명은 가장 가까운 위쪽 '구분-과목' 행에서 온다.
                    Dim 블록 = 그블록과목(ri.Row, 과목행, 과목명)
                    Dim 조 As New List(Of String)()
                    For c As Integer = C_FIRST To C_LAST
                        ' '총계' 열은 빼고 본다.
                        If {"총계", ""}.Contains(If(블록(c - C_FIRST), "")) Then Continue For
                        Dim key = ri.Row & "," & c
                        Dim v = If(map.ContainsKey(key), 숫자(map(key)), 0)
                        If v <> 0 Then 온전_이번학교 = True
                        If Not 분포(ri.학년).ContainsKey(c) Then 분포(ri.학년)(c) = New Dictionary(Of Integer, Integer)()
                        If Not 분포(ri.학년)(c).ContainsKey(v) Then 분포(ri.학년)(c)(v) = 0
                        분포(ri.학년)(c)(v) += 1
                        조.Add(v.ToString())
                    Next
                    Dim 조키 = String.Join(",", 조)
                    If Not 조합별.ContainsKey(ri.학년) Then 조합별(ri.학년) = New Dictionary(Of String, Integer)()
                    If Not 조합별(ri.학년).ContainsKey(조키) Then 조합별(ri.학년)(조키) = 0
                    조합별(ri.학년)(조키) += 1
                Next
                If Not 온전_이번학교 Then 온전 += 1
            Next
            보고.AppendLine($"[받기] 자료 받은 학교 {ok}곳 · 실패 {fail}곳")
            If ok = 0 Then
                보고.AppendLine("→ 목록은 있으나 자료를 못 받았습니다.")
                Return 보고.ToString()
            End If
            보고.AppendLine()

            ' 핵심 숫자 — '온전 = 증감이 하나도 없는 학교'
            Dim 온전비 = 온전 * 100.0 / ok
            보고.AppendLine($"[핵심] 증감이 하나도 없는(국가 기준 그대로) 학교 = {온전}/{ok}곳 ({온전비.ToString("0.0")}%)")
            If 온전비 >= 70 Then
                보고.AppendLine("  → 대다수가 기준 그대로다. **'전국 표준' = 국가 기준**이라 통계가 새로 알려 줄 것이 적다.")
            ElseIf 온전비 <= 30 Then
                보고.AppendLine("  → 대부분 학교가 증감을 쓴다. 통계가 참고 눈금으로 값어치가 있다.")
            Else
                보고.AppendLine("  → 반반이다. 통계는 '참고 눈금'으로만 쓰는 편이 안전하다.")
            End If
            보고.AppendLine()

            ' 학년·과목별 증감값 최빈 — 증감시수 줄은 학년×과목마다 한 칸이므로
            ' 각 칸에서 가장 많은 학교가 쓴 값을 본다. (비율의 분모는 표본=ok)
            보고.AppendLine("[학년·과목별 증감 최빈]  (지지율 = 그 값을 쓰는 학교 비율)")
            For Each ri In 학년순
                If Not 분포.ContainsKey(ri.학년) Then Continue For
                Dim 블록 = 그블록과목(ri.Row, 과목행, 과목명)
                Dim 요약 As New List(Of String)()
                For c As Integer = C_FIRST To C_LAST
                    If {"총계", ""}.Contains(블록(c - C_FIRST)) Then Continue For
                    If Not 분포(ri.학년).ContainsKey(c) Then Continue For
                    ' When counts tie, which value is picked depends on dictionary order.
                    Dim 최빈 = 분포(ri.학년)(c).OrderByDescending(Function(kv) kv.Value).First()
                    ' Each school that loaded adds exactly one value per named column, so each
                    ' column's counts sum to ok.
                    Dim pct = 최빈.Value * 100.0 / ok
                    ' A zero mode is dropped only at 90% or more. Below that it is still shown,
                    ' e.g. "0(60%)".
                    If 최빈.Key = 0 AndAlso pct >= 90 Then Continue For   ' 그대로면 생략
                    요약.Add($"{블록(c - C_FIRST)} {If(최빈.Key > 0, "+", "")}{최빈.Key}(" & pct.ToString("0") & "%)")
                Next
                보고.AppendLine($"  {ri.학년}: " & If(요약.Count = 0, "전 과목 0 (90% 이상)", String.Join(" · ", 요약)))
            Next

            ' 조합 최빈 — 과목별 최빈은 따로 본 것이라 합이 안 맞을 수 있어
            ' 조합별로도 센다. 같은 학년에 서로 다른 조합이 몇 가지인지도 본다.
            보고.AppendLine()
            보고.AppendLine("[증감 조합 최빈]  (과목별 최빈은 합이 안 맞을 수 있어 조합으로도 본다)")
            For Each ri In 학년순
                If Not 조합별.ContainsKey(ri.학년) Then Continue For
                Dim 조주인 = 조합별(ri.학년).OrderByDescending(Function(kv) kv.Value).First()
                Dim 조지 = 조주인.Value * 100.0 / ok
                ' Removing commas and zeros leaves nothing only when every value is 0; "10" still
                ' leaves "1".
                Dim 표시 = If(조주인.Key.Replace(",", "").Replace("0", "") = "", "전부 0(기준 그대로)", 조주인.Key)
                보고.AppendLine($"  {ri.학년}: {표시} — {조주인.Value}곳({조지.ToString("0")}%)" _
                    & $" · 서로 다른 조합 {조합별(ri.학년).Count}가지")
            Next

            보고.AppendLine()
            보고.AppendLine("[판단 재료] 조합 가짓수가 많고 최빈 지지율이 낮으면 '표준'이라 부르기 어렵다.")

            Return 보고.ToString()
        End Function

    End Class
End Namespace

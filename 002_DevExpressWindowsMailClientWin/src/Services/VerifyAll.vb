' Checks, for grades 1 to 6 at once, whether the database data the screens draw from is
' consistent, without opening any form. Run resets the shared report and counters, sets up the
' database when no path is set yet, and then calls the five checks in a fixed order. Each check
' adds a section header and reports every class or grade through Chk, which keeps the counts.
' Checks ① and ⑤ read the stored yearly timetable JSON with the two hand-written scanners at the
' bottom. Run then adds a closing verdict, writes the log beside the executable and prints it to
' the console.
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Services
''' <summary>
''' 화면에 나오는 값이 맞는지 1~6학년을 한 번에 본다.
'''
''' 폼은 하나도 띄우지 않는다. 화면이 뽑아 쓰는 자료를 같은 함수로 뽑아서 본다 —
'''   창체는 연간 바둑판의 창체 칸 전부가 영역 코드이어야 한다,
'''   행사는 적용과목에 옛 이름이 남지 않아야 한다,
'''   고정시간은 Get교과고정시간의 과목↔과목코드가 영역이면 영역코드로 맞아야 한다,
'''   연간시간표2는 한 벌만 있어야 한다(학기별 줄이 남지 않아야 한다),
'''   학년 편제 밖 과목이 연간에 나오지 않아야 한다.
'''
''' 어긋나면 한 줄로 적고 끝에 "맞음 — n가지 모두 통과" 또는 "어긋남 — n가지 중 m가지"로 결말을 적는다.
''' 로그는 exe 옆 verifyall.log로 남기고 콘솔로도 찍는다.
''' </summary>
Public NotInheritable Class VerifyAll
    ''' <summary>
    ''' Shared report buffer and counters are only set up inside Run, so Chk and the check routines
    ''' depend on Run having created sb first.
    ''' </summary>
    Private Shared sb As StringBuilder
    Private Shared bad As Integer
    Private Shared total As Integer

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Every call adds one to total, and a false ok also adds one to bad; detail is appended after
    ''' a dash only when it is not empty, e.g. Chk("x", False, "3칸") gives the line "  어긋남 x  — 3칸".
    ''' </summary>
    Private Shared Sub Chk(label As String, ok As Boolean, Optional detail As String = "")
        total += 1
        If Not ok Then bad += 1
        sb.AppendLine($"  {If(ok, "OK  ", "어긋남")} {label}{If(detail = "", "", "  — " & detail)}")
    End Sub

    Public Shared Sub Run()
        sb = New StringBuilder()
        ' Reset is required because the fields are shared, so a second Run in the same process
        ' would otherwise add to the previous counts.
        bad = 0 : total = 0
        sb.AppendLine($"=== verifyall {Date.Now:yyyy-MM-dd HH:mm:ss} · {AppSettings.gSchool} {AppSettings.gYear} ===")
        sb.AppendLine("화면에 나오는 값이 맞는지 1~6학년을 한 번에 본다(폼은 띄우지 않는다).")
        sb.AppendLine()

        Try
            ' A failed initialisation is counted as a failure. Each read below catches its own error and then
            ' skips that grade or class.
            If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(AppSettings.GetBasePath())
        Catch ex As Exception
            ' This raises bad without raising total, so the verdict switches to the mismatch form
            ' even if every later Chk passes.
            bad += 1
            sb.AppendLine("초기화 실패: " & ex.Message)
        End Try

        ' All five checks share one Try, so an exception that escapes one of them skips the checks
        ' after it; it counts as one failure and the full stack trace goes into the report.
        Try
            창체표기()
            행사적용과목()
            고정시간코드()
            자료한벌()
            편제밖과목()
        Catch ex As Exception
            bad += 1
            sb.AppendLine("예외: " & ex.ToString())
        End Try

        sb.AppendLine()
        ' The verdict depends only on bad, e.g. total 40 and bad 2 prints "어긋남 — 40가지 중 2가지".
        sb.AppendLine(If(bad = 0, $"=== 맞음 — {total}가지 모두 통과 ===", $"=== 어긋남 — {total}가지 중 {bad}가지 ==="))
        Try
            ' Written as UTF-8 with a byte-order mark; a failed write is ignored so the console
            ' output below still happens.
            System.IO.File.WriteAllText(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "verifyall.log"),
                                 sb.ToString(), New UTF8Encoding(True))
        Catch
        End Try
        Console.WriteLine(sb.ToString())
    End Sub

    ' ① 창체 칸은 전부 영역 코드이어야 한다.
    Private Shared Sub 창체표기()
        sb.AppendLine("── ① 연간시간표 창체 표기 ──")
        Dim year = AppSettings.gYear
        For grade As Integer = 1 To 6
            For ban As Integer = 1 To 9
                Dim js As String = ""
                ' A read error leaves js empty, so that class is skipped by the next line and gets
                ' no Chk line at all.
                Try : js = EasyEduDb.Get연간시간표2(grade, ban, "연간", year) : Catch : End Try
                If js Is Nothing OrElse js.Length < 20 Then Continue For
                Dim n As Integer = 0, eg As String = ""
                For Each cellValue In 칸들(js)
                    Dim c = ChangcheRule.모드코드(cellValue)
                    ' A cell is old notation when 모드코드 maps it to a different non-empty value;
                    ' only the first such pair is kept as the example, e.g. [old]→[new].
                    If c <> "" AndAlso c <> cellValue Then
                        n += 1
                        If eg = "" Then eg = $"[{cellValue}]→[{c}]"
                    End If
                Next
                Chk($"{grade}학년 {ban}반 옛 표기 0칸", n = 0, If(n = 0, "", $"{n}칸 {eg}"))
            Next
        Next
    End Sub

    ' ② 행사 적용과목에 옛 이름이 남나.
    Private Shared Sub 행사적용과목()
        sb.AppendLine("── ② 행사 적용과목 ──")
        For grade As Integer = 1 To 6
            Dim dt As DataTable = Nothing
            Try : dt = EasyEduDb.Get학년행사(grade) : Catch : End Try
            If dt Is Nothing Then Continue For
            Dim bad2 As Integer = 0, 영역없음 As Integer = 0
            ' Rows with an empty 적용과목 are ignored; a row is flagged when its 적용과목 is judged to be
            ' a 창체 area but does not begin with "창체(".
            For Each r As DataRow In dt.Rows
                Dim s As String = Convert.ToString(r("적용과목")).Trim()
                If s = "" Then Continue For
                If ChangcheRule.영역판정(s) <> 창체영역.아님 AndAlso Not s.StartsWith("창체(") Then
                    bad2 += 1
                    ' Among flagged rows, those whose 영역 is also blank are counted separately for
                    ' the detail text.
                    If Convert.ToString(r("영역")).Trim() = "" Then 영역없음 += 1
                End If
            Next
            Chk($"{grade}학년 행사 옛 이름 0건", bad2 = 0, If(bad2 = 0, "", $"{bad2}건(영역까지 빈 것 {영역없음}건 — 영역이 있으면 자동으로 고칠 수 있다)"))
        Next
    End Sub

    ' ③ 고정시간 과목↔코드 정합 — 영역 과목의 코드는 영역코드와 같아야 한다.
    Private Shared Sub 고정시간코드()
        sb.AppendLine("── ③ 고정시간 과목↔코드 ──")
        Dim year = AppSettings.gYear
        For grade As Integer = 1 To 6
            Dim bad2 As Integer = 0, eg As String = ""
            ' Both semesters add to one count per grade, and eg keeps only the first problem found
            ' across both.
            For Each 기 In New String() {"1학기", "2학기"}
                Dim dt As DataTable = Nothing
                Try
                    dt = EasyEduDb.Get교과고정시간(grade, 기, year)
                Catch
                    ' A read failure counts as a mismatch for that grade; dt stays Nothing and
                    ' that semester is skipped.
                    bad2 += 1
                    If eg = "" Then eg = $"{기} 읽기 실패"
                End Try
                If dt Is Nothing Then Continue For
                For Each row As DataRow In dt.Rows
                    Dim subj As String = Convert.ToString(row("과목")).Trim()
                    Dim code As String = Convert.ToString(row("과목코드")).Trim()
                    ' Rows missing a subject or a code are skipped, and so are subjects not judged
                    ' to be a 창체 area.
                    If subj = "" OrElse code = "" Then Continue For
                    If ChangcheRule.영역판정(subj) = 창체영역.아님 Then Continue For
                    Dim m = ChangcheRule.영역코드(ChangcheRule.영역판정(subj))
                    ' A code is only compared when the area has a non-empty 영역코드; the example
                    ' shows the semester, date, subject and the code it should have.
                    If m <> "" AndAlso m <> code Then
                        bad2 += 1
                        If eg = "" Then eg = $"{기} {Convert.ToString(row("날짜"))} 과목[{subj}] 코드[{code}]→[{m}]"
                    End If
                Next
            Next
            Chk($"{grade}학년 고정시간 어긋남 0건", bad2 = 0, If(bad2 = 0, "", $"{bad2}건 {eg}"))
        Next
    End Sub

    ' ④ 연간시간표2는 한 벌이다 — 학기별 줄이 남아 있으면 안 된다.
    Private Shared Sub 자료한벌()
        sb.AppendLine("── ④ 연간시간표2 한 벌 ──")
        Dim year = AppSettings.gYear
        ' One result covers all grades, classes and both semesters, so this check always adds
        ' exactly one Chk line.
        Dim extra As Integer = 0, eg As String = ""
        For grade As Integer = 1 To 6
            For c As Integer = 1 To 9
                For Each 기 In New String() {"1학기", "2학기"}
                    Dim js As String = ""
                    Try
                        js = EasyEduDb.Get연간시간표2(grade, c, 기, year)
                    Catch
                        extra += 1
                        If eg = "" Then eg = $"{grade}-{c} {기} 읽기 실패"
                    End Try
                    ' Any per-semester row whose JSON is longer than 20 characters counts as
                    ' leftover data.
                    If js IsNot Nothing AndAlso js.Length > 20 Then
                        extra += 1
                        If eg = "" Then eg = $"{grade}-{c} {기}"
                    End If
                Next
            Next
        Next
        Chk("학기별 줄 0개(연간만)", extra = 0, If(extra = 0, "", $"{extra}개 남음 {eg}"))
    End Sub

    ' ⑤ 편제 밖 과목이 연간에 나오면 어긋남으로 센다.
    '    1·2학년 통합교과(통·바·슬·즐), 학·행, 휴업일·방학 칸은 예외로 둔다.
    Private Shared Sub 편제밖과목()
        sb.AppendLine("── ⑤ 학년 편제 밖 과목 ──")
        Dim year = AppSettings.gYear
        For grade As Integer = 1 To 6
            Dim 편제 As New HashSet(Of String)
            Try
                ' The allowed set holds each subject's code plus its 모드코드 when that is non-empty;
                ' if the catalog throws, the set keeps whatever was added before the error.
                For Each subj In SubjectCatalog.적용과목목록(grade, False, True)
                    Dim code = SubjectCatalog.NameToCode(subj)
                    If code = "" Then Continue For
                    편제.Add(code)
                    Dim 모드 = ChangcheRule.모드코드(code)
                    If 모드 <> "" Then 편제.Add(모드)
                Next
            Catch
            End Try
            If grade <= 2 Then ' 1·2학년 통합교과
                편제.Add("통") : 편제.Add("바") : 편제.Add("슬") : 편제.Add("즐")
            End If
            편제.Add("학") : 편제.Add("행")
            For ban As Integer = 1 To 9
                Dim js As String = ""
                Try : js = EasyEduDb.Get연간시간표2(grade, ban, "연간", year) : Catch : End Try
                If js Is Nothing OrElse js.Length < 20 Then Continue For
                Dim n As Integer = 0, eg As String = ""
                For Each tg In 칸과태그(js)
                    Dim 코드 As String = tg.Item1, 태그 As String = tg.Item2
                    ' Only single-character codes are compared; longer cell values never count as
                    ' outside the curriculum.
                    If 코드.Length <> 1 Then Continue For
                    If 태그 = "holiday" OrElse 태그 = "vacation" Then Continue For
                    If Not 편제.Contains(코드) Then
                        n += 1
                        If eg = "" Then eg = $"[{코드}]"
                    End If
                Next
                Chk($"{grade}학년 {ban}반 편제 밖 과목 0칸", n = 0, If(n = 0, "", $"{n}칸 {eg}"))
            Next
        Next
    End Sub

    ' 손으로 짠 JSON 파서 — 칸과 태그를 짝지어 낸다.
    Private Shared Function 브레이스짝(s As String, start As Integer) As Integer
        ' Returns the index of the brace that closes the one at start by tracking nesting depth,
        ' ignoring braces inside string literals, or -1 if it is never closed; e.g. for {"a":{}}
        ' from 0 the depth goes 1, 2, 1, 0 and it returns 7.
        Dim depth = 0, inStr = False
        For i = start To s.Length - 1
            Dim ch = s(i)
            If inStr Then
                If ch = "\"c Then
                    ' Advancing the loop variable skips the escaped character, so \" does not end
                    ' the string.
                    i += 1
                ElseIf ch = """"c Then
                    inStr = False
                End If
            Else
                If ch = """"c Then inStr = True
                If ch = "{"c Then depth += 1
                If ch = "}"c Then
                    depth -= 1
                    If depth = 0 Then Return i
                End If
            End If
        Next
        Return -1
    End Function

    Private Shared Function 배열값(src As String, key As String) As String()
        ' Finds only the first "key":[ in src and takes the text up to the next ']', splitting on
        ' commas and stripping quotes; e.g. "mon":["국",null] gives {"국","null"}, and an empty
        ' array gives one empty string.
        Dim k = """" & key & """:["
        Dim i = src.IndexOf(k, StringComparison.Ordinal)
        If i < 0 Then Return Nothing
        Dim start = i + k.Length, e = src.IndexOf("]"c, start)
        If e < 0 Then Return Nothing
        Dim parts = src.Substring(start, e - start).Split(","c)
        Dim r(parts.Length - 1) As String
        For j = 0 To parts.Length - 1 : r(j) = parts(j).Trim().Trim(""""c).Trim() : Next
        Return r
    End Function

    Private Shared Iterator Function 칸과태그(json As String) As IEnumerable(Of Tuple(Of String, String))
        Dim days() As String = {"mon", "tue", "wed", "thu", "fri", "sat"}
        ' Walks the "weeks" array one week object at a time and pairs each day's cell k with tag k
        ' from that week's "tags" object.
        Dim i = json.IndexOf("""weeks"":[", StringComparison.Ordinal)
        If i < 0 Then Exit Function
        i = json.IndexOf("["c, i) + 1
        Do While i < json.Length
            ' Skips spaces, commas and line breaks between week objects; any other character, such
            ' as the closing ']', ends the walk.
            Do While i < json.Length AndAlso (json(i) = " "c OrElse json(i) = ","c OrElse json(i) = vbCr(0) OrElse json(i) = vbLf(0))
                i += 1
            Loop
            If i >= json.Length OrElse json(i) <> "{"c Then Exit Do
            Dim e = 브레이스짝(json, i)
            If e < 0 Then Exit Do
            Dim week = json.Substring(i, e - i + 1)
            i = e + 1
            Dim tags As String = "", qi = week.IndexOf("""tags"":{", StringComparison.Ordinal)
            If qi >= 0 Then
                Dim ts = week.IndexOf("{"c, qi), te = 브레이스짝(week, ts)
                If te > ts Then tags = week.Substring(ts, te - ts + 1)
            End If
            ' Cells are read only from the text before "tags", so 배열값 cannot pick up the tag array
            ' that uses the same day key.
            Dim src = If(qi >= 0, week.Substring(0, qi), week)
            For Each day In days
                Dim raw = 배열값(src, day)
                If raw Is Nothing Then Continue For
                Dim rawTags = If(tags = "", Nothing, 배열값(tags, day))
                For k = 0 To raw.Length - 1
                    Dim s = raw(k)
                    If s = "" OrElse s = "null" Then Continue For
                    Dim tg As String = ""
                    ' A missing, shorter or null tag array gives an empty tag for that cell.
                    If rawTags IsNot Nothing AndAlso k < rawTags.Length AndAlso rawTags(k) <> "null" Then tg = rawTags(k)
                    Yield Tuple.Create(s, tg)
                Next
            Next
        Loop
    End Function

    ' 칸의 배열만 낸다(특기사항 태그는 빼고).
    Private Shared Iterator Function 칸들(json As String) As IEnumerable(Of String)
        ' For each day key, scans the whole JSON for every occurrence, so the values come out
        ' grouped by weekday (all Mondays, then all Tuesdays) rather than week by week.
        Dim keys As String() = {"""mon"":[", """tue"":[", """wed"":[",
            """thu"":[", """fri"":[", """sat"":["}
        For Each key In keys
            Dim start = 0
            Do
                Dim i = json.IndexOf(key, start, StringComparison.Ordinal)
                If i < 0 Then Exit Do
                Dim si = i + key.Length, ei = json.IndexOf("]"c, si)
                If ei < 0 Then Exit Do
                For Each tok In json.Substring(si, ei - si).Split(","c)
                    Dim t = tok.Trim().Trim(""""c).Trim()
                    If t = "" OrElse t = "null" Then Continue For
                    Yield t
                Next
                ' Resumes after this array's ']' to find the same day key in the next occurrence.
                start = ei + 1
            Loop
        Next
    End Function
End Class
End Namespace

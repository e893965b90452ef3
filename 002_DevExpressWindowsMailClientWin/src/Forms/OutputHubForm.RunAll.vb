' Runs a batch of output generators for one grade and class and returns a plain-text report of the
' results. The report is built in four sections, and each section catches its own exceptions and
' writes them into the report as text. First, each listed case is opened through 열기, and the
' report counts the table rows and "전담 수업" marks in the produced file. Next, the stored 전담 yearly
' blobs are parsed into weeks. Then a few table fragments are stitched into one bundle page
' through SpreadHtmlBuilder. Last, OptionContext renders several 출력옵션 combinations, and its report
' is merged into the main report and saved to outopt.log.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Modules.Tallall
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly

Namespace Forms
Partial Class OutputHubForm
    Inherits DevExpress.WindowsMailClient.Win.Forms.EduXtraForm

    Public Shared Function RunOutHub(hak As Integer, ban As Integer) As String
        Dim ctx As OutputHubContext = Nothing
        ctx = New OutputHubContext(ctx)
        ' Grade and Term come from hak and ban and are reused by every generator call below,
        ' including the option checks through optCtx.Period.
        ctx.Grade = hak
        ctx.Term = ban
        Dim sb As New StringBuilder()
        sb.AppendLine("── 출력폼 1단계 검증 ── " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
        sb.AppendLine("학반=" & ctx.Grade & "-" & ctx.Term)
        ' Each case is {kind, subject, variant}, where an empty string leaves that position blank;
        ' every case runs with the fixed term argument "1학기".
        Dim cases As String()() = {
            New String() {"jindo", "국", "f1"}, New String() {"jindo", "국", "tp"}, New String() {"jindo", "창", "f1"},
            New String() {"jindoall", "국", "f1"}, New String() {"curri", "국", ""}, New String() {"curri", "창", ""},
            New String() {"kansisu", "", ""}, New String() {"yeargrid", "", ""}, New String() {"hangsa", "", ""},
            New String() {"jeondamyear", "", ""}, New String() {"sisupyo", "", "1"}, New String() {"jindohak", "", "f1"},
            New String() {"hakgyohangsa", "", ""}, New String() {"basic", "", ""}, New String() {"kancurri", "", ""},
            New String() {"jindoweek", "", ""}, New String() {"jindomonth", "", ""}, New String() {"jeungbae", "국", ""},
            New String() {"haksadoc", "", "std"}, New String() {"haksadoc", "", "ilram"}, New String() {"haksadoc", "", "sum"},
            New String() {"haksadoc", "", "stat"}, New String() {"haksadoc", "", "cal"},
            New String() {"hangsaschool", "", "2"}, New String() {"hangsaschool", "", "1"}, New String() {"hangsaschool", "", "3"},
            New String() {"hangsagrade", "", "1"}, New String() {"hangsagrade", "", "2"}, New String() {"hangsagrade", "", "3"},
            New String() {"sisudoc", "국", "timeplan"}, New String() {"sisudoc", "국", "allgradetime"}, New String() {"sisudoc", "국", "jeungbae"},
            New String() {"sisudoc", "국", "changcheplan"}, New String() {"sisudoc", "국", "hakjaplan"}, New String() {"sisudoc", "국", "jinroplan"},
            New String() {"timedoc", "", "basic"}, New String() {"timedoc", "", "year"},
            New String() {"timedocy", "", "year"}, New String() {"timedocy", "", "sisu"},
            New String() {"jindodoc", "국", "gwamok"}, New String() {"jindodoc", "국", "all"}, New String() {"jindodoc", "", "hak"},
            New String() {"jindodoc", "", "month"}, New String() {"jindodoc", "", "week"},
            New String() {"kandoc", "", "sisu"}, New String() {"kandoc", "", "curri"}, New String() {"kandoc", "국", "pyunsung"}}
        For Each item As String() In cases
            Dim outFile As String = ""
            Try
                ' A thrown exception records the case as 예외 with its message and moves on to the
                ' next case, so one failing generator does not stop the list.
                outFile = 열기(item(0), ctx.Grade, ctx.Term, "1학기", item(1), item(2), Nothing, Nothing, Nothing, "")
            Catch ex As Exception
                sb.AppendLine(item(0) & "/" & item(1) & "/" & item(2) & ": 예외 " & ex.Message)
                Continue For
            End Try
            ' An empty path means the generator produced nothing; this is reported as ◆없음◆ rather
            ' than as an error.
            If outFile = "" Then
                sb.AppendLine(item(0) & "/" & item(1) & "/" & item(2) & ": ◆없음◆")
            Else
                Dim html As String = ""
                Try
                    ' If the file can't be read, html stays empty and both counts come out as 0,
                    ' but the line is still written; a file containing twelve "<tr" substrings
                    ' reports "표 행 12".
                    html = File.ReadAllText(outFile)
                Catch
                End Try
                sb.AppendLine(item(0) & "/" & item(1) & "/" & item(2) & ": " & Path.GetFileName(outFile) & " (표 행 " & Regex.Matches(html, "<tr").Count & " · 전담 " & Regex.Matches(html, "전담 수업").Count & ")")
            End If
        Next

        ' Any failure while listing or parsing the blobs is recorded in the report, and a blob
        ' that fails to parse does not stop the remaining blobs.
        Try
            ' Each blob pairs a label with its text; the report shows the text length in
            ' characters and the week count, using -1 when ParseAllWeeks returns Nothing so that
            ' case stands apart from an empty list (0).
            For Each blob As Tuple(Of String, String) In YearTimetableForm.Load전담연간Blob목록()
                Try
                    Dim weeks As List(Of WeeklyPlanData) = WeeklyPlanService.ParseAllWeeks(blob.Item2)
                    sb.AppendLine("  전담blob [" & blob.Item1 & "] " & blob.Item2.Length & "자 · 주 " & If(weeks Is Nothing, -1, weeks.Count))
                Catch ex As Exception
                    sb.AppendLine("  전담blob [" & blob.Item1 & "] 예외: " & ex.Message)
                End Try
            Next
        Catch ex As Exception
            sb.AppendLine("전담blob 예외: " & ex.Message)
        End Try

        Try
            Dim fragments As New List(Of Tuple(Of String, String))()
            ' The fourth element is the heading that SpreadHtmlBuilder shows above that case's
            ' table fragment.
            Dim bundleCases As String()() = {
                New String() {"yeargrid", "", "", "연간시간표"},
                New String() {"jindo", "국", "f1", "국어 진도표"},
                New String() {"hangsa", "", "", "학년행사"},
                New String() {"kansisu", "", "", "관련영역 시수"}}
            For Each item As String() In bundleCases
                Dim outFile As String = 열기(item(0), ctx.Grade, ctx.Term, "1학기", item(1), item(2), Nothing, Nothing, Nothing, "")
                ' Unlike the first loop, there is no per-case Try here, so an exception from 열기 or
                ' 표만떼기 ends the whole bundle section and is reported as 묶음 예외.
                If outFile = "" OrElse Not File.Exists(outFile) Then Continue For
                Dim tableHtml As String = 표만떼기(File.ReadAllText(outFile))
                ' Only non-empty table extracts are kept, and they stay in bundleCases order.
                If tableHtml <> "" Then fragments.Add(Tuple.Create(item(3), tableHtml))
            Next
            If fragments.Count = 0 Then
                sb.AppendLine("묶음: ◆없음◆")
            Else
                Dim bundlePath As String = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "출력_묶음.html")
                ' The subtitle holds the school and the fragment count; for example, three kept
                ' fragments give "… · 3가지".
                Dim builtPath As String = SpreadHtmlBuilder.BuildManyFromFragments(fragments, ctx.Grade & "학년 " & ctx.Term & "반 출력 묶음", AppSettings.gSchool & "  ·  " & fragments.Count & "가지", bundlePath, "")
                Dim bundleHtml As String = ""
                Try
                    bundleHtml = File.ReadAllText(builtPath)
                Catch
                End Try
                ' The counts come from the path the builder returned, not from bundlePath; an
                ' unreadable result reports 0 tables and 0 rows.
                sb.AppendLine("묶음(" & fragments.Count & "가지): " & Path.GetFileName(builtPath) & " (표 " & Regex.Matches(bundleHtml, "<table").Count & "개 · 행 " & Regex.Matches(bundleHtml, "<tr").Count & ")")
            End If
        Catch ex As Exception
            sb.AppendLine("묶음 예외: " & ex.Message)
        End Try

        Dim optCtx As OptionContext = Nothing
        Try
            ' Period shares ctx, so the option checks use the same grade and class as the
            ' generator runs above.
            optCtx = New OptionContext(optCtx)
            optCtx.Period = ctx
            optCtx.Report = New StringBuilder()
            optCtx.Report.AppendLine("── 출력 옵션 검증 ── " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "  학반=" & optCtx.Period.Grade & "-" & optCtx.Period.Term)
            ' Cases ① to ⑤ go through AppendReport, and ⑥ to ⑧ go through AppendSummary. The
            ' summary cases differ only in the 누계 flag and in the 열과목 list, which ⑧ limits to two
            ' subjects.
            Dim appendReport As New NameObjectAction(Of String, 출력옵션)(AddressOf optCtx.AppendReport)
            appendReport.Invoke("① 기본(차시만)", New 출력옵션 With {.차시 = True, .병합 = False})
            appendReport.Invoke("② 성취+평가+관련+비고", New 출력옵션 With {.차시 = True, .성취 = True, .평가 = True, .관련 = True, .비고 = True, .병합 = False})
            appendReport.Invoke("③ 기간 셀병합 켬", New 출력옵션 With {.차시 = True, .병합 = True})
            appendReport.Invoke("④ 병합+누계+학습활동+쪽수", New 출력옵션 With {.차시 = True, .병합 = True, .누계 = True, .학습활동 = True, .쪽수 = True})
            appendReport.Invoke("⑤ 빈 줄 감추기", New 출력옵션 With {.차시 = True, .병합 = True, .빈줄감춤 = True})
            Dim appendSummary As New NameObjectAction(Of String, 출력옵션)(AddressOf optCtx.AppendSummary)
            appendSummary.Invoke("⑥ 전과목 매트릭스(전 과목)", New 출력옵션 With {.차시 = True, .병합 = True})
            appendSummary.Invoke("⑦ 전과목 매트릭스(누계)", New 출력옵션 With {.차시 = True, .병합 = True, .누계 = True})
            appendSummary.Invoke("⑧ 전과목 매트릭스(국어·창체만)", New 출력옵션 With {.차시 = True, .병합 = True, .열과목 = New List(Of String) From {"국", "창"}})
            Try
                For Each hakki As String In New String() {"1학기", "2학기"}
                    ' Rows are built for both terms with the current year and "학"; a Nothing
                    ' result is reported as 0 lines.
                    Dim rows As List(Of 진도행) = JindoRowProvider.Build(optCtx.Period.Grade, optCtx.Period.Term, hakki, AppSettings.gYear, "학")
                    optCtx.Report.AppendLine("학교자율 " & hakki & ": 진도행 " & If(rows Is Nothing, 0, rows.Count) & "줄")
                Next
            Catch ex As Exception
                optCtx.Report.AppendLine("학교자율 진단 예외: " & ex.Message)
            End Try
            sb.AppendLine()
            ' The option report is only merged after every step above has finished; an exception
            ' before this point skips the merge, and only the message at 134 reaches the main
            ' report.
            sb.Append(optCtx.Report.ToString())
            Try
                ' UTF8Encoding(True) writes a byte-order mark; a failed write is ignored and does
                ' not change the returned report.
                File.WriteAllText(Path.Combine(Application.StartupPath, "outopt.log"), optCtx.Report.ToString(), New UTF8Encoding(True))
            Catch
            End Try
        Catch ex As Exception
            sb.AppendLine("옵션 검증 예외: " & ex.Message)
        End Try
        Return sb.ToString()
    End Function

    '폼이 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    Protected Overrides Sub Dispose(disposing As Boolean)
        ' components is disposed only on an explicit dispose, and base disposal runs in Finally
        ' even if components.Dispose throws.
        Try
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace

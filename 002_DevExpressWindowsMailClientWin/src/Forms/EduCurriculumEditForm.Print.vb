' Two shared self-check routines that build an EduCurriculumEditForm for a given grade, drive its
' print and summary code, and return a text report instead of throwing. RunCurriPrint generates
' preview HTML for a list of print keys and counts table rows and marker strings in each file. It
' then exercises the summary view, the TallallForm export grid, the Hangul export's effect on open
' forms, and an upload of one preview to a server slot. RunJongCheck loads the summary grid and
' compares each row header and subject-cell background against the form's _jongSlots list. Both
' set AppSettings.gHaknyun before constructing the form, pump messages with Application.DoEvents
' before reading state, and close the form in Finally.
Imports DevExpress.WindowsMailClient.Win.Services
Imports System.IO
Imports System.Text
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class EduCurriculumEditForm
    Inherits EduXtraForm

    ' ── 출력 기능 ──

    ' 출력 미리보기 자체검증 (임시) — 한 학년, 5과목+창체+자율을 화면에 띄워 출력물을 만들고 결과를 글로 돌려준다.
    Public Shared Function RunCurriPrint(ByVal grade As Integer) As String
        Dim log As New System.Text.StringBuilder
        ' The global grade is set before the form is constructed and is not restored afterwards,
        ' so later code in the process sees this grade.
        AppSettings.gHaknyun = grade
        Dim form As EduCurriculumEditForm = Nothing
        Try
            form = New EduCurriculumEditForm()
            form.StartPosition = FormStartPosition.Manual
            ' A manual start position at far negative coordinates keeps the shown window off the
            ' visible desktop while its load events still run.
            form.Location = New System.Drawing.Point(-6000, -6000)
            form.Show()
            ' A fixed count of DoEvents passes lets queued load messages run so that subject
            ' fields and grids are filled before they are read; nothing waits on an actual
            ' condition.
            For i As Integer = 1 To 8
                Application.DoEvents()
            Next

            log.AppendLine("── " & grade.ToString() & "학년 출력 미리보기 검증 ── " & Date.Now.ToString("yyyy-MM-dd HH:mm:ss"))
            log.AppendLine("과목=" & form.currentSubject & " (" & form.currentSubjectName & ")")

            ' A. 한 학년 안의 5과목(+창체+자율) 출력 프로그램 종류
            Dim tests As String() = {"f1", "f2", "f4", "국.f1", "종.f2", "국.tp", "국.th", "자.ts", "자.tm", "all.f1"}
            For Each k As String In tests
                ' An empty return means generation failed or produced nothing; otherwise the
                ' result is a file path, which is read back from disk for counting.
                Dim path As String = form.BuildCurriPreviewHtml(k)
                If path = "" Then
                    log.AppendLine(k & ": FAIL — HTML 생성 실패/내용 없음")
                    Continue For
                End If
                Dim html As String = File.ReadAllText(path)
                ' Each "<tr" match counts one opening row tag, so a table with a header row and 12
                ' body rows reports 13.
                Dim trCnt As Integer = System.Text.RegularExpressions.Regex.Matches(html, "<tr").Count
                Dim jeondamCnt As Integer = System.Text.RegularExpressions.Regex.Matches(html, "전담 수업").Count
                Dim damjangCnt As Integer = System.Text.RegularExpressions.Regex.Matches(html, "담당:").Count
                log.AppendLine(k & ": " & path & " (표 행 " & trCnt.ToString() & "  전담표기 " & jeondamCnt.ToString() & "  담당표기 " & damjangCnt.ToString() & ")")
            Next

            ' B. 종합 출력(f1) — 종합시간표(과목="종")을 미리 띄운 뒤
            Try
                ' Switching currentSubject to "종" and calling LoadChangcheSummary puts the form in
                ' summary mode, so this "f1" build prints a different view than the "f1" key in
                ' the loop above, which used the startup subject.
                form.currentSubject = "종"
                form.LoadChangcheSummary()
                For i As Integer = 1 To 5
                    Application.DoEvents()
                Next
                Dim jp As String = form.BuildCurriPreviewHtml("f1")
                If jp = "" Then
                    log.AppendLine("종합f1: FAIL")
                Else
                    Dim jhtml As String = File.ReadAllText(jp)
                    Dim jTrCnt As Integer = System.Text.RegularExpressions.Regex.Matches(jhtml, "<tr").Count
                    Dim jJeondamCnt As Integer = System.Text.RegularExpressions.Regex.Matches(jhtml, "전담 수업").Count
                    log.AppendLine("종합f1: " & jp & " (표 행 " & jTrCnt.ToString() & "  전담표기 " & jJeondamCnt.ToString() & ")")
                End If
            Catch ex As Exception
                ' Each section has its own Try, so a failure here is logged and the later sections
                ' still run.
                log.AppendLine("종합f1 예외: " & ex.Message)
            End Try

            ' C. 자율자치활동 트랙 — 150대여에 데이터를 로드해 출력 소스가 제대로 살아나는지
            Dim vf As TallallForm = Nothing
            Try
                form.currentSubject = "자"
                form.currentSubjectName = "자율자치활동"
                ' A separate TallallForm is shown off-screen the same way, and its load messages
                ' are pumped before the export load is called.
                vf = New TallallForm()
                vf.StartPosition = FormStartPosition.Manual
                vf.Location = New System.Drawing.Point(-6000, -6000)
                vf.Show()
                For i As Integer = 1 To 5
                    Application.DoEvents()
                Next
                vf.과목로드ForExport("자", "자율자치활동")
                For i As Integer = 1 To 5
                    Application.DoEvents()
                Next
                Dim fp = vf.FpResultForExport.ActiveSheet
                Dim filled As Integer = 0
                ' Counting starts at row 4 and looks only at column 1; for example, RowCount 20
                ' with text in rows 4 through 9 logs "20행 · 내용행 6".
                For r As Integer = 4 To fp.RowCount - 1
                    Dim v = fp.Cells(r, 1).Value
                    If v IsNot Nothing AndAlso v.ToString().Trim() <> "" Then filled += 1
                Next
                log.AppendLine("150대여(자): 진도표 그리드 " & fp.RowCount.ToString() & "행 · 내용행 " & filled.ToString())
                vf.Close()
            Catch ex As Exception
                log.AppendLine("150대여 예외: " & ex.Message)
                ' The Close in the Catch runs only if the form was created and not yet disposed,
                ' because the exception may have come before or after the Close at the end of the
                ' Try.
                If vf IsNot Nothing AndAlso Not vf.IsDisposed Then vf.Close()
            End Try

            ' D. 개별출력(f1) 한글 파일 경로 자체검증
            ' 검증의 핵심: 화면(TallallForm)을 새로 띄우지 않는다 + 운영중 폼 수는 늘지 않아야 한다.
            Try
                ' The open-form count is taken before and after both exports, and TallallForm
                ' instances are counted afterwards, so the log shows whether the export opened any
                ' window.
                Dim 폼전_개수 As Integer = System.Windows.Forms.Application.OpenForms.Count
                ' 개별출력 f1·자동출력 찾는과목(tp) 모두 DB에서 직접 — 폼 안 거침
                Dim 경로f1 As String = form.Export진도표한글(False, "f1", "국")
                Dim 경로tp As String = form.Export진도표한글(False, "tp", "국")
                Dim 폼후_개수 As Integer = System.Windows.Forms.Application.OpenForms.Count
                ' 150대여 폼(TallallForm) 혹시 열려있나 확인
                Dim 대여폼수 As Integer = 0
                For Each fm As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
                    If TypeOf fm Is TallallForm Then 대여폼수 += 1
                Next
                log.AppendLine("한글(DB직접): f1=" & If(경로f1 = "", "실패", 경로f1) &
                    " · tp=" & If(경로tp = "", "실패", 경로tp) &
                    "  [150폼 " & 대여폼수.ToString() & "개 — 0이라야 함]" &
                    "  폼수 " & 폼전_개수.ToString() & "→" & 폼후_개수.ToString())
            Catch ex As Exception
                log.AppendLine("한글 예외: " & ex.Message)
            End Try

            ' E. 웹링크 — 출력 자리를 서버에 달라고 해서, 한 번 올려본다
            Try
                ' A Nothing result means the server returned no slot; otherwise Item1 is used as
                ' the upload target and Item2 is logged as the link.
                Dim 자리 As Tuple(Of String, String) = EduApiClient.GetOutputPageUrls(AppSettings.gCity, AppSettings.gSchool, AppSettings.gYear, "curri", grade, 1)
                If 자리 Is Nothing Then
                    log.AppendLine("웹링크: FAIL — 서버가 자리를 안 내줌(doc=curri)")
                Else
                    Dim 본문 As String = form.BuildCurriPreviewHtml("국.f1")
                    ' AndAlso short-circuits, so an empty preview path is never read; when the
                    ' upload returns False, LastWeeklyUploadError supplies the reason for the log.
                    If 본문 <> "" AndAlso EduApiClient.UploadWeeklyHtml(자리.Item1, File.ReadAllText(본문)) Then
                        log.AppendLine("웹링크: OK — " & 자리.Item2)
                    Else
                        log.AppendLine("웹링크: 업로드 실패 — " & EduApiClient.LastWeeklyUploadError)
                    End If
                End If
            Catch ex As Exception
                log.AppendLine("웹링크 예외: " & ex.Message)
            End Try
        Catch ex As Exception
            ' This outer Catch covers construction and the first loop; an exception there skips
            ' every later section.
            log.AppendLine("예외: " & ex.Message)
        Finally
            Try
                If form IsNot Nothing Then
                    ' Clearing isDirty before Close means the close path does not see the form as
                    ' holding unsaved edits.
                    form.isDirty = False
                    form.Close()
                End If
            Catch
            End Try
        End Try
        ' The log is returned even after exceptions, because the Catch blocks only append to it.
        Return log.ToString()
    End Function

    ' ── 창체(종합) 셀 색 자체검증 (임시) ──
    ' 종합 그리드의 줄 머리와 칸 색(종류)이 연간시간표에서 풀어둔 칸 목록과 같은지 대조
    Public Shared Function RunJongCheck(ByVal grade As Integer) As String
        Dim log As New System.Text.StringBuilder
        AppSettings.gHaknyun = grade
        Dim form As EduCurriculumEditForm = Nothing
        Try
            form = New EduCurriculumEditForm()
            form.StartPosition = FormStartPosition.Manual
            form.Location = New System.Drawing.Point(-6000, -6000)
            form.Show()
            For i As Integer = 1 To 5
                Application.DoEvents()
            Next
            ' 종합(창체) 화면을 직접 연다
            form.currentSubject = "종"
            form.LoadChangcheSummary()
            For i As Integer = 1 To 5
                Application.DoEvents()
            Next

            log.AppendLine("── " & grade.ToString() & "학년 창체(종합) 대조 ── " & Date.Now.ToString("yyyy-MM-dd HH:mm:ss"))
            ' 정답: 연간시간표(jong 단계)를 읽어 풀어둔 칸들 — 과목·학급·교시·색(종류)
            If form._jongSlots Is Nothing Then
                log.AppendLine("FAIL — 슬롯 목록이 안 만들어짐(연간시간표 자료 없음?)")
                Return log.ToString()
            End If
            Dim slots = form._jongSlots
            Dim sh As SheetView = form.fpSpread.ActiveSheet

            ' 정답 집계 — 종류별로 몇 칸인지
            Dim groups = slots.GroupBy(Function(t) If(t.Item5, "").Trim()) _
                              .Select(Function(g) If(g.Key = "", "보통", g.Key) & " " & g.Count().ToString())
            ' Slots are grouped by their trimmed Item5 kind, and an empty kind is labelled 보통; for
            ' example, kinds event, event, "" give "event 2 · 보통 1".
            Dim gcnt As List(Of String) = groups.ToList()
            log.AppendLine("정답지: " & slots.Count.ToString() & "칸 (" & String.Join(" · ", gcnt) & ")")
            ' Row 0 of the sheet is not a slot row, so the grid has RowCount-1 slot rows, and slot
            ' i is compared with row i+1.
            log.AppendLine("종합 그리드: " & (sh.RowCount - 1).ToString() & "줄")

            ' 대조 — 줄머리(과목(학급)-교시)와 색(종류)이 정답과 같은가
            Dim 줄에러 As Integer = 0
            Dim 색에러 As Integer = 0
            ' Only the shorter of the two lists is walked; extra slots or rows show up only in the
            ' count check after the loop.
            Dim n As Integer = Math.Min(slots.Count, sh.RowCount - 1)
            For i As Integer = 0 To n - 1
                Dim r As Integer = i + 1
                Dim s = slots(i)
                ' The expected header is Item1(Item2)-Item3; for example, Item1 "A", Item2 "1",
                ' Item3 2 gives "A(1)-2".
                Dim 기대줄 As String = s.Item1 & "(" & s.Item2 & ")-" & s.Item3.ToString()
                ' 줄 머리 확인
                Dim 실제줄 As String = ""
                Try
                    실제줄 = Convert.ToString(sh.RowHeader.Cells(r, 0).Value).Trim()
                Catch
                End Try
                ' Color is checked only when the header matches, so a shifted row counts as one
                ' row error and never also as a color error.
                If 실제줄 <> 기대줄 Then
                    줄에러 += 1
                    log.AppendLine("  줄어긋남 r=" & r.ToString() & " 정답[" & 기대줄 & "] 실물[" & 실제줄 & "]")
                Else
                    ' 줄순서는 맞음 — 과목칸(2열) 배경색으로 종류 대조
                    Dim 배경 As System.Drawing.Color = System.Drawing.Color.Empty
                    Try
                        배경 = sh.Cells(r, 1).BackColor
                    Catch
                    End Try
                    Dim 실제색 As String = ""
                    ' Colors are compared by ToArgb so that equal ARGB values match regardless of
                    ' how the Color was built; a background matching none of the four maps to ""
                    ' and is logged as 보통.
                    If 배경.ToArgb() = AppSettings.ClrEventBg.ToArgb() Then
                        실제색 = "event"
                    ElseIf 배경.ToArgb() = AppSettings.ClrFixedBg.ToArgb() Then
                        실제색 = "fixed"
                    ElseIf 배경.ToArgb() = System.Drawing.Color.FromArgb(233, 247, 238).ToArgb() Then
                        실제색 = "jeondam"
                    ElseIf 배경.ToArgb() = AppSettings.ClrBigyoRowBg.ToArgb() Then
                        실제색 = "bigyo"
                    End If
                    Dim 기대색 As String = If(s.Item5, "").Trim()
                    If 기대색 <> 실제색 Then
                        색에러 += 1
                        log.AppendLine("  색어긋남 " & 기대줄 & " 정답[" & (If(기대색 = "", "보통", 기대색)) & "] 실물[" & (If(실제색 = "", "보통", 실제색)) & "]")
                    End If
                End If
            Next
            If sh.RowCount - 1 <> slots.Count Then
                log.AppendLine("  줄 수 자체가 다름 — 정답 " & slots.Count.ToString() & " vs 실물 " & (sh.RowCount - 1).ToString())
            End If
            log.AppendLine("빠짐·줄어긋남 " & 줄에러.ToString() & " / 색 어긋남 " & 색에러.ToString() & " / 줄 수 " & If(sh.RowCount - 1 = slots.Count, "일치", "불일치"))
            ' PASS needs zero row errors, zero color errors and equal row and slot counts.
            log.AppendLine(If(줄에러 = 0 AndAlso 색에러 = 0 AndAlso sh.RowCount - 1 = slots.Count, "PASS — 종합이 연간시간표와 완전히 같음", "FAIL — 위 목록 확인"))
        Catch ex As Exception
            log.AppendLine("조사 실패: " & ex.ToString())
        Finally
            Try
                If form IsNot Nothing Then
                    ' Setting suppressSaveOnClose before Close and then calling Dispose releases
                    ' the form without a save; the empty Catch keeps a close failure from
                    ' replacing the report.
                    form.suppressSaveOnClose = True
                    form.Close()
                    form.Dispose()
                End If
            Catch
            End Try
        End Try
        Return log.ToString()
    End Function

End Class
End Namespace

' Builds notice and planning documents, writes them to the startup folder, and checks what came
' out. The results go into a StringBuilder log that each routine returns. A failure in a single
' step is caught and written as a log line, so the remaining steps still run. RunNoticeHwpx writes
' every hwpx file first, then opens them through one late-bound HWPFrame.HwpObject COM instance
' that saves PDFs and is quit at the end. RunDocOptVerify builds each document twice, once with an
' option off and once on, and compares the two. RunJeungDraftVerify turns on a mock environment
' variable only for its own run.
Imports System.Text
Imports System.Text.RegularExpressions
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Services
Imports System.IO

Namespace Forms
Partial Public Class OutputHubForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Returns one summary line for the file at p, labelled with dz(1) followed by dz(0) in
    ''' parentheses. An empty path or a missing file gives a marker line instead. Otherwise it
    ''' reports the text length and whether 껍데기 appears in the text, and copies the file to
    ''' noticett_{갈래}_{dz(0)}.html.
    ''' </summary>
    Private Shared Function 안내검증한줄(갈래 As String, dz As String(), p As String, 껍데기 As String) As String
        If p = "" OrElse Not File.Exists(p) Then Return 갈래 & " " & dz(1) & " (" & dz(0) & "): ◆자료 없음◆"
        Dim 본문 As String = ""
        ' If the read fails, 본문 stays empty, so the reported length is 0 and the check runs
        ' against empty text.
        Try : 본문 = File.ReadAllText(p) : Catch : End Try
        Dim 복사 = Path.Combine(Application.StartupPath, "noticett_" & 갈래 & "_" & dz(0) & ".html")
        ' The copy overwrites any earlier file, and a failure is swallowed. The file name returned
        ' below is the intended copy target either way.
        Try : File.Copy(p, 복사, True) : Catch : End Try
        Return 갈래 & " " & dz(1) & " (" & dz(0) & "): 생성 OK · 글자 " & 본문.Length & " · 껍데기 " & If(본문.Contains(껍데기), "맞음", "◆어긋남◆") & " · " & Path.GetFileName(복사)
    End Function

    ''' <summary>
    ''' 안내문(학사·학년행사·진도) 디자인별 hwpx를 실제 디스크에 만들고,
    ''' 각각 한글로 열어 PDF로 뿌리면서 PDF 크기를 기록. 모음(letter)·활동(cal)·함께보아요(join)는
    ''' docx가 있으면 그것도 한글로 열어 PDF로 뿌린다. 결과는 noticehwpx.log에 적는다.
    ''' 사용: OutputHubForm.RunNoticeHwpx(학년, 반)
    ''' </summary>
    Public Shared Function RunNoticeHwpx(hak As Integer, ban As Integer) As String
        Dim 기록 As New StringBuilder
        기록.AppendLine("── 안내문 15종 HWPX/DOCX ── " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "  학반=" & hak & "-" & ban)

        ' Holds only the names whose hwpx was actually written. The conversion loop rebuilds each
        ' file path from these names.
        Dim 목록 As New List(Of String)
        ' A null document, or one whose 글자있음 is false, is logged and skipped. Otherwise its bytes
        ' go to noticehwpx_{euncha}.hwpx. For example, design code "letter" in the 학사 loop gives
        ' noticehwpx_haksa_letter.hwpx.
        Dim 더하다 = Sub(euncha As String, bunryu As String, doc As Hwpx문서)
                      ' In a single-line If, the Return after the colon belongs to the Then part,
                      ' so it only runs when the document is skipped.
                      If doc Is Nothing OrElse Not doc.글자있음 Then 기록.AppendLine(bunryu & ": 겉엮음 없음") : Return
                      Dim p = Path.Combine(Application.StartupPath, "noticehwpx_" & euncha & ".hwpx")
                      ' This write is not inside a Try in this function. A write exception
                      ' therefore leaves RunNoticeHwpx before the log file is written.
                      File.WriteAllBytes(p, doc.바이트로())
                      목록.Add(euncha)
                      기록.AppendLine(bunryu & ": " & Path.GetFileName(p))
                  End Sub

        '학사 안내문
        For Each de As String() In 학사디자인목록
            더하다.Invoke("haksa_" & de(0), "학사 " & de(1) & " (" & de(0) & ")",
                          학사안내문서만들기(hak, de(0), True, True, True))
        Next
        '학년행사 안내문
        For Each de As String() In 행사디자인목록
            ' The "plain" design is skipped for 학년행사, so it gets no hwpx and no PDF.
            If de(0) = "plain" Then Continue For
            더하다.Invoke("hangsa_" & de(0), "학년행사 " & de(1) & " (" & de(0) & ")",
                          행사안내문서만들기(hak, True, de(0), True, True, True))
        Next
        '진도 안내문
        For Each de As String() In 진도디자인목록
            더하다.Invoke("jindo_" & de(0), "진도 " & de(1) & " (" & de(0) & ")",
                          진도안내문서만들기(hak, ban, "1학기", "국", de(0), True, Nothing))
        Next

        ' These names must match the euncha strings built above, such as "haksa_" plus the design
        ' code. Only they get the extra docx-to-PDF step.
        Dim docx포함을처리한다 As New HashSet(Of String) From {"haksa_letter", "haksa_cal", "hangsa_join"}

        ' The COM object is created only when at least one hwpx was written.
        If 목록.Count > 0 Then
            ' Untyped, so every call on hwp below is late-bound.
            Dim hwp = Nothing
            Try
                ' If the ProgID is not registered, this throws. The outer Catch then logs one line
                ' and no files are converted.
                hwp = CreateObject("HWPFrame.HwpObject")
                ' Each setting below is optional. Its failure is swallowed so that conversion
                ' still proceeds.
                Try : hwp.RegisterModule("FilePathCheckDLL", "FilePathCheckerModuleExample") : Catch : End Try
                Try : hwp.SetMessageBoxMode(&H10) : Catch : End Try
                Try : hwp.XHwpWindows.Item(0).Visible = False : Catch : End Try

                For Each 이름Eun In 목록
                    Dim hwpx = Path.Combine(Application.StartupPath, "noticehwpx_" & 이름Eun & ".hwpx")
                    Dim pdf = Path.Combine(Application.StartupPath, "noticehwpx_" & 이름Eun & ".pdf")
                    Try
                        ' An exception in Open or SaveAs affects only this name. The size is
                        ' logged only if the PDF exists afterwards.
                        Dim 열림 As Boolean = hwp.Open(hwpx, "HWPX", "versionwarning:false")
                        Dim 뿌림 As Boolean = hwp.SaveAs(pdf, "PDF", "")
                        기록.AppendLine(이름Eun & ": 한글열기=" & 열림 & " · PDF=" & 뿌림 & (If(File.Exists(pdf), " · " & New FileInfo(pdf).Length & "B", "")))
                    Catch ex As Exception
                        기록.AppendLine(이름Eun & ": 한글열기 예외 " & ex.Message)
                    End Try

                    If docx포함을처리한다.Contains(이름Eun) Then
                        Dim dx = Path.Combine(Application.StartupPath, "noticehwpx_" & 이름Eun & ".docx")
                        ' Nothing in this function writes the docx. It is converted only if it
                        ' already sits beside the hwpx under the same base name.
                        If File.Exists(dx) Then
                            Dim pdfd = Path.Combine(Application.StartupPath, "noticehwpx_" & 이름Eun & "_docx.pdf")
                            Try
                                Dim 열림d As Boolean = hwp.Open(dx, "OOXML", "versionwarning:false")
                                Dim 뿌림d As Boolean = hwp.SaveAs(pdfd, "PDF", "")
                                기록.AppendLine(이름Eun & ": DOCX한글열기=" & 열림d & " · PDF=" & 뿌림d)
                            Catch ex As Exception
                                기록.AppendLine(이름Eun & ": DOCX한글열기 예외 " & ex.Message)
                            End Try
                        End If
                    End If
                Next
            Catch ex As Exception
                기록.AppendLine("한글 자동화 불가: " & ex.Message)
            Finally
                ' Runs on every path. If CreateObject failed, hwp is Nothing, and the resulting
                ' exception is swallowed.
                Try : hwp.Quit() : Catch : End Try
            End Try
        End If

        ' Overwrites the previous log, written as UTF-8 with a BOM.
        Try : File.WriteAllText(Path.Combine(Application.StartupPath, "noticehwpx.log"), 기록.ToString(), New UTF8Encoding(True)) : Catch : End Try
        Return 기록.ToString()
    End Function

#Region "문서별 옵션 켬/끔 검증"

    ''' <summary>
    ''' 문서를 만들 때 고를 수 있게 한 칸 옵션이, 켤 때·끌 때 결과가 실제로 달라지는지 만들어 비교한다.
    ''' ① 월별 주제함께 ② 연간 주소계+비고+색 ③ 관련영역 성취기준 — 셋 다 켤 때 내용(열·칸)이 늘어야 한다.
    ''' ④ 전담 기본시간표는 이름칸을 끈 채 만들어 표 칸 수를 센다.
    ''' 결과는 outopt.log에 덧붙인다.
    ''' </summary>
    Public Shared Function RunDocOptVerify(hak As Integer, ban As Integer) As String
        Dim 기록 As New System.Text.StringBuilder
        기록.AppendLine("── 문서별 옵션 켬/끔 검증 ── " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "  학반=" & hak & "-" & ban)

        ' Turns an empty path, a missing file, or a read failure into "". A builder that fails
        ' then shows up as length 0 or missing columns rather than as an exception.
        Dim 읽기 = Function(p As String)
                     If p = "" OrElse Not System.IO.File.Exists(p) Then Return ""
                     Try : Return System.IO.File.ReadAllText(p) : Catch : Return "" : End Try
                 End Function
        ' The pattern is treated as a regular expression, so callers pass plain text with no
        ' metacharacters.
        Dim 세다 = Function(t As String, pat As String) System.Text.RegularExpressions.Regex.Matches(t, pat).Count

        '① 월별: 켬(주제함께)인데 글자가 더 길어야(칸 문구가 붙음)
        Try
            ' The two calls differ only in 주제함께, so any length difference is attributed to that
            ' option.
            Dim 끔 As String = 읽기.Invoke(월별열기(hak, ban, "1학기", Nothing, New Dictionary(Of String, Boolean) From {{"주제함께", False}, {"행사표시", True}, {"색", True}}))
            Dim 켬 As String = 읽기.Invoke(월별열기(hak, ban, "1학기", Nothing, New Dictionary(Of String, Boolean) From {{"주제함께", True}, {"행사표시", True}, {"색", True}}))
            Dim 켬자 = 켬.Length
            기록.AppendLine("① 월별 주제함께: 켬 " & 켬자 & "자 / 끔 " & 끔.Length & "자 · " & If(켬자 > 끔.Length, "켤 때 더 길다(주제 붙음) OK", "◆차이 없음◆"))
        Catch ex As Exception : 기록.AppendLine("① 월별 예외: " & ex.Message) : End Try

        '② 연간: 켬(주소계+비고+색)하면 ">시수<"·">비고<" 열이 생겨야
        Try
            ' All three options change together. Header text between > and < marks the columns,
            ' and "background" occurrences count the coloured cells.
            Dim 끔 As String = 읽기.Invoke(연간시간표열기(hak, ban, "1학기", Nothing, New Dictionary(Of String, Boolean) From {{"주소계", False}, {"비고", False}, {"색", False}}))
            Dim 켬 As String = 읽기.Invoke(연간시간표열기(hak, ban, "1학기", Nothing, New Dictionary(Of String, Boolean) From {{"주소계", True}, {"비고", True}, {"색", True}}))
            기록.AppendLine("② 연간 주소계+비고: 켬 시수열 " & If(켬.Contains(">시수<"), "있음", "◆없음◆") & " 비고열 " & If(켬.Contains(">비고<"), "있음", "◆없음◆") & " · 끔 시수열 " & If(끔.Contains(">시수<"), "◆있음◆", "없음") & " 비고열 " & If(끔.Contains(">비고<"), "◆있음◆", "없음") & " · 색칠 켬 " & 세다.Invoke(켬, "background") & "군데 / 끔 " & 세다.Invoke(끔, "background") & "군데")
        Catch ex As Exception : 기록.AppendLine("② 연간 예외: " & ex.Message) : End Try

        '③ 관련영역: 켬(성취기준)하면 ">성취기준<" 열이 생겨야
        Try
            ' Only the 성취 flag differs. The ">성취기준<" header shows whether the column is present.
            Dim 끔 As String = 읽기.Invoke(관련영역교육과정열기(hak, "1학기", Nothing, New Dictionary(Of String, Boolean) From {{"성취", False}}))
            Dim 켬 As String = 읽기.Invoke(관련영역교육과정열기(hak, "1학기", Nothing, New Dictionary(Of String, Boolean) From {{"성취", True}}))
            기록.AppendLine("③ 관련영역 성취기준: 켬 " & If(켬.Contains(">성취기준<"), "열 있음", "◆없음◆") & " · 끔 " & If(끔.Contains(">성취기준<"), "◆있음◆", "열 없음") & " · 켬 글자수 " & 켬.Length & " / 끔 " & 끔.Length)
        Catch ex As Exception : 기록.AppendLine("③ 관련영역 예외: " & ex.Message) : End Try

        '④ 전담 기본시간표: "이름칸" 옵션을 끈 채 만들어 표 칸 수를 센다.
        Try
            ' An empty return is treated as "not produced" rather than as an error.
            Dim p = 전담기본시간표열기("", "1학기", Nothing, "grid", New Dictionary(Of String, Boolean) From {{"이름칸", False}})
            If p = "" Then
                기록.AppendLine("④ 전담 기본시간표: 만들지 못함(서버 미연결이거나 그 학교에 자료 없음) — 안내로 갈린다")
            Else
                ' Counts occurrences of "class='cell" as the number of table cells.
                Dim 읽기2 = 읽기.Invoke(p)
                기록.AppendLine("④ 전담 기본시간표: 생성 OK · 표 칸 " & 세다.Invoke(읽기2, "class='cell") & " · " & Path.GetFileName(p))
            End If
        Catch ex As Exception : 기록.AppendLine("④ 전담 기본시간표 예외: " & ex.Message) : End Try

        ' Appends after a blank line, so successive runs pile up in outopt.log. noticehwpx.log, by
        ' contrast, is replaced each run.
        Try : System.IO.File.AppendAllText(System.IO.Path.Combine(Application.StartupPath, "outopt.log"), Environment.NewLine & 기록.ToString(), New System.Text.UTF8Encoding(True)) : Catch : End Try
        Return 기록.ToString()
    End Function

    ''' <summary>
    ''' jeungdraft 종단을 결정적으로 확인 — EASYEDU_DRAFT_MOCK=1을 잠깐 켜서
    ''' 실제 로그인 없이 DraftJeungbae 초안응답을 받아 와서, 응답 수신 → 해석 → 증배·감축 문서까지
    ''' 산출물을 만들고 확인한다: ① 단원칸이 채워져 왔는지 ② 증감 합이 총증감과 같은지 ③ 문서에 연노랑 칸이
    ''' 깔리는지 ④ "재구성"/"원안 유지" 서술이 담기는지. 결과는 돌려주는 문자열에 담는다.
    ''' 사용: OutputHubForm.RunJeungDraftVerify(학년, 반)
    ''' </summary>
    Public Shared Function RunJeungDraftVerify(hak As Integer, ban As Integer) As String
        Dim 기록 As New System.Text.StringBuilder
        기록.AppendLine("── jeungdraftverify ── " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " · " & hak & "-" & ban)
        Try
            ' The variable is process-wide, so DraftJeungbae sees the mock setting. The early
            ' Returns below are inside the Try, so Finally still clears it.
            System.Environment.SetEnvironmentVariable("EASYEDU_DRAFT_MOCK", "1")
            Dim 바꿈영 = "국"
            Const 단원영 = "연간"
            Dim 과목이름값 = 과목이름(hak, 바꿈영)
            Dim 단원들 = 초안단원모으기(hak, ban, 단원영, 바꿈영)
            기록.AppendLine("단원(" & 단원영 & "): " & 단원들.Count & "개 — " & String.Join(" / ", 단원들.Select(Function(u) u.Item1 & "·" & u.Item2)))
            Dim 총증감값 As Integer = 0
            ' If the key is missing or the lookup throws, 총증감값 stays 0.
            Try : TimePlanHtmlBuilder.증감시수(hak).TryGetValue(바꿈영, 총증감값) : Catch : End Try
            기록.AppendLine("총증감(030 저장값): " & 총증감값)

            Dim 초안 = EduApiClient.DraftJeungbae(hak, 단원영, 바꿈영, 과목이름값, 총증감값, 단원들)
            ' EduApiClient.LastFormError is logged alongside the failure to show the reason.
            If 초안 Is Nothing Then 기록.AppendLine("◆초안 실패◆ " & EduApiClient.LastFormError) : Return 기록.ToString()
            기록.AppendLine("받음: " & 초안.Item1.Length & "자 · " & 초안.Item2)

            Dim 묶음 = JeungBaeDoc.초안해석(초안.Item1)
            If 묶음 Is Nothing Then 기록.AppendLine("◆해석 실패◆") : Return 기록.ToString()
            ' The per-unit 증감 values must add up to the stored total. For example, units at +2, −1
            ' and +1 sum to 2, which matches a total of 2.
            Dim 합 = 묶음.Values.Sum(Function(x) x.증감)
            기록.AppendLine("해석: 단원 " & 묶음.Count & "개 · 증감 합 " & 합 & If(합 = 총증감값, " = 총증감 ✔", " ≠ 총증감 " & 총증감값 & " ◆제약 위반◆"))

            Dim p = 증배감축열기(hak, ban, 단원영, 바꿈영, Nothing, 묶음)
            If p = "" OrElse Not File.Exists(p) Then 기록.AppendLine("◆문서 생성 실패◆") : Return 기록.ToString()
            ' If this read throws, the outer Catch logs it, and the mock variable is still
            ' cleared.
            Dim 본문 As String = File.ReadAllText(p)
            ' The narration check below passes when a drafted 방법 text appears in the document.
            ' "재구성" and "증배" alone prove nothing, since the title and headers always carry them.
            Dim 노랑 = Regex.Matches(본문, "FFF7CC", RegexOptions.IgnoreCase).Count
            기록.AppendLine("문서: " & Path.GetFileName(p) & " · " & 본문.Length & "자 · 연노랑 칸 " & 노랑 & If(노랑 > 0, " ✔", " ◆초안 표시 없음◆") & " · 서술 담김 " & If(묶음.Values.Any(Function(x) x.방법 <> "" AndAlso 본문.Contains(x.방법)), "✔", "◆없음◆"))
        Catch ex As Exception
            기록.AppendLine("예외: " & ex.Message)
        Finally
            ' Assigning Nothing removes the variable from the process environment.
            Environment.SetEnvironmentVariable("EASYEDU_DRAFT_MOCK", Nothing)
        End Try
        Return 기록.ToString()
    End Function

#End Region

End Class
End Namespace

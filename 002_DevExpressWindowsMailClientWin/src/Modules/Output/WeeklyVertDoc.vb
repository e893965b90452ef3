' Builds a portrait weekly lesson document model (Hwpx문서) from one week's WeeklyPlanData in one of
' five layouts chosen by an integer, or renders that model to HTML text. BuildDoc rejects weeks
' with no named lesson, fills in default options and page spec, and dispatches to a layout
' builder. Every builder starts from 새문서 (optional 결재 table, title, subtitle), groups lessons per
' day with 요일묶음, assembles tables from 칸 and 머리칸 cells sized by 열폭나눔, and then appends the notice
' box and, for the vertical layouts, the lower blocks. 이번주자료 loads the current week and prepares
' matching options, and BuildHtml writes the model through DocModelHtml to a temp file and reads
' it back. All members are Shared and keep no state between calls.
Imports System.IO

Namespace Modules.Output
    Public Class WeeklyVertDoc
        ''' <summary>
        ''' Option bag for one document. Strings default to empty and list fields to Nothing, and a
        ''' Nothing or empty list means that block is left out entirely.
        ''' </summary>
        Public Class 설정
            Public 기간 As String = ""
            Public 학반 As String = ""
            Public 알림 As String = ""
            Public 다짐 As String = ""
            Public 읽을책 As String = ""
            ''' <summary>
            ''' Each tuple becomes one lower-table row: Item1 is the header cell and Item2 is body
            ''' text split into lines on line breaks.
            ''' </summary>
            Public 아래칸 As List(Of Tuple(Of String, String)) = Nothing
            Public 가정통신들 As List(Of String) = Nothing
            ''' <summary>
            ''' Each array is one row of a grid. The first row and first column get header styling,
            ''' shorter rows are padded with blanks to the longest row, and the grid is skipped when
            ''' the longest row has fewer than two entries.
            ''' </summary>
            Public 시수행들 As List(Of String()) = Nothing
            Public 결재란쓰나 As Boolean = False
            Public 결재이름 As String() = Nothing
        End Class

        ''' <summary>
        ''' 파랑 marks event or fixed lessons and event days; 빨강 marks holiday lessons and holiday
        ''' days.
        ''' </summary>
        Const 파랑 As String = "#1D5FB4"
        Const 빨강 As String = "#C22525"
        ''' <summary>
        ''' Returns Nothing when no lesson has a non-blank subject name, so callers must check the
        ''' result. 형식 values 2 to 5 choose a layout, and every other value, including 0, 1 and
        ''' negatives, falls through to the standard layout.
        ''' </summary>
        Public Shared Function BuildDoc(형식 As Integer, d As Modules.Weekly.WeeklyPlanData,
                                         opt As 설정, Optional 지면 As EduDocStyle.지면규격 = Nothing) As Hwpx문서
            ' (SubjectName & "") turns Nothing into an empty string so Trim cannot fail. This
            ' check guarantees that 요일묶음 yields at least one day for every builder.
            If d Is Nothing OrElse d.Lessons Is Nothing OrElse
               d.Lessons.All(Function(l) (l.SubjectName & "").Trim() = "") Then Return Nothing
            ' Callers may pass Nothing for the options, and the builders then read only defaults:
            ' no notices, no 결재 table and no lower blocks.
            If opt Is Nothing Then opt = New 설정()
            If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트()
            Select Case 형식
                Case 2 : Return Build확장(d, opt, 지면)
                Case 3 : Return Build학부모(d, opt, 지면)
                Case 4 : Return Build달력(d, opt, 지면)
                Case 5 : Return Build알림장(d, opt, 지면)
                Case Else : Return Build표준(d, opt, 지면)
            End Select
        End Function
        ''' <summary>
        ''' Picks the semester from today's month: March through August gives "1학기", and every other
        ''' month, including January and February, gives "2학기". Any exception, like a week with no
        ''' named lesson, returns Nothing, so callers cannot tell a load failure from an empty week.
        ''' </summary>
        Public Shared Function 이번주자료(hak As Integer, ban As Integer) As Tuple(Of Modules.Weekly.WeeklyPlanData, 설정)
            Try
                Dim b As String = If(Date.Today.Month >= 3 AndAlso Date.Today.Month <= 8, "1학기", "2학기")
                Dim rep As New Modules.Weekly.WeeklyPlanRepository()
                Dim ranges = rep.LoadWeekRanges(hak, ban, b, gYear)
                Dim w = Modules.Weekly.WeeklyPlanService.FindCurrentWeek(ranges, Date.Today)
                ' A week number of zero or below from FindCurrentWeek falls back to week 1.
                If w <= 0 Then w = 1
                Dim d = rep.LoadWeek(hak, ban, b, gYear, w)
                If d Is Nothing OrElse d.Lessons Is Nothing OrElse
                   d.Lessons.All(Function(l) (l.SubjectName & "").Trim() = "") Then Return Nothing
                Dim opt As New 설정()
                ' Example: StartMd "3/4", EndMd "3/8" and WeekNumber 1 give "3/4 ~ 3/8 · 제1주",
                ' which 새문서 later shows in the subtitle.
                opt.기간 = d.StartMd & " ~ " & d.EndMd & " · 제" & d.WeekNumber & "주"
                opt.학반 = gYear & "학년도 " & hak & "학년 " & ban & "반"
                ' A Nothing Bigo becomes an empty notice, which makes 알림상자 add nothing.
                opt.알림 = If(d.Bigo, "")
                Return Tuple.Create(d, opt)
            Catch
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Passes Nothing for the page spec, so BuildDoc applies its compact default. Each 형식 value
        ''' writes to its own temp file, overwritten on every call. The result is an empty string
        ''' for a week without lessons, for an empty path from the writer, or for any exception.
        ''' </summary>
        Public Shared Function BuildHtml(형식 As Integer, d As Modules.Weekly.WeeklyPlanData, opt As 설정) As String
            Try
                Dim doc = BuildDoc(형식, d, opt, Nothing)
                If doc Is Nothing Then Return ""
                Dim 경로 = Path.Combine(Path.GetTempPath(), "easyedu_weeklyvert_" & 형식 & ".html")
                Dim sp = DocModelHtml.Write(doc, "주간학습안내 — " & 형식이름(형식), 경로)
                If sp = "" Then Return ""
                Return File.ReadAllText(sp)
            Catch
                Return ""
            End Try
        End Function
        ''' <summary>
        ''' These labels must stay in step with the cases in BuildDoc so the HTML title names the
        ''' layout that was actually built.
        ''' </summary>
        Public Shared Function 형식이름(형식 As Integer) As String
            Select Case 형식
                Case 2 : Return "확장형"
                Case 3 : Return "학부모 안내 중심"
                Case 4 : Return "주간 달력형"
                Case 5 : Return "알림장형"
                Case Else : Return "표준 세로형"
            End Select
        End Function
        ''' <summary>
        ''' Every builder passes an empty title, but the bold centred title paragraph is still added
        ''' and keeps its spacing. Margins are applied before any block is added. The 결재 table goes
        ''' first so it sits at the top of the page. The subtitle joins the non-blank 학반 and 기간 with
        ''' "   |   " and is omitted when both are blank.
        ''' </summary>
        Private Shared Function 새문서(제목 As String, opt As 설정, 지면 As EduDocStyle.지면규격) As Hwpx문서
            Dim doc As New Hwpx문서() With {.용지가로 = False}
            지면.여백적용(doc)
            If opt.결재란쓰나 AndAlso opt.결재이름 IsNot Nothing AndAlso opt.결재이름.Length > 0 Then
                doc.블록들.Add(결재표(opt.결재이름, 지면))
            End If
            doc.블록들.Add(New Hwpx문단() With {.Text = 제목, .SizePt = 지면.제목pt,
                                          .Bold = True, .Underline = True,
                                          .Color = "#1F3864", .Align = "CENTER"})
            doc.블록들.Add(New Hwpx문단() With {.Text = "", .SizePt = 4})
            Dim 부제 = String.Join("   |   ",
                {opt.학반, opt.기간}.Where(Function(x) (x & "").Trim() <> ""))
            If 부제 <> "" Then doc.블록들.Add(New Hwpx문단() With {
                .Text = 부제, .SizePt = 지면.부제pt, .Align = "CENTER", .Color = "#3E5876"})
            Return doc
        End Function
        ''' <summary>
        ''' Builds a one-line cell. Appending "" turns a Nothing text into an empty line, and an
        ''' empty 배경 leaves the cell background unset rather than setting it to an empty colour.
        ''' </summary>
        Private Shared Function 칸(텍스트 As String, pt As Single, Optional 색 As String = "#000000",
                                    Optional 배경 As String = "", Optional bold As Boolean = False, Optional 정렬 As String = "CENTER") As Hwpx표칸
            Dim c As New Hwpx표칸() With {.테두리색 = "#9FB0C6"}
            If 배경 <> "" Then c.배경 = 배경
            c.가로정렬 = 정렬
            c.줄들.Add(New Hwpx칸줄() With {.Text = 텍스트 & "", .SizePt = pt, .Bold = bold, .Color = 색})
            Return c
        End Function
        ''' <summary>
        ''' Header style shared by every table: bold dark text on a light blue fill, always centred.
        ''' </summary>
        Private Shared Function 머리칸(텍스트 As String, 지면 As EduDocStyle.지면규격) As Hwpx표칸
            Return 칸(텍스트, 지면.머리pt, "#1F3864", "#D9E2F3", True, "CENTER")
        End Function
        ''' <summary>
        ''' The leading column takes whatever body width the 2600-wide stamp columns leave. Example:
        ''' 본문폭 48000 with 3 names gives 48000 − 7800 = 40200. It is clamped to 0 when the names
        ''' need more than the body width.
        ''' </summary>
        Private Shared Function 결재표(이름들 As String(), 지면 As EduDocStyle.지면규격) As Hwpx표
            Dim n = 이름들.Length
            Dim 도장 = 2600
            Dim 앞폭 = 지면.본문폭 - 도장 * n
            ' VB arrays take an upper bound, so 열폭(n) holds n + 1 widths: the leading column plus
            ' one per name.
            Dim 열폭(n) As Integer
            열폭(0) = Math.Max(0, 앞폭)
            For i = 1 To n : 열폭(i) = 도장 : Next
            Dim t As New Hwpx표() With {.열폭 = 열폭, .바깥테두리색 = 지면.바깥테두리}
            Dim 머리 As New Hwpx표줄() With {.높이 = 900}
            Dim 본문 As New Hwpx표줄() With {.높이 = 2100}
            Dim 빈 As New Hwpx표칸() With {.테두리없음 = True}
            빈.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 6}) : 머리.칸들.Add(빈)
            Dim 빈2 As New Hwpx표칸() With {.테두리없음 = True}
            빈2.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 6}) : 본문.칸들.Add(빈2)
            For Each 이름 As String In 이름들
                머리.칸들.Add(칸(이름, 지면.머리pt, "#1F3864", "#D9E2F3", True, "CENTER"))
                Dim c As New Hwpx표칸() With {.테두리색 = "#9FB0C6", .가로정렬 = "CENTER"}
                ' The body cell under each name is left empty at body size, leaving blank space
                ' for a stamp or signature.
                c.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 지면.본문pt})
                본문.칸들.Add(c)
            Next
            t.줄들.Add(머리) : t.줄들.Add(본문)
            Return t
        End Function
        ''' <summary>
        ''' Groups the lessons that have a subject name by DayIndex, in ascending day order, with
        ''' each day's lessons sorted by Period. A day whose lessons all have blank subjects is
        ''' dropped. Every group holds at least one lesson, which is why 수업들(0) cannot fail.
        ''' </summary>
        Private Shared Function 요일묶음(d As Modules.Weekly.WeeklyPlanData) As List(Of Tuple(Of String, List(Of Modules.Weekly.PeriodLesson)))
            Dim 묶음 As New List(Of Tuple(Of String, List(Of Modules.Weekly.PeriodLesson)))
            Dim 이름 = New String() {"월", "화", "수", "목", "금", "토"}
            For Each 날 In d.Lessons.Where(Function(l) (l.SubjectName & "").Trim() <> "") _
                                    .Select(Function(l) l.DayIndex).Distinct().OrderBy(Function(x) x)
                Dim 수업들 = d.Lessons.Where(Function(l) l.DayIndex = 날 AndAlso
                                  (l.SubjectName & "").Trim() <> "") _
                                  .OrderBy(Function(l) l.Period).ToList()
                Dim 요일명 = (수업들(0).DayName & "").Trim()
                ' When the first lesson has no DayName, index 0 to 5 maps into the fallback array.
                ' Any other index leaves the label empty.
                If 요일명 = "" AndAlso 날 >= 0 AndAlso 날 < 이름.Length Then 요일명 = 이름(날)
                묶음.Add(Tuple.Create(요일명, 수업들))
            Next
            Return 묶음
        End Function
        ''' <summary>
        ''' Splits the body width by the given shares. The product uses Long so large widths cannot
        ''' overflow, and integer division truncates. The last column takes the remainder, so the
        ''' widths add up to 본문폭 exactly. Example: 본문폭 10001 with {8, 10, 82} gives 800, 1000 and
        ''' 8201. A single share gets the whole width.
        ''' </summary>
        Private Shared Function 열폭나눔(지면 As EduDocStyle.지면규격, 몫들 As Integer()) As Integer()
            Dim 합 = 몫들.Sum()
            Dim 폭 As Integer() = New Integer(몫들.Length - 1) {}
            Dim 누적 As Integer = 0
            For i = 0 To 몫들.Length - 2
                폭(i) = CInt(CLng(지면.본문폭) * 몫들(i) \ 합)
                누적 += 폭(i)
            Next
            폭(몫들.Length - 1) = 지면.본문폭 - 누적
            Return 폭
        End Function
        Private Shared Function 글색(l As Modules.Weekly.PeriodLesson) As String
            Dim tg = (l.Tag & "").Trim().ToLowerInvariant()
            ' The holiday check comes first, so a holiday tag wins over IsFixed. Tags are trimmed
            ' and lower-cased, so "Holiday" and "HOLIDAY" also match.
            If 공휴태그냐(tg) Then Return 빨강
            If 행사태그냐(tg) OrElse tg = "고" OrElse tg = "fixed" OrElse l.IsFixed Then Return 파랑
            Return "#000000"
        End Function
        Private Shared Function 공휴태그냐(tg As String) As Boolean
            Return tg = "공" OrElse tg.StartsWith("공휴") OrElse tg = "holiday"
        End Function
        Private Shared Function 행사태그냐(tg As String) As Boolean
            Return tg = "행" OrElse tg = "event" OrElse tg.StartsWith("행사")
        End Function
        ''' <summary>
        ''' A day becomes a single message row only when its first lesson carries a holiday or event
        ''' tag and every lesson has exactly the same normalised tag. Subjects are concatenated with
        ''' no separator. Example: tags "공" and "공휴" are both holiday tags but differ, so the result
        ''' is "" and the day renders as normal rows.
        ''' </summary>
        Private Shared Function 휴일글(수업들 As List(Of Modules.Weekly.PeriodLesson)) As String
            If 수업들 Is Nothing OrElse 수업들.Count = 0 Then Return ""
            Dim tg = (수업들(0).Tag & "").Trim().ToLowerInvariant()
            If Not 공휴태그냐(tg) AndAlso Not 행사태그냐(tg) Then Return ""
            If Not 수업들.All(Function(l) (l.Tag & "").Trim().ToLowerInvariant() = tg) Then Return ""
            Return String.Concat(수업들.Select(Function(l) (l.SubjectName & "").Trim()))
        End Function
        Private Shared Function 휴일색(수업들 As List(Of Modules.Weekly.PeriodLesson)) As String
            ' Called only after 휴일글 returned text, so the list is known to be non-empty here.
            Dim tg = (수업들(0).Tag & "").Trim().ToLowerInvariant()
            Return If(행사태그냐(tg), 파랑, 빨강)
        End Function
        ''' <summary>
        ''' Folds line breaks into spaces. Text longer than n keeps n − 1 characters plus "…", so
        ''' the result is exactly n long. Example: n = 16 and a 20-character string give 15
        ''' characters and the ellipsis.
        ''' </summary>
        Private Shared Function 줄임(s As String, n As Integer) As String
            s = (s & "").Trim().Replace(vbCrLf, " ").Replace(vbLf, " ")
            Return If(s.Length <= n, s, s.Substring(0, n - 1) & "…")
        End Function
        ''' <summary>
        ''' Adds nothing when the notice has no non-blank line. 큰글 raises the text by 1pt.
        ''' </summary>
        Private Shared Sub 알림상자(문서 As Hwpx문서, opt As 설정, 지면 As EduDocStyle.지면규격,
                                   Optional 제목 As String = "알려드립니다", Optional 큰글 As Boolean = False)
            Dim 알림들 = (opt.알림 & "").Replace(vbCrLf, vbLf).Split(ChrW(10)).Where(Function(x) x.Trim() <> "").ToList()
            If 알림들.Count = 0 Then Return
            문서.블록들.Add(New Hwpx문단() With {.Text = "", .SizePt = 3})
            Dim 알림 As New Hwpx표() With {.열폭 = {지면.본문폭}, .바깥테두리색 = 지면.바깥테두리}
            Dim 머리 As New Hwpx표줄() With {.머리행 = True, .높이 = 1000}
            머리.칸들.Add(머리칸(제목, 지면)) : 알림.줄들.Add(머리)
            ' Row height grows 1300 per line with a floor of 1600. Example: 3 lines give 3900 and
            ' 1 line gives 1600. Build세로줄표 and Build달력 repeat these figures and the 1000 header in
            ' their height estimates, so change them together.
            Dim 본문 As New Hwpx표줄() With {.높이 = Math.Max(1600, 알림들.Count * 1300)}
            Dim 내용 As New Hwpx표칸() With {.테두리색 = "#9FB0C6", .가로정렬 = "LEFT"}
            For Each x In 알림들
                내용.줄들.Add(New Hwpx칸줄() With {.Text = "· " & x.Trim(),
                              .SizePt = If(큰글, 지면.본문pt + 1.0!, 지면.본문pt)})
            Next
            본문.칸들.Add(내용) : 알림.줄들.Add(본문)
            문서.블록들.Add(알림)
        End Sub

        Private Shared Function Build표준(d As Modules.Weekly.WeeklyPlanData, opt As 설정, 지면 As EduDocStyle.지면규격) As Hwpx문서
            Return Build세로줄표(d, opt, 지면, False)
        End Function
        Private Shared Function Build확장(d As Modules.Weekly.WeeklyPlanData, opt As 설정, 지면 As EduDocStyle.지면규격) As Hwpx문서
            Return Build세로줄표(d, opt, 지면, True)
        End Function
        ''' <summary>
        ''' Lays out one row per lesson. In the standard layout there are 5 columns and in 확장 there
        ''' are 7, and every row must fill exactly that many counting spanned cells. The day cell
        ''' and the last column span all rows of a day, so later rows of that day add one cell fewer
        ''' at each end.
        ''' </summary>
        Private Shared Function Build세로줄표(d As Modules.Weekly.WeeklyPlanData,
                                              opt As 설정, 지면 As EduDocStyle.지면규격, 확장 As Boolean) As Hwpx문서
            Dim doc = 새문서("", opt, 지면)
            Dim 묶음 = 요일묶음(d)
            Dim 수업칸수 = 묶음.Sum(Function(x) x.Item2.Count)
            Dim 머리들 As String(), 머리폭 As Integer()
            If 확장 Then
                머리들 = {"요일", "교시", "과목", "단 원 명", "학 습 내 용", "차시", "준비물"}
                머리폭 = {8, 5, 9, 20, 34, 6, 18}
            Else
                머리들 = {"요일", "교시", "과목", "학 습 내 용", "준비물·알림"}
                머리폭 = {9, 5, 11, 50, 25}
            End If
            Dim t As New Hwpx표() With {.열폭 = 열폭나눔(지면, 머리폭), .바깥테두리색 = 지면.바깥테두리}
            Dim 머리 As New Hwpx표줄() With {.머리행 = True, .높이 = 1100}
            For Each h In 머리들 : 머리.칸들.Add(머리칸(h, 지면)) : Next
            t.줄들.Add(머리)

            ' Repeats 알림상자's height rule so the page budget can reserve room for the notice box
            ' before it is built.
            Dim 알림수 = (opt.알림 & "").Replace(vbCrLf, vbLf).Split(ChrW(10)).Count(Function(x) x.Trim() <> "")
            Dim 알림높이 = If(알림수 > 0, 1000 + Math.Max(1600, 알림수 * 1300), 0)
            Dim 아래높이 = 아래블록높이(opt)
            ' The 1100 passed here matches the header row height, and the second argument is the
            ' estimated height of the notice box plus the lower blocks.
            Dim 몸통 = HaksaDocCommon.몸통예산(지면, 1100, 알림높이 + 아래높이, 900, 4050)
            ' Max(1, …) keeps the division below from dividing by zero.
            Dim 교시합 = Math.Max(1, 수업칸수)
            ' Spreads what is left after subtracting 6200 over all lesson rows, with 750 and 2000
            ' as the limits given to Clamp. Example: a budget of 60000 and 20 lessons give 53800 \
            ' 20 = 2690, which is above the 2000 limit.
            Dim 교시줄높이 = HaksaDocCommon.Clamp((몸통 - 6200) \ 교시합, 750, 2000)

            For Each 묶음줄 In 묶음
                Dim 휴 = 휴일글(묶음줄.Item2)
                ' A holiday or event day shows one row. The layout places blank period, subject
                ' and other cells around the message, giving 5 cells in the standard layout and 7
                ' in 확장, so no spans are needed.
                If 휴 <> "" Then
                    Dim 휴줄 As New Hwpx표줄() With {.높이 = 교시줄높이}
                    Dim 요일칸 = 칸(묶음줄.Item1, 지면.본문pt, "#1F3864", "#EEF2F9", True, "CENTER")
                    요일칸.굵은변 = "T"
                    휴줄.칸들.Add(요일칸)
                    휴줄.칸들.Add(칸("", 지면.본문pt, "#000000", "", False, "CENTER"))
                    휴줄.칸들.Add(칸("", 지면.본문pt, "#000000", "", False, "CENTER"))
                    If 확장 Then
                        휴줄.칸들.Add(칸("", 지면.본문pt, "#000000", "", False, "CENTER"))
                        휴줄.칸들.Add(칸(휴, 지면.본문pt, 휴일색(묶음줄.Item2), "", True, "CENTER"))
                        휴줄.칸들.Add(칸("", 지면.본문pt, "#000000", "", False, "CENTER"))
                    Else
                        휴줄.칸들.Add(칸(휴, 지면.본문pt, 휴일색(묶음줄.Item2), "", True, "CENTER"))
                    End If
                    휴줄.칸들.Add(칸("", 지면.본문pt, "#000000", "", False, "CENTER"))
                    t.줄들.Add(휴줄)
                    Continue For
                End If
                ' Despite its name this holds the day's preparation text. For each lesson it joins
                ' the material (only when MaterialIsUser) and the Note with " · ", one line per
                ' lesson, and drops lessons with neither.
                Dim 차시 = String.Join(vbLf,
                    묶음줄.Item2.Select(Function(x) String.Join(" · ",
                        {If(x.MaterialIsUser, x.Material, ""), x.Note
                        }.Where(Function(y) (y & "").Trim() <> ""))
                    ).Where(Function(x) x.Trim() <> ""))
                Dim 첫줄 = True
                For Each l In 묶음줄.Item2
                    Dim 줄 As New Hwpx표줄() With {.높이 = 교시줄높이}
                    If 첫줄 Then
                        ' The label is built with a trailing line break, but its lines are then
                        ' cleared and replaced by a single bold line, so the cell shows only the
                        ' day name.
                        Dim 요일칸 = 칸(묶음줄.Item1 & vbLf, 지면.본문pt, "#1F3864", "#EEF2F9", True, "CENTER")
                        요일칸.줄들.Clear() : 요일칸.줄들.Add(New Hwpx칸줄() With {
                            .Text = 묶음줄.Item1, .SizePt = 지면.본문pt, .Bold = True, .Color = "#1F3864"})
                        요일칸.RowSpan = 묶음줄.Item2.Count : 요일칸.굵은변 = "T"
                        줄.칸들.Add(요일칸)
                    End If
                    줄.칸들.Add(칸(l.Period, 지면.본문pt, "#000000", "", False, "CENTER"))
                    줄.칸들.Add(칸(l.SubjectName, 지면.본문pt, 글색(l), "", False, "CENTER"))
                    If 확장 Then
                        줄.칸들.Add(칸(l.UnitName, 지면.본문pt, "#000000", "", False, "LEFT"))
                        줄.칸들.Add(칸(l.LearningContent, 지면.본문pt, 글색(l), "", False, "LEFT"))
                        줄.칸들.Add(칸(l.Chasi, 지면.본문pt - 0.5!, "#000000", "", False, "CENTER"))
                    Else
                        Dim 배움 = l.LearningContent
                        ' Trimming the characters " —" removes the separator when the content is
                        ' empty. Example: UnitName "분수" with no content gives "분수 — ", which trims
                        ' to "분수".
                        If (l.UnitName & "").Trim() <> "" Then 배움 = (l.UnitName & " — " & 배움).Trim(" —".ToCharArray())
                        줄.칸들.Add(칸(배움, 지면.본문pt, 글색(l), "", False, "LEFT"))
                    End If
                    If 첫줄 Then
                        ' Added only on a day's first row, with its RowSpan set to the day's
                        ' lesson count. Its lines come from the preparation text split on line
                        ' feeds.
                        Dim 준칸 As New Hwpx표칸() With {.테두리색 = "#9FB0C6", .가로정렬 = "LEFT"}
                        For Each 행 In 차시.Split(ChrW(10))
                            If 행.Trim() <> "" Then 준칸.줄들.Add(New Hwpx칸줄() With {.Text = 행.Trim(), .SizePt = 지면.본문pt - 0.5!})
                        Next
                        ' An empty line is added when there is no text, so the cell never has zero
                        ' lines.
                        If 준칸.줄들.Count = 0 Then 준칸.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 지면.본문pt - 0.5!})
                        준칸.RowSpan = 묶음줄.Item2.Count : 준칸.굵은변 = "T"
                        줄.칸들.Add(준칸)
                        첫줄 = False
                    End If
                    t.줄들.Add(줄)
                Next
            Next
            ' The order of table, notice box and lower blocks matches what the height estimate
            ' above reserved.
            doc.블록들.Add(t)
            알림상자(doc, opt, 지면)
            아래블록붙이기(doc, opt, 지면)
            Return doc
        End Function
        ''' <summary>
        ''' An estimate only: 3600 per 아래칸 row, 1400 plus 1200 per line for each 가정통신 entry, and
        ''' 1300 per 시수행 row. Blank lines count here even though rendering skips them. Example: two
        ''' 아래칸 rows plus one three-line notice give 7200 + 1400 + 3600 = 12200.
        ''' </summary>
        Private Shared Function 아래블록높이(opt As 설정) As Integer
            Dim h As Integer = 0
            If opt.아래칸 IsNot Nothing Then h += opt.아래칸.Count * 3600
            If opt.가정통신들 IsNot Nothing Then
                For Each g In opt.가정통신들
                    h += 1400 + (g & "").Split(ChrW(10)).Length * 1200
                Next
            End If
            If opt.시수행들 IsNot Nothing AndAlso opt.시수행들.Count > 0 Then
                h += opt.시수행들.Count * 1300
            End If
            Return h
        End Function
        ''' <summary>
        ''' Appends up to three optional tables, each with a 6000-wide left column. Row heights here
        ''' (1900, 1600, 900) differ from the figures 아래블록높이 estimates.
        ''' </summary>
        Private Shared Sub 아래블록붙이기(문서 As Hwpx문서, opt As 설정, 지면 As EduDocStyle.지면규격)
            Dim 왼 = 6000
            If opt.아래칸 IsNot Nothing AndAlso opt.아래칸.Count > 0 Then
                Dim t As New Hwpx표() With {.열폭 = {왼, 지면.본문폭 - 왼}, .바깥테두리색 = 지면.바깥테두리}
                For Each 칸2 In opt.아래칸
                    Dim 줄 As New Hwpx표줄() With {.높이 = 1900}
                    줄.칸들.Add(칸(칸2.Item1, 지면.머리pt, "#1F3864", "#D9E2F3", True, "CENTER"))
                    Dim 내 As New Hwpx표칸() With {.테두리색 = "#9FB0C6", .가로정렬 = "LEFT"}
                    For Each 행 In (칸2.Item2 & "").Replace(vbCrLf, vbLf).Split(ChrW(10))
                        If 행.Trim() <> "" Then 내.줄들.Add(New Hwpx칸줄() With {.Text = 행.Trim(), .SizePt = 지면.본문pt - 0.5!})
                    Next
                    If 내.줄들.Count = 0 Then 내.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 지면.본문pt - 0.5!})
                    줄.칸들.Add(내) : t.줄들.Add(줄)
                Next
                문서.블록들.Add(t)
            End If
            If opt.가정통신들 IsNot Nothing AndAlso opt.가정통신들.Count > 0 Then
                Dim t As New Hwpx표() With {.열폭 = {왼, 지면.본문폭 - 왼}, .바깥테두리색 = 지면.바깥테두리}
                For i = 0 To opt.가정통신들.Count - 1
                    Dim 줄 As New Hwpx표줄() With {.높이 = 1600}
                    ' The "가정통신" header is added only on the first row and spans every entry's
                    ' row, so later rows carry just their content cell.
                    If i = 0 Then
                        Dim 머 = 칸("가정통신", 지면.머리pt, "#1F3864", "#D9E2F3", True, "CENTER")
                        머.RowSpan = opt.가정통신들.Count : 줄.칸들.Add(머)
                    End If
                    Dim 내용 As New Hwpx표칸() With {.테두리색 = "#9FB0C6", .가로정렬 = "LEFT"}
                    For Each 행 In (opt.가정통신들(i) & "").Replace(vbCrLf, vbLf).Split(ChrW(10))
                        If 행.Trim() <> "" Then 내용.줄들.Add(New Hwpx칸줄() With {.Text = 행.Trim(), .SizePt = 지면.본문pt - 0.5!})
                    Next
                    If 내용.줄들.Count = 0 Then 내용.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 지면.본문pt - 0.5!})
                    줄.칸들.Add(내용) : t.줄들.Add(줄)
                Next
                문서.블록들.Add(t)
            End If
            If opt.시수행들 IsNot Nothing AndAlso opt.시수행들.Count > 0 Then
                ' The column count is the longest row. Example: 본문폭 48000 and 4 columns give 나머지 =
                ' 42000 \ 3 = 14000, so the widths are 6000, 14000, 14000 and 14000. The last
                ' column takes any division remainder.
                Dim 열수 = opt.시수행들.Max(Function(rw) rw.Length)
                If 열수 >= 2 Then
                    Dim 나머지 As Integer = (지면.본문폭 - 왼) \ (열수 - 1)
                    Dim 폭(열수 - 1) As Integer : 폭(0) = 왼
                    For i = 1 To 열수 - 2 : 폭(i) = 나머지 : Next
                    폭(열수 - 1) = 지면.본문폭 - 왼 - 나머지 * (열수 - 2)
                    Dim t As New Hwpx표() With {.열폭 = 폭, .바깥테두리색 = 지면.바깥테두리}
                    For i = 0 To opt.시수행들.Count - 1
                        Dim rw = opt.시수행들(i)
                        Dim 줄 As New Hwpx표줄() With {.높이 = 900}
                        For c = 0 To 열수 - 1
                            Dim v = If(c < rw.Length, rw(c), "")
                            ' Every cell of the first row and first column is bolded and shaded as
                            ' a header.
                            Dim 굵 = (i = 0 OrElse c = 0)
                            줄.칸들.Add(칸(v, 지면.본문pt - 0.5!,
                                       If(굵, "#1F3864", "#000000"), If(굵, "#D9E2F3", ""), 굵, "CENTER"))
                        Next
                        t.줄들.Add(줄)
                    Next
                    문서.블록들.Add(t)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Parent-oriented layout. Notices come first under a different heading in larger text,
        ''' followed by a period-by-day grid of subject names, then a per-subject summary table with
        ''' two subjects per row. No lower blocks are added.
        ''' </summary>
        Private Shared Function Build학부모(d As Modules.Weekly.WeeklyPlanData, opt As 설정, 지면 As EduDocStyle.지면규격) As Hwpx문서
            Dim doc = 새문서("", opt, 지면)
            알림상자(doc, opt, 지면, "꼭 확인해 주세요", True)
            Dim 묶음 = 요일묶음(d)
            ' The row count is the highest Period among named lessons, at least 1. DefaultIfEmpty
            ' keeps Max from failing on an empty sequence. Periods that no day uses still get a
            ' blank row, and periods at or below zero get no row.
            Dim 교시수 = Math.Max(1, d.Lessons.Where(Function(l) (l.SubjectName & "").Trim() <> "") _
                                        .Select(Function(l) l.Period).DefaultIfEmpty(1).Max())
            doc.블록들.Add(New Hwpx문단() With {.Text = "", .SizePt = 4})
            doc.블록들.Add(New Hwpx문단() With {.Text = "이번 주 시간표",
                                          .SizePt = 지면.부제pt + 0.5!, .Bold = True, .Color = "#1F3864"})
            ' Holds 묶음.Count + 1 shares: 8 for the period column and 23 for each day. Example: 5
            ' days give shares adding up to 123.
            Dim 폭(묶음.Count) As Integer
            폭(0) = 8 : For i = 1 To 묶음.Count : 폭(i) = 23 : Next
            Dim t As New Hwpx표() With {.열폭 = 열폭나눔(지면, 폭), .바깥테두리색 = 지면.바깥테두리}
            Dim 머리 As New Hwpx표줄() With {.머리행 = True, .높이 = 1000}
            머리.칸들.Add(머리칸("", 지면))
            For Each 묶음줄 In 묶음 : 머리.칸들.Add(머리칸(묶음줄.Item1, 지면)) : Next
            t.줄들.Add(머리)
            For 교 = 1 To 교시수
                Dim 줄 As New Hwpx표줄() With {.높이 = 1000}
                줄.칸들.Add(칸(교, 지면.본문pt, "#1F3864", "#EEF2F9", True, "CENTER"))
                For Each 묶음줄 In 묶음
                    Dim 수업들 = 묶음줄.Item2
                    ' If a day has two lessons with the same period, only the first one in sorted
                    ' order is shown.
                    Dim 수업 = 수업들.FirstOrDefault(Function(l) l.Period = 교)
                    줄.칸들.Add(칸(If(수업 Is Nothing, "", 수업.SubjectName),
                                   지면.본문pt, If(수업 Is Nothing, "#000000", 글색(수업)), "", False, "CENTER"))
                Next
                t.줄들.Add(줄)
            Next
            doc.블록들.Add(t)
            Dim 배움칸 As New List(Of Tuple(Of String, String))
            ' Lessons with holiday or event tags are excluded, and lessons are grouped by trimmed
            ' subject name in order of first appearance. Only the first lesson with a unit or
            ' content represents each subject: the unit name is preferred, and otherwise the
            ' content shortened to 30 characters.
            For Each g In d.Lessons.Where(Function(l) (l.SubjectName & "").Trim() <> "" AndAlso
                              Not 공휴태그냐((l.Tag & "").Trim().ToLowerInvariant()) AndAlso
                              Not 행사태그냐((l.Tag & "").Trim().ToLowerInvariant())) _
                          .GroupBy(Function(l) l.SubjectName.Trim())
                Dim 대표 = g.FirstOrDefault(Function(x) (x.UnitName & "").Trim() <> "" OrElse
                                                         (x.LearningContent & "").Trim() <> "")
                If 대표 Is Nothing Then Continue For
                Dim 단원 = If((대표.UnitName & "").Trim() <> "", 대표.UnitName.Trim(),
                              줄임(대표.LearningContent, 30))
                배움칸.Add(Tuple.Create(g.Key, 단원))
            Next
            If 배움칸.Count > 0 Then
                doc.블록들.Add(New Hwpx문단() With {.Text = "", .SizePt = 4})
                doc.블록들.Add(New Hwpx문단() With {.Text = "이번 주 배우는 것 한눈에",
                                              .SizePt = 지면.부제pt + 0.5!, .Bold = True, .Color = "#1F3864"})
                Dim 배움표 As New Hwpx표() With {.열폭 = 열폭나눔(지면, {10, 40, 10, 40}), .바깥테두리색 = 지면.바깥테두리}
                ' Two subjects per row. When the count is odd, the last row is padded with two
                ' blank cells so every row has four cells.
                For i = 0 To 배움칸.Count - 1 Step 2
                    Dim 줄 As New Hwpx표줄() With {.높이 = 950}
                    줄.칸들.Add(머리칸(배움칸(i).Item1, 지면))
                    줄.칸들.Add(칸(배움칸(i).Item2, 지면.본문pt, "#000000", "", False, "LEFT"))
                    If i + 1 < 배움칸.Count Then
                        줄.칸들.Add(머리칸(배움칸(i + 1).Item1, 지면))
                        줄.칸들.Add(칸(배움칸(i + 1).Item2, 지면.본문pt, "#000000", "", False, "LEFT"))
                    Else
                        줄.칸들.Add(칸("", 지면.본문pt, "#000000", "", False, "CENTER"))
                        줄.칸들.Add(칸("", 지면.본문pt, "#000000", "", False, "CENTER"))
                    End If
                    배움표.줄들.Add(줄)
                Next
                doc.블록들.Add(배움표)
            End If
            Return doc
        End Function

        ''' <summary>
        ''' Calendar grid of periods by days. Each cell shows the bold subject and a line of at most
        ''' 16 characters taken from the content, or the unit when the content is blank. A final row
        ''' lists each day's user-supplied materials, and the notice box follows the table.
        ''' </summary>
        Private Shared Function Build달력(d As Modules.Weekly.WeeklyPlanData, opt As 설정, 지면 As EduDocStyle.지면규격) As Hwpx문서
            Dim doc = 새문서("", opt, 지면)
            Dim 묶음 = 요일묶음(d)
            Dim 교시수 = Math.Max(1, d.Lessons.Where(Function(l) (l.SubjectName & "").Trim() <> "") _
                                        .Select(Function(l) l.Period).DefaultIfEmpty(1).Max())
            Dim 폭(묶음.Count) As Integer
            폭(0) = 6 : For i = 1 To 묶음.Count : 폭(i) = 24 : Next
            Dim t As New Hwpx표() With {.열폭 = 열폭나눔(지면, 폭), .바깥테두리색 = 지면.바깥테두리}
            Dim 머리 As New Hwpx표줄() With {.머리행 = True, .높이 = 1000}
            머리.칸들.Add(머리칸("", 지면))
            For Each 묶음줄 In 묶음 : 머리.칸들.Add(머리칸(묶음줄.Item1, 지면)) : Next
            t.줄들.Add(머리)
            Dim 알림수 = (opt.알림 & "").Replace(vbCrLf, vbLf).Split(ChrW(10)).Count(Function(x) x.Trim() <> "")
            ' 1200 reserves the materials row, and the rest repeats 알림상자's height rule when there
            ' are notices.
            Dim 알림높이 = 1200 + If(알림수 > 0, 1000 + Math.Max(1600, 알림수 * 1300), 0)
            Dim 몸통 = HaksaDocCommon.몸통예산(지면, 1000, 알림높이, 900, 4050)
            ' Rows get the budget less 5200, divided by the period count, with 1400 and 3000 as
            ' the limits given to Clamp.
            Dim 교시줄높이 = HaksaDocCommon.Clamp((몸통 - 5200) \ 교시수, 1400, 3000)
            For 교 = 1 To 교시수
                Dim 줄 As New Hwpx표줄() With {.높이 = 교시줄높이}
                줄.칸들.Add(칸(교, 지면.본문pt, "#1F3864", "#EEF2F9", True, "CENTER"))
                For Each 묶음줄 In 묶음
                    Dim 수업들 = 묶음줄.Item2
                    Dim 수업 = 수업들.FirstOrDefault(Function(l) l.Period = 교)
                    Dim 칸c As New Hwpx표칸() With {.테두리색 = "#9FB0C6", .가로정렬 = "LEFT"}
                    If 수업 IsNot Nothing Then
                        칸c.줄들.Add(New Hwpx칸줄() With {.Text = 수업.SubjectName, .SizePt = 지면.본문pt,
                                              .Bold = True, .Color = 글색(수업)})
                        Dim 차시 = 줄임(If((수업.LearningContent & "").Trim() <> "",
                                             수업.LearningContent, 수업.UnitName), 16)
                        If 차시 <> "" Then 칸c.줄들.Add(New Hwpx칸줄() With {.Text = 차시,
                                                  .SizePt = 지면.본문pt - 1.0!, .Color = "#555555"})
                    Else
                        칸c.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 지면.본문pt})
                    End If
                    줄.칸들.Add(칸c)
                Next
                t.줄들.Add(줄)
            Next
            Dim 준 As New Hwpx표줄() With {.높이 = 1200}
            준.칸들.Add(머리칸("", 지면))
            For Each 묶음줄 In 묶음
                ' Only materials flagged MaterialIsUser are listed, with blanks and duplicates
                ' removed, joined with " · ".
                Dim 준비 = String.Join(" · ",
                      묶음줄.Item2.Select(Function(l) If(l.MaterialIsUser, (l.Material & "").Trim(), "")) _
                             .Where(Function(x) x <> "").Distinct())
                준.칸들.Add(칸(준비, 지면.본문pt - 1.0!, "#000000", "", False, "LEFT"))
            Next
            t.줄들.Add(준)
            doc.블록들.Add(t)
            알림상자(doc, opt, 지면)
            Return doc
        End Function

        ''' <summary>
        ''' Notice-book layout: each normal day gets three rows, 배움, 준비물 and 알림, under a day cell
        ''' spanning all three, while a holiday or event day gets one message row. The header row
        ''' has three empty header cells.
        ''' </summary>
        Private Shared Function Build알림장(d As Modules.Weekly.WeeklyPlanData, opt As 설정, 지면 As EduDocStyle.지면규격) As Hwpx문서
            Dim doc = 새문서("", opt, 지면)
            Dim 묶음 = 요일묶음(d)
            Dim t As New Hwpx표() With {.열폭 = 열폭나눔(지면, {8, 10, 82}), .바깥테두리색 = 지면.바깥테두리}
            Dim 머리 As New Hwpx표줄() With {.머리행 = True, .높이 = 1000}
            머리.칸들.Add(머리칸("", 지면)) : 머리.칸들.Add(머리칸("", 지면)) : 머리.칸들.Add(머리칸("", 지면))
            t.줄들.Add(머리)
            Dim 몸통 = HaksaDocCommon.몸통예산(지면, 1000, 0, 900, 4050)
            ' The budget is divided as if every day took three rows, including single-row
            ' holidays, with 800 and 1600 as the limits given to Clamp.
            Dim 줄높이 = HaksaDocCommon.Clamp((몸통 - 5200) \ Math.Max(1, 묶음.Count * 3), 800, 1600)
            For Each 묶음줄 In 묶음
                Dim 휴 = 휴일글(묶음줄.Item2)
                If 휴 <> "" Then
                    Dim 줄 As New Hwpx표줄() With {.높이 = 줄높이}
                    Dim 머 = 칸(묶음줄.Item1, 지면.본문pt, "#1F3864", "#EEF2F9", True, "CENTER")
                    머.굵은변 = "T"
                    줄.칸들.Add(머) : 줄.칸들.Add(머리칸("", 지면))
                    줄.칸들.Add(칸(휴, 지면.본문pt, 휴일색(묶음줄.Item2), "", True, "LEFT"))
                    t.줄들.Add(줄)
                    Continue For
                End If
                ' Each entry is the subject plus a 14-character summary in parentheses. Distinct
                ' removes repeated periods, so two identical "수학(분수)" periods appear once.
                Dim 배움 = String.Join(" · ",
                     묶음줄.Item2.Select(Function(l)
                                           Dim 요약 = 줄임(If((l.LearningContent & "").Trim() <> "",
                                                             l.LearningContent, l.UnitName), 14)
                                           Return l.SubjectName & If(요약 = "", "", "(" & 요약 & ")")
                                       End Function) _
                            .Distinct())
                Dim 준비 = String.Join(" · ",
                     묶음줄.Item2.Select(Function(l) If(l.MaterialIsUser, (l.Material & "").Trim(), "")) _
                            .Where(Function(x) x <> "").Distinct())
                ' Trimmed, non-blank notes of the day's lessons, with duplicates removed.
                Dim 알림 = String.Join(" · ",
                     묶음줄.Item2.Select(Function(l) (l.Note & "").Trim()) _
                            .Where(Function(x) x <> "").Distinct())
                Dim 여러줄 = New Tuple(Of String, String)() {
                    Tuple.Create("배움", 배움), Tuple.Create("준비물", 준비), Tuple.Create("알림", 알림)}
                Dim 첫줄 = True
                For Each r In 여러줄
                    Dim 줄 As New Hwpx표줄() With {.높이 = 줄높이}
                    ' The day cell spans the three rows and is added only on the first, so the
                    ' second and third rows carry just the label and text cells.
                    If 첫줄 Then
                        Dim 요일칸 = 칸(묶음줄.Item1, 지면.본문pt, "#1F3864", "#EEF2F9", True, "CENTER")
                        요일칸.RowSpan = 3 : 요일칸.굵은변 = "T" : 줄.칸들.Add(요일칸)
                        첫줄 = False
                    End If
                    줄.칸들.Add(머리칸(r.Item1, 지면))
                    줄.칸들.Add(칸(r.Item2, 지면.본문pt, "#000000", "", False, "LEFT"))
                    t.줄들.Add(줄)
                Next
            Next
            doc.블록들.Add(t)
            알림상자(doc, opt, 지면)
            Return doc
        End Function
    End Class
End Namespace

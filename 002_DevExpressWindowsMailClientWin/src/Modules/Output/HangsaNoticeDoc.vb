' Appends an event schedule to a document model as paragraph and table blocks, in one of six
' layouts chosen by a string key. Append is the only public entry. It normalizes the key, drops
' unnamed events, sorts the rest by date, and adds a page-break paragraph if the document already
' has blocks. It then writes a header (a small table for "letter", or school, title and symbol
' legend otherwise), passes control to one drawing routine, and closes with a fixed notice
' paragraph. The routines share P for paragraphs, 등분 and 비율분 for column widths, and the symbol,
' colour and label helpers, in which participation always outranks the school-wide flag.
Option Strict On
Option Explicit On

Imports DevExpress.WindowsMailClient.Win.Modules.Output.HangsaNoticeHtml

Namespace Modules.Output

    ''' <summary>
    ''' 행사 안내를 여섯 가지 모양으로 HWP 문서에 그린다.
    ''' </summary>
    Public NotInheritable Class HangsaNoticeDoc

        ''' <summary>
        ''' Every table's column widths are derived from this total, so all tables span the same
        ''' width; both 등분 and 비율분 return widths that sum exactly to it.
        ''' </summary>
        Private Const 본문폭 As Integer = 42520
        Private Const 남색 As String = "#22406E"   '학교 전체 띠
        Private Const 진글 As String = "#1F2A3A"   '본문
        Private Const 본글 As String = "#33414F"   '표
        Private Const 파랑 As String = "#22578F"   '학교 전체 기호
        Private Const 초록 As String = "#1D6B45"   '우리 학년 기호
        Private Const 금색 As String = "#B8860B"   '참여 기호
        Private Const 참여글 As String = "#8A6216"   '★ 행사 글자
        Private Const 회색 As String = "#7A8794"   '보조 글자
        Private Const 연회색 As String = "#8B98A6"
        Private Const 연선 As String = "#E7EDF3"   '표 가느다란 선

        ''' <summary>
        ''' Indexed with CInt(DayOfWeek), where Sunday is 0, so the order must start with 일; the
        ''' calendar header loop relies on the same order.
        ''' </summary>
        Private Shared ReadOnly 요일글() As String = New String() {"일", "월", "화", "수", "목", "금", "토"}

        ''' <summary>
        ''' Private constructor: the class has only shared members and is never instantiated.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Argument order is text, point size, bold, colour, alignment.
        ''' </summary>
        Private Shared Function P(ByVal t As String, ByVal s As Single, ByVal b As Boolean,
                           ByVal c As String, ByVal a As String) As Hwpx문단
            Return New Hwpx문단() With {.Text = t, .SizePt = s, .Bold = b, .Color = c, .Align = a}
        End Function

        ''' <summary>
        ''' Integer division leaves a remainder that goes one unit each to the leading columns. For
        ''' n = 7: 42520 \ 7 = 6074 and rest = 2, so columns 0 and 1 get 6075 and the other five get
        ''' 6074, which sums to 42520. n must be at least 1, because n = 0 divides by zero.
        ''' </summary>
        Private Shared Function 등분(ByVal n As Integer) As Integer()
            Dim r(n - 1) As Integer
            Dim [each] As Integer = 본문폭 \ n
            Dim rest As Integer = 본문폭 - [each] * n
            Dim i As Integer
            For i = 0 To n - 1
                r(i) = [each] + If(i < rest, 1, 0)   '나머지 1씩 골고루
            Next
            Return r
        End Function

        ''' <summary>
        ''' Every width except the last is rounded with CInt, which rounds halves to even, and the
        ''' last takes whatever is left so the total is exact. For (0.75, 0.25, 3) the total is 4:
        ''' 7972.5 becomes 7972, 2657.5 becomes 2658, and the last is 42520 − 10630 = 31890. Needs
        ''' at least one ratio and a non-zero sum.
        ''' </summary>
        Private Shared Function 비율분(ByVal ParamArray r() As Double) As Integer()
            Dim total As Double = r.Sum()
            Dim w(r.Length - 1) As Integer
            Dim used As Integer = 0
            Dim i As Integer
            For i = 0 To r.Length - 2
                w(i) = CInt(본문폭 * r(i) / total)
                used += w(i)
            Next
            w(r.Length - 1) = 본문폭 - used
            Return w
        End Function

        ''' <summary>
        ''' Participation is checked first, so an event that is both participation and school-wide
        ''' shows ★; 기호색 uses the same order.
        ''' </summary>
        Private Shared Function 기호글(ByVal e As 행사) As String
            Return If(e.참여, "★", If(e.학교냐, "■", "●"))
        End Function

        Private Shared Function 기호색(ByVal e As 행사) As String
            Return If(e.참여, 금색, If(e.학교냐, 파랑, 초록))
        End Function

        ''' <summary>
        ''' A null or blank target gives the name alone; otherwise the result is "name (target)"
        ''' with the target trimmed, so " 전교생 " becomes "(전교생)".
        ''' </summary>
        Private Shared Function 이름대상(ByVal e As 행사) As String
            Return If((If(e.대상, "")).Trim() = "", e.이름, e.이름 & " (" & e.대상.Trim() & ")")
        End Function

        ''' <summary>
        ''' 설정된 디자인으로 행사 목록을 문서 끝에 더한다(기존 내용 뒤에 붙고, 새 내용은 다음 쪽에서 시작).
        ''' </summary>
        Public Shared Sub Append(ByVal 문서 As Hwpx문서, ByVal 행사들 As List(Of 행사),
                          ByVal 디자인 As String, ByVal 학교 As String, ByVal 학년도 As String,
                          ByVal 제목 As String, ByVal 학년 As Integer, ByVal 학년쓰나 As Boolean,
                          ByVal 보호자칸 As Boolean)
            ' A null design falls back to "join". Trimming and lower-casing make " CAL " pick the
            ' calendar. Every value other than the five listed, including "join" itself, reaches
            ' the Case Else branch below.
            Dim 모양 As String = If(디자인, "join").Trim().ToLowerInvariant()
            ' 모르는 모양은 기본 모양으로 돌린다
            If 모양 <> "mcard" AndAlso 모양 <> "cal" AndAlso 모양 <> "two" AndAlso _
               모양 <> "letter" AndAlso 모양 <> "plain" Then 모양 = "join"

            '이름 없는 행사는 빼고, 날짜순으로 줄 세운다
            Dim src = (If(행사들, New List(Of 행사))) _
                        .Where(Function(x) x IsNot Nothing AndAlso (If(x.이름, "")).Trim() <> "") _
                        .OrderBy(Function(x) x.날짜).ThenBy(Function(x) If(x.학교냐, 0, 1)).ToList()
            ' Events are kept only if they are non-null and have a non-blank name. Events on the
            ' same date put school-wide (key 0) before grade events (key 1). If none survive, the
            ' method returns before touching the document, so no page break, header or closing
            ' notice is added.
            If src.Count = 0 Then Return

            '이전 내용 끝에 붙인다 — 앞 내용 뒤에 빈 줄을 넣고, 새 표는 다음 쪽에서 시작한다
            If 문서.블록들.Count > 0 Then 문서.블록들.Add(New Hwpx문단() With {.Text = "", .SizePt = 2, .PageBreak = True})

            ' The page-break paragraph above is only added when the document already has blocks,
            ' so an empty document starts on its first page. "letter" gets a borderless two-cell
            ' header and a salutation; every other layout gets school, title and legend.
            If 모양 = "letter" Then
                '통신문: 위에 작은 머리말(학교 .. 학년도)
                Dim h = New Hwpx표() With {.열폭 = 비율분(1, 1), .바깥테두리색 = "#D7DFE8"}
                Dim hr = New Hwpx표줄()
                ' The right cell always shows the school year and appends " · N학년" only when 학년쓰나
                ' is true; for example, 학년 3 adds " · 3학년".
                hr.칸들.Add(New Hwpx표칸(학교, 9.5F, False, 회색) With {.가로정렬 = "LEFT", .테두리없음 = True})
                hr.칸들.Add(New Hwpx표칸(학년도 & "학년도" & If(학년쓰나, " · " & 학년 & "학년", ""), 9.5F, False, 회색) With {.가로정렬 = "RIGHT", .테두리없음 = True})
                h.줄들.Add(hr)
                문서.블록들.Add(h)
                문서.블록들.Add(P(제목, 19, True, 진글, "CENTER"))
                문서.블록들.Add(P("학부모님, 안녕하십니까.", 10.5F, False, 본글, "LEFT"))
                문서.블록들.Add(P("자녀의 " & 학년도 & "학년도 학교 행사를 아래와 같이 안내해 드립니다. ★ 표시된 날은 학부모님께서 함께해 주시는 행사이오니 미리 일정을 살펴봐 주시기 바랍니다.", 10.5F, False, 본글, "LEFT"))
            Else
                문서.블록들.Add(P(학교, 10, False, 회색, "CENTER"))
                문서.블록들.Add(P(제목, 20, True, 진글, "CENTER"))
                '기호 범례
                Dim lg = New Hwpx표() With {.열폭 = 등분(3), .바깥테두리색 = "#FFFFFF"}
                ' The legend is one row of three equal columns. When 학년쓰나 is false the middle cell
                ' is empty and borderless, so the other two keep their positions.
                Dim l1 = New Hwpx표줄()
                l1.칸들.Add(New Hwpx표칸("■ 학교 전체", 9.5F, True, 파랑) With {.배경 = "#E9F0F8", .테두리색 = "#CBDCEC"})
                l1.칸들.Add(New Hwpx표칸(If(학년쓰나, "● 우리 학년", ""), 9.5F, True, 초록) With {.배경 = If(학년쓰나, "#E7F3EA", ""), .테두리색 = If(학년쓰나, "#CBE3D3", "#FFFFFF"), .테두리없음 = Not 학년쓰나})
                l1.칸들.Add(New Hwpx표칸("★ 학부모님 참여", 9.5F, True, 참여글) With {.배경 = "#FBF3DE", .테두리색 = "#EBDCB4"})
                lg.줄들.Add(l1)
                문서.블록들.Add(lg)
            End If

            ' Each routine appends its blocks after the header written above. The closing notice
            ' after End Select is added for every layout.
            Select Case 모양
                Case "mcard" : 월별카드그리기(문서, src)
                Case "cal" : 달력위그리기(문서, src)
                Case "two" : 두줄그리기(문서, src, 학년, 학년쓰나)
                Case "letter" : 통신문그리기(문서, src, 학교, 보호자칸)
                Case "plain" : 기본표그리기(문서, src)
                Case Else : 참여강조그리기(문서, src, 학년, 학년쓰나)
            End Select
            문서.블록들.Add(P("행사 일정은 학교 사정에 따라 바뀔 수 있습니다.", 9, False, 연회색, "CENTER"))
        End Sub

        '⑥월별 카드: 월마다 띠가 하나씩, 그 아래 한 줄에 한 행사
        Private Shared Sub 월별카드그리기(ByVal 문서 As Hwpx문서, ByVal src As List(Of 행사))
            ' Grouping by the first day of the month keeps the same month in different years
            ' apart, and the groups are ordered by that key.
            For Each 달 In src.GroupBy(Function(x) New Date(x.날짜.Year, x.날짜.Month, 1)).OrderBy(Function(x) x.Key)
                ' Three columns (date, symbol, name) in the ratio 0.75 : 0.25 : 3; the worked
                ' widths are at 비율분.
                Dim t = New Hwpx표() With {.열폭 = 비율분(0.75, 0.25, 3), .바깥테두리색 = "#DCE4EC"}
                Dim hr = New Hwpx표줄() With {.높이 = 600}
                ' ColSpan = 3 must match the three widths above, or the band would not span the
                ' table.
                hr.칸들.Add(New Hwpx표칸(달.Key.Month & "월", 11, True, "#FFFFFF") With {.ColSpan = 3, .배경 = 남색, .가로정렬 = "LEFT", .테두리색 = 남색})
                t.줄들.Add(hr)
                For Each e In 달.OrderBy(Function(x) x.날짜)
                    Dim r = New Hwpx표줄()
                    Dim bg As String = If(e.참여, "#FDF7E6", "")   '참여는 살짝 금빛 줄
                    ' Every cell in the row shares bg, so a participation event tints the whole
                    ' row.
                    r.칸들.Add(New Hwpx표칸(날글(e, e.학교냐), 9.5F, True, "#2B3A52") With {.배경 = bg, .테두리색 = 연선})
                    r.칸들.Add(New Hwpx표칸(기호글(e), 9.5F, True, 기호색(e)) With {.배경 = bg, .테두리색 = 연선})
                    ' The name is bold only for participation events.
                    r.칸들.Add(New Hwpx표칸(이름대상(e), 10, e.참여, 본글) With {.배경 = bg, .가로정렬 = "LEFT", .테두리색 = 연선})
                    t.줄들.Add(r)
                Next
                문서.블록들.Add(t)
                문서.블록들.Add(P("", 3, False, 본글, "LEFT"))
            Next
            '참여 행사는 마지막에 강조 띠(있을 때만)
            참여띠넣기(문서, src)
        End Sub

        '참여 행사(학부모님 오시는 날)만 앞에서 4개까지 골라 금빛 강조 띠 하나로 넣는다.
        Private Shared Sub 참여띠넣기(ByVal 문서 As Hwpx문서, ByVal src As List(Of 행사))
            ' Only the first four participation events by date are listed; with none, nothing is
            ' added.
            Dim parts = src.Where(Function(x) x.참여).OrderBy(Function(x) x.날짜).Take(4).ToList()
            If parts.Count = 0 Then Return
            ' A single column as wide as the body, so the heading, each event and the note are
            ' stacked one per row.
            Dim t = New Hwpx표() With {.열폭 = New Integer() {본문폭}, .바깥테두리색 = "#EBDCB4"}
            Dim h = New Hwpx표줄()
            h.칸들.Add(New Hwpx표칸("★ 학부모님께서 함께해 주시는 날", 11, True, 참여글) With {.배경 = "#FDF9EE", .가로정렬 = "LEFT", .테두리색 = "#EBDCB4"})
            t.줄들.Add(h)
            For Each e In parts
                Dim r = New Hwpx표줄()
                ' Each line reads "· M월 D일(weekday) name". The target is not shown here.
                r.칸들.Add(New Hwpx표칸("· " & e.날짜.Month & "월 " & e.날짜.Day & "일(" & 요일글(CInt(e.날짜.DayOfWeek)) & ") " & e.이름, 10, False, 본글) With {.배경 = "#FDF9EE", .가로정렬 = "LEFT", .테두리색 = "#EBDCB4"})
                t.줄들.Add(r)
            Next
            Dim m = New Hwpx표줄()
            m.칸들.Add(New Hwpx표칸("자세한 시각과 장소는 가정통신문으로 따로 안내해 드리겠습니다.", 8.5F, False, "#9A8A66") With {.배경 = "#FDF9EE", .가로정렬 = "LEFT", .테두리색 = "#EBDCB4"})
            t.줄들.Add(m)
            문서.블록들.Add(t)
        End Sub

        '⑤달력 위: 진짜 달력 모양. 한 달 = 한 번, 일요일~토요일, 행사는 그 날 칸에.
        Private Shared Sub 달력위그리기(ByVal 문서 As Hwpx문서, ByVal src As List(Of 행사))
            ' One calendar table for each distinct month that has at least one event; months
            ' without events are skipped.
            For Each 월 In src.Select(Function(x) New Date(x.날짜.Year, x.날짜.Month, 1)).Distinct().OrderBy(Function(x) x).ToList()
                Dim 일수 = Date.DaysInMonth(월.Year, 월.Month)
                ' Seven equal columns, which are 6075, 6075 and then five of 6074 by 등분.
                Dim t = New Hwpx표() With {.열폭 = 등분(7), .바깥테두리색 = "#DCE4EC"}
                Dim hr = New Hwpx표줄() With {.높이 = 600}
                ' ColSpan = 7 makes the month band span the whole week.
                hr.칸들.Add(New Hwpx표칸(월.Month & "월", 11, True, "#FFFFFF") With {.ColSpan = 7, .배경 = 남색, .가로정렬 = "LEFT", .테두리색 = 남색})
                t.줄들.Add(hr)
                Dim h = New Hwpx표줄()
                For d As Integer = 0 To 6
                    ' d = 0 is Sunday and d = 6 is Saturday, matching the order of 요일글.
                    Dim 색 = If(d = 0, "#C0392B", If(d = 6, 파랑, "#5A6B80"))
                    h.칸들.Add(New Hwpx표칸(요일글(d), 8.5F, True, 색) With {.배경 = "#F4F7FA", .테두리색 = 연선})
                Next
                t.줄들.Add(h)
                '해당 달의 첫 주를 맞춰두고(앞에 빈칸) 말일까지 쌓는다(7칸이 차면 줄바꿈)
                Dim row = New List(Of Hwpx표칸)()
                ' The weekday of the 1st gives the number of empty leading cells; a month that
                ' starts on Wednesday gets 3.
                Dim pad = CInt(월.DayOfWeek)
                For d As Integer = 1 To pad : row.Add(New Hwpx표칸() With {.테두리색 = 연선}) : Next
                For day As Integer = 1 To 일수
                    Dim dayDate = 월.AddDays(day - 1)
                    ' Matches on the date part only, scanning all of src for each day of the
                    ' month.
                    Dim evs = src.Where(Function(x) x.날짜.Date = dayDate.Date).ToList()
                    Dim cell = New Hwpx표칸() With {.테두리색 = 연선}
                    ' Background priority is participation, then school-wide, then any other
                    ' event; a day with no events keeps no fill.
                    If evs.Any(Function(x) x.참여) Then
                        cell.배경 = "#FBF0D5"   '참여 있는 날 — 금빛 연한 칸
                    ElseIf evs.Any(Function(x) x.학교냐) Then
                        cell.배경 = "#E3ECF7"   '학교 전체 있는 날 — 은은한 파란 칸
                    ElseIf evs.Count > 0 Then
                        cell.배경 = "#E4F1E8"   '그 외 행사 있는 날 — 연한 초록 칸
                    End If
                    Dim dc = If(dayDate.DayOfWeek = DayOfWeek.Sunday, "#C0392B", If(dayDate.DayOfWeek = DayOfWeek.Saturday, 파랑, 본글))
                    cell.줄들.Add(New Hwpx칸줄() With {.Text = day.ToString(), .SizePt = 8.5F, .Bold = True, .Color = dc})   '날 숫자는 작고 굵게
                    ' At most two event lines fit under the day number; further events that day
                    ' are not shown in the cell.
                    For Each e In evs.Take(2)   '칸 하나에 2줄까지만
                        cell.줄들.Add(New Hwpx칸줄() With {.Text = If(e.참여, "★", "") & 짧이름(e.이름), .SizePt = 7, .Bold = e.참여, .Color = If(e.참여, 참여글, If(e.학교냐, 파랑, 초록))})
                    Next
                    row.Add(cell)
                Next
                ' Trailing empty cells fill the last week, so the Step 7 loop below never reads
                ' past the list. For example, 3 leading cells + 31 days = 34, padded to 35, gives
                ' five rows.
                While row.Count Mod 7 <> 0 : row.Add(New Hwpx표칸() With {.테두리색 = 연선}) : End While
                For k = 0 To row.Count - 1 Step 7
                    Dim r = New Hwpx표줄() With {.높이 = 800}
                    For d As Integer = 0 To 6 : r.칸들.Add(row(k + d)) : Next
                    t.줄들.Add(r)
                Next
                문서.블록들.Add(t)
                문서.블록들.Add(P("", 3, False, 본글, "LEFT"))
            Next
            '참여 행사는 달력 아래에 금빛 띠로 한 번 더 모은다(앞에서 4개까지)
            Dim parts = src.Where(Function(x) x.참여).OrderBy(Function(x) x.날짜).Take(4).ToList()
            ' Same selection as 참여띠넣기 (first four by date), but with a solid gold heading and
            ' unfilled event rows.
            If parts.Count = 0 Then Return
            Dim b = New Hwpx표() With {.열폭 = New Integer() {본문폭}, .바깥테두리색 = 금색}
            Dim br = New Hwpx표줄()
            br.칸들.Add(New Hwpx표칸("꼭 기억해 주세요 — ★ 학부모님이 함께하는 날", 11, True, "#FFFFFF") With {.배경 = 금색, .가로정렬 = "LEFT", .테두리색 = 금색})
            b.줄들.Add(br)
            For Each e In parts
                Dim r = New Hwpx표줄()
                r.칸들.Add(New Hwpx표칸("· " & e.날짜.Month & "월 " & e.날짜.Day & "일(" & 요일글(CInt(e.날짜.DayOfWeek)) & ") " & e.이름, 10, False, 본글) With {.가로정렬 = "LEFT", .테두리색 = "#EBDCB4"})
                b.줄들.Add(r)
            Next
            Dim m2 = New Hwpx표줄()
            m2.칸들.Add(New Hwpx표칸("자세한 시각과 장소는 가정통신문으로 따로 안내해 드리겠습니다.", 8.5F, False, "#9A8A66") With {.가로정렬 = "LEFT", .테두리색 = "#EBDCB4"})
            b.줄들.Add(m2)
            문서.블록들.Add(b)
        End Sub

        '④두 줄 기록: 학교 전체가 왼쪽, 우리 학년이 오른쪽, 한 줄에 한 행사
        Private Shared Sub 두줄그리기(ByVal 문서 As Hwpx문서, ByVal src As List(Of 행사),
                               ByVal 학년 As Integer, ByVal 학년쓰나 As Boolean)
            ' School-wide events fill the left column.
            Dim 학교 = src.Where(Function(x) x.학교냐).OrderBy(Function(x) x.날짜).ToList()
            ' Grade events are collected only when 학년쓰나 is true. Otherwise the list is empty and
            ' non-school events are not shown in this layout at all.
            Dim 학년행사 = If(학년쓰나, src.Where(Function(x) Not x.학교냐).OrderBy(Function(x) x.날짜).ToList(), New List(Of 행사)())
            ' The column count follows 학년쓰나, and the header and every row below add a second cell
            ' under the same condition, so cells always match columns.
            Dim cols = If(학년쓰나, 2, 1)
            Dim t = New Hwpx표() With {.열폭 = 등분(cols), .바깥테두리색 = "#DCE4EC"}
            Dim h = New Hwpx표줄() With {.높이 = 600}
            h.칸들.Add(New Hwpx표칸("■ 학교 전체 행사", 10.5F, True, "#FFFFFF") With {.배경 = 남색, .테두리색 = 남색})
            If 학년쓰나 Then h.칸들.Add(New Hwpx표칸("● 우리 학년(" & 학년 & "학년) 행사", 10.5F, True, "#FFFFFF") With {.배경 = 초록, .테두리색 = 초록})
            t.줄들.Add(h)   '머리행: 남색 띠 한 줄
            ' Rows run to the longer list, and always at least one. With 5 school events and 2
            ' grade events there are 5 rows, and rows 3–5 get an empty right cell. Row i pairs the
            ' i-th item of each list, not events on the same date.
            Dim n = Math.Max(학교.Count, Math.Max(학년행사.Count, 1))
            For i = 0 To n - 1
                Dim r = New Hwpx표줄()
                r.칸들.Add(두줄칸(If(i < 학교.Count, 학교(i), Nothing)))
                If 학년쓰나 Then r.칸들.Add(두줄칸(If(i < 학년행사.Count, 학년행사(i), Nothing)))
                t.줄들.Add(r)
            Next
            문서.블록들.Add(t)
            문서.블록들.Add(P("★ 표시는 학부모님께서 함께해 주시는 행사입니다.", 9.5F, True, 본글, "LEFT"))
            문서.블록들.Add(P("같은 이름의 행사가 양쪽에 있는 것은, 학교 전체 기간 안에서 우리 학년이 실제로 수업하는 날을 따로 적은 것입니다.", 9.5F, False, "#4A5B6B", "LEFT"))
        End Sub

        Private Shared Function 두줄칸(ByVal e As 행사) As Hwpx표칸
            ' An empty but bordered cell stands in for a missing event so the grid stays intact.
            If e Is Nothing Then Return New Hwpx표칸() With {.테두리색 = 연선}
            '날짜 앞, 참여면 ★, 그다음 이름(대상)
            Dim t As String = 날글(e, e.학교냐) & "  " & If(e.참여, "★ ", "") & 이름대상(e)
            ' Participation events are bold, use the ★ text colour and get a tinted background.
            Return New Hwpx표칸(t, 10, e.참여, If(e.참여, 참여글, 본글)) With {.배경 = If(e.참여, "#FDF7E6", ""),
                   .가로정렬 = "LEFT", .테두리색 = 연선}
        End Function

        '⑦시간표+참여: 참여 행사를 위에 금빛 강조 띠로, 아래에 학교 전체|우리 학년 두 줄 기록으로
        Private Shared Sub 참여강조그리기(ByVal 문서 As Hwpx문서, ByVal src As List(Of 행사),
                                    ByVal 학년 As Integer, ByVal 학년쓰나 As Boolean)
            '참여 행사는 앞의 3개만 위로(도장 + 큰 날짜)
            Dim parts = src.Where(Function(x) x.참여).OrderBy(Function(x) x.날짜).Take(3).ToList()
            ' The card band is written only when participation events exist. Cards hold up to
            ' three events, left to right by date.
            If parts.Count > 0 Then
                문서.블록들.Add(P("★ 학부모님께서 꼭 와 주셔야 하는 날", 12, True, "#6B5210", "LEFT"))
                Dim t = New Hwpx표() With {.열폭 = 등분(3), .바깥테두리색 = "#E3D3A6"}
                Dim r1 = New Hwpx표줄()
                For Each e In parts
                    Dim c = New Hwpx표칸() With {.배경 = "#FDF9EE", .테두리색 = "#E3D3A6"}
                    c.줄들.Add(New Hwpx칸줄() With {.Text = "★", .SizePt = 11, .Color = 금색})   '도장 한 줄
                    c.줄들.Add(New Hwpx칸줄() With {.Text = e.날짜.Month & "월 " & e.날짜.Day & "일", .SizePt = 15, .Bold = True, .Color = 진글})   '큰 날짜가 한눈에
                    c.줄들.Add(New Hwpx칸줄() With {.Text = 요일글(CInt(e.날짜.DayOfWeek)) & "요일", .SizePt = 8.5F, .Color = 연회색})
                    c.줄들.Add(New Hwpx칸줄() With {.Text = e.이름, .SizePt = 12, .Bold = True, .Color = 진글})   '행사명이 크게
                    ' A blank target becomes a single space, so every card keeps five lines.
                    c.줄들.Add(New Hwpx칸줄() With {.Text = If((If(e.대상, "")).Trim() = "", " ", e.대상.Trim()), .SizePt = 8.5F, .Color = 회색})
                    r1.칸들.Add(c)
                Next
                ' Filler cells bring the row to three, matching 등분(3); they are borderless, so a
                ' missing card is not outlined.
                While r1.칸들.Count < 3 : r1.칸들.Add(New Hwpx표칸() With {.테두리없음 = True}) : End While
                t.줄들.Add(r1)
                문서.블록들.Add(t)
            End If

            '그 밖의 행사: 학교 전체 | 우리 학년 두 줄 기록
            Dim rest = src.Where(Function(x) Not parts.Contains(x)).ToList()
            문서.블록들.Add(P("그 밖의 행사", 11, True, 본글, "LEFT"))
            ' rest removes only the carded events, so a fourth or later participation event still
            ' appears below with its ★ from 두줄칸.
            Dim 학교 = rest.Where(Function(x) x.학교냐).OrderBy(Function(x) x.날짜).ToList()
            Dim 학년행사 = If(학년쓰나, rest.Where(Function(x) Not x.학교냐).OrderBy(Function(x) x.날짜).ToList(), New List(Of 행사)())
            Dim cols = If(학년쓰나, 2, 1)
            Dim t2 = New Hwpx표() With {.열폭 = 등분(cols), .바깥테두리색 = "#DCE4EC"}
            Dim hr2 = New Hwpx표줄() With {.높이 = 600}
            hr2.칸들.Add(New Hwpx표칸("■ 학교 전체 행사", 10.5F, True, "#FFFFFF") With {.배경 = 남색, .테두리색 = 남색})
            If 학년쓰나 Then hr2.칸들.Add(New Hwpx표칸("● 우리 학년(" & 학년 & "학년) 행사", 10.5F, True, "#FFFFFF") With {.배경 = 초록, .테두리색 = 초록})
            t2.줄들.Add(hr2)
            ' Same row rule as in 두줄그리기: the longer list sets the count, at least one row.
            Dim n = Math.Max(학교.Count, Math.Max(학년행사.Count, 1))
            For i = 0 To n - 1
                Dim r = New Hwpx표줄()
                r.칸들.Add(두줄칸(If(i < 학교.Count, 학교(i), Nothing)))
                If 학년쓰나 Then r.칸들.Add(두줄칸(If(i < 학년행사.Count, 학년행사(i), Nothing)))
                t2.줄들.Add(r)
            Next
            문서.블록들.Add(t2)
        End Sub

        '③통신문형: 학부모님께 보내는 편지 모양. 표 → 확인란 → 학교장명
        Private Shared Sub 통신문그리기(ByVal 문서 As Hwpx문서, ByVal src As List(Of 행사),
                                  ByVal 학교 As String, ByVal 보호자칸 As Boolean)
            문서.블록들.Add(P("■ 행사 일정", 12, True, 진글, "LEFT"))
            ' Four columns (date, name, type, target) in the ratio 1 : 2.2 : 0.8 : 0.8, a total of
            ' 4.8.
            Dim t = New Hwpx표() With {.열폭 = 비율분(1, 2.2, 0.8, 0.8), .바깥테두리색 = "#C9D5E1"}
            Dim r = New Hwpx표줄() With {.높이 = 600}
            For Each t이 In New String() {"날짜", "행사명", "구분", "대상"}
                r.칸들.Add(New Hwpx표칸(t이, 10, True, "#FFFFFF") With {.배경 = 남색, .테두리색 = 남색})
            Next
            t.줄들.Add(r)
            For Each e In src
                ' One fill for the whole row: participation first, then no fill for school-wide,
                ' then a light tint for grade events.
                Dim f = If(e.참여, "#FDF7E6", If(e.학교냐, "", "#F3F9F5"))
                Dim row = New Hwpx표줄()
                row.칸들.Add(New Hwpx표칸(날글(e, e.학교냐), 9.5F, False, 본글) With {.배경 = f, .테두리색 = 연선})
                row.칸들.Add(New Hwpx표칸(If(e.참여, "★ ", "") & e.이름, 10, e.참여, 본글) With {.배경 = f, .가로정렬 = "LEFT", .테두리색 = 연선})
                row.칸들.Add(New Hwpx표칸(If(e.학교냐, "학교 전체", "우리 학년"), 9, True, If(e.학교냐, 파랑, 초록)) With {.배경 = f, .테두리색 = 연선})
                row.칸들.Add(New Hwpx표칸(If(e.대상, ""), 9, False, 본글) With {.배경 = f, .테두리색 = 연선})
                t.줄들.Add(row)
            Next
            문서.블록들.Add(t)
            ' The guardian section is added only when 보호자칸 is true, between the table and the
            ' closing line. The closing line is 학교 & "장" with a space between every character.
            If 보호자칸 Then HaksaNoticeDoc.확인란넣기(문서)
            문서.블록들.Add(P(String.Join(" ", (학교 & "장").Select(Function(ch) CStr(ch))), 13, True, 진글, "CENTER"))
        End Sub

        '기본표: 본문 줄에 색칠 없이 정갈한 표
        Private Shared Sub 기본표그리기(ByVal 문서 As Hwpx문서, ByVal src As List(Of 행사))
            Dim t = New Hwpx표() With {.열폭 = 비율분(1, 2.2, 0.8, 0.8), .바깥테두리색 = "#C9D5E1"}
            Dim r = New Hwpx표줄() With {.높이 = 600}
            For Each t이 In New String() {"날짜", "행사명", "구분", "대상"}
                r.칸들.Add(New Hwpx표칸(t이, 10, True, "#FFFFFF") With {.배경 = 남색, .테두리색 = 남색})
            Next
            t.줄들.Add(r)
            For Each e In src
                Dim row = New Hwpx표줄()
                ' This layout passes True to 날글 for every event, unlike the other layouts, which
                ' pass e.학교냐. There are no fills, no ★ and no bold in the body rows.
                row.칸들.Add(New Hwpx표칸(날글(e, True), 9.5F, False, 본글) With {.테두리색 = 연선})
                row.칸들.Add(New Hwpx표칸(e.이름, 10, False, 본글) With {.가로정렬 = "LEFT", .테두리색 = 연선})
                row.칸들.Add(New Hwpx표칸(If(e.학교냐, "학교 전체", "우리 학년"), 9, False, 본글) With {.테두리색 = 연선})
                row.칸들.Add(New Hwpx표칸(If(e.대상, ""), 9, False, 본글) With {.테두리색 = 연선})
                t.줄들.Add(row)
            Next
            문서.블록들.Add(t)
        End Sub

    End Class

End Namespace

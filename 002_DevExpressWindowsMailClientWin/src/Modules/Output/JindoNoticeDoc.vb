' Renders weekly lesson-plan bundles (JindoNoticeHtml.주묶음) as HWPX blocks appended in order to
' 문서.블록들, either as one subject in one of five designs or as a multi-subject letter. Append
' normalizes the design name, filters and sorts the weeks by 주, writes a header, dispatches to one
' drawing routine and closes with a fixed note line. AppendLetterMulti writes the letter header
' once, reuses 통신문표만들기 for each subject and adds the shared tail once. Every table width comes
' from 비율분, so all tables fill exactly 본문폭. Either entry point inserts a page-break paragraph
' first when the document already holds blocks.
Namespace Modules.Output

    ''' <summary>
    ''' 진도표 HWPX 문서 — <see cref="JindoNoticeHtml"/> 이 만든 주별 묶음을 받아 한글
    ''' 문서(표 디자인)로 그린다. <see cref="HaksaNoticeDoc"/> 와 같은 역할이며, 두 경로를 문서
    ''' 하나로 묶어 저장할 때 <see cref="Append"/> 로 본문 뒤에 이어 붙인다.
    ''' </summary>
    ''' <remarks>
    ''' 모든 표는 본문 폭 안에 가로로 꽉 차게 그리고, 열 너비는 정해진 비율로 나눈다.
    ''' 표 ↔ 표 사이는 짧은 빈 문단으로만 띄운다. 한 주의 여러 주제는 쪼개지 않고 한 칸 안에서 나열한다.
    ''' </remarks>
    Public NotInheritable Class JindoNoticeDoc

        ''' <summary>본문 폭(hwpUnit). 모든 표를 이 폭 안에 꽉 채운다.</summary>
        Private Const 본문폭 As Integer = 42520
        ''' <summary>
        ''' Palette strings in #RRGGBB form, passed as Color, 배경 or 테두리색 to paragraphs and cells
        ''' below.
        ''' </summary>
        Private Const 남색 As String = "#22406E"
        Private Const 진글 As String = "#1F2A3A"
        Private Const 본글 As String = "#33414F"
        Private Const 파랑 As String = "#22578F"
        Private Const 흐림 As String = "#9AA7B4"
        Private Const 회색 As String = "#7A8794"
        Private Const 연회색 As String = "#8B98A6"   ' 기간·꼬리 주석 색
        Private Const 연선 As String = "#E7EDF3"     ' 칸마다 두르는 부드러운 얇은 선

        ''' <summary>
        ''' The class exposes only shared members, so the private constructor blocks instantiation.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Builds a paragraph in one call; t is the text, s the point size, b bold, c the colour
        ''' and a the alignment string ("LEFT" or "CENTER" here).
        ''' </summary>
        Private Shared Function P(t As String, s As Single, b As Boolean, c As String, a As String) As Hwpx문단
            Return New Hwpx문단 With {.Text = t, .SizePt = s, .Bold = b, .Color = c, .Align = a}
        End Function

        ''' <summary>비율을 본문 폭에 꽉 차도록 나눈다. 합을 본문 폭에 정확히 맞추려 마지막 칸에서 보정.</summary>
        Private Shared Function 비율분(ParamArray 비율() As Double) As Integer()
            ' Each share except the last is rounded with CInt, which rounds halves to even, and
            ' the last takes the remainder, so the widths always sum to 본문폭. Example with (0.55,
            ' 2.45, 1.0): the total is 4.0, 5846.5 rounds to 5846, 26043.5 rounds to 26044, and
            ' the last is 42520 − 31890 = 10630. Every caller passes two or three ratios.
            Dim 전체 = 비율.Sum()
            Dim 결과(비율.Length - 1) As Integer
            Dim 누적 As Integer = 0
            For i = 0 To 비율.Length - 2
                결과(i) = CInt(본문폭 * 비율(i) / 전체)
                누적 += 결과(i)
            Next
            결과(비율.Length - 1) = 본문폭 - 누적
            Return 결과
        End Function

        ''' <summary>
        ''' 주별 묶음들을 HWPX 문서로 이어 그린다. 디자인은 ①월별(<c>month</c>) 표·②주별 학습 카드(<c>wcard</c>) ·
        ''' ③단원 흐름(<c>flow</c>) 표·④가정 연계(<c>home</c>) 표·⑤가정통신문(<c>letter</c>).
        ''' </summary>
        Public Shared Sub Append(문서 As Hwpx문서, 주들 As List(Of JindoNoticeHtml.주묶음),
                          디자인 As String, 학교 As String, 학년도 As String, 학기 As String,
                          학년 As Integer, 반라벨 As String, 담임 As String, 과목 As String, 보호자칸 As Boolean)

            ' A null design becomes "month", and the value is trimmed and lower-cased, so " WCard
            ' " selects "wcard". Any other unknown name also falls back to "month".
            Dim 다양한디자인 = If(디자인, "month").Trim().ToLowerInvariant()
            If 다양한디자인 <> "wcard" AndAlso 다양한디자인 <> "flow" AndAlso 다양한디자인 <> "home" AndAlso 다양한디자인 <> "letter" Then 다양한디자인 = "month"

            ' A null list is treated as empty, Nothing entries are dropped and weeks are sorted by
            ' 주. With no weeks left the method returns before adding anything, including the page
            ' break.
            Dim src = If(주들, New List(Of JindoNoticeHtml.주묶음)).Where(Function(x) x IsNot Nothing).OrderBy(Function(x) x.주).ToList()
            If src.Count = 0 Then Return

            ' For example, 3, "2반" and "수학" give "3학년 2반 수학 학습 안내".
            Dim 타이틀 = 학년 & "학년 " & 반라벨 & " " & If(과목, "").Trim() & " 학습 안내"
            ' The break is added only after earlier content, so a document that starts with this
            ' section does not open on a blank page.
            If 문서.블록들.Count > 0 Then 문서.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 2, .PageBreak = True})

            ' The letter design gets a two-column borderless header with the school on the left
            ' and the label and year on the right, followed by a title, a teacher line and a
            ' greeting. The other designs get only a title and a subtitle.
            If 다양한디자인 = "letter" Then
                ' 비율분(1, 1) splits the width into 21260 and 21260.
                Dim 머리 As New Hwpx표 With {.열폭 = 비율분(1, 1), .바깥테두리색 = 남색}
                Dim 머리줄 As New Hwpx표줄
                머리줄.칸들.Add(New Hwpx표칸(학교, 13, True, 진글) With {.가로정렬 = "LEFT", .테두리없음 = True})
                Dim 머리오른 As New Hwpx표칸 With {.가로정렬 = "RIGHT", .테두리없음 = True}
                머리오른.줄들.Add(New Hwpx칸줄 With {.Text = "가정통신문", .SizePt = 8.5F, .Color = 회색})
                머리오른.줄들.Add(New Hwpx칸줄 With {.Text = 학년도 & "학년도 " & 학기, .SizePt = 8.5F, .Color = 회색})
                머리줄.칸들.Add(머리오른)
                머리.줄들.Add(머리줄)
                문서.블록들.Add(머리)
                문서.블록들.Add(P(타이틀, 18, True, 진글, "CENTER"))
                문서.블록들.Add(P(If(If(담임, "").Trim() = "", "", "담임 " & 담임 & " · ") & 학년도 & "학년도 " & 학기, 9.5F, False, 회색, "CENTER"))
                문서.블록들.Add(P("학부모님께", 10.5F, False, 본글, "LEFT"))
                문서.블록들.Add(P("가정에 늘 평안이 함께하기를 바랍니다. 우리 반 " & 과목 & " 수업에서 배우게 될 내용을 아래와 같이 안내해 드리오니, 가정에서도 함께 살펴보시고 자녀와 이야기 나누어 주시면 학습에 큰 도움이 되겠습니다.", 10.5F, False, 본글, "LEFT"))
            Else
                문서.블록들.Add(P(타이틀, 20, True, 진글, "CENTER"))
                문서.블록들.Add(P(학교 & " · " & 학년도 & "학년도 " & 학기 &
                                   If(If(담임, "").Trim() = "", "", " · 담임 " & 담임), 10, False, 회색, "CENTER"))
            End If

            ' After normalization only five values are possible, so Case Else handles "letter".
            Select Case 다양한디자인
                Case "month" : 월별그리기(문서, src)
                Case "wcard" : 주별카드그리기(문서, src)
                Case "flow" : 단원흐름그리기(문서, src)
                Case "home" : 가정연계그리기(문서, src)
                Case Else : 통신문그리기(문서, src, 학교, 보호자칸)
            End Select

            문서.블록들.Add(P("학습 내용은 학급 사정에 따라 조정될 수 있습니다.", 9, False, 연회색, "CENTER"))
        End Sub

        ''' <summary>주 머리 칸 — “N주” 와 기간.</summary>
        Private Shared Function 주칸(w As JindoNoticeHtml.주묶음) As Hwpx표칸
            ' A shaded header cell with "N주" on top and the period text from JindoNoticeHtml.기간글
            ' below. Only the monthly design uses it.
            Dim c As New Hwpx표칸 With {.배경 = "#F7FAFC", .테두리색 = 연선}
            c.줄들.Add(New Hwpx칸줄 With {.Text = w.주 & "주", .SizePt = 10.5F, .Bold = True, .Color = 진글})
            c.줄들.Add(New Hwpx칸줄 With {.Text = JindoNoticeHtml.기간글(w), .SizePt = 8.5F, .Color = 연회색})
            Return c
        End Function

        ' ── ① 월별: 달마다 남색 머리띠 표 하나, 그 아래 “주 | 배우는 내용” ──
        Private Shared Sub 월별그리기(문서 As Hwpx문서, src As List(Of JindoNoticeHtml.주묶음))
            문서.블록들.Add(P("우리 아이가 이번 달에 무엇을 배우는지 안내해 드립니다. 가정에서 함께 이야기 나누어 주시면 학습에 큰 도움이 됩니다.",
                              10.5F, False, 본글, "LEFT"))
            ' Holds the last non-blank unit name and is carried across month groups, so a unit
            ' that continues into the next month still reads as continued.
            Dim 직전단원 = ""
            ' Weeks are grouped by the month of 시작, and weeks whose 시작 is Date.MinValue fall under
            ' key 0. Groups are ordered by their smallest 주, so months follow the week order
            ' rather than the calendar number (December before January in a semester spanning the
            ' year end).
            For Each 월그룹 In src.GroupBy(Function(x) If(x.시작 = Date.MinValue, 0, x.시작.Month)).OrderBy(Function(x) x.Min(Function(w) w.주))
                Dim 주들 = 월그룹.OrderBy(Function(w) w.주).ToList()
                Dim 기간 = ""
                ' The period runs from the first week's start to the last week's end, e.g. "3월 4일
                ' ~ 3월 29일". It stays empty when the first week has no start date.
                If 주들(0).시작 <> Date.MinValue Then 기간 = 주들(0).시작.Month & "월 " & 주들(0).시작.Day & "일 ~ " & 주들(주들.Count - 1).끝.Month & "월 " & 주들(주들.Count - 1).끝.Day & "일"

                ' 비율분(0.9, 3.1) gives 9567 and 32953. Only the band and unit rows span both
                ' columns.
                Dim 표 As New Hwpx표 With {.열폭 = 비율분(0.9, 3.1), .바깥테두리색 = "#DCE4EC"}
                Dim 대줄 As New Hwpx표줄 With {.높이 = 600}
                대줄.칸들.Add(New Hwpx표칸(월그룹.Key & "월   " & 기간, 11, True, "#FFFFFF") With {.ColSpan = 2, .배경 = 남색, .가로정렬 = "LEFT", .테두리색 = 남색})
                표.줄들.Add(대줄)

                ' Lists distinct non-blank unit names in week order. When there are none, the unit
                ' row is skipped.
                Dim 단원들 = 주들.Select(Function(x) If(x.단원, "").Trim()).Where(Function(x) x <> "").Distinct().ToList()
                If 단원들.Count > 0 Then
                    Dim 단줄 As New Hwpx표줄()
                    단줄.칸들.Add(New Hwpx표칸("배우는 단원 :  " & String.Join(" · ", 단원들), 10, True, 남색) With {.ColSpan = 2, .배경 = "#F5F8FB", .가로정렬 = "LEFT", .테두리색 = 연선})
                    표.줄들.Add(단줄)
                End If

                For Each w In 주들
                    ' 이어 is True when this week's unit differs from the previous non-blank unit.
                    ' It chooses "이 단원을 배웁니다" over "앞의 내용을 이어서 배웁니다" in the topic-less text.
                    Dim 이어 = (If(w.단원, "").Trim() <> 직전단원)
                    Dim 줄 As New Hwpx표줄()
                    줄.칸들.Add(주칸(w))

                    Dim 내용칸 As New Hwpx표칸 With {.가로정렬 = "LEFT", .테두리색 = 연선}
                    ' With topics {"덧셈", "뺄셈"} and 차시수 4 the cell reads "덧셈 · 뺄셈  (4차시)". The
                    ' count is added only when it is positive.
                    If w.주제들.Count > 0 Then
                        Dim 문장 = String.Join(" · ", w.주제들)
                        If w.차시수 > 0 Then 문장 &= "  (" & w.차시수 & "차시)"
                        내용칸.줄들.Add(New Hwpx칸줄 With {.Text = 문장, .SizePt = 10, .Color = 본글})
                    Else
                        내용칸.줄들.Add(New Hwpx칸줄 With {.Text = If(w.단원, "").Trim() & " — " & If(이어, "이 단원을 배웁니다", "앞의 내용을 이어서 배웁니다"), .SizePt = 10, .Color = 흐림})
                    End If
                    줄.칸들.Add(내용칸)
                    표.줄들.Add(줄)
                    ' A blank unit does not reset 직전단원, so a following week with the old unit is
                    ' still treated as continuing it.
                    If If(w.단원, "").Trim() <> "" Then 직전단원 = w.단원.Trim()
                Next
                문서.블록들.Add(표)
                문서.블록들.Add(P("", 3, False, 본글, "LEFT"))   ' 달 사이는 짧은 빈 줄로 띄운다
            Next
        End Sub

        ' ── ② 주별 학습 카드: 주마다 작은 카드(주·기간·시수 한 줄, 배우는 주제는 번호 없이 불릿 줄들) ──
        Private Shared Sub 주별카드그리기(문서 As Hwpx문서, src As List(Of JindoNoticeHtml.주묶음))
            문서.블록들.Add(P("✂ 한 주씩 오려 알림장에 붙여 두시면 그 주에 배우는 내용을 함께 살펴보실 수 있습니다.",
                              10, False, "#5A6B80", "CENTER"))
            ' Tracks the previous non-blank unit across cards, in the same way as the monthly
            ' design.
            Dim 직전단원 = ""
            For Each w In src
                Dim 이어 = (If(w.단원, "").Trim() <> 직전단원)
                ' 비율분(0.55, 2.45, 1.0) gives the week, period and lesson-count columns 5846, 26044
                ' and 10630.
                Dim 카드 As New Hwpx표 With {.열폭 = 비율분(0.55, 2.45, 1.0), .바깥테두리색 = "#B9C7D6"}

                ' 한 줄: 주 칸 · 기간 칸 · 시수(우측 정렬) — 카드의 머리가 된다.
                Dim 머리 As New Hwpx표줄()
                머리.칸들.Add(New Hwpx표칸(w.주 & "주", 11, True, 진글) With {.배경 = "#F2F6FA", .테두리색 = "#C9D5E1"})
                머리.칸들.Add(New Hwpx표칸(JindoNoticeHtml.기간글(w), 9, False, 회색) With {.배경 = "#F2F6FA", .가로정렬 = "LEFT", .테두리색 = "#C9D5E1"})
                머리.칸들.Add(New Hwpx표칸(If(w.차시수 > 0, w.차시수 & "차시", " "), 9, True, "#8A6216") With {.배경 = "#F2F6FA", .가로정렬 = "RIGHT", .테두리색 = "#C9D5E1"})
                카드.줄들.Add(머리)

                Dim 본문줄 As New Hwpx표줄()
                ' The body cell spans all three columns, so the card has a three-cell head over
                ' one wide body.
                Dim 본문칸 As New Hwpx표칸 With {.ColSpan = 3, .가로정렬 = "LEFT", .테두리색 = "#C9D5E1"}
                ' The unit heading is added only when the unit is non-blank.
                If If(w.단원, "").Trim() <> "" Then 본문칸.줄들.Add(New Hwpx칸줄 With {.Text = "■ " & w.단원.Trim(), .SizePt = 10.5F, .Bold = True, .Color = 파랑})
                ' Each topic gets its own bullet line. With no topics, the JindoNoticeHtml.이어서
                ' text, chosen by 이어, goes there instead.
                If w.주제들.Count > 0 Then
                    For Each 갈래 In w.주제들
                        본문칸.줄들.Add(New Hwpx칸줄 With {.Text = "· " & 갈래, .SizePt = 10, .Color = 본글})
                    Next
                Else
                    본문칸.줄들.Add(New Hwpx칸줄 With {.Text = JindoNoticeHtml.이어서(w, 이어), .SizePt = 9.5F, .Color = 흐림})
                End If
                본문줄.칸들.Add(본문칸)
                카드.줄들.Add(본문줄)

                문서.블록들.Add(카드)
                문서.블록들.Add(P("", 2, False, 본글, "LEFT"))   ' 카드 사이 짧은 간격
                ' Same rule as the other designs: only a non-blank unit updates 직전단원.
                If If(w.단원, "").Trim() <> "" Then 직전단원 = w.단원.Trim()
            Next
        End Sub

        ' ── ③ 단원 흐름: 단원 단위로 번호 묶음 + 차수 범위 + 단원 안의 주제 ──
        Private Shared Sub 단원흐름그리기(문서 As Hwpx문서, src As List(Of JindoNoticeHtml.주묶음))
            문서.블록들.Add(P("한 학기 동안 이런 순서로 배웁니다. 지금 어느 단원을 배우고 있는지 함께 살펴봐 주세요.",
                              10, False, "#5A6B80", "CENTER"))
            ' Merges only consecutive weeks with the same unit name, so units A, A, B, A give
            ' three numbered blocks. Blank names become "(단원 없음)" and merge with adjacent blank
            ' weeks.
            Dim 단원순 As New List(Of Tuple(Of String, List(Of JindoNoticeHtml.주묶음)))
            For Each w In src
                Dim 이름 = If(w.단원, "").Trim()
                If 이름 = "" Then 이름 = "(단원 없음)"
                If 단원순.Count > 0 AndAlso 단원순(단원순.Count - 1).Item1 = 이름 Then
                    단원순(단원순.Count - 1).Item2.Add(w)
                Else
                    단원순.Add(Tuple.Create(이름, New List(Of JindoNoticeHtml.주묶음) From {w}))
                End If
            Next

            ' Blocks are numbered from 1 in week order. The number goes in the narrow navy left
            ' cell.
            Dim 번호 = 0
            For Each 묶음 In 단원순
                번호 += 1
                Dim 주들 = 묶음.Item2
                Dim 기간 = ""
                ' Same period rule as the monthly design, taken over this block's weeks.
                If 주들(0).시작 <> Date.MinValue Then 기간 = 주들(0).시작.Month & "월 " & 주들(0).시작.Day & "일 ~ " & 주들(주들.Count - 1).끝.Month & "월 " & 주들(주들.Count - 1).끝.Day & "일"
                ' A single week shows "5주", and a run shows its first and last week, e.g. "5주 ~
                ' 8주".
                Dim 차수 As String = If(주들.Count = 1, 주들(0).주 & "주", 주들(0).주 & "주 ~ " & 주들(주들.Count - 1).주 & "주")

                ' 비율분(0.22, 3.78): 2338.6 rounds to 2339 and the title column gets 40181.
                Dim 표 As New Hwpx표 With {.열폭 = 비율분(0.22, 3.78), .바깥테두리색 = "#DCE4EC"}
                Dim 대줄 As New Hwpx표줄()
                대줄.칸들.Add(New Hwpx표칸(번호.ToString(), 12, True, "#FFFFFF") With {.배경 = 남색, .테두리색 = 남색})
                Dim 제목칸 As New Hwpx표칸 With {.가로정렬 = "LEFT", .테두리색 = "#DCE4EC"}
                제목칸.줄들.Add(New Hwpx칸줄 With {.Text = 묶음.Item1, .SizePt = 12, .Bold = True, .Color = 진글})
                제목칸.줄들.Add(New Hwpx칸줄 With {.Text = 기간 & "  ·  " & 차수, .SizePt = 8.5F, .Color = 연회색})
                ' Topics of all weeks in the block are flattened, blanks are dropped, and the rest
                ' are trimmed and de-duplicated in first-seen order.
                Dim 갈래들 = 주들.SelectMany(Function(x) x.주제들).Where(Function(t) If(t, "").Trim() <> "").Select(Function(t) t.Trim()).Distinct().ToList()
                If 갈래들.Count > 0 Then
                    For Each g In 갈래들
                        제목칸.줄들.Add(New Hwpx칸줄 With {.Text = "· " & g, .SizePt = 10, .Color = 본글})
                    Next
                Else
                    제목칸.줄들.Add(New Hwpx칸줄 With {.Text = If(주들.Count > 1, "이 단원을 " & 주들.Count & "주에 걸쳐 배웁니다.", "이 단원을 배웁니다."), .SizePt = 9.5F, .Color = 흐림})
                End If
                대줄.칸들.Add(제목칸)
                표.줄들.Add(대줄)
                문서.블록들.Add(표)
                문서.블록들.Add(P("", 2, False, 본글, "LEFT"))
            Next
        End Sub

        ' ── ④ 가정 연계: 학교에서 배우는 것 / 부모님이 함께할 일 표 ──
        Private Shared Sub 가정연계그리기(문서 As Hwpx문서, src As List(Of JindoNoticeHtml.주묶음))
            문서.블록들.Add(P("배우는 내용을 보시고, 오른쪽 칸에 가정에서 함께한 일을 적어 주세요.",
                              10, False, "#5A6B80", "CENTER"))
            ' JindoNoticeHtml.접기 supplies the rows. Item1 and Item2 fill the left cell, Item3 is
            ' the unit heading, Item4 the topic lines, and Item5 the text used when Item4 is
            ' empty.
            Dim 표항목 = JindoNoticeHtml.접기(src)
            ' 비율분(0.95, 1.72, 1.33) gives 10098 (10098.5 rounded to even), 18284 and 14138.
            Dim 표 As New Hwpx표 With {.열폭 = 비율분(0.95, 1.72, 1.33), .바깥테두리색 = 남색}
            Dim 머리 As New Hwpx표줄 With {.높이 = 600}
            머리.칸들.Add(New Hwpx표칸("주 · 기간", 10, True, "#FFFFFF") With {.배경 = 남색, .테두리색 = 남색})
            머리.칸들.Add(New Hwpx표칸("학교에서 배우는 내용", 10, True, "#FFFFFF") With {.배경 = 남색, .테두리색 = 남색})
            머리.칸들.Add(New Hwpx표칸("집에서 이렇게 도와주세요", 9.5F, True, "#FFFFFF") With {.배경 = "#8A6F16", .테두리색 = "#8A6F16"})
            표.줄들.Add(머리)
            For Each it In 표항목
                ' Data rows get a fixed height of 900, taller than the 600 header, giving the
                ' blank right-hand cell room.
                Dim 줄 As New Hwpx표줄 With {.높이 = 900}
                Dim 좌 As New Hwpx표칸 With {.배경 = "#F5F8FB", .테두리색 = 연선}
                좌.줄들.Add(New Hwpx칸줄 With {.Text = it.Item1, .SizePt = 10, .Bold = True, .Color = 진글})
                좌.줄들.Add(New Hwpx칸줄 With {.Text = it.Item2, .SizePt = 8.5F, .Color = 연회색})
                줄.칸들.Add(좌)
                Dim 가운 As New Hwpx표칸 With {.가로정렬 = "LEFT", .테두리색 = 연선}
                ' The unit line is skipped when Item3 is null or blank.
                If If(it.Item3, "").Trim() <> "" Then 가운.줄들.Add(New Hwpx칸줄 With {.Text = "■ " & it.Item3, .SizePt = 10, .Bold = True, .Color = 파랑})
                If it.Item4.Count > 0 Then
                    For Each t In it.Item4
                        가운.줄들.Add(New Hwpx칸줄 With {.Text = t, .SizePt = 9.5F, .Color = 본글})
                    Next
                Else
                    가운.줄들.Add(New Hwpx칸줄 With {.Text = it.Item5, .SizePt = 9.5F, .Color = 흐림})
                End If
                줄.칸들.Add(가운)
                줄.칸들.Add(New Hwpx표칸 With {.배경 = "#FFFDF6", .테두리색 = 연선})
                표.줄들.Add(줄)
            Next
            문서.블록들.Add(표)
            문서.블록들.Add(P("오른쪽 칸은 비워 두었습니다 — 담임 선생님이 안내 말씀을 적어 보내거나, 가정에서 자유롭게 쓰실 수 있습니다.",
                              9.5F, False, "#8A6216", "CENTER"))
        End Sub

        ''' <summary>기본(통신문) 표 한 개를 만든다 — 「주 · 기간 | 단원 | 배우는 내용」. 보호자 확인란은 꼬리에서 넣는다.</summary>
        Private Shared Function 통신문표만들기(src As List(Of JindoNoticeHtml.주묶음)) As Hwpx표
            ' Uses the same 접기 rows as the home design. Both Append's letter design and
            ' AppendLetterMulti call this builder.
            Dim 표항목 = JindoNoticeHtml.접기(src)
            ' 비율분(0.85, 1.25, 1.9): 9035.5 and 13287.5 round to even (9036 and 13288), so the last
            ' column gets 20196 rather than 1.9 × 10630 = 20197.
            Dim 표 As New Hwpx표 With {.열폭 = 비율분(0.85, 1.25, 1.9), .바깥테두리색 = "#C9D5E1"}
            Dim 머리 As New Hwpx표줄 With {.높이 = 600}
            ' Three navy header cells, one per column.
            For Each 머리글 In {"주 · 기간", "단원", "배우는 내용"}
                머리.칸들.Add(New Hwpx표칸(머리글, 10, True, "#FFFFFF") With {.배경 = 남색, .테두리색 = 남색})
            Next
            표.줄들.Add(머리)
            For Each it In 표항목
                Dim 줄 As New Hwpx표줄()
                Dim 좌 As New Hwpx표칸 With {.배경 = "#F7FAFC", .테두리색 = 연선}
                좌.줄들.Add(New Hwpx칸줄 With {.Text = it.Item1, .SizePt = 10, .Bold = True, .Color = 진글})
                좌.줄들.Add(New Hwpx칸줄 With {.Text = it.Item2, .SizePt = 8.5F, .Color = 연회색})
                줄.칸들.Add(좌)
                줄.칸들.Add(New Hwpx표칸(it.Item3, 10, True, 파랑) With {.가로정렬 = "LEFT", .테두리색 = 연선})
                ' Topics share one cell joined with " · ". Otherwise the Item5 fallback appears in
                ' the faded colour.
                If it.Item4.Count > 0 Then
                    줄.칸들.Add(New Hwpx표칸(String.Join(" · ", it.Item4), 10, False, 본글) With {.가로정렬 = "LEFT", .테두리색 = 연선})
                Else
                    줄.칸들.Add(New Hwpx표칸(it.Item5, 10, False, 흐림) With {.가로정렬 = "LEFT", .테두리색 = 연선})
                End If
                표.줄들.Add(줄)
            Next
            Return 표
        End Function

        ''' <summary>기본(통신문) 디자인의 꼬리 — 주석·학교장 이름·보호자 확인란(켜진 경우). 다중 절 종합 통신문이 함께 쓴다.</summary>
        Private Shared Sub 통신문꼬리넣기(문서 As Hwpx문서, 학교 As String, 보호자칸 As Boolean)
            문서.블록들.Add(P("· 가정에서 자녀와 함께 배운 내용을 이야기해 주시면 학습에 도움이 됩니다.", 9.5F, False, 본글, "LEFT"))
            문서.블록들.Add(P("· 학습 내용은 학급 사정에 따라 조정될 수 있으며, 바뀔 때에는 다시 안내해 드립니다.", 9.5F, False, 본글, "LEFT"))
            문서.블록들.Add(P(String.Join(" ", (학교 & "장").ToCharArray().Select(Function(ch) ch.ToString())), 14, True, 진글, "CENTER"))
            ' The cut line and the slip from HaksaNoticeDoc.확인란넣기 are added only when 보호자칸 is
            ' True. The spaced-out school name above comes first regardless.
            If 보호자칸 Then
                문서.블록들.Add(P("✂ ─────────────────  아래 칸을 적어 담임 선생님께 보내 주세요  ─────────────────",
                                  8.5F, False, 연회색, "CENTER"))
                HaksaNoticeDoc.확인란넣기(문서)
            End If
        End Sub

        ' ── 기본: 표 한 개와 짧은 문구 ──
        Private Shared Sub 통신문그리기(문서 As Hwpx문서, src As List(Of JindoNoticeHtml.주묶음), 학교 As String, 보호자칸 As Boolean)
            문서.블록들.Add(P("■ 배우는 내용", 12, True, 진글, "LEFT"))
            문서.블록들.Add(통신문표만들기(src))
            통신문꼬리넣기(문서, 학교, 보호자칸)
        End Sub

        ''' <summary>
        ''' 전 과목을 한 화면에 묶는 가정통신문 — <c>절들</c> 은 (과목명, 그 과목의 주 묶음들). 절마다
        ''' “■ 과목” 제목을 달고 단정한 <c>기본(통신문)</c> 표를 그대로 그린 뒤 한 번만 꼬리를 넣는다.
        ''' 한 과목의 내용은 따로 떼지 않고 한 표에 모은다.
        ''' </summary>
        Public Shared Sub AppendLetterMulti(문서 As Hwpx문서, 절들 As List(Of Tuple(Of String, List(Of JindoNoticeHtml.주묶음))),
                                     학교 As String, 학년도 As String, 학기 As String, 학년 As Integer,
                                     반라벨 As String, 담임 As String, 보호자칸 As Boolean)
            ' A null list is treated as empty, and null tuples and subjects whose week list is
            ' null or empty are dropped. If none remain, nothing is added, not even the page
            ' break.
            Dim 과목들 = If(절들, New List(Of Tuple(Of String, List(Of JindoNoticeHtml.주묶음)))) _
                         .Where(Function(t) t IsNot Nothing AndAlso t.Item2 IsNot Nothing AndAlso t.Item2.Count > 0).ToList()
            If 과목들.Count = 0 Then Return
            ' Same page-break rule as Append, so each section starts on its own page.
            If 문서.블록들.Count > 0 Then 문서.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 2, .PageBreak = True})
            ' The title names all subjects instead of one, e.g. "3학년 2반 전과목 학습 안내".
            Dim 타이틀 = 학년 & "학년 " & 반라벨 & " 전과목 학습 안내"

            ' This builds the same two-column borderless header as Append's letter design.
            Dim 머리 As New Hwpx표 With {.열폭 = 비율분(1, 1), .바깥테두리색 = 남색}
            Dim 머리줄 As New Hwpx표줄
            머리줄.칸들.Add(New Hwpx표칸(학교, 13, True, 진글) With {.가로정렬 = "LEFT", .테두리없음 = True})
            Dim 머리오른 As New Hwpx표칸 With {.가로정렬 = "RIGHT", .테두리없음 = True}
            머리오른.줄들.Add(New Hwpx칸줄 With {.Text = "가정통신문", .SizePt = 8.5F, .Color = 회색})
            머리오른.줄들.Add(New Hwpx칸줄 With {.Text = 학년도 & "학년도 " & 학기, .SizePt = 8.5F, .Color = 회색})
            머리줄.칸들.Add(머리오른)
            머리.줄들.Add(머리줄)
            문서.블록들.Add(머리)
            문서.블록들.Add(P(타이틀, 18, True, 진글, "CENTER"))
            문서.블록들.Add(P(If(If(담임, "").Trim() = "", "", "담임 " & 담임 & " · ") & 학년도 & "학년도 " & 학기, 9.5F, False, 회색, "CENTER"))
            문서.블록들.Add(P("학부모님께", 10.5F, False, 본글, "LEFT"))
            문서.블록들.Add(P("가정에 늘 평안이 함께하기를 바랍니다. 우리 반에서 배우게 될 내용을 과목별로 아래와 같이 안내해 드리오니, 가정에서도 함께 살펴보시고 자녀와 이야기 나누어 주시면 학습에 큰 도움이 되겠습니다.",
                              10.5F, False, 본글, "LEFT"))

            ' Each subject gets a heading and its own table, with weeks filtered and sorted by 주
            ' as in Append, then a small gap. The tail and closing note are added once after the
            ' last subject.
            For Each 과목 In 과목들
                문서.블록들.Add(P("■ " & 과목.Item1, 12, True, 진글, "LEFT"))   ' 과목 제목(절 시작)
                문서.블록들.Add(통신문표만들기(과목.Item2.Where(Function(x) x IsNot Nothing).OrderBy(Function(x) x.주).ToList()))   ' 과목별 표
                문서.블록들.Add(P("", 2, False, 본글, "LEFT"))
            Next
            통신문꼬리넣기(문서, 학교, 보호자칸)
            문서.블록들.Add(P("학습 내용은 학급 사정에 따라 조정될 수 있습니다.", 9, False, 연회색, "CENTER"))
        End Sub

    End Class

End Namespace

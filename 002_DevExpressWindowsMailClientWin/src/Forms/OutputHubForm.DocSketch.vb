' Draws fixed sample previews of output documents onto a Graphics surface: a centred title block,
' a five-day timetable, a three-week calendar, an event table and a list table. Each sketch method
' takes an origin and a width, lays out cells from hard-coded sample rows, and reads a Dictionary
' of option flags in which a missing key falls back to a per-option default. Header and label
' cells all go through 머리칸, and each sketch ends with a hint line from 안내줄 placed 12 pixels below
' the last row it drew. The two table sketches follow one pattern: they build an ordered list of
' column names with base widths, scale every width by 폭 over their sum, and look up each column's
' text by name in the sample row.
Namespace Forms
Partial Public Class OutputHubForm
    Inherits EduXtraForm

    ' 출력 문서 맛보기 그리기 — 문서 머리, 시간표, 달력, 행사표, 목록. 실제 자료는 [미리보기]에서 본다.

    ''' <summary>
    ''' 문서 머리 — 가운데 굵게 문서 이름(앞에 학년·반 또는 학년), 그 아래 학교·학년도·학기 안내.
    ''' </summary>
    Private Sub 문서머리(g As Graphics, card As Rectangle, d As 문서)
        ' 진도표류(basic/yeargrid/jindoweek/jindomonth)는 앞에 학년+반, hangsa/kancurri/kansisu는 학년만.
        Dim 제목 As String = d.Name
        ' The title prefix depends only on d.Code: the four codes tested first get grade and class
        ' text in front, the three in the ElseIf get grade text only, and any other code keeps
        ' d.Name unchanged.
        If d.Code = "basic" OrElse d.Code = "yeargrid" _
           OrElse d.Code = "jindoweek" OrElse d.Code = "jindomonth" Then
            제목 = cboGrade.Text & " " & cboBan.Text & " " & d.Name
        ElseIf d.Code = "hangsa" OrElse d.Code = "kancurri" OrElse d.Code = "kansisu" Then
            제목 = cboGrade.Text & " " & d.Name
        End If

        Using 글제 As New Font("맑은 고딕", 12, FontStyle.Bold), b As New SolidBrush(Color.FromArgb(30, 48, 70))
            ' The measured width centres the text: with a 300-wide card and a 120-wide title, the
            ' text starts (300 − 120) / 2 = 90 pixels in from card.X.
            Dim sz = g.MeasureString(제목, 글제)
            g.DrawString(제목, 글제, b, card.X + (card.Width - sz.Width) / 2, card.Y + 14)
        End Using

        ' 학교 · 연도 · 학기
        Dim 안내 As String = AppSettings.gSchool & " · " & AppSettings.gYear & "학년도 " & cboHakki.Text
        ' The info line uses a fixed offset of 40 from the card top, which keeps it below the 12pt
        ' bold title drawn at offset 14.
        Using 작은 As New Font("맑은 고딕", 9), b As New SolidBrush(Color.FromArgb(130, 145, 162))
            Dim sz = g.MeasureString(안내, 작은)
            g.DrawString(안내, 작은, b, card.X + (card.Width - sz.Width) / 2, card.Y + 40)
        End Using
    End Sub

    ''' <summary>
    ''' 진도표(시간표류 · 주제 중심 운영안) — 가로 월~금 5칸, 왼쪽 세로 1교시~5교시.
    ''' 주제 중심 운영안에서 "주제함께"가 켜지면 칸마다 과목 아래에 단원명을 함께 그린다.
    ''' "색"은 기본 켜짐, "시수합계"가 켜지면 아래에 시수 줄이 붙는다.
    ''' </summary>
    Private Sub 시간표맛보기(g As Graphics, x0 As Integer, y0 As Integer, 폭 As Integer, 코드 As String,
                        켜짐 As Dictionary(Of String, Boolean))
        ' Row r of 시간표 is period r + 1 and column c is day c. Empty strings still get a filled and
        ' bordered cell but no text.
        Dim 요일() As String = {"월", "화", "수", "목", "금"}
        Dim 시간표 As String()() = {
            New String() {"창체", "국어", "국어", "국어", "국어"},
            New String() {"수학", "통합", "창체", "창체", "창체"},
            New String() {"통합", "국어", "통합", "통합", "수학"},
            New String() {"수학", "통합", "통합", "통합", "통합"},
            New String() {"통합", "통합", "", "국어", ""}
        }

        ' Indexed by row r only, so every day in one period row shows the same unit name.
        Dim 대강의 As String() = {"1. 즐거운 학교", "2. 소리와 글자", "3. 문장 만들기", "4. 우리 이웃", "5. 마무리"}
        ' 주제 중심 운영안(jindoweek)에서 "주제함께"가 켜지면, 칸마다 단원명을 함께 그리고 칸을 조금 키운다.
        Dim 이중줄 As Boolean = (코드 = "jindoweek" AndAlso 켜짐.ContainsKey("주제함께") AndAlso 켜짐("주제함께"))

        ' ---------- 크기 ----------
        Dim x교시 = 54 ' 왼쪽 세로줄(1교시~5교시) 폭
        ' Floating division keeps day columns even, for example 폭 = 554 gives (554 − 54) / 5 =
        ' 100. Header cells receive CInt of this value while body cells use the float, so their
        ' edges can differ by a pixel after rounding.
        Dim 칸폭 = (폭 - x교시) / 5.0F
        Dim 머리높이 = 30
        ' 칸 높이 — "이중줄"일 때만 키운다.
        Dim 칸높이 = If(이중줄, 44, 34)

        ' ---------- 머리줄: 왼쪽 "교시"칸 + 요일 ----------
        머리칸(g, x0, y0, x교시, 머리높이, "교시", True)
        For c = 0 To 4
            머리칸(g, CInt(x0 + x교시 + c * 칸폭), y0, CInt(칸폭), 머리높이, 요일(c), True)
        Next

        ' y always holds the bottom of the last drawn row, so the 시수 row and the hint line attach
        ' below whatever height the rows reached.
        Dim y As Integer = y0 + 머리높이

        ' ---------- 5교시 본문 ----------
        For r = 0 To 4
            ' 왼쪽 세로줄(1교시~5교시)
            머리칸(g, x0, y, x교시, 칸높이, (r + 1) & "교시", False)

            For c = 0 To 4
                Dim 칸 As New RectangleF(x0 + x교시 + c * 칸폭, y, 칸폭, 칸높이)
                Dim 내용 As String = 시간표(r)(c)

                ' ① 옵션 색 — "색" 옵션이 켜져 있으면(기본) 창체·통합 칸에 색, 끄면 희게.
                Dim 색칠 As Boolean = If(켜짐.ContainsKey("색"), 켜짐("색"), True)
                ' The default is white, and only 창체 and 통합 cells are tinted, and only when 색칠 is
                ' on. A missing "색" key counts as on.
                Dim 안색 As Color = Color.White
                If 색칠 AndAlso 내용 = "창체" Then 안색 = Color.FromArgb(240, 232, 255)
                If 색칠 AndAlso 내용 = "통합" Then 안색 = Color.FromArgb(255, 244, 226)
                ' The fill is drawn before the border so the border line stays visible on top.
                Using 씨앗칸 As New SolidBrush(안색)
                    g.FillRectangle(씨앗칸, 칸)
                End Using
                Using 테두리 As New Pen(Color.FromArgb(219, 227, 235))
                    g.DrawRectangle(테두리, 칸.X, 칸.Y, 칸.Width, 칸.Height)
                End Using

                ' Blank cells skip both the subject and the unit name, so in 이중줄 mode an empty
                ' slot shows no unit either.
                If 내용 <> "" Then
                    ' 과목
                    Using 글 As New Font("맑은 고딕", 9.5F), 글붓 As New SolidBrush(Color.FromArgb(40, 56, 74))
                        ' In 이중줄 mode the subject is anchored to the top, 3 pixels down, leaving
                        ' the bottom for the unit name, which is aligned Far. Otherwise the
                        ' subject is centred vertically in the 34-high cell.
                        Dim 줄 As New StringFormat() With {.Alignment = StringAlignment.Center,
                                                        .LineAlignment = CType(If(이중줄, StringAlignment.Near, StringAlignment.Center), StringAlignment)}
                        ' 이중줄이면 칸 윗쪽, 아니면 칸 가운데.
                        g.DrawString(내용, 글, 글붓, New RectangleF(칸.X, 칸.Y + (If(이중줄, 3, 0)), 칸.Width, 칸.Height), 줄)
                    End Using
                    ' ② 단원명 — 이중줄이면 녹색 작은 글로 과목 아래에
                    If 이중줄 Then
                        Using 글 As New Font("맑은 고딕", 7.5F), 글붓 As New SolidBrush(Color.FromArgb(28, 110, 70))
                            ' NoWrap with EllipsisCharacter keeps a long unit name on one line and
                            ' cuts it with an ellipsis rather than spilling over the subject.
                            Dim 줄 As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Far,
                                                               .Trimming = StringTrimming.EllipsisCharacter,
                                                               .FormatFlags = StringFormatFlags.NoWrap}
                            ' The text rectangle is inset 2 pixels on each side and 3 from the
                            ' bottom, so it does not touch the cell border.
                            g.DrawString(대강의(r), 글, 글붓, New RectangleF(칸.X + 2, 칸.Y, 칸.Width - 4, 칸.Height - 3), 줄)
                        End Using
                    End If
                End If
            Next

            ' Rows advance by 칸높이, which is 44 in 이중줄 mode and 34 otherwise.
            y += 칸높이
        Next

        ' ④ 시수 합계 — "시수 합계" 옵션이 켜져 있으면 아래에 한 줄
        If 켜짐.ContainsKey("시수합계") AndAlso 켜짐("시수합계") Then
            머리칸(g, x0, y, x교시, 30, "시수", False)
            ' Every day in the total row shows the fixed text "5", and nothing here counts the
            ' timetable cells.
            For c = 0 To 4
                머리칸(g, CInt(x0 + x교시 + c * 칸폭), y, CInt(칸폭), 30, "5", False)
            Next
            ' Advancing past the 30-high total row keeps the hint line below it.
            y += 30
        End If

        안내줄(g, x0, y + 12, "고른 옵션대로 나옵니다. 실제 자료는 [미리보기]에서 봅니다.")
    End Sub

    ''' <summary>
    ''' 달력(월~금 줄, 3주). 달마다 한 장씩 나온다.
    ''' 행사 날은 붉은 날짜로, "색"(기본 켜짐)이면 분홍 바탕, "행사 표시"가 켜지면 날짜 옆에 행사명이 붙는다.
    ''' </summary>
    Private Sub 달력맛보기(g As Graphics, x0 As Integer, y0 As Integer, 폭 As Integer, 켜짐 As Dictionary(Of String, Boolean))
        Dim 요일() As String = {"월", "화", "수", "목", "금"}
        ' Each weekday column is a fifth of 폭, and 줄높이 leaves room for a date plus three body
        ' lines.
        Dim 칸폭 = 폭 / 5.0F
        Dim 머리높이 = 30
        Dim 줄높이 = 78

        ' 요일 머리
        For c = 0 To 4
            머리칸(g, CInt(x0 + c * 칸폭), y0, CInt(칸폭), 머리높이, 요일(c), True)
        Next

        ' 날짜 rises by 1 per weekday and by 2 more after each row, so the rows read 2–6, 9–13 and
        ' 16–20. The value 6 therefore occurs once, in the Friday column of the first row.
        Dim 날짜 As Integer = 2 ' 3월 첫 주 예시
        Dim y As Integer = y0 + 머리높이
        For r = 0 To 2
            For c = 0 To 4
                Dim 칸 As New RectangleF(x0 + c * 칸폭, y, 칸폭, 줄높이)
                ' 6일 = 예시 행사일
                Dim 행사 As Boolean = (날짜 = 6)
                ' 색 옵션 켜짐(기본)이면 행사 날에 부드러운 분홍을 그린다.
                Dim 색칠 As Boolean = If(켜짐.ContainsKey("색"), 켜짐("색"), True)
                ' The pink background needs both an event day and 색칠. The red date colour below
                ' depends on the event alone.
                Using 배경 As New SolidBrush(If(행사 AndAlso 색칠, Color.FromArgb(255, 235, 235), Color.White))
                    g.FillRectangle(배경, 칸)
                End Using
                Using 테두리 As New Pen(Color.FromArgb(219, 227, 235))
                    g.DrawRectangle(테두리, 칸.X, 칸.Y, 칸.Width, 칸.Height)
                End Using
                ' 날짜 + (옵션 켜짐이면) 행사 표시 — 행사 날은 붉게
                Using 날글 As New Font("맑은 고딕", 8.5F, FontStyle.Bold)
                    Using 날붓 As New SolidBrush(If(행사, Color.FromArgb(165, 42, 42), Color.FromArgb(60, 80, 100)))
                        Dim 글 As String = 날짜.ToString
                        ' The event name is added only when a "행사표시" key exists and is true, so it
                        ' defaults to off, unlike "색".
                        If 행사 AndAlso 켜짐.ContainsKey("행사표시") AndAlso 켜짐("행사표시") Then 글 &= "  삼일절"
                        g.DrawString(글, 날글, 날붓, 칸.X + 5, 칸.Y + 3)
                    End Using
                End Using
                ' 칸 안 내용: 학년별 진도 (맛보기: 국·수·통)
                Using 본문 As New Font("맑은 고딕", 7.5F)
                    Using 글붓 As New SolidBrush(Color.FromArgb(70, 86, 104))
                        ' An event cell shows no body text, while other cells get three
                        ' vbLf-separated lines drawn 20 pixels below the cell top, under the date.
                        Dim 글 As String = If(행사, "", "1 국어" & vbLf & "2 수학" & vbLf & "3 통합")
                        g.DrawString(글, 본문, 글붓, New RectangleF(칸.X + 5, 칸.Y + 20, 칸.Width - 8, 칸.Height - 22))
                    End Using
                End Using
                날짜 += 1
            Next
            ' 날짜 has already moved past Friday in the inner loop, and the extra 2 added next skips
            ' the weekend.
            y += 줄높이
            날짜 += 2 ' 주말 건너뜀
        Next

        안내줄(g, x0, y + 12, "달마다 한 장으로 나옵니다. 실제 자료는 [미리보기]에서 봅니다.")
    End Sub

    ''' <summary>
    ''' 행사표 맛보기 — 고른 열만 나온다(비고는 기본 꺼짐, 나머지 옵션 열은 기본 켜짐). 학교판에는 적용학년 열이 붙는다.
    ''' </summary>
    Private Sub 행사맛보기(g As Graphics, x0 As Integer, y0 As Integer, 폭 As Integer, 학교냐 As Boolean, 켜짐 As Dictionary(Of String, Boolean))
        ' The insertion order of 열정보 fixes the left-to-right column order, and Item2 is each
        ' column's unscaled width.
        Dim 열정보 As New List(Of Tuple(Of String, Integer))
        열정보.Add(Tuple.Create("날짜", 56))
        열정보.Add(Tuple.Create("행사명", 130))
        ' 적용학년 depends only on 학교냐, not on any 켜짐 flag.
        If 학교냐 Then 열정보.Add(Tuple.Create("적용학년", 76))
        ' This and the next four optional columns default to shown when their key is missing.
        If If(켜짐.ContainsKey("시간"), 켜짐("시간"), True) Then 열정보.Add(Tuple.Create("시간", 62))
        If If(켜짐.ContainsKey("적용과목"), 켜짐("적용과목"), True) Then 열정보.Add(Tuple.Create("적용과목", 66))
        If If(켜짐.ContainsKey("학습주제"), 켜짐("학습주제"), True) Then 열정보.Add(Tuple.Create("학습주제", 120))
        If If(켜짐.ContainsKey("관련영역"), 켜짐("관련영역"), True) Then 열정보.Add(Tuple.Create("관련영역", 92))
        If If(켜짐.ContainsKey("업무부서"), 켜짐("업무부서"), True) Then 열정보.Add(Tuple.Create("업무부서", 72))
        ' 비고 is the only column here that defaults to hidden when its key is missing.
        If If(켜짐.ContainsKey("비고"), 켜짐("비고"), False) Then 열정보.Add(Tuple.Create("비고", 70))

        ' With 학교냐 true and default options, the widths sum to 56 + 130 + 76 + 62 + 66 + 120 + 92
        ' + 72 = 674. A 폭 of 674 gives 배율 1.0, and a 폭 of 600 gives about 0.89.
        Dim 만능 As Integer = 열정보.Sum(Function(z) z.Item2)
        ' VB's / is floating division, so 배율 keeps its fraction. The ≤ 0 check keeps the divisor
        ' away from zero; here the sum is at least 186, because 날짜 and 행사명 are always added.
        Dim 배율 = If(만능 <= 0, 1.0F, CSng(폭 / 만능))

        ' 학교판 맛보기 예시(날짜 / 행사명 / 적용학년 / 시간 / 적용과목 / 학습주제 / 관련영역 / 업무부서 / 비고)
        Dim 예시 As String()() = {
            New String() {"3.3", "입학식", "1학년", "1교시", "창체(자)", "입학을 축하해요", "안전", "교무부", ""},
            New String() {"3.10", "학급임원선거", "전학년", "2교시", "창체(자)", "우리 반 임원 뽑기", "민주시민", "교무부", ""},
            New String() {"4.13", "과학의 날", "3~6학년", "3~4교시", "과학", "과학 상상화 그리기", "과학", "과학부", ""},
            New String() {"5.7", "학년별 놀이마당", "1,2학년", "4교시", "체육", "함께 노는 날", "인성", "체육부", ""},
            New String() {"7.24", "여름방학식", "전학년", "1교시", "창체(자)", "안전한 방학 나기", "안전", "교무부", ""}
        }
        ' 키 maps each possible column name to its index in a 예시 row, and it has an entry for every
        ' name 열정보 can hold, so the lookup in the row loop finds each column.
        Dim 키 = New Dictionary(Of String, Integer)
        키.Add("날짜", 0) : 키.Add("행사명", 1) : 키.Add("적용학년", 2) : 키.Add("시간", 3)
        키.Add("적용과목", 4) : 키.Add("학습주제", 5) : 키.Add("관련영역", 6) : 키.Add("업무부서", 7) : 키.Add("비고", 8)

        Dim 칸높이 = 30
        Dim 글높이 = 32

        ' 머리줄
        Dim 위치x = CSng(x0)
        ' 위치x accumulates scaled float widths, while each header cell is drawn with a CInt width,
        ' so header edges can sit up to a pixel off the body cells.
        For Each 조각 As Tuple(Of String, Integer) In 열정보
            머리칸(g, CInt(위치x), y0, CInt(조각.Item2 * 배율), 칸높이, 조각.Item1, True)
            위치x += 조각.Item2 * 배율
        Next

        ' Body rows start under the 30-high header and are 32 pixels tall each.
        Dim 글y = y0 + 칸높이
        For 순 = 0 To 예시.Length - 1
            ' 행
            위치x = x0
            For Each 조각 As Tuple(Of String, Integer) In 열정보
                Dim 조각너비 = 조각.Item2 * 배율
                Dim 칸 As New RectangleF(위치x, 글y, 조각너비, 글높이)
                Using 흰 As New SolidBrush(Color.White)
                    g.FillRectangle(흰, 칸)
                End Using
                Using 테두리 As New Pen(Color.FromArgb(219, 227, 235))
                    g.DrawRectangle(테두리, 칸.X, 칸.Y, 칸.Width, 칸.Height)
                End Using

                ' 칸 글 — 끝 자르기 + 위아래 가운데
                Dim 글 As String = 예시(순)(키(조각.Item1))
                Using 본문 As New Font("맑은 고딕", 8.5F), 글붓 As New SolidBrush(Color.FromArgb(48, 62, 78))
                    ' 행사명 and 학습주제 are left-aligned. All other columns are centred, and every cell
                    ' is trimmed to one line with an ellipsis.
                    Dim 줄 As New StringFormat() With {.Alignment = If(조각.Item1 = "행사명" OrElse 조각.Item1 = "학습주제", StringAlignment.Near, StringAlignment.Center),
                                                       .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter,
                                                       .FormatFlags = StringFormatFlags.NoWrap}
                    ' The text is inset 4 pixels on each side, so trimmed text stops short of the
                    ' border.
                    g.DrawString(글, 본문, 글붓, New RectangleF(칸.X + 4, 칸.Y, 칸.Width - 8, 칸.Height), 줄)
                End Using
                위치x += 조각너비
            Next
            글y += 글높이
        Next

        안내줄(g, x0, 글y + 12, "체크한 칸만 열로 나옵니다. 실제 자료는 [미리보기]에서 봅니다.")
    End Sub

    ''' <summary>
    ''' 목록 맛보기 — 교과별 시수 배분표(kansisu)는 영역명·계획·1학기·2학기·합계·남은 열,
    ''' 그 밖의 목록은 순·학기·교과·단원명·학습주제·관련영역 열에 대단원·학습활동·쪽수·비고(기본 꺼짐)를 고른 대로 붙인다.
    ''' </summary>
    Private Sub 목록맛보기(g As Graphics, x0 As Integer, y0 As Integer, 폭 As Integer, 코드 As String, 켜짐 As Dictionary(Of String, Boolean))
        Dim 열정보 As New List(Of Tuple(Of String, Integer))
        Dim 예시 As String()()
        ' kansisu gets six fixed columns with no options. Every other code gets six fixed columns
        ' plus up to four optional ones, each defaulting to hidden.
        If 코드 = "kansisu" Then
            열정보.Add(Tuple.Create("영역명", 150))
            열정보.Add(Tuple.Create("계획", 60))
            열정보.Add(Tuple.Create("1학기", 60))
            열정보.Add(Tuple.Create("2학기", 60))
            열정보.Add(Tuple.Create("합계", 60))
            열정보.Add(Tuple.Create("남은", 60))
            예시 = New String()() {
                New String() {"안전교육", "22", "12", "9", "21", "-1"},
                New String() {"교통안전", "12", "5", "7", "12", "0"},
                New String() {"보건교육", "8", "4", "4", "8", "0"},
                New String() {"진로교육", "6", "3", "3", "6", "0"},
                New String() {"독서교육", "10", "6", "4", "10", "0"}
            }
        Else
            열정보.Add(Tuple.Create("순", 34))
            열정보.Add(Tuple.Create("학기", 46))
            열정보.Add(Tuple.Create("교과", 46))
            열정보.Add(Tuple.Create("단원명", 110))
            열정보.Add(Tuple.Create("학습주제", 130))
            열정보.Add(Tuple.Create("관련영역", 92))
            If If(켜짐.ContainsKey("대단원"), 켜짐("대단원"), False) Then 열정보.Add(Tuple.Create("대단원", 86))
            If If(켜짐.ContainsKey("학습활동"), 켜짐("학습활동"), False) Then 열정보.Add(Tuple.Create("학습활동", 110))
            If If(켜짐.ContainsKey("쪽수"), 켜짐("쪽수"), False) Then 열정보.Add(Tuple.Create("쪽수", 46))
            If If(켜짐.ContainsKey("비고"), 켜짐("비고"), False) Then 열정보.Add(Tuple.Create("비고", 70))
            예시 = New String()() {
                New String() {"1", "1학기", "국어", "1. 즐거운 학교", "친구와 인사해요", "인성", "1단원", "역할놀이", "8~11", ""},
                New String() {"2", "1학기", "통합", "2. 봄이 왔어요", "봄나들이 안전", "안전", "2단원", "현장체험", "12~15", ""},
                New String() {"3", "1학기", "창체", "학급자치", "우리 반 약속", "민주시민", "", "토의하기", "", ""},
                New String() {"4", "2학기", "국어", "3. 이야기 나라", "책 읽는 즐거움", "독서", "3단원", "독서토론", "20~23", ""},
                New String() {"5", "2학기", "통합", "4. 겨울 나기", "겨울철 건강", "보건", "4단원", "손씻기", "24~27", ""}
            }
        End If

        ' This first dictionary is replaced in both branches below, so only the branch matching 코드
        ' takes effect.
        Dim 키 As New Dictionary(Of String, Integer)
        If 코드 = "kansisu" Then
            키 = New Dictionary(Of String, Integer) From {
                {"영역명", 0}, {"계획", 1}, {"1학기", 2}, {"2학기", 3}, {"합계", 4}, {"남은", 5}
            }
        Else
            키 = New Dictionary(Of String, Integer) From {
                {"순", 0}, {"학기", 1}, {"교과", 2}, {"단원명", 3}, {"학습주제", 4},
                {"관련영역", 5}, {"대단원", 6}, {"학습활동", 7}, {"쪽수", 8}, {"비고", 9}
            }
        End If

        ' Default non-kansisu widths sum to 34 + 46 + 46 + 110 + 130 + 92 = 458, and kansisu
        ' widths sum to 150 + 60 × 5 = 450. Either sum is then stretched or shrunk to 폭.
        Dim 만능 As Integer = 열정보.Sum(Function(z) z.Item2)
        Dim 배율 = If(만능 <= 0, 1.0F, CSng(폭 / 만능))

        Dim 칸높이 = 30
        Dim 글높이 = 32

        ' 머리줄
        Dim 위치x = CSng(x0)
        For Each 조각 As Tuple(Of String, Integer) In 열정보
            머리칸(g, CInt(위치x), y0, CInt(조각.Item2 * 배율), 칸높이, 조각.Item1, True)
            위치x += 조각.Item2 * 배율
        Next

        Dim 글y = y0 + 칸높이
        For 순 = 0 To 예시.Length - 1
            ' 행
            위치x = x0
            For Each 조각 As Tuple(Of String, Integer) In 열정보
                Dim 조각너비 = 조각.Item2 * 배율
                Dim 칸 As New RectangleF(위치x, 글y, 조각너비, 글높이)
                Using 흰 As New SolidBrush(Color.White)
                    g.FillRectangle(흰, 칸)
                End Using
                Using 테두리 As New Pen(Color.FromArgb(219, 227, 235))
                    g.DrawRectangle(테두리, 칸.X, 칸.Y, 칸.Width, 칸.Height)
                End Using

                ' 예시에 없는 열은 빈칸
                Dim 글 As String = ""
                ' Text is taken only when the column name is in 키 and its index falls inside the
                ' row. Otherwise 글 stays empty and the cell prints blank.
                If 키.ContainsKey(조각.Item1) AndAlso 키(조각.Item1) < 예시(순).Length Then
                    글 = 예시(순)(키(조각.Item1))
                End If
                Using 본문 As New Font("맑은 고딕", 8.5F), 글붓 As New SolidBrush(Color.FromArgb(48, 62, 78))
                    ' The four text-heavy columns are left-aligned, while number and short-label
                    ' columns are centred.
                    Dim 줄 As New StringFormat() With {.Alignment = If(조각.Item1 = "단원명" OrElse 조각.Item1 = "학습주제" OrElse 조각.Item1 = "영역명" OrElse 조각.Item1 = "학습활동", StringAlignment.Near, StringAlignment.Center),
                                                       .LineAlignment = StringAlignment.Center, .Trimming = StringTrimming.EllipsisCharacter,
                                                       .FormatFlags = StringFormatFlags.NoWrap}
                    g.DrawString(글, 본문, 글붓, New RectangleF(칸.X + 4, 칸.Y, 칸.Width - 8, 칸.Height), 줄)
                End Using
                위치x += 조각너비
            Next
            글y += 글높이
        Next

        안내줄(g, x0, 글y + 12, If(코드 <> "kansisu", "체크한 칸만 열로 나옵니다.", "학년 하나에 한 장으로 나옵니다.") & " 실제 자료는 [미리보기]에서 봅니다.")
    End Sub

    ''' <summary>머리칸·이름칸 하나 — 바탕, 테두리, 가운데 글.</summary>
    Private Shared Sub 머리칸(g As Graphics, x As Integer, y As Integer, w As Integer, h As Integer, 글 As String, 머리냐 As Boolean)
        ' 머리냐 picks the darker tint and bold font for header cells, and the lighter tint and
        ' regular font for label cells such as period names.
        Dim 칸 As New Rectangle(x, y, w, h)
        Using 바탕 As New SolidBrush(If(머리냐, Color.FromArgb(238, 243, 249), Color.FromArgb(247, 250, 252)))
            g.FillRectangle(바탕, 칸)
        End Using
        Using 테두리 As New Pen(Color.FromArgb(206, 216, 226))
            g.DrawRectangle(테두리, 칸)
        End Using
        Using 글씨 As New Font("맑은 고딕", 9, If(머리냐, FontStyle.Bold, FontStyle.Regular))
            Using 글붓 As New SolidBrush(Color.FromArgb(42, 62, 88))
                Dim 줄 As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                ' Drawing into the rectangle with both alignments set to Center centres the text
                ' on both axes, and DrawString wraps text wider than w by default.
                g.DrawString(글, 글씨, 글붓, 칸, 줄)
            End Using
        End Using
    End Sub

    ''' <summary>맛보기 아래 안내 한 줄.</summary>
    Private Shared Sub 안내줄(g As Graphics, x As Integer, y As Integer, 글 As String)
        Using 글씨 As New Font("맑은 고딕", 8.5F)
            Using 글붓 As New SolidBrush(Color.FromArgb(120, 134, 150))
                ' The hint is drawn at a point with no bounding rectangle, so a long message is
                ' not wrapped and can run past 폭.
                g.DrawString(글, 글씨, 글붓, x, y)
            End Using
        End Using
    End Sub

End Class
End Namespace

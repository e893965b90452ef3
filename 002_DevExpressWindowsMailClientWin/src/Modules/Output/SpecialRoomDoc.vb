' Builds a landscape timetable of rooms by period and weekday, either as an HTML string (Build) or
' as an Hwpx문서 table (BuildDoc). Both outputs start from 자료만들기, which takes the room list from
' 방목록. It creates one row per period for each room slot, then fills day cells from the server's
' per-teacher plans and from its direct assignments. Periods with no filled cell are then dropped.
' Both builders return an empty result ("" or Nothing) when 자료만들기 yields Nothing.
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules.Output

    ''' <summary>
    ''' 특별실 전체 배정표 문서 생성기 — 순수 HTML/HWPX.
    ''' 가로형, 한 표에 요일 5열 + 교시마다 (교시 / 방 / 월..금) 행.
    ''' </summary>
    Public Class SpecialRoomDoc

        ''' <summary>
        ''' Rows are generated for periods 1 through 8 only, so a server entry whose 0-based time is
        ''' 8 or more matches no row and is not counted.
        ''' </summary>
        Private Const 교시수 As Integer = 8
        Private Shared ReadOnly 요일들() As String = {"월", "화", "수", "목", "금"}
        ''' <summary>
        ''' Seven headers that line up with the seven columns both builders emit: period, room, then
        ''' five weekday cells.
        ''' </summary>
        Private Shared ReadOnly 열이름() As String = {"교시", "특 별 실", "월", "화", "수", "목", "금"}

        ''' <summary>
        ''' 특별실 목록 조회 — 서버모드면 서버 자료, 자료가 없으면 PC DB 폴백.
        ''' </summary>
        Private Shared Function 방목록() As List(Of Tuple(Of String, Integer))
            ' Each tuple is a room name plus how many rows that room gets per period; a count of 2
            ' gives the room two rows so two entries can share a day cell.
            Dim lst As New List(Of Tuple(Of String, Integer))

            ' ── 서버모드: 서버 자료 ──
            Dim gCity As String = If(AppSettings.gCity, "")
            Dim gSchool As String = If(AppSettings.gSchool, "")
            Try
                If EduApiClient.UseServerApi() Then
                    Dim sv = EduApiClient.TukClassLoad(gCity, gSchool)
                    If sv IsNot Nothing Then
                        For Each r In sv
                            Dim nm As String = If(r("name"), "").Trim()
                            ' A missing count defaults to "1", and an unparsable one leaves k at 0
                            ' after TryParse, which the next line raises to 1.
                            Dim k As Integer = 1 : Integer.TryParse(If(r("count"), "1"), k)
                            If k <= 0 Then k = 1
                            If nm <> "" Then lst.Add(Tuple.Create(nm, k))
                        Next
                    End If
                End If
            Catch
            End Try

            ' The local database is read only when the server gave no usable rooms, including when
            ' the server call threw, since that Catch swallows the exception.
            If lst.Count = 0 Then
                Try
                    Dim dt = EasyEduDb.Get학교특별실상세()
                    For Each dr As DataRow In dt.Rows
                        Dim k As Integer = 1 : Integer.TryParse(dr("동시사용").ToString(), k)
                        ' Unlike the server branch, names are not checked for blanks here, and
                        ' Math.Max gives the same minimum of 1 for zero, negative or unparsable
                        ' values.
                        lst.Add(Tuple.Create(dr("이름").ToString(), Math.Max(1, k)))
                    Next
                Catch
                End Try
            End If
            Return lst
        End Function

        ''' <summary>
        ''' 특별실 배정 자료 — 서버 자료만 사용. 상세=True 는 전담 칸에 '학년-반 [과목,담당]',
        ''' False 는 '학년-반'만 기재.
        ''' 빈 표 방지: 전담 배정과 직접 배정이 모두 0건이면 Nothing.
        ''' </summary>
        Private Class 자료
            ''' <summary>
            ''' 방수 is the number of list entries, not rows: rooms A(1) and B(2) give 방수 2 but three
            ''' rows per period.
            ''' </summary>
            Public yr As String
            Public hakki As String
            Public 줄들 As New List(Of 줄)
            Public 방수 As Integer
            ''' <summary>
            ''' 자동건 and 직접건 count only placements that TryAssign accepted, so rejected or
            ''' overflowing entries do not appear in the totals.
            ''' </summary>
            Public 자동건 As Integer
            Public 직접건 As Integer
        End Class

        Private Class 줄
            Public 교시 As Integer
            Public 방 As String
            Public 칸() As String = {"", "", "", "", ""}   ' 월~금
            ''' <summary>
            ''' Only BuildDoc reads this flag, to colour plan-derived cells navy; Build ignores it.
            ''' </summary>
            Public 자동(4) As Boolean  ' 전담 자동 배정 칸 여부(문서에서 남색 글자)
        End Class

        Private Shared Function 자료만들기(hakki As String, 상세 As Boolean) As 자료
            Try
                Dim gCity As String = If(AppSettings.gCity, "")
                Dim gSchool As String = If(AppSettings.gSchool, "")
                Dim yr As String = AppSettings.gYear
                ' A blank term or "연간" is replaced by "1학기" before any server query and before it
                ' is shown in the subtitle.
                Dim hk As String = If(Not String.IsNullOrWhiteSpace(hakki) AndAlso hakki <> "연간", hakki, "1학기")
                Dim 방들 = 방목록()
                If 방들.Count = 0 Then Return Nothing
                Dim p As New 자료 With {.yr = yr, .hakki = hk, .방수 = 방들.Count}

                ' ── 교시·방별 줄 생성 ──
                For 교시 = 1 To 교시수
                    For Each t In 방들
                        For i = 1 To t.Item2
                            ' Rows are ordered by period, then room order, then slot, so each
                            ' period's rows are contiguous, which the builders' prevT grouping
                            ' relies on.
                            p.줄들.Add(New 줄 With {.교시 = 교시, .방 = t.Item1})
                        Next
                    Next
                Next

                ' ── 셀 배치 함수 (서버 자료 전용) ──
                Dim TryAssign = Function(day As Integer, time As Integer, 방 As String, 글 As String, 자동 As Boolean) As Boolean
                                    ' Days outside 0..4 are rejected; a missing day parses via
                                    ' Val("0") to 0 and lands in the Monday column.
                                    If day < 0 OrElse day > 4 Then Return False
                                    For Each t In p.줄들
                                        If t.교시 <> time + 1 OrElse t.방 <> 방 Then Continue For
                                        If t.칸(day) = "" Then
                                            t.칸(day) = 글
                                            t.자동(day) = 자동
                                            Return True
                                        End If
                                    Next
                                    Return False
                                End Function

                ' ── 서버모드: 전담 + 직접 배정 ──
                ' ★ 양쪽 다 시도. DB 폴백 없음. time 은 0-based(월1교시=0). day 0-based(월=0).
                ' ★ TryAssign 은 이미 채워진 칸에 덮어쓰지 않으므로 전담 → 직접 순서로 해도 안전.
                If EduApiClient.UseServerApi() Then
                    ' ── 전담 배정 ──
                    Try
                        Dim teachers = EduApiClient.TukTeacherLoad(gCity, gSchool, yr)
                        If teachers IsNot Nothing Then
                            For Each r In teachers
                                Dim t_id As String = If(r("id"), "").Trim()
                                Dim 과목 As String = If(r("name"), "").Trim()
                                If t_id = "" Then Continue For
                                ' Plans are fetched per teacher, so one request is made for each
                                ' teacher with a non-blank id.
                                Dim plans = EduApiClient.TukPlanLoad(gCity, gSchool, yr, hk, t_id)
                                If plans Is Nothing Then Continue For
                                For Each e In plans
                                    Dim room As String = If(e("room"), "")
                                    ' Plan entries with no room or with "." are skipped and never
                                    ' counted.
                                    If room = "" OrElse room = "." Then Continue For
                                    Dim g = (If(e("grade"), "")).Replace("학년", "")
                                    Dim cl = (If(e("cls"), "")).Replace("반", "")
                                    ' With grade "3학년" and cls "2반" this gives "3-2" or, when 상세,
                                    ' "3-2 [subject,name]", where the bracketed second item is the
                                    ' teacher row's name value.
                                    Dim 글 = If(상세, g & "-" & cl & " [" & e("subject") & "," & 과목 & "]", g & "-" & cl)
                                    If TryAssign(CInt(Val(If(e("day"), "0"))), CInt(Val(If(e("time"), "0"))), room, 글, True) Then p.자동건 += 1
                                Next
                            Next
                        End If
                    Catch
                        ' A rethrown exception reaches the outer Catch, so any failure while
                        ' loading plans makes the whole result Nothing, whereas a failure in the
                        ' direct-assignment block below is swallowed and keeps the cells already
                        ' placed.
                        Throw
                    End Try
                    ' ── 직접 배정 ──
                    Try
                        Dim assignments = EduApiClient.TukTotalLoad(gCity, gSchool, hk)
                        If assignments IsNot Nothing Then
                            For Each r In assignments
                                ' Direct entries use their subject text as is and are marked not
                                ' automatic; they only fill slots that plans left empty.
                                If TryAssign(CInt(Val(If(r("day"), "0"))), CInt(Val(If(r("time"), "0"))), If(r("room"), ""), If(r("subject"), ""), False) Then
                                    p.직접건 += 1
                                End If
                            Next
                        End If
                    Catch
                    End Try
                End If

                ' ── 전담·직접 배정이 모두 0건이면 빈 표 ──
                If p.자동건 = 0 AndAlso p.직접건 = 0 Then Return Nothing

                ' ── 배정이 하나도 없는 교시 제거 ──
                Dim AllowedPeriods = New HashSet(Of Integer)(p.줄들.Where(Function(z) z.칸.Any(Function(v) v <> "")).Select(Function(z) z.교시))
                p.줄들 = p.줄들.Where(Function(z) AllowedPeriods.Contains(z.교시)).ToList()
                Return p
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' 특별실 전체 배정표 HTML.
        ''' 상세=True: 전담 칸에 '학년-반 [과목,담당]' / 상세=False: 전담 칸에 학년-반만.
        ''' </summary>
        Public Shared Function Build(hakki As String, Optional 상세 As Boolean = True) As String
            ' An empty string, rather than an empty table, is returned when there are no rooms, no
            ' accepted placements or any thrown exception.
            Dim p = 자료만들기(hakki, 상세) : If p Is Nothing Then Return ""
            Dim sb As New StringBuilder()
            Dim 제목 As String = p.yr & "학년도 특별실 전체 배정표"
            sb.Append(EduDocStyle.문서머리(제목))
            sb.AppendLine("<div class=""sheet"">")
            sb.Append(EduDocStyle.제목줄(제목, p.yr & "학년도 " & p.hakki, AppSettings.gSchool))
            sb.AppendLine("<table>")
            sb.Append("<tr>")
            For Each h In 열이름 : sb.Append(String.Format("<th>{0}</th>", h)) : Next
            sb.AppendLine("</tr>")
            Dim prevT As Integer = -1
            For Each u In p.줄들
                sb.Append("<tr>")
                ' The period label is written only on the first row of each period group;
                ' following rows get an empty cell.
                sb.Append(If(u.교시 <> prevT, String.Format("<td class=""grp"">{0}교시</td>", u.교시), "<td></td>"))
                prevT = u.교시
                ' Room names and cell texts are HTML-encoded because they come from server or
                ' database data.
                sb.Append(String.Format("<td>{0}</td>", System.Net.WebUtility.HtmlEncode(u.방)))
                For d = 0 To 4 : sb.Append(String.Format("<td>{0}</td>", System.Net.WebUtility.HtmlEncode(u.칸(d)))) : Next
                sb.AppendLine("</tr>")
            Next
            sb.AppendLine("<tr class=""sum""><td colspan=""2"">합  계</td><td colspan=""5"">" &
                          String.Format("특별실 {0}개 · 전담 자동 {1}건 · 직접 배정 {2}건</td></tr>", p.방수, p.자동건, p.직접건))
            sb.AppendLine("</table>")
            sb.AppendLine("</div>")
            sb.Append(EduDocStyle.문서끝())
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' 특별실 전체 배정표 HWPX(한/글 .hwpx) — 한/글 진짜 표 객체.
        ''' </summary>
        Public Shared Function BuildDoc(hakki As String, Optional 지면 As EduDocStyle.지면규격 = Nothing, Optional 상세 As Boolean = True) As Hwpx문서
            Dim p = 자료만들기(hakki, 상세) : If p Is Nothing Then Return Nothing
            ' Without a supplied layout the 콤팩트 spec sets margins and font sizes.
            If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트()
            Dim d As New Hwpx문서() With {.용지가로 = True}
            지면.여백적용(d)
            Dim 제목 As String = p.yr & "학년도 특별실 전체 배정표"
            d.블록들.Add(New Hwpx문단() With {.Text = 제목, .SizePt = 지면.제목pt, .Bold = True, .Underline = True, .Color = "#1F3864", .Align = "CENTER"})
            d.블록들.Add(New Hwpx문단() With {.Text = "", .SizePt = 6})
            d.블록들.Add(New Hwpx문단() With {.Text = p.yr & "학년도 " & p.hakki & " · " & AppSettings.gSchool, .SizePt = 지면.부제pt, .Align = "RIGHT", .Color = "#5C6B7C"})

            ' 가로형 배정표: 본문폭 확장(1.45배) + 표 머리: 교시+특별실 좁고, 월~금 나머지 균등.
            Dim W As Integer = CInt(지면.본문폭 * 1.45)
            ' With 본문폭 10001, W is 14501, and the period and room columns take 1305 and 2465, so
            ' 교실W is 3770.
            Dim 교실W As Integer = CInt(W * 0.09) + CInt(W * 0.17)
            Dim 요일W() As Integer = New Integer(6) {}
            요일W(0) = CInt(W * 0.09)
            요일W(1) = CInt(W * 0.17)
            Dim 나머지 As Integer = W - 교실W
            ' Continuing the example, 나머지 10731 gives 2146 for the first four day columns and
            ' 10731 - 8584 = 2147 for Friday, so the widths sum exactly to W.
            For i = 2 To 6 : 요일W(i) = If(i = 6, 나머지 - (나머지 \ 5) * 4, 나머지 \ 5) : Next
            Dim T As New Hwpx표() With {.열폭 = 요일W, .바깥테두리색 = 지면.바깥테두리}

            ' 행 수: 헤더(1) + 데이터(p.줄들) + 합계(1)
            Dim 행수 As Integer = p.줄들.Count + 2
            ' 공용 예산: 남은 페이지 높이를 행 수로 나눔
            Dim 몸예산 As Integer = HaksaDocCommon.몸통예산(지면, 0, 0, 1100, 4050)
            ' Every row shares one height: the body budget divided by header, data and total rows,
            ' passed to Clamp with 800 and 2400; 24 data rows divide by 26.
            Dim 행높 As Integer = HaksaDocCommon.Clamp(몸예산 \ Math.Max(1, 행수), 800, 2400)

            ' 머리 행
            Dim 헤더 As New Hwpx표줄() With {.머리행 = True, .높이 = 행높}
            For Each h In 열이름 : 헤더.칸들.Add(머리칸(h, 지면)) : Next
            T.줄들.Add(헤더)

            Dim prevT As Integer = -1
            For Each u In p.줄들
                Dim rw As New Hwpx표줄() With {.높이 = 행높}
                If u.교시 <> prevT Then
                    ' The first row of a period group gets a bold navy label on a light
                    ' background; the rows after it get an empty plain cell.
                    rw.칸들.Add(칸(u.교시 & "교시", 지면, "#1F3864", "#EEF2F9", True))
                Else
                    rw.칸들.Add(칸("", 지면))
                End If
                prevT = u.교시
                rw.칸들.Add(칸(u.방, 지면))
                For k = 0 To 4
                    rw.칸들.Add(칸(u.칸(k), 지면, If(u.자동(k), "#1F3864", "#000000")))
                Next
                T.줄들.Add(rw)
            Next

            Dim 합계 As New Hwpx표줄() With {.높이 = 행높}
            ' The two summary cells span 2 and 5 columns, covering the table's seven columns.
            Dim tot As Hwpx표칸 = 칸("합  계", 지면, "#1F3864", "#EEF2F9", True) : tot.ColSpan = 2 : 합계.칸들.Add(tot)
            Dim tot2 As Hwpx표칸 = 칸(String.Format("특별실 {0}개 · 전담 자동 {1}건 · 직접 배정 {2}건", p.방수, p.자동건, p.직접건), 지면, "#000000", "#EEF2F9", True) : tot2.ColSpan = 5 : 합계.칸들.Add(tot2)
            T.줄들.Add(합계)
            d.블록들.Add(T)
            Return d
        End Function

        ' HWPX 표 칸 헬퍼
        Private Shared Function 머리칸(t As String, 지면 As EduDocStyle.지면규격) As Hwpx표칸
            ' Header cells use the layout's header size, bold navy text on a blue fill, with the
            ' same border colour as body cells.
            Dim c As New Hwpx표칸(t, 지면.머리pt, True, "#1F3864")
            c.배경 = "#D9E2F3"
            c.테두리색 = "#9FB0C6"
            Return c
        End Function
        ''' <summary>
        ''' Body cells default to black, unbolded text on no background, centred horizontally.
        ''' </summary>
        Private Shared Function 칸(t As String, 지면 As EduDocStyle.지면규격, Optional color As String = "#000000", Optional bg As String = "", Optional bold As Boolean = False) As Hwpx표칸
            Dim c As New Hwpx표칸(t, 지면.본문pt, bold, color)
            c.배경 = bg
            c.가로정렬 = "CENTER"
            c.테두리색 = "#9FB0C6"
            Return c
        End Function

    End Class

End Namespace

Imports DevExpress.WindowsMailClient.Win.Modules.Sijeong

Namespace Forms

    Partial Public Class SijeongForm
        Inherits EduXtraForm

#Region "주간 표 격자"

        Private Sub pnlGrid_Paint(sender As Object, e As PaintEventArgs)
            Dim g = e.Graphics
            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
            ' AutoScrollPosition is negative when scrolled. Translating by it lets all drawing
            ' below use content coordinates.
            g.TranslateTransform(pnlGrid.AutoScrollPosition.X, pnlGrid.AutoScrollPosition.Y)
            ' Any exception stops the rest of this paint pass silently. The scroll size at the end
            ' is then not updated.
            Try
                자맞추기()
                표그리기(g)
                Dim 표끝 As Integer = 표높이() + 위여백
                ' Inner width is the client width minus the left margin on both sides and 20. The
                ' weekly table gets 56% of it, and the room grid starts 20 px after that. For
                ' example, an inner width of 900 gives 주폭 504.
                Dim 내폭 As Integer = pnlGrid.ClientSize.Width - 왼여백 * 2 - 20
                Dim 주폭 As Integer = CInt(내폭 * 0.56)
                Dim 주시작 As Integer = 왼여백 + 주폭 + 20
                '' ▶ 급식 확대 띠
                Dim 끝1 As Integer = 급식확대띠(g, 표끝, 주폭)

                ' A failure while moving the day and room pickers is caught here, so the room grid
                ' below is still drawn.
                Try
                    Dim 곁여 As Integer = 내폭 - 주폭 - 20
                    ' Room column width is the side width, less 60, split over five days and
                    ' clamped to 84 to 130. With inner width 900, 곁여 is 376 and (376 - 60) \ 5 =
                    ' 63, so 84 is used and 끝명 is 주시작 + 472.
                    Dim 명열 As Integer = Math.Max(84, Math.Min(130, (곁여 - 52 - 8) \ 5))
                    Dim 끝명 As Integer = 주시작 + 52 + 명열 * 5
                    ' Control locations are client coordinates and are not moved by the graphics
                    ' transform. Adding the scroll offset keeps the pickers level with the drawn
                    ' content as it scrolls.
                    Dim 캡y As Integer = 표끝 - 3 + pnlGrid.AutoScrollPosition.Y
                    '' ▶ 요일·방 고르기 — 표 아래 제일 오른쪽으로 옮김
                    Dim 자리2 As New System.Drawing.Point(끝명 - cboRoom.Width, 캡y)
                    ' The pickers are chained right to left from 끝명 with 6 px gaps. The room box
                    ' ends at 끝명, then come the day box and the label; the label sits 4 px lower.
                    Dim 자리1 As New System.Drawing.Point(자리2.X - 6 - cboDay.Width, 캡y)
                    Dim 리본 As New System.Drawing.Point(자리1.X - 6 - lblDay.Width, 캡y + 4)
                    ' A location is assigned only when it differs, so a repaint that finds the
                    ' controls already in place does not move them again.
                    If cboRoom.Location <> 자리2 Then cboRoom.Location = 자리2
                    If cboDay.Location <> 자리1 Then cboDay.Location = 자리1
                    If lblDay.Location <> 리본 Then lblDay.Location = 리본
                Catch
                End Try
                '' ▶ 특별실 격자
                Dim 끝2 As Integer = 특별실격자(g, 표끝, 주시작, 내폭 - 주폭 - 20)
                ' The scroll height covers whichever of the lunch band and the room grid ends
                ' lower, plus 40 px.
                Dim 전체끝 As Integer = Math.Max(끝1, 끝2)
                ' The scroll width is computed from _줄.Count columns plus the 구분 column and both
                ' margins.
                pnlGrid.AutoScrollMinSize = New Size(_구분폭 + _열폭 * _줄.Count + 왼여백 * 2, 전체끝 + 40)
            Catch
            End Try
        End Sub


        ''' <summary>칸 글 — 구분 칸에 보일 그 날의 글 (급식은 급식 도막, 하교는 마지막 하교 도막, 그 밖은 앞 숫자 교시의 도막)</summary>
        Private Function 칸글(v As 학급시정, 구분 As String) As String
            Dim dmol = v.하루()
            Select Case 구분
                ' The row labels contain a space ("급 식", "하 교"), while segment kinds are compared
                ' without it ("급식", "하교").
                Case "급 식"
                    Dim 급식 = dmol.FirstOrDefault(Function(z) z.갈래 = "급식")
                    If 급식 Is Nothing Then Return "—"
                    Return 급식.시작글
                Case "하 교"
                    ' The last dismissal segment is used when a day has more than one.
                    Dim 하교 = dmol.LastOrDefault(Function(z) z.갈래 = "하교")
                    If 하교 Is Nothing Then Return "—"
                    Return 하교.시작글
                Case Else
                    Dim 그교시 = 0
                    ' The period number is the first character of the label, so "3교시" gives 3. A
                    ' non-digit first character leaves 0, so only a period numbered 0 could match.
                    If Not String.IsNullOrEmpty(구분) Then Integer.TryParse(구분.Substring(0, 1), 그교시)
                    Dim 도막 = dmol.FirstOrDefault(Function(z) z.갈래 = "교시" AndAlso z.번호 = 그교시)
                    If 도막 Is Nothing Then Return "—"
                    Return 도막.시작글
            End Select
        End Function


        ''' <summary>주간 표 그리기 — 구분 머리, 학년별 묶음 머리와 반 칸, 1~3교시·급식 오후·하교 행 머리,
        ''' 학급마다 조각 칸, 학년 경계선과 고른 학급 테두리를 그려요.</summary>
        Private Sub 표그리기(g As Graphics)
            ' With no rows, nothing is drawn, not even the header.
            If _줄.Count = 0 Then Return
            Dim 늘어줄 = 보일줄()
            Dim 학년별 As Boolean = rdoByGrade IsNot Nothing AndAlso rdoByGrade.Checked
            Dim 좌위 = 왼여백
            Dim 상 = 위여백
            Dim 펜y = 상
            ' Two header rows sit above the body: 뒤첫머리 is the class header row and 뒤첫아래 is the
            ' first period row.
            Dim 뒤첫머리 = 상 + _행높이
            Dim 뒤첫아래 = 상 + _행높이 * 2
            ' Fonts shrink by one step when rows are 20 px or less.
            Using 머리글 = New Font("맑은 고딕", If(_행높이 <= 20, 8.0F, 9.0F), FontStyle.Bold)
                Using 글 = New Font("맑은 고딕", If(_행높이 <= 20, 7.5F, 8.5F)),
                      굵은 = New Font("맑은 고딕", If(_행높이 <= 20, 7.5F, 8.5F), FontStyle.Bold)
                    Using 선 = New Pen(clr선)
                        Using 가운데 = New System.Drawing.StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                            '' ▶ 구분 칸 — 두 줄 높이로 묶어 물들여요
                            Using 브되 = New SolidBrush(Color.FromArgb(205, 220, 236))
                                g.FillRectangle(브되, 좌위, 펜y, _구분폭, _행높이 * 2)
                            End Using
                            Using 글자 = New SolidBrush(Color.FromArgb(18, 63, 104))
                                g.DrawString("구 분", 머리글, 글자, New RectangleF(좌위, 펜y, _구분폭, _행높이 * 2), 가운데)
                            End Using
                            g.DrawRectangle(선, 좌위, 펜y, _구분폭, _행높이 * 2)
                            Dim x = 좌위 + _구분폭
                            Dim i As Integer = 0
                            ' Columns are grouped into runs of the same grade, and one header
                            ' spans each run. For grades 1,1,1,2,2 the first header is three
                            ' columns wide and i jumps to 3. A grade that appears again after
                            ' another grade gets a second header.
                            While i < 늘어줄.Count
                                Dim 이학년 = 늘어줄(i).학년
                                Dim 칸 = 늘어줄.Skip(i).TakeWhile(Function(z) z.학년 = 이학년).Count()
                                ' In by-grade mode, the grade header takes both header rows and no
                                ' class cells are drawn.
                                Dim 높이 = If(학년별, _행높이 * 2, _행높이)
                                '' ▶ 학년 머리 칸 — 학년 칸 모드면 두 줄 높이
                                Using 바탕 = New SolidBrush(Color.FromArgb(205, 220, 236))
                                    g.FillRectangle(바탕, x, 펜y, _열폭 * 칸, 높이)
                                End Using
                                Using 글자 = New SolidBrush(Color.FromArgb(18, 63, 104))
                                    g.DrawString(이학년 & "학년", 머리글, 글자, New RectangleF(x, 펜y, _열폭 * 칸, 높이), 가운데)
                                End Using
                                g.DrawRectangle(선, x, 펜y, _열폭 * 칸, 높이)
                                '' ▶ 학년 칸 모드면 반 칸은 따로 그리지 않아요
                                If Not 학년별 Then
                                    For k = 0 To 칸 - 1
                                        Dim v = 늘어줄(i + k)
                                        Dim rx = x + _열폭 * k
                                        ' The class set in the app settings gets the highlighted
                                        ' header colour and white text.
                                        Dim 내반 = (v.학년 = AppSettings.gHaknyun AndAlso v.반 = AppSettings.gBan)
                                        Using 바탕 = New SolidBrush(If(내반, clr이름내, Color.FromArgb(219, 231, 244)))
                                            g.FillRectangle(바탕, rx, 뒤첫머리, _열폭, _행높이)
                                        End Using
                                        Using 글자 = New SolidBrush(If(내반, Color.White, Color.FromArgb(28, 79, 128)))
                                            g.DrawString(v.학년 & "-" & v.반, 머리글, 글자, New RectangleF(rx, 뒤첫머리, _열폭, _행높이), 가운데)
                                        End Using
                                        g.DrawRectangle(선, rx, 뒤첫머리, _열폭, _행높이)
                                    Next
                                End If
                                x += _열폭 * 칸
                                i += 칸
                            End While
                            '' ▶ 행 머리 — 1~3교시, 급식·오후, 하교
                            Dim 행 = 하교Y()
                            For 교시 = 1 To 3
                                Dim iy = 뒤첫아래 + _행높이 * (교시 - 1)
                                Using 바탕 = New SolidBrush(Color.FromArgb(234, 241, 249))
                                    g.FillRectangle(바탕, 좌위, iy, _구분폭, _행높이)
                                End Using
                                Using 글자 = New SolidBrush(Color.FromArgb(28, 79, 128))
                                    g.DrawString(교시 & "교시", 굵은, 글자, New RectangleF(좌위, iy, _구분폭, _행높이), 가운데)
                                End Using
                                g.DrawRectangle(선, 좌위, iy, _구분폭, _행높이)
                            Next
                            Dim 오후y = 뒤첫아래 + _행높이 * 3
                            Using 바탕 = New SolidBrush(Color.FromArgb(251, 227, 203))
                                g.FillRectangle(바탕, 좌위, 오후y, _구분폭, 행 - 오후y)
                            End Using
                            Using 글자 = New SolidBrush(Color.FromArgb(138, 74, 6))
                                g.DrawString("급식 ·" & vbCrLf & "오후", 굵은, 글자, New RectangleF(좌위, 오후y, _구분폭, 행 - 오후y), 가운데)
                            End Using
                            g.DrawRectangle(선, 좌위, 오후y, _구분폭, 행 - 오후y)
                            Using 바탕 = New SolidBrush(Color.FromArgb(234, 241, 249))
                                g.FillRectangle(바탕, 좌위, 행, _구분폭, _행높이)
                            End Using
                            Using 글자 = New SolidBrush(Color.FromArgb(28, 79, 128))
                                g.DrawString("하 교", 굵은, 글자, New RectangleF(좌위, 행, _구분폭, _행높이), 가운데)
                            End Using
                            g.DrawRectangle(선, 좌위, 행, _구분폭, _행높이)
                            '' ▶ 학급마다 조각 칸
                            For 열 = 0 To 늘어줄.Count - 1
                                Dim 반시정 = 늘어줄(열)
                                Dim 열x = 좌위 + _구분폭 + _열폭 * 열
                                ' In by-grade mode, every column of the configured grade counts as
                                ' the user's own. Otherwise both grade and class must match.
                                Dim 내것 = If(학년별, 반시정.학년 = AppSettings.gHaknyun, 반시정.학년 = AppSettings.gHaknyun AndAlso 반시정.반 = AppSettings.gBan)
                                Dim 뒤교시 = 뒤첫교시(반시정)
                                Dim 채운끝 = 뒤첫아래
                                ' Each piece carries its own top (Row) and height. 채운끝 ends at the
                                ' bottom of the last piece, which is where the gap fill below
                                ' starts.
                                For Each 칸조각 In 열조각(반시정)
                                    Dim 이급식 As Boolean = 칸조각.구분 = "급 식"
                                    Dim 뒤칸 As Boolean = 칸조각.구분 = 뒤교시 & "교시"
                                    Dim 큰칸 As Boolean = 칸조각.높이 > _행높이
                                    Dim 칸텍스트 = 칸글(반시정, 칸조각.구분)
                                    Dim 교시수 = 0
                                    ' A label whose first character is not a digit, such as "급 식",
                                    ' leaves 교시수 at 0.
                                    Integer.TryParse(칸조각.구분.Substring(0, 1), 교시수)
                                    Dim 보일글 = 칸텍스트
                                    ' Only short, non-lunch cells that have a time get a trailing
                                    ' "~". From period 3 on, the period name is also put in front.
                                    ' So "4교시" shows "4교시 " + time + "~", while "2교시" shows only
                                    ' the time and "~".
                                    If Not 이급식 AndAlso Not 큰칸 AndAlso 칸텍스트 <> "—" Then
                                        보일글 = 칸텍스트 & "~"
                                        If Not (교시수 < 3) Then 보일글 = 교시수 & "교시 " & 보일글
                                    End If
                                    ' Later assignments win. A lunch cell of the user's own class
                                    ' is fixed orange, and any other own-class cell turns cream,
                                    ' even over the afternoon shade.
                                    Dim 바탕색 As Color = Color.White
                                    If 이급식 OrElse 뒤칸 Then 바탕색 = 짙기색(반시정, If(이급식, "급 식", "뒤첫"), 내것)
                                    If 이급식 AndAlso 내것 Then 바탕색 = Color.FromArgb(236, 176, 106)
                                    If 내것 AndAlso Not 이급식 Then 바탕색 = Color.FromArgb(255, 246, 224)
                                    Dim 글색 As Color
                                    Using 바탕 = New SolidBrush(바탕색)
                                        g.FillRectangle(바탕, 열x, 칸조각.Row, _열폭, 칸조각.높이)
                                    End Using
                                    글색 = Color.FromArgb(32, 54, 79)
                                    If 이급식 Then 글색 = Color.FromArgb(138, 74, 6)
                                    ' A cell with no time ("—") is greyed out, overriding the
                                    ' lunch text colour.
                                    If 칸텍스트 = "—" Then 글색 = Color.FromArgb(201, 211, 221)
                                    ' Tall non-lunch cells show their label in a strip at the top,
                                    ' and the value text below is moved down 12 px.
                                    If 큰칸 AndAlso Not 이급식 Then
                                        Using 글자 = New SolidBrush(Color.FromArgb(28, 79, 128))
                                            g.DrawString(칸조각.구분, 머리글, 글자, New RectangleF(열x, 칸조각.Row + 2, _열폭, 15.0F), 가운데)
                                        End Using
                                    End If
                                    Using 글자 = New SolidBrush(글색)
                                        ' In a tall cell, the text box is shortened so the bar at
                                        ' the bottom stays clear. A 60 px non-lunch cell gets a
                                        ' box starting 12 px down that is 30 px high.
                                        g.DrawString(보일글, If(큰칸, 굵은, 글), 글자, New RectangleF(열x, 칸조각.Row + If(큰칸 AndAlso Not 이급식, 12, 0), _열폭, If(큰칸, 칸조각.높이 - 18 - If(이급식, 0, 12), 칸조각.높이)), 가운데)
                                    End Using
                                    ' The bar sits 15 px above the cell bottom. Its label is
                                    ' passed as "급 식" or "뒤첫", and 순서막대 compares it with the
                                    ' spaces removed.
                                    If 큰칸 AndAlso 칸텍스트 <> "—" Then 순서막대(g, 열x, 칸조각.Row + 칸조각.높이 - 15, _열폭, If(이급식, "급 식", "뒤첫"), 반시정)
                                    g.DrawRectangle(선, 열x, 칸조각.Row, _열폭, 칸조각.높이)
                                    ' Lunch, the first afternoon period and period 1 get an inner
                                    ' dotted frame, but only when they have a time.
                                    If (이급식 OrElse 뒤칸 OrElse 칸조각.구분 = "1교시") AndAlso 칸텍스트 <> "—" Then
                                        Using 점선 = New Pen(If(이급식, Color.FromArgb(200, 110, 30), If(뒤칸, Color.FromArgb(120, 160, 200), Color.FromArgb(150, 165, 182))), 1.0F)
                                            점선.DashStyle = System.Drawing.Drawing2D.DashStyle.Dot
                                            g.DrawRectangle(점선, 열x + 1, 칸조각.Row + 1, _열폭 - 2, 칸조각.높이 - 2)
                                        End Using
                                    End If
                                    채운끝 = 칸조각.Row + 칸조각.높이
                                Next
                                ' Any space between the last piece and the dismissal row is filled
                                ' with a pale block.
                                If 채운끝 < 행 Then
                                    Using 바탕 = New SolidBrush(Color.FromArgb(247, 249, 251))
                                        g.FillRectangle(바탕, 열x, 채운끝, _열폭, 행 - 채운끝)
                                    End Using
                                    g.DrawRectangle(선, 열x, 채운끝, _열폭, 행 - 채운끝)
                                End If
                                Dim 하교글 = 칸글(반시정, "하 교")
                                Using 바탕 = New SolidBrush(If(내것, Color.FromArgb(255, 246, 224), Color.FromArgb(247, 249, 251)))
                                    g.FillRectangle(바탕, 열x, 행, _열폭, _행높이)
                                End Using
                                Using 글자 = New SolidBrush(Color.FromArgb(152, 166, 180))
                                    g.DrawString(하교글, 글, 글자, New RectangleF(열x, 행, _열폭, _행높이), 가운데)
                                End Using
                                g.DrawRectangle(선, 열x, 행, _열폭, _행높이)
                            Next
                            '' ▶ 테두리와 학년 경계선
                            Dim 표끝 = 표높이() - 8
                            Dim 오른끝 = 좌위 + _구분폭 + _열폭 * 늘어줄.Count
                            Using 굵은선 = New Pen(Color.FromArgb(122, 152, 190), 2.0F)
                                ' A thick line separates the 구분 column. Further thick lines are
                                ' drawn wherever two neighbouring columns differ in grade.
                                g.DrawLine(굵은선, 좌위 + _구분폭, 펜y, 좌위 + _구분폭, 표끝)
                                For j = 1 To 늘어줄.Count - 1
                                    If 늘어줄(j).학년 <> 늘어줄(j - 1).학년 Then
                                        Dim 경계x = 좌위 + _구분폭 + _열폭 * j
                                        g.DrawLine(굵은선, 경계x, 펜y, 경계x, 표끝)
                                    End If
                                Next
                                g.DrawRectangle(굵은선, 좌위, 펜y, 오른끝 - 좌위, 표끝 - 펜y)
                            End Using
                            '' ▶ 고른 학급(학년 칸 모드면 그 학년) 테두리
                            If _고른 >= 0 AndAlso _고른 < _줄.Count Then
                                Dim 고른반 = _줄(_고른)
                                Dim 고른열 = -1
                                For j = 0 To 늘어줄.Count - 1
                                    ' The selected row is found by reference. In by-grade mode,
                                    ' the first column of the same grade is taken instead.
                                    If 늘어줄(j) Is 고른반 OrElse (학년별 AndAlso 늘어줄(j).학년 = 고른반.학년) Then
                                        고른열 = j
                                        Exit For
                                    End If
                                Next
                                If Not (고른열 < 0) Then
                                    ' The frame starts at the top header in by-grade mode and at
                                    ' the class header otherwise. It extends to the bottom of the
                                    ' dismissal row.
                                    Dim 테두리y = If(학년별, 펜y, 뒤첫머리)
                                    Using 고른선 = New Pen(Color.FromArgb(47, 111, 180), 2.0F)
                                        g.DrawRectangle(고른선, 좌위 + _구분폭 + _열폭 * 고른열, 테두리y, _열폭, 하교Y() + _행높이 - 테두리y)
                                    End Using
                                End If
                            End If
                        End Using
                    End Using
                End Using
            End Using
        End Sub


        ''' <summary>짙기 색 — 그 구분에 글감이 있는 반이면 급식은 주황, 그 밖은 하늘빛이에요. 없으면 흰색.</summary>
        Private Function 짙기색(v As 학급시정, 구분 As String, 내반 As Boolean) As Color
            Try
                ' Counts a class's items in segments whose kind equals the label without spaces.
                ' For example, "급 식" is matched against "급식".
                Dim 글수 As ItemConverter(Of 학급시정, Integer) = Function(z As 학급시정) z.하루().Where(Function(d) d.갈래 = 구분.Replace(" ", "")).Sum(Function(d) d.글감들.Count)
                Dim 모음 = _줄.Select(Function(z) 글수(z)).Where(Function(n) n > 0).ToList()
                Dim 내것 = 글수(v)
                ' White is returned when no class has any items of this kind, or when this class
                ' has none.
                If 모음.Count = 0 OrElse 내것 <= 0 Then Return Color.White
                Dim 낮음 = 모음.Min()
                Dim 높음 = 모음.Max()
                Dim 비 As Double = If(높음 > 낮음, (내것 - 낮음) / (높음 - 낮음), 0)
                ' Any class with items gets the same orange for lunch, or the same sky blue
                ' otherwise. Any exception gives white.
                If 구분 = "급 식" Then Return Color.FromArgb(250, 214, 172)
                Return Color.FromArgb(221, 235, 248)
            Catch
                Return Color.White
            End Try
        End Function


        ''' <summary>순서 막대 — 글감이 가장 적은 반~가장 많은 반 사이에서 이 반의 비율만큼 막대를 짙은 색으로 채워요</summary>
        Private Sub 순서막대(g As Graphics, cx As Integer, y As Integer, w As Integer, 구분 As String, v As 학급시정)
            Try
                Dim 글수 As ItemConverter(Of 학급시정, Integer) = Function(z As 학급시정) z.하루().Where(Function(d) d.갈래 = 구분.Replace(" ", "")).Sum(Function(d) d.글감들.Count)
                Dim 모음 = _줄.Select(Function(z) 글수(z)).Where(Function(n) n > 0).ToList()
                ' If no class has items of this kind, no bar is drawn at all.
                If 모음.Count = 0 Then Return
                Dim 낮음 = 모음.Min()
                Dim 높음 = 모음.Max()
                Dim 내것 = 글수(v)
                If 내것 <= 0 Then Return   '' ▶ 글 없는 반 — 막대 없이
                ' The bar is inset 5 px on each side. Its 10 px height is held in 막대y.
                Dim 막대폭 = w - 10
                Dim 막대y = 10
                Using 바탕 = New SolidBrush(Color.FromArgb(236, 241, 247))
                    g.FillRectangle(바탕, cx + 5, y, 막대폭, 막대y)
                End Using
                Dim 비 As Double = If(높음 > 낮음, (내것 - 낮음) / (높음 - 낮음), 0)
                ' The filled width is 16% of the bar plus 84% scaled by rank, and at least 8 px.
                ' With counts from 2 to 10, a class with 6 has ratio 0.5, so a 90 px bar fills 52
                ' px. When all counts are equal the ratio is 0, giving 14 px.
                Dim 밚 = Math.Max(8, CInt(막대폭 * (0.16 + 0.84 * 비)))  '' ▶ 가장 적은 반도 조금은 채워 둬요
                Dim 짙음 = If(구분 = "급 식", Color.FromArgb(224, 138, 60), Color.FromArgb(91, 155, 213))
                Dim 옅음 = If(구분 = "급 식", Color.FromArgb(246, 200, 150), Color.FromArgb(178, 208, 235))
                '' ▶ 옅은 트랙 위로 짙은 색을 비율만큼
                Using brk = New SolidBrush(옅음)
                    g.FillRectangle(brk, cx + 5, y, 막대폭, 막대y)
                End Using
                Using brk = New SolidBrush(짙음)
                    g.FillRectangle(brk, cx + 5, y, 밚, 막대y)
                End Using
                '' ▶ 채워진 끝에 짙은 선 하나
                Using 선 = New Pen(Color.FromArgb(120, 90, 40))
                    ' A dark tick marks where the filled part ends. Any exception while drawing
                    ' skips the bar for this cell.
                    g.DrawLine(선, cx + 5 + 밚, y, cx + 5 + 밚, y + 막대y - 1)
                End Using
            Catch
            End Try
        End Sub

#End Region


    End Class

End Namespace

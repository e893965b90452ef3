' Draws two schedule views onto a Graphics and maps mouse clicks on the grid panel back to class
' rows so their start times can be edited. Each drawing function takes a starting y and returns
' the y just below what it drew, so a caller can stack the sections. The methods share the row
' list _줄, the selected index _고른, the changed flag _바뀜 and the all-grades flag _전학년첫교시. An edit
' runs from a double click through 칸찾기 to 시각고치기, which updates one or more rows, sets _바뀜, then
' realigns the time axis, repaints and refreshes the side panel.
Imports DevExpress.WindowsMailClient.Win.Modules.Sijeong
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class SijeongForm
    Inherits EduXtraForm

#Region "달력 속살"

    '수업과 급식에 쓰는 빛깔

#End Region

#Region "그리기"

    ''' <summary>
    ''' Picks up to three rows: the earliest lunch, the median lunch and the user's own class. It
    ''' draws a title, then for each row a rounded bar split into before-lunch periods, after-lunch
    ''' periods and lunch, all on one shared time axis.
    ''' </summary>
    Private Function 급식확대띠(g As Graphics, y0 As Integer, 쓸폭 As Integer) As Integer
        ' With no rows, or no row with a positive lunch time, nothing is drawn and y0 comes back
        ' unchanged.
        If _줄.Count = 0 Then Return y0
        '급식 시각이 있는 줄들을 급식 시각 차례로
        Dim 기준들 = _줄.Where(Function(z) z.급식시각().Item1 > 0).OrderBy(Function(z) z.급식시각().Item1).ToList()
        If 기준들.Count = 0 Then Return y0
        ' The own-class row may be Nothing, and it is added even if it has no lunch time.
        Dim 말소리개 = _줄.FirstOrDefault(Function(z) z.학년 = AppSettings.gHaknyun AndAlso z.반 = AppSettings.gBan)
        '가장 이른 급식 줄, 가운데 줄, 우리 반 줄
        Dim 눈금줄 As New List(Of 학급시정) From {기준들.First()}
        ' Integer division picks the median; with 4 rows it is index 2. With one row it equals the
        ' first row, and the Contains checks keep it from being added twice.
        Dim 가운데 = 기준들(기준들.Count \ 2)
        If Not 눈금줄.Contains(가운데) Then 눈금줄.Add(가운데)
        If 말소리개 IsNot Nothing AndAlso Not 눈금줄.Contains(말소리개) Then 눈금줄.Add(말소리개)
        Dim y = y0
        '제목
        Using f1 = New Font("맑은 고딕", 9.5F, FontStyle.Bold), f2 = New Font("맑은 고딕", 9.0F), b1 = New SolidBrush(Color.FromArgb(40, 58, 80)), b2 = New SolidBrush(Color.FromArgb(130, 144, 158))
            Dim 표제 = "■  하루가 이렇게 흘러갑니다"
            g.DrawString(표제, f1, b1, 왼여백, y)
            g.DrawString("— 급식이 계단처럼 내려갑니다", f2, b2, 왼여백 + g.MeasureString(표제, f1).Width + 6, y + 1)
        End Using
        y += 24

        '축: 첫 시각 ~ 끝 시각
        Dim 첫 = Integer.MaxValue, 끝 = 0
        ' Zero times count as unset. If nothing positive is found, 첫 stays Integer.MaxValue, so 첫
        ' >= 끝 and the function returns just below the title.
        For Each 줄 In 눈금줄
            For Each 도 In 줄.하루()
                If 도.시작 > 0 Then
                    첫 = Math.Min(첫, 도.시작) : 끝 = Math.Max(끝, 도.시작)
                End If
                If 도.끝 > 0 Then 끝 = Math.Max(끝, 도.끝)
            Next
        Next : If 첫 >= 끝 Then Return y

        ' The axis is never narrower than 400 px, even if the usable width is smaller.
        Dim 축폭 = Math.Max(400, 쓸폭), 축왼 = 왼여백
        ' Maps minutes to x linearly, multiplying before the integer division to keep precision:
        ' with 첫=540, 끝=960 and 축폭=840, minute 750 gives 왼여백 + 210*840\420 = 왼여백 + 420.
        Dim 위치 = Function(분 As Integer) 축왼 + (분 - 첫) * 축폭 \ (끝 - 첫)

        ' Builds a rounded-rectangle path with corner radius rad; each caller disposes it through
        ' Using.
        Dim 테두리 =
            Function(rr As Rectangle, rad As Integer)
                Dim p As New Drawing2D.GraphicsPath, d = rad * 2
                p.AddArc(rr.X, rr.Y, d, d, 180, 90) : p.AddArc(rr.Right - d, rr.Y, d, d, 270, 90)
                p.AddArc(rr.Right - d, rr.Bottom - d, d, d, 0, 90) : p.AddArc(rr.X, rr.Bottom - d, d, d, 90, 90)
                p.CloseFigure() : Return p
            End Function

        Using bg As New Font("맑은 고딕", 8.75F, FontStyle.Bold),
              쪽제목글꼴 As New Font("맑은 고딕", 9.0F, FontStyle.Bold),
              중앙 As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
            For Each 줄 In 눈금줄
                '줄 제목: 학년-반, 우리 반은 짙게
                Dim 말소리개줄 As Boolean = (말소리개 IsNot Nothing AndAlso 줄 Is 말소리개)
                Using 회색 As New SolidBrush(If(말소리개줄, Color.FromArgb(40, 58, 80), Color.FromArgb(120, 134, 150)))
                    g.DrawString(줄.학년 & "-" & 줄.반 & If(말소리개줄, " (우리 반)", ""), bg, 회색, 축왼, y)
                End Using : y += 18

                '줄 바탕
                Dim 행칸 = New Rectangle(축왼, y, 축폭, 30)
                Using 바탕 As New SolidBrush(Color.FromArgb(236, 240, 245)), 바탕테 As Drawing2D.GraphicsPath = 테두리(행칸, 8)
                    g.FillPath(바탕, 바탕테)
                End Using

                ' Clamps the last before-lunch period to 3..5, so 6 becomes 5 and 2 becomes 3.
                Dim s급식앞 = Math.Min(5, Math.Max(3, 줄.급식앞교시))
                Dim s1첫 As Integer = 0, s1끝 As Integer = 0, s후첫 As Integer = 0, s후끝 As Integer = 0,
                    급첫 As Integer = 0, 급끝 As Integer = 0, 급글 = "", 마지막번호 As Integer = 0
                ' The start of each block comes from the first matching period that 하루() yields,
                ' and its end is the latest period end. When several lunch entries exist, the last
                ' one wins.
                For Each q In 줄.하루()
                    Select Case q.갈래
                        Case "교시"
                            If q.번호 <= s급식앞 Then
                                If s1첫 = 0 Then s1첫 = q.시작
                                s1끝 = Math.Max(s1끝, q.끝)
                            Else
                                If s후첫 = 0 Then s후첫 = q.시작
                                s후끝 = Math.Max(s후끝, q.끝)
                                마지막번호 = Math.Max(마지막번호, q.번호)
                            End If
                        Case "급식" : 급첫 = q.시작 : 급끝 = q.끝 : 급글 = q.시작글
                    End Select
                Next
                ' Skips bars narrower than 6 px, which covers blocks still at 0. It labels only
                ' bars at least 40 px wide. The after-lunch label shows a range when more than one
                ' period follows: a boundary of 4 with last period 7 gives "5·7교시".
                Dim 띠 = Sub(첫s As Integer, 끝s As Integer, 빛깔 As Color, 말소리 As String)
                             Dim 칸 = New Rectangle(위치(첫s), 행칸.Y, 위치(끝s) - 위치(첫s), 행칸.Height)
                             If 칸.Width < 6 Then Return
                             Using 빛깔통 As New SolidBrush(빛깔), 빛깔테 As Drawing2D.GraphicsPath = 테두리(칸, 8)
                                 g.FillPath(빛깔통, 빛깔테)
                             End Using
                             If 칸.Width >= 40 Then
                                 Using 글자 As New SolidBrush(Color.FromArgb(70, 70, 70)) : g.DrawString(말소리, 쪽제목글꼴,
                                     글자, 칸, 중앙)
                                 End Using
                             End If
                         End Sub

                띠(s1첫, s1끝, clr수업, "1~" & s급식앞 & "교시")
                띠(s후첫, s후끝, clr수업, If(마지막번호 > s급식앞 + 1, s급식앞 + 1 & "·" & 마지막번호 & "교시", s급식앞 + 1 & "교시"))
                띠(급첫, 급끝, clr급식, "급식 " & 급글)
                ' The gold outline is drawn after the bars so it sits on top of them.
                If 말소리개줄 Then '우리 반 테두리
                    Using 금선 As New Pen(Color.FromArgb(233, 168, 74), 2), 짙은외곽 As Drawing2D.GraphicsPath = 테두리(행칸, 8)
                        g.DrawPath(금선, 짙은외곽)
                    End Using
                End If
                ' Covers the 30 px bar plus a 10 px gap; the 18 px label height was already added
                ' above.
                y += 40
            Next
            Return y + 4
        End Using
    End Function

#End Region

#Region "특별실 칸 격자"

    ''' <summary>
    ''' Draws one grid per special room, with periods 1–8 as rows and Monday to Friday as columns.
    ''' It tints each cell by how many uses it has against the room's capacity. In cboRoom, index 0
    ''' means all rooms and index k means room k-1.
    ''' </summary>
    Private Function 특별실격자(g As Graphics, y0 As Integer, x0 As Integer, 쓸폭 As Integer) As Integer
        Dim 방들 = SijeongRoom.방이름들()
        ' An empty room list draws a notice and takes 24 px.
        If 방들.Count = 0 Then
            Using 알림글꼴 As New Font("맑은 고딕", 8.5F), 알림빛 As New SolidBrush(Color.FromArgb(150, 120, 60))
                g.DrawString("특별실이 등록되지 않았거나 서버에 닿지 않습니다.", 알림글꼴, 알림빛, x0, y0)
            End Using
            Return y0 + 24
        End If

        Dim 올릴방들 As New List(Of String)
        If cboRoom.SelectedIndex > 0 AndAlso cboRoom.SelectedIndex <= 방들.Count Then
            올릴방들.Add(방들(cboRoom.SelectedIndex - 1))
        Else
            올릴방들.AddRange(방들)
        End If
        Dim y = y0
        Dim pw1a = 52                                          '교시자리 폭
        ' Column width is kept within 84..130; a usable width of 600 gives (600-52-8)\5 = 108.
        Dim 칸폭 = Math.Max(84, Math.Min(130, (쓸폭 - pw1a - 8) \ 5))                 '요일별 폭
        Dim 행높이 = 30
        Dim 최대교시 = 8
        Using 제목글꼴 = New Font("맑은 고딕", 8.5F, FontStyle.Bold),
              본내용글꼴 = New Font("맑은 고딕", 7.5F),
              방이름글꼴 = New Font("맑은 고딕", 8.5F, FontStyle.Bold),
              줄선 = New Pen(Color.FromArgb(224, 211, 186)),
              중앙 = New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}

            For Each 특별실 In 올릴방들
                '쪽 제목
                Using 흙빛 As New SolidBrush(Color.FromArgb(122, 90, 30))
                    g.DrawString("■  특별실  —  " & 특별실, 방이름글꼴, 흙빛, x0, y + 3)
                End Using : y += 32

                '머리 (교시 | 요일별)
                Using 풀빛 As New SolidBrush(Color.FromArgb(242, 234, 217)) : g.FillRectangle(풀빛, x0, y, pw1a + 칸폭 * 5, 행높이) : End Using
                Using 제목얻음 As New SolidBrush(Color.FromArgb(122, 90, 30))
                    g.DrawString("교시", 제목글꼴, 제목얻음, New RectangleF(x0, y, pw1a, 행높이), 중앙)
                    For 날 = 0 To 4
                        g.DrawString($"월화수목금".Substring(날, 1) + "요일", 제목글꼴, 제목얻음, New RectangleF(x0 + pw1a + 칸폭 * 날, y, 칸폭, 행높이), 중앙)
                    Next
                End Using
                g.DrawRectangle(줄선, x0, y, pw1a, 행높이)
                For 날 = 0 To 4 : g.DrawRectangle(줄선, x0 + pw1a + 칸폭 * 날, y, 칸폭, 행높이) : Next : y += 행높이

                '요일마다 특별실 쓰임
                Dim 날별 = New List(Of SijeongRoom.쓰임)(4) {}
                ' Usage for weekday indexes 0–4 is fetched again for every room drawn.
                For 날i = 0 To 4 : 날별(날i) = SijeongRoom.그날쓰임(날i, "") : Next
                For 교시no = 1 To 최대교시
                    Using 연배경 As New SolidBrush(Color.FromArgb(248, 244, 236)) : g.FillRectangle(연배경, x0, y, pw1a, 행높이) : End Using
                    Using 교시빛 As New SolidBrush(Color.FromArgb(122, 90, 30)) : g.DrawString(교시no & "교시", 제목글꼴, 교시빛, New RectangleF(x0, y, pw1a, 행높이), 중앙) : End Using
                    g.DrawRectangle(줄선, x0, y, pw1a, 행높이)
                    For 날 = 0 To 4
                        Dim 칸x = x0 + pw1a + 칸폭 * 날
                        Dim 칸들 = 날별(날).Where(Function(q) q.방 = 특별실 AndAlso q.교시 = 교시no).ToList() '그 날 그 교시에 이 특별실을 쓰는 쓰임
                        Dim 자리수 = SijeongRoom.방자리수(특별실)
                        ' A cell overflows when its uses exceed the room capacity. With capacity 1
                        ' and two uses, the cell switches to the red fill and text colours.
                        Dim 넘침 = 칸들.Count > 자리수
                        Dim 빛깔 = Color.White
                        If 칸들.Count > 0 Then 빛깔 = If(넘침, Color.FromArgb(250, 218, 218), Color.FromArgb(253, 240, 220))
                        Using 칸빛 As New SolidBrush(빛깔) : g.FillRectangle(칸빛, 칸x, y, 칸폭, 행높이) : End Using
                        If 칸들.Count > 0 Then
                            ' Writes one line per use: the name and its start time.
                            Dim 글 = String.Join(vbCrLf, 칸들.Select(Function(q) q.이름 & " (" & 시각글(q.시작) & ")"))
                            Using 글빛 As New SolidBrush(If(넘침, Color.FromArgb(156, 59, 59), Color.FromArgb(92, 63, 14)))
                                g.DrawString(글, 본내용글꼴, 글빛, New RectangleF(칸x, y, 칸폭, 행높이), 중앙)
                            End Using
                        End If
                        g.DrawRectangle(줄선, 칸x, y, 칸폭, 행높이)
                    Next : y += 행높이
                Next : y += 12
            Next
        End Using
        Return y
    End Function

    ''' <summary>
    ''' Formats a minute count through 학급시정.시각 and then 학급시정.보기.
    ''' </summary>
    Private Shared Function 시각글(분 As Integer) As String
        Return 학급시정.보기(학급시정.시각(분))
    End Function

#End Region

#Region "칸을 붙들기"

    ''' <summary>
    ''' Turns a panel point into a row index in _줄 and a segment label. It adds back the scroll
    ''' offset, since AutoScrollPosition is negative when scrolled. It returns (-1, "") outside the
    ''' columns, "하 교" on the dismissal row, and "" on an empty part of a column.
    ''' </summary>
    Private Function 칸찾기(pt As Point) As Tuple(Of Integer, String)
        Dim x = pt.X - pnlGrid.AutoScrollPosition.X, y = pt.Y - pnlGrid.AutoScrollPosition.Y
        Dim gy0 = 위여백 + _행높이 * 2
        ' Max(1, …) keeps a zero column width from dividing by zero.
        Dim 열 = (x - 왼여백 - _구분폭) \ Math.Max(1, _열폭)
        Dim 표시줄 = 보일줄()
        If x < 왼여백 + _구분폭 OrElse 열 < 0 OrElse 열 >= 표시줄.Count Then Return Tuple.Create(-1, "")
        ' Columns index the visible rows, so the row is mapped back to its position in _줄.
        Dim 번호 = _줄.IndexOf(표시줄(열))
        If 번호 < 0 Then Return Tuple.Create(-1, "")
        For Each 조각 In 열조각(표시줄(열))
            If y >= 조각.Row AndAlso y < 조각.Row + 조각.높이 Then Return Tuple.Create(번호, 조각.구분)
        Next
        Dim higY = 하교Y()
        If y >= higY AndAlso y < higY + _행높이 Then Return Tuple.Create(번호, "하 교")
        Return Tuple.Create(번호, "")
    End Function

    ''' <summary>
    ''' A single click only selects the row and refreshes the view; it never edits.
    ''' </summary>
    Private Sub pnlGrid_MouseClick(sender As Object, e As MouseEventArgs)
        Dim h = 칸찾기(e.Location) : If h.Item1 < 0 Then Return
        _고른 = h.Item1 : 도구줄값넣기() : 옆칸갱신() : pnlGrid.Invalidate()
    End Sub

    Private Sub pnlGrid_MouseDoubleClick(sender As Object, e As MouseEventArgs)
        Dim h = 칸찾기(e.Location) : If h.Item1 < 0 Then Return
        _고른 = h.Item1
        Dim v = _줄(h.Item1)
        ' The labels must match what 열조각 produces, including the space in "급 식". An empty segment
        ' acts like a single click, and any other segment shows the limits message.
        Select Case h.Item2
            Case "급 식" : 시각고치기(v, "급식")
            Case 뒤첫교시(v) & "교시" : 시각고치기(v, "첫교시")
            Case "1교시" : 시각고치기(v, "1교시")
            Case ""
                도구줄값넣기() : 옆칸갱신() : pnlGrid.Invalidate()
            Case Else
                EduMsg.Show(Me, "손으로 넣는 칸은 1교시·급식·급식 뒤 첫 교시뿐입니다.", "학급 시정표")
        End Select
    End Sub

    Private Sub 시각고치기(v As 학급시정, 어디 As String)
        ' The after-lunch period is capped by 최대교시; with 급식앞교시 4 and 최대교시 7 it is 5.
        Dim 뒤첫 = Math.Min(v.최대교시, v.급식앞교시 + 1)
        Dim 말소리 = If(어디 = "급식", "급식", If(어디 = "1교시", "1교시", 뒤첫 & "교시(급식 뒤 첫 교시)"))
        ' Prefills the prompt with the current start time without its colon, for example 12:40 as
        ' 1240.
        Dim 묶은글 = If(어디 = "급식", 시각글(v.급식시각().Item1).Replace(":", ""),
                      If(어디 = "1교시", 시각글(v.교시시각(1).Item1).Replace(":", ""),
                                         시각글(v.교시시각(뒤첫).Item1).Replace(":", "")))
        Dim 보기시각 = If(어디 = "1교시", "0900", "1240")
        ' The flag is true only for a first-period edit and is read again after the prompt
        ' returns.
        _전학년첫교시 = (어디 = "1교시")
        Dim 글 = 시각입력(v.학년 & "-" & v.반 & "  " & 말소리 & " 시작 시각을 넣으십시오 (보기: " & 보기시각 & ")",
                          묶은글,
                          If(어디 = "1교시", "전학년 같은 시각", ""))
        ' Nothing means the prompt was cancelled, and no row changes.
        If 글 Is Nothing Then Return
        Dim 분 = 학급시정.분(글)
        ' A negative result from 분 means the text could not be read as a time.
        If 분 < 0 Then EduMsg.Show(Me, "시각을 읽지 못했습니다. 1240 처럼 네 자리로 넣어 주십시오.", "학급 시정표") : Return
        If 어디 = "1교시" Then
            ' This local shadows the shared 시각글 function within this block.
            Dim 시각글 As String = 학급시정.시각(분)
            v.첫교시 = 시각글 : v.물려받음 = False
            ' All rows get the time when the flag is set; in by-grade mode only rows of the same
            ' grade do; otherwise just this row. Each changed row loses 물려받음.
            If _전학년첫교시 Then
                For Each 줄 In _줄 : 줄.첫교시 = 시각글 : 줄.물려받음 = False : Next
            ElseIf rdoByGrade.Checked Then
                For Each 줄 In _줄
                    If 줄.학년 = v.학년 Then 줄.첫교시 = 시각글 : 줄.물려받음 = False
                Next
            End If
        Else
            ' In by-grade mode the edited row is copied to every other row of its grade through
            ' 베끼기.
            If 어디 = "급식" Then v.급식시작 = 학급시정.시각(분) Else v.오교시시작 = 학급시정.시각(분)
            v.물려받음 = False
            If rdoByGrade.Checked Then
                For Each 줄 In _줄 : If 줄.학년 = v.학년 AndAlso 줄 IsNot v Then 베끼기(v, 줄)
                Next
            End If
        End If
        ' Runs only after an accepted time, marking the data as changed before realigning and
        ' repainting.
        _바뀜 = True : 시간축맞추기() : pnlGrid.Invalidate() : 옆칸갱신()
    End Sub

#End Region

End Class
End Namespace

' Draws placeholder skeleton layouts of the different outputs into a given rectangle, and runs the
' preview flow of the output hub form. The preview button either toggles enlargement of a preview
' form already embedded in pnlPreview or calls 미리보기그리기. 미리보기그리기 removes old embedded previews,
' shows the marquee bar and points OutputPreviewForm.담을자리 at pnlPreview while the chosen document
' is opened. Afterwards it resets the shared flags _조용히 and _크게보기요청 and shows a no-data hint if
' nothing was embedded. 미리보기전수확인 repeats that draw for every leaf document and form, and 미리보기로그
' logs each result.
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class OutputHubForm
    Inherits EduXtraForm

    ' 미리보기를 준비하는 동안 창 한가운데에 띄우는 막대.

#Region "뼈대 받침들 — 만들 것의 자리만 그리는 여러 가지"

    ''' <summary>달력 행사 뼈대 — 두 열 세 줄의 달 카드, 카드마다 머리띠와 날짜 칸.</summary>
    Private Shared Sub 뼈대_달력행사(g As Graphics, r As Rectangle)
        머리시늉(g, r)
        ' Content starts 34 pixels below the top of r, above the cards.
        Dim 본Y = r.Y + 34
        ' A 10 pixel margin is left at the bottom.
        Dim 본H = r.Bottom - 10 - 본Y
        ' Floating division splits the height into three card rows, so a height of 300 gives 100
        ' per row.
        Dim 걸린칸 = 본H / 3.0F
        Dim 열폭 = r.Width / 2.0F
        ' 달 카드 여섯 장 — 카드마다 남빛 머리, 날짜 칸 21개, 몇 칸에는 색 띠
        For n = 0 To 5
            ' n Mod 2 picks the column and n \ 2 picks the row, so n = 3 lands in column 1, row 1.
            ' A 2 pixel inset on every side shrinks each card by 4.
            Dim x = CInt(r.X + (n Mod 2) * 열폭) + 2, y = CInt(본Y + (n \ 2) * 걸린칸) + 2, w = CInt(열폭) - 4, hh = CInt(걸린칸) - 4
            조각(g, New Rectangle(x, y, w, hh), Color.White, Color.FromArgb(216, 225, 234), 3)
            조각(g, New Rectangle(x, y, w, 11), Color.FromArgb(40, 66, 104), Nothing, 3)
            ' Seven cell columns share the card width minus 8 pixels of padding. Row height is a
            ' third of what remains below the 18 pixel header band, and never less than 6. For
            ' example, hh = 96 gives (96 - 18) \ 3 = 26.
            Dim 한폭 = (w - 8) / 7.0F : Dim 줄수 = Math.Max(6, (hh - 18) \ 3)
            ' The 21 cells form three rows of seven.
            For k = 0 To 20
                Dim dx = CInt(x + 4 + (k Mod 7) * 한폭), dy = y + 15 + (k \ 7) * 줄수
                ' Cell outlines keep a width of at least 2 pixels, even in narrow cards.
                Using pn As New Pen(Color.FromArgb(234, 239, 245)) : g.DrawRectangle(pn, dx, dy, Math.Max(2, CInt(한폭) - 1), 줄수 - 1) : End Using
                ' (n + k) divisible by 6 gets a band: yellow when it is also divisible by 12, blue
                ' otherwise. Failing that, (n * 3 + k) Mod 7 = 0 gets green. With n = 0: k = 0 is
                ' yellow, k = 6 is blue and k = 7 is green.
                If (n + k) Mod 6 = 0 Then
                    Dim c = If((n + k) Mod 12 = 0, Color.FromArgb(246, 210, 116), Color.FromArgb(150, 190, 230))
                    조각(g, New Rectangle(dx + 1, dy + 3, Math.Max(2, CInt(한폭) - 3), 4), c, Nothing, 2)
                ElseIf (n * 3 + k) Mod 7 = 0 Then
                    조각(g, New Rectangle(dx + 1, dy + 3, Math.Max(2, CInt(한폭) - 3), 4), Color.FromArgb(150, 205, 165), Nothing, 2)
                End If
            Next
        Next
    End Sub

    ''' <summary>두 줄 표 뼈대 — 나란한 두 표, 머리줄과 글줄.</summary>
    Private Shared Sub 뼈대_두줄(g As Graphics, r As Rectangle)
        머리시늉(g, r)
        ' The tables start 36 pixels below the top.
        Dim 본Y = r.Y + 36
        ' Each table is half the width minus 4. With r.Width = 300, 칸폭 = 146 and the second table
        ' starts at 154, leaving an 8 pixel gap.
        Dim 칸폭 = r.Width \ 2 - 4
        ' 표 두 개 — 맨 위는 색 머리줄, 그 아래는 번갈아 옅은 바탕의 글줄
        For n = 0 To 1
            Dim x = r.X + n * (칸폭 + 8)
            조각(g, New Rectangle(x, 본Y, 칸폭, 13), If(n = 0, Color.FromArgb(40, 66, 104), Color.FromArgb(38, 118, 86)), Nothing, 3)
            ' Rows are 15 pixels apart below the 18 pixel header offset, with a 12 pixel bottom
            ' margin. At least one row is drawn even when r is too short.
            Dim 칸 = Math.Max(1, (r.Bottom - 12 - (본Y + 18)) \ 15)
            For k = 0 To 칸 - 1
                Dim y = 본Y + 18 + k * 15
                ' Only even rows get the pale background, which gives the alternating stripes.
                If k Mod 2 = 0 Then 조각(g, New Rectangle(x, y, 칸폭, 14), Color.FromArgb(247, 250, 253), Nothing, 0)
                글줄(g, x + 4, y + 5, CInt(칸폭 * 0.28), 1, 0, Color.FromArgb(152, 168, 188), 4, False)
                글줄(g, x + CInt(칸폭 * 0.36), y + 5, CInt(칸폭 * 0.58), 1, 0, Color.FromArgb(208, 216, 226), 4, False)
            Next
        Next
    End Sub

    ''' <summary>참여강조 뼈대 — 제목 띠, 풀이 칸 석 장, 그 아래 표 머리줄·글줄 칸.</summary>
    Private Shared Sub 뼈대_참여강조(g As Graphics, r As Rectangle)
        머리시늉(g, r)
        ' Below the title band, the offset moves another 15 pixels to the three explanation cards.
        Dim 본Y = r.Y + 34
        조각(g, New Rectangle(r.X, 본Y, CInt(r.Width * 0.55), 8), Color.FromArgb(150, 110, 30), Nothing, 3)
        본Y += 15
        ' Floating division keeps the three cards evenly spread; each is inset 2 pixels and drawn
        ' 4 narrower.
        Dim 칸폭 = r.Width / 3.0F
        For n = 0 To 2
            Dim x = CInt(r.X + n * 칸폭) + 2
            조각(g, New Rectangle(x, 본Y, CInt(칸폭) - 4, 74), Color.FromArgb(255, 250, 236), Color.FromArgb(226, 196, 120), 5)
            조각(g, New Rectangle(x + CInt(칸폭 / 2) - 6, 본Y + 8, 11, 11), Color.FromArgb(226, 176, 60), Nothing, 5)
            조각(g, New Rectangle(x + 9, 본Y + 26, CInt(칸폭) - 22, 8), Color.FromArgb(60, 84, 118), Nothing, 3)
            글줄(g, x + 9, 본Y + 42, CInt(칸폭) - 22, 2, 11, Color.FromArgb(208, 216, 226), 4, True)
        Next
        ' The cards are 74 pixels tall, so adding 86 leaves a 12 pixel gap before the table
        ' section.
        Dim my = 본Y + 86
        글줄(g, r.X, my, CInt(r.Width * 0.3), 1, 0, Color.FromArgb(120, 138, 160), 5, False)
        my += 12
        Dim tw = r.Width \ 2 - 4
        For n = 0 To 1
            Dim x = r.X + n * (tw + 8)
            조각(g, New Rectangle(x, my, tw, 12), If(n = 0, Color.FromArgb(40, 66, 104), Color.FromArgb(38, 118, 86)), Nothing, 3)
            ' Rows are 12 pixels apart, and at least one row is drawn.
            Dim 칸 = Math.Max(1, (r.Bottom - 8 - (my + 16)) \ 12)
            For k = 0 To 칸 - 1
                글줄(g, x + 4, my + 20 + k * 12, tw - 10, 1, 0, Color.FromArgb(212, 220, 230), 4, False)
            Next
        Next
    End Sub

    ''' <summary>월별 한장 뼈대 — 제목과 월별표 두 블록, 블록마다 달 머리와 글줄.</summary>
    Private Shared Sub 뼈대_월별한장(g As Graphics, r As Rectangle)
        머리시늉(g, r)
        ' Heights in this layout are fixed and do not scale with r.Height.
        Dim 본Y = r.Y + 34
        ' 제목 칸, 그 아래 월별표 두 블록 — 블록마다 짙은 달 머리줄과 세 줄의 글줄
        조각(g, New Rectangle(r.X, 본Y, r.Width, 20), Color.FromArgb(243, 247, 251), Color.FromArgb(219, 228, 238), 3)
        글줄(g, r.X + 8, 본Y + 8, r.Width - 28, 1, 0, Color.FromArgb(192, 204, 218), 4, False)
        본Y += 28
        ' Each month block uses 21 + 19 + 72 = 112 pixels: a header, a pill row and three text
        ' rows.
        For m = 0 To 1
            조각(g, New Rectangle(r.X, 본Y, r.Width, 18), Color.FromArgb(40, 66, 104), Nothing, 4)
            조각(g, New Rectangle(r.X + 8, 본Y + 6, 22, 7), Color.White, Nothing, 3)
            본Y += 21
            조각(g, New Rectangle(r.X + 6, 본Y, 46, 13), Color.White, Color.FromArgb(80, 110, 150), 6)
            조각(g, New Rectangle(r.X + 58, 본Y, 62, 13), Color.White, Color.FromArgb(80, 110, 150), 6)
            본Y += 19
            For k = 0 To 2
                ' Three 22 pixel rows take 66 pixels, and the later advance of 72 leaves a 6 pixel
                ' gap before the next block.
                Dim rr As New Rectangle(r.X, 본Y + k * 22, r.Width, 22)
                ' Odd rows are shaded, so the middle row of each block is highlighted.
                If k Mod 2 = 1 Then 조각(g, rr, Color.FromArgb(247, 250, 253), Nothing, 0)
                조각(g, New Rectangle(rr.X + 4, rr.Y + 6, 20, 5), Color.FromArgb(92, 114, 142), Nothing, 0)
                글줄(g, rr.X + 34, rr.Y + 5, r.Width - 44, 2, 9, Color.FromArgb(208, 216, 226), 3, True)
            Next
            본Y += 72
        Next
    End Sub

    ''' <summary>주별 카드 뼈대 — 네 장의 점선 카드, 카드마다 머리 칸과 글줄.</summary>
    Private Shared Sub 뼈대_주별카드(g As Graphics, r As Rectangle)
        머리시늉(g, r)
        Dim 본Y = r.Y + 34
        글줄(g, r.X, 본Y, r.Width - 36, 1, 0, Color.FromArgb(198, 208, 220), 4, False)
        본Y += 12
        ' Integer division shares the remaining height among four cards. For example, 200 pixels
        ' gives 50 per card.
        Dim 칸수 = 4, 한칸높이 = (r.Bottom - 8 - 본Y) \ 칸수
        For k = 0 To 칸수 - 1
            Dim y = 본Y + k * 한칸높이
            ' The dashed card is drawn 8 pixels shorter than its slot, so neighbouring cards never
            ' touch.
            Using per = 둥근사각(New Rectangle(r.X, y, r.Width, 한칸높이 - 8), 6)
                Using br As New SolidBrush(Color.FromArgb(252, 253, 255)) : g.FillPath(br, per) : End Using
                Using pn As New Pen(Color.FromArgb(178, 196, 216), 1.4F) : pn.DashStyle = Drawing2D.DashStyle.Dash : g.DrawPath(pn, per) : End Using
            End Using
            조각(g, New Rectangle(r.X + 9, y + 8, 26, 8), Color.FromArgb(40, 66, 104), Nothing, 3)
            조각(g, New Rectangle(r.X + 41, y + 9, 40, 6), Color.FromArgb(182, 194, 208), Nothing, 3)
            글줄(g, r.X + 9, y + 24, r.Width - 26, 2, 11, Color.FromArgb(210, 218, 228), 4, True)
        Next
    End Sub

    ''' <summary>단원 흐름 뼈대 — 세로 잇는 줄 위의 네 마디, 마디마다 제목 칸과 글줄.</summary>
    Private Shared Sub 뼈대_단원흐름(g As Graphics, r As Rectangle)
        머리시늉(g, r)
        Dim 본Y = r.Y + 42
        ' The four nodes share the height evenly after a 12 pixel bottom margin.
        Dim 마디수 = 4, 마디높이 = (r.Bottom - 12 - 본Y) \ 마디수
        Dim 줄x = r.X + 16
        ' The connecting line runs from the centre of the first circle to the centre of the last.
        ' Each circle's centre is y + 1 + 9 = y + 10.
        Using pn As New Pen(Color.FromArgb(196, 214, 234), 2.0F) : g.DrawLine(pn, 줄x, 본Y + 10, 줄x, 본Y + (마디수 - 1) * 마디높이 + 10) : End Using
        For k = 0 To 마디수 - 1
            Dim y = 본Y + k * 마디높이
            ' The 18 pixel circle is centred horizontally on the line, at 줄x - 9.
            Using br As New SolidBrush(Color.FromArgb(40, 66, 104)) : g.FillEllipse(br, 줄x - 9, y + 1, 18, 18) : End Using
            조각(g, New Rectangle(줄x + 18, y + 2, CInt(r.Width * 0.6), 15), Color.FromArgb(232, 240, 249), Color.FromArgb(196, 214, 232), 4)
            글줄(g, 줄x + 22, y + 23, r.Width - 46, 2, 10, Color.FromArgb(212, 220, 230), 4, True)
        Next
    End Sub

    ''' <summary>가정 연계 뼈대 — 제목 한 줄, 그 아래 왼쪽 글 칸과 오른쪽 줄 친 칸.</summary>
    Private Shared Sub 뼈대_가정연계(g As Graphics, r As Rectangle)
        머리시늉(g, r)
        Dim 본Y = r.Y + 34
        ' 제목 한 줄 — 그 아래 두 열의 머리줄과 칸들
        글줄(g, r.X + r.Width \ 6, 본Y, CInt(r.Width * 0.66), 1, 0, Color.FromArgb(198, 208, 220), 4, False)
        본Y += 12
        ' The left column takes 60 percent of the width, and the right column gets the rest. This
        ' avoids rounding gaps at the right edge.
        Dim 왼폭 = CInt(r.Width * 0.6)
        조각(g, New Rectangle(r.X, 본Y, 왼폭, 14), Color.FromArgb(40, 66, 104), Nothing, 0)
        조각(g, New Rectangle(r.X + 왼폭, 본Y, r.Width - 왼폭, 14), Color.FromArgb(150, 110, 30), Nothing, 0)
        본Y += 14
        ' Rows are 34 pixels apart: a 33 pixel cell plus a 1 pixel gap. At least one row is drawn.
        Dim 칸수 = Math.Max(1, (r.Bottom - 10 - 본Y) \ 34)
        For k = 0 To 칸수 - 1
            Dim y = 본Y + k * 34
            조각(g, New Rectangle(r.X, y, 왼폭, 33), Color.FromArgb(248, 251, 253), Color.FromArgb(224, 232, 240), 0)
            조각(g, New Rectangle(r.X + 6, y + 5, 24, 5), Color.FromArgb(92, 114, 142), Nothing, 0)
            글줄(g, r.X + 6, y + 15, 왼폭 - 16, 2, 8, Color.FromArgb(212, 220, 230), 3, True)
            조각(g, New Rectangle(r.X + 왼폭, y, r.Width - 왼폭, 33), Color.FromArgb(255, 253, 244), Color.FromArgb(232, 220, 186), 0)
            ' Three ruled lines sit 9 pixels apart, starting 10 pixels into the right-hand cell.
            For m = 0 To 2
                Using pn As New Pen(Color.FromArgb(236, 226, 196)) : g.DrawLine(pn, r.X + 왼폭 + 4, y + 10 + m * 9, r.Right - 4, y + 10 + m * 9) : End Using
            Next
        Next
    End Sub

    ''' <summary>카드 가운데에 안내 글만 씁니다.</summary>
    Private Shared Sub 안내만(g As Graphics, card As Rectangle, 글 As String)
        ' The font, brush and format are created and disposed on each call.
        Using font As New Font("맑은 고딕", 11.0F), 브러시 As New SolidBrush(Color.FromArgb(120, 134, 150)),
              서식 As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
            ' The text is centred within an 80 pixel band that starts 60 pixels below the card
            ' top, not within the whole card.
            g.DrawString(글, font, 브러시, New RectangleF(card.X, card.Y + 60, card.Width, 80), 서식)
        End Using
    End Sub

    ''' <summary>사진 들어갈 자리 — 옅은 빗금 빈칸.</summary>
    Private Shared Sub 빗금(g As Graphics, r As RectangleF)
        ' The hatch brush is disposed right after filling.
        Using hb As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.LightUpwardDiagonal, Color.FromArgb(226, 232, 238), Color.FromArgb(250, 251, 253))
            g.FillRectangle(hb, r)
        End Using
    End Sub

    ''' <summary>
    ''' Draws a legend entry: a bordered colour swatch with its label beside it.
    ''' </summary>
    Private Shared Sub 범례(g As Graphics, x As Integer, y As Integer, c As Color, 글 As String)
        ' The 14 pixel swatch is shifted 2 pixels down so it lines up with the 8.5 point label
        ' drawn 20 pixels to its right.
        Using br As New SolidBrush(c) : g.FillRectangle(br, New Rectangle(x, y + 2, 14, 14)) : End Using
        Using pn As New Pen(Color.FromArgb(206, 216, 226)) : g.DrawRectangle(pn, x, y + 2, 14, 14) : End Using
        Using f As New Font("맑은 고딕", 8.5F), br As New SolidBrush(Color.FromArgb(120, 134, 150))
            g.DrawString(글, f, br, x + 20, y)
        End Using
    End Sub

#End Region

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnPreview_Click(sender As Object, e As EventArgs) Handles btnPreview.Click
        ' 미리보기 창이 이미 틀 안에 있으면 크게 보기를 켜고 끕니다.
        For Each 검사 As Control In pnlPreview.Controls
            Dim 창 = TryCast(검사, OutputPreviewForm)
            ' Return after toggling, so an existing embedded preview is enlarged or shrunk rather
            ' than rebuilt.
            If 창 IsNot Nothing Then 창.확대토글() : Return
        Next
        ' 틀 안이 비어 있으면 새로 그립니다.
        _크게보기요청 = False : 미리보기그리기()
    End Sub

    ' 미리보기 흐름을 파일에 적습니다 — EASYEDU_PREVLOG=1 일 때만 씁니다.
    Friend Shared Sub 미리보기로그(s As String)
        ' Any failure while writing is swallowed, so logging can never interrupt the preview flow.
        Try
            ' Logging runs only when the variable is exactly "1". When the variable is unset, the
            ' comparison with Nothing is also unequal, so the method returns.
            If Environment.GetEnvironmentVariable("EASYEDU_PREVLOG") <> "1" Then Return
            ' Each entry is appended to prevlog.txt beside the executable, with a millisecond
            ' timestamp and CRLF ending.
            System.IO.File.AppendAllText(System.IO.Path.Combine(Application.StartupPath, "prevlog.txt"),
                DateTime.Now.ToString("HH:mm:ss.fff") & "  " & s & vbCrLf, Encoding.UTF8)
        Catch
        End Try
    End Sub

    ' 전수 확인 — 목록의 문서를 양식마다 차례로 그려 보고, 어디가 비는지 기록합니다.
    Private Sub 미리보기전수확인()
        Try
            미리보기로그("──────── 전수 확인 시작 ────────")
            ' 성 counts drawings that produced a preview and 빈 counts those that did not.
            Dim 성 = 0, 빈 = 0
            ' 묶음머리는 건너뛰고, 갈래가 있으면 갈래 문서를 모읍니다.
            Dim 잎목록 = New List(Of 문서)()
            For Each 문 As 문서 In 목록
                ' Group heads are never drawn themselves.
                If 문.묶음머리 Then Continue For
                ' A document with child documents is replaced by its children. Otherwise the
                ' document itself is checked.
                If 문.갈래문서 IsNot Nothing AndAlso 문.갈래문서.Count > 0 Then
                    잎목록.AddRange(문.갈래문서)
                Else
                    잎목록.Add(문)
                End If
            Next
            For Each 문 As 문서 In 잎목록
                ' 목록에서 고를 수 없는 것은 건너뜁니다.
                If Not 문서골라두기(문.Code) Then 미리보기로그("건너뜀 — 목록에 없음: " & 문.Code) : Continue For
                Dim 양식나열 As New List(Of String)
                If 문.양식목록 IsNot Nothing AndAlso 문.양식목록.Length > 0 Then
                    ' Only Item1 of each form entry is used, as the name passed to 양식골라두기.
                    For Each t In 문.양식목록 : 양식나열.Add(t.Item1) : Next
                Else
                    양식나열.Add("")   ' 정해진 양식 없는 것 — 그냥 한 번
                End If
                For Each 양 As String In 양식나열
                    ' An empty name stands for the default. No form is selected and the document
                    ' is drawn once.
                    If 양 <> "" Then
                        Try
                            양식골라두기(양)
                        Catch
                        End Try
                    End If
                    ' 단추를 누르듯 그리되 오류 창은 띄우지 않습니다.
                    _크게보기요청 = False : 미리보기그리기()
                    ' Lets pending window messages run, so the embedded preview is in place before
                    ' the panel is inspected.
                    Application.DoEvents()
                    ' 틀 안에 미리보기 창이 있으면 뜬 것으로 셉니다.
                    Dim 떴음 = False
                    For Each 통제 As Control In pnlPreview.Controls
                        If TypeOf 통제 Is OutputPreviewForm Then 떴음 = True : Exit For
                    Next
                    ' A preview counts as shown if any OutputPreviewForm is among the panel's
                    ' children.
                    If 떴음 Then 성 += 1 Else 빈 += 1
                    미리보기로그((If(떴음, "○ 떴다   ", "● 비었다 ")) & 문.Code & " / " & If(양 = "", "(기본)", 양) & "  — " & 문.Name)
                Next
            Next
            미리보기로그("──────── 전수 확인 끝 — 뜬 것 " & CStr(성) & " · 빈 것 " & CStr(빈) & " ────────")
        Catch ex As Exception
            미리보기로그("전수 확인 중 멈춤 — " & ex.Message)
        End Try
    End Sub

    Private Sub 미리보기그리기()
        ' The currently chosen document.
        Dim 문 = 고른문서
        미리보기로그("그리기 들어옴 — 문서=" & If(문 Is Nothing, "(없음)", 문.Code) & " 양식=" & 고른양식())
        ' With nothing chosen, the message appears only when _크게보기요청 is set; otherwise the method
        ' returns silently.
        If 문 Is Nothing Then
            If _크게보기요청 Then EduMsg.Show(Me, "왼쪽에서 뽑을 것을 하나 고르십시오.", "출력")
            Return
        End If

        ' Disabling the button blocks re-entry while the preview is built. Finally restores the
        ' button and cursor.
        btnPreview.Enabled = False : Cursor = Cursors.WaitCursor
        ' Any draw that is not a large-view request runs quietly, and _조용히 exposes that mode to
        ' the rest of the class for the duration of the call.
        Dim 조용한그림 As Boolean = Not _크게보기요청
        _조용히 = 조용한그림
        If 조용한그림 Then
            ' 새로 그리기 전에 틀 안의 옛 미리보기 창을 떼어내고 닫습니다.
            For 자리검사 = pnlPreview.Controls.Count - 1 To 0 Step -1
                Dim 옛창 = TryCast(pnlPreview.Controls(자리검사), OutputPreviewForm)
                If 옛창 IsNot Nothing Then
                    pnlPreview.Controls.RemoveAt(자리검사)
                    Try : 옛창.Dispose() : Catch : End Try
                End If
            Next
            ' 준비 막대를 띄우고, 만들어진 미리보기를 이 틀 안에 담게 합니다.
            준비막대보이기(True)
            ' The shared field is set only in quiet mode, and Finally resets it to Nothing, so it
            ' stays set only for this one call.
            OutputPreviewForm.담을자리 = pnlPreview
        End If
        Try
            Dim 코드 = 문.Code
            ' When all subjects are chosen, "jindo" is opened as "jindoall".
            If 코드 = "jindo" AndAlso 전과목고름() Then 코드 = "jindoall"
            ' 증배감축은 미리 짜 둔 초안이 같은 학년·학기·과목의 것이면 그것으로 엽니다.
            If 코드 = "jeungbae" AndAlso _증배초안 IsNot Nothing AndAlso _증배초안열쇠 = 초안열쇠(고른학년(), 고른학기(), 고른과목코드()) Then
                증배감축열기(고른학년(), 고른반(), 고른학기(), 고른과목코드(), Me, _증배초안)
            Else
                열기(코드, 고른학년(), 고른반(), 고른학기(), 고른과목코드(), 고른양식(), Me, 현재옵션(), 문서옵션값(), 고른디자인())
            End If
        Catch ex As Exception
            미리보기로그("그리기 예외 — " & ex.GetType().Name & " : " & ex.Message)
            ' Quiet draws only log the failure. Loud draws also show the error text.
            If Not 조용한그림 Then EduMsg.Show(Me, "미리보기를 만들지 못했습니다." & vbCrLf & ex.Message, "출력")
        Finally
            ' Cleanup runs whether opening succeeded or failed, and each step is wrapped so one
            ' failure does not skip the rest.
            Try : OutputPreviewForm.담을자리 = Nothing : Catch : End Try
            _조용히 = False
            _크게보기요청 = False
            Try : 준비막대보이기(False) : Catch : End Try
            Try
                ' 한 장도 만들지 못했으면 빈 창 대신 '아직 만들 자료가 없다'는 안내를 띄웁니다.
                If 조용한그림 Then
                    Dim 장있음 = False
                    For Each 검사 As Control In pnlPreview.Controls
                        If TypeOf 검사 Is OutputPreviewForm Then 장있음 = True : Exit For
                    Next
                    미리보기로그("심겼나=" & CStr(장있음) & " · pnlPreview 자식=" & CStr(pnlPreview.Controls.Count))
                    ' If no preview was embedded, the hint label switches to the no-data warning;
                    ' otherwise it is restored.
                    If Not 장있음 Then 자료없음보이기(True) Else 자료없음보이기(False)
                End If
            Catch : End Try
            Cursor = Cursors.Default : btnPreview.Enabled = True
        End Try
    End Sub

    ' 미리보기를 준비하는 동안 한가운데에 막대를 띄웁니다.
    Private Sub 준비막대보이기(켬 As Boolean)
        Try
            ' The label, bar and timer are created once, on first use, and then reused.
            If _준비막대 Is Nothing Then
                _준비글 = New Label() With {.AutoSize = False, .Size = New Size(420, 24),
                    .TextAlign = ContentAlignment.MiddleCenter, .Font = New Font("맑은 고딕", 10.0F),
                    .ForeColor = Color.FromArgb(90, 104, 120), .BackColor = pnlPreview.BackColor,
                    .Text = "미리보기를 준비하고 있습니다…"}
                ' The marquee style animates without a known amount of progress.
                _준비막대 = New ProgressBar() With {.Style = ProgressBarStyle.Marquee, .MarqueeAnimationSpeed = 30, .Size = New Size(360, 10)}
                pnlPreview.Controls.Add(_준비글) : pnlPreview.Controls.Add(_준비막대)
                _준비타이머 = New Timer() With {.Interval = 1000}
            End If
            If 켬 Then
                ' Centres the label and puts it 30 pixels above the middle, with the bar 8 pixels
                ' under it. For an 800x600 panel, the label sits at Left 190, Top 270 and the bar
                ' at Left 220, Top 302.
                _준비글.Left = (pnlPreview.ClientSize.Width - _준비글.Width) \ 2
                _준비글.Top = pnlPreview.ClientSize.Height \ 2 - 30
                _준비막대.Left = (pnlPreview.ClientSize.Width - _준비막대.Width) \ 2
                _준비막대.Top = _준비글.Bottom + 8
                _준비글.Text = "미리보기를 준비하고 있습니다…"
                _준비글.Visible = True : _준비막대.Visible = True
                ' BringToFront keeps the bar above any other child controls in the panel.
                _준비글.BringToFront() : _준비막대.BringToFront()
                ' The start time and the one-second timer are reset each time the bar is shown.
                _준비시작 = DateTime.Now : _준비타이머.Start()
            Else
                _준비타이머.Stop() : _준비글.Visible = False : _준비막대.Visible = False
            End If
        Catch
        End Try
    End Sub

    ' 자료가 없어 빈 미리보기를 막을 때 띄울 안내 — 힌트 줄을 바꿔 보여 줍니다(단추는 그대로).
    Private Sub 자료없음보이기(켬 As Boolean)
        Try
            미리보기로그("자료없음보이기(" & CStr(켬) & ")")
            If 켬 Then
                Dim 문 = 고른문서
                ' The original hint is saved only once, with an empty string meaning nothing is
                ' saved. Repeated calls therefore do not nest warnings.
                If _힌트원래 = "" Then _힌트원래 = lblHint.Text
                lblHint.ForeColor = Color.FromArgb(150, 110, 30)
                ' The warning goes on top, optionally naming the document, and the original hint
                ' follows on the next line.
                lblHint.Text = "※ " & If(문 Is Nothing, "", 문.Name & " — ") & "아직 만들 자료가 없습니다. 그 화면에서 먼저 입력하고 저장해 주십시오." & If(_힌트원래 = "", "", vbCrLf & _힌트원래)
            Else
                ' The original text is restored and the saved copy cleared, ready for the next
                ' warning.
                If _힌트원래 <> "" Then lblHint.Text = _힌트원래 : _힌트원래 = ""
                lblHint.ForeColor = Color.FromArgb(120, 132, 148)
            End If
        Catch
        End Try
    End Sub

    ' 고름이 바뀔 때 곧바로 그리지 않고, 잠깐 뒤에 한 번만 그리도록 예약합니다.
    Private Sub 미리보기예약()
        Try
            ' No draw is scheduled while isLoading is set.
            If isLoading Then Return
            If _그리기타이머 Is Nothing Then _그리기타이머 = New Timer() With {.Interval = 500}
            ' Stop then Start restarts the 500 ms countdown, so a quick series of changes keeps
            ' pushing it back.
            _그리기타이머.Stop() : _그리기타이머.Start()
        Catch
        End Try
    End Sub

End Class
End Namespace

' Draws wireframe previews of printable pages onto a Graphics surface, with no text, only coloured
' blocks and bars that show where headings, tables and cards would sit. 디자인맛보기 is the entry point:
' it lays an A-series-proportioned sheet with 종이깔기, insets it by 11px, then chooses one 뼈대_
' routine from the 갈래 and 키 pair and finishes with a caption under the sheet. Every 뼈대_ routine is
' Shared and builds its layout from two helpers, 조각 for filled or outlined blocks and 글줄 for thin
' bars that stand in for lines of text. Most routines first call 머리시늉 and then start their content
' at about r.Y + 34 to 36, below the rule it draws at r.Y + 27.
Imports System.Drawing.Drawing2D

Namespace Forms
    Partial Public Class OutputHubForm
        Inherits EduXtraForm

#Region "디자인 미리보기(맛보기)"

#Region "얼개 뼈대 — 종이를 깔고 비례로 구획을 가른다"

        '  card = 카드 전체 영역. 종이를 깐 뒤 안쪽 여백 11px 안에 갈래·키에 맞는 얼개를 그린다.
        Private Sub 디자인맛보기(g As Graphics,
                                  card As Rectangle,
                                  갈래 As String,
                                  키 As String)
            ' The sheet is laid before the branch is chosen, so even an unknown 갈래 leaves a blank
            ' sheet behind the message. The 11px inset on each side is why 22 is taken off the
            ' width and the height.
            Dim page As Rectangle = 종이깔기(g, card)
            Dim inner = New Rectangle(page.X + 11, page.Y + 11, page.Width - 22, page.Height - 22)
            Select Case 갈래
                Case "시간표"
                    Select Case 키
                        ' Only three 키 values map to 종류 2, 3 and 4. Any other key, including an
                        ' empty one, gets the basic layout, 종류 1.
                        Case "animal" : 뼈대_시간표(g, inner, 2)
                        Case "grid" : 뼈대_시간표(g, inner, 3)
                        Case "board" : 뼈대_시간표(g, inner, 4)
                        Case Else : 뼈대_시간표(g, inner, 1)
                    End Select
                Case "학사"
                    Select Case 키
                        Case "flow" : 뼈대_흐름띠(g, inner)
                        Case "table" : 뼈대_표(g, inner, 3)
                        Case "card" : 뼈대_카드묶음(g, inner)
                        Case "letter" : 뼈대_통신문(g, inner)
                        Case Else : 뼈대_달력12(g, inner)
                    End Select
                Case "행사"
                    Select Case 키
                        Case "cal" : 뼈대_달력행사(g, inner)
                        Case "two" : 뼈대_두줄(g, inner)
                        Case "mcard" : 뼈대_월별카드(g, inner)
                        Case "letter" : 뼈대_통신문(g, inner)
                        ' This reuses the same table skeleton as 학사/"table", but with 4 columns
                        ' instead of 3.
                        Case "plain" : 뼈대_표(g, inner, 4)
                        Case Else : 뼈대_참여강조(g, inner)
                    End Select
                Case "진도"
                    Select Case 키
                        Case "wcard" : 뼈대_주별카드(g, inner)
                        Case "flow" : 뼈대_단원흐름(g, inner)
                        Case "home" : 뼈대_가정연계(g, inner)
                        Case "letter" : 뼈대_통신문(g, inner)
                        Case Else : 뼈대_월별한장(g, inner)
                    End Select
                ' An unknown 갈래 leaves through Exit Sub, so 얼개꼬리말 runs only when a skeleton was
                ' drawn.
                Case Else
                    안내만(g, card, "미리보기를 누르면 화면으로 보여 드립니다.")
                    Exit Sub
            End Select
            얼개꼬리말(g, card, page)
        End Sub

        '  세로 비율(1 : 1.414)로 종이 크기를 정하고, 폭이 모자라면 폭에 맞춘다.
        '  그림자를 깔고 카드 가운데에 놓는다.
        Private Shared Function 종이깔기(g As Graphics, card As Rectangle) As Rectangle
            ' The sheet's top sits 70px into the card, and the 106 taken off the height leaves
            ' 36px under it for the caption. Example with a 300×500 card: pageH 394 gives pageW
            ' 279, which is more than 300 − 90 = 210. The width is then clamped to 210, pageH
            ' becomes CInt(296.94) = 297, and X = card.X + 45.
            Dim pageH As Integer = card.Height - 106
            Dim pageW As Integer = CInt(pageH / 1.414F)
            If pageW > card.Width - 90 Then
                pageW = card.Width - 90
                pageH = CInt(pageW * 1.414F)
            End If
            Dim page = New Rectangle(card.X + (card.Width - pageW) \ 2, card.Y + 70, pageW, pageH)
            ' The shadow is the same size as the sheet, offset by 4px and filled first. The white
            ' sheet covers most of it, leaving a 4px band on the right and bottom.
            Using shadow = New SolidBrush(Color.FromArgb(228, 234, 241))
                g.FillRectangle(shadow, New Rectangle(page.X + 4, page.Y + 4, page.Width, page.Height))
            End Using
            Using brush = New SolidBrush(Color.White)
                g.FillRectangle(brush, page)
            End Using
            Using pen = New Pen(Color.FromArgb(200, 211, 222))
                g.DrawRectangle(pen, page)
            End Using
            Return page
        End Function

        Private Shared Sub 얼개꼬리말(g As Graphics, card As Rectangle, page As Rectangle)
            Using font = New Font("맑은 고딕", 8.5F)
                Using brush = New SolidBrush(Color.FromArgb(140, 152, 166))
                    ' The caption is centred across the full card width rather than the sheet
                    ' width, 9px below the sheet in a 20px-high box.
                    Dim sf = New StringFormat() With {.Alignment = StringAlignment.Center}
                    g.DrawString("얼개 그림입니다 — [미리보기]를 누르면 실제 모습으로 보여 드립니다.", font, brush, _
                        New RectangleF(card.X, page.Bottom + 9, card.Width, 20), sf)
                End Using
            End Using
        End Sub

        '  색면 조각 하나. 폭이나 높이가 0 이하면 아무 일도 안 한다.
        '  rad > 0이면 둥근 모서리, 선 색이 있으면 테두리를 긋는다.
        Private Shared Sub 조각(g As Graphics, r As Rectangle, bg As Color, Optional 선 As Color = Nothing, Optional rad As Integer = 0)
            ' Degenerate rectangles are skipped, so callers can pass widths computed as small
            ' fractions or subtractions without checking them first.
            If r.Width <= 0 OrElse r.Height <= 0 Then Return
            If rad > 0 Then
                Using path = 둥근사각(r, rad)
                    Using b = New SolidBrush(bg)
                        g.FillPath(b, path)
                    End Using
                    ' When 선 is left out it is the default Color, whose alpha is 0, so no border
                    ' is drawn. Any colour with non-zero alpha gets an outline.
                    If 선.A > 0 Then
                        Using p = New Pen(선)
                            g.DrawPath(p, path)
                        End Using
                    End If
                End Using
            Else
                Using b = New SolidBrush(bg)
                    g.FillRectangle(b, r)
                End Using
                If 선.A > 0 Then
                    Using p = New Pen(선)
                        g.DrawRectangle(p, r)
                    End Using
                End If
            End If
        End Sub

        '  세로로 쌓인 글줄 줄기. 마지막 줄을 짧게 해서 묶음 느낌을 낸다.
        Private Shared Sub 글줄(g As Graphics, x As Integer, y As Integer, w As Integer, 줄수 As Integer, 간격 As Integer, _
                                  c As Color, Optional 두께 As Integer = 3, Optional 끝짧게 As Boolean = True)
            If w <= 0 Then Return
            For i = 0 To 줄수 - 1
                ' Only the last line of a multi-line group is cut to 62% of w. For example, w =
                ' 100 with 3 lines gives bars of 100, 100 and 62. A single line always keeps its
                ' full width.
                Dim len As Integer = If(끝짧게 AndAlso 줄수 > 1 AndAlso i = 줄수 - 1, CInt(w * 0.62), w)
                Using b = New SolidBrush(c)
                    g.FillRectangle(b, New Rectangle(x, y + i * 간격, len, 두께))
                End Using
            Next
        End Sub

#End Region

#Region "얼개 뼈대"

        '  페이지 맨 위 제목 자리: 굵은 색 띠 + 부제 줄 + 가로 밑줄.
        '  글자는 그리지 않는다(제목이 아니라 얼개 면이므로).
        Private Shared Sub 머리시늉(g As Graphics, r As Rectangle)
            ' The band spans 1/5 to 4/5 of the width and the grey subtitle bar spans 1/3 to 2/3,
            ' so both are centred. Callers place content below the 2px rule at r.Y + 27.
            Dim band = New Rectangle(r.X + r.Width \ 5, r.Y + 2, CInt(r.Width * 0.6), 9)
            조각(g, band, Color.FromArgb(52, 74, 100), rad:=4)
            조각(g, New Rectangle(r.X + r.Width \ 3, r.Y + 16, r.Width \ 3, 4), Color.FromArgb(186, 197, 210))
            Using pen = New Pen(Color.FromArgb(52, 74, 100), 2.0F)
                g.DrawLine(pen, r.X, r.Y + 27, r.Right, r.Y + 27)
            End Using
        End Sub

        Private Shared Sub 뼈대_시간표(g As Graphics, r As Rectangle, 종류 As Integer)
            ' 1=기본 · 2=동물(노란 바탕+테두리) · 3=격자 · 4=칠판(진초록+분필선)
            Dim 선면 As Boolean = (종류 = 4)
            ' Style 4 paints a brown frame with a dark-green board inset by 8px. Style 2 paints a
            ' pale yellow fill with a 2px outline inset by 5px. Styles 1 and 3 draw on the bare
            ' sheet.
            If 종류 = 4 Then
                조각(g, r, Color.FromArgb(158, 112, 64))
                조각(g, New Rectangle(r.X + 8, r.Y + 8, r.Width - 16, r.Height - 16), Color.FromArgb(38, 92, 80))
            ElseIf 종류 = 2 Then
                조각(g, r, Color.FromArgb(255, 249, 226))
                Using pen = New Pen(Color.FromArgb(244, 186, 60), 2.0F)
                    g.DrawRectangle(pen, New Rectangle(r.X + 5, r.Y + 5, r.Width - 11, r.Height - 11))
                End Using
            End If
            Dim inner As New Rectangle(r.X + 16, r.Y + 16, r.Width - 32, r.Height - 32)
            Dim bandColor As Color = If(선면, Color.FromArgb(235, 245, 240), Color.FromArgb(52, 74, 100))
            조각(g, New Rectangle(inner.X + inner.Width \ 4, inner.Y, inner.Width \ 2, 9), bandColor, rad:=4)
            조각(g, New Rectangle(inner.X + inner.Width \ 3, inner.Y + 14, inner.Width \ 3, 4), If(선면, Color.FromArgb(150, 190, 180), Color.FromArgb(180, 192, 206)))
            ' The grid starts 26px under the title bars and ends 16px above the bottom, leaving
            ' room for the closing bar at inner.Bottom − 6. Of its height, 14% is the column-head
            ' row and the rest is split into 5 rows. Of its width, 16% is the row-head column and
            ' the rest is split into 5 columns. Example: a 200×300 inner area gives gh 258, headH
            ' 36, rowH 44.4, gx 32 and colW 33.6.
            Dim gy As Integer = inner.Y + 26
            Dim gh As Integer = inner.Bottom - 16 - gy
            Dim headH As Integer = CInt(gh * 0.14)
            Dim rowH As Single = (gh - headH) / 5.0F
            Dim gx As Integer = CInt(inner.Width * 0.16)
            Dim colW As Single = (inner.Width - gx) / 5.0F
            Dim jam As Color() = {Color.FromArgb(238, 170, 185), Color.FromArgb(246, 196, 120),
                Color.FromArgb(150, 205, 160), Color.FromArgb(150, 190, 225), Color.FromArgb(190, 170, 220)}
            For k = 0 To 4
                ' 열 머리 칸 — 종류에 따라 덩어리 느낌/격자 느낌
                Dim cell = New Rectangle(CInt(inner.X + gx + k * colW) + 1, gy + 1, CInt(colW) - 2, headH - 2)
                Select Case 종류
                    Case 1, 2 : 조각(g, cell, jam(k), rad:=4)
                    Case 3 : 조각(g, cell, Color.FromArgb(40, 66, 104))
                    Case 4 : 조각(g, cell, Color.FromArgb(52, 108, 96),
                                 Color.FromArgb(120, 170, 158))
                End Select
            Next
            ' 본문 칸 — 1·2는 색면, 3은 하얀 격자칸, 4는 칠판 칸
            Dim 물든땅 As Color() = {Color.FromArgb(252, 228, 233), Color.FromArgb(226, 240, 252),
                Color.FromArgb(226, 244, 230), Color.FromArgb(238, 230, 250)}
            For t = 0 To 4
                Dim cy As Integer = CInt(gy + headH + t * rowH)
                Dim ch As Integer = CInt(rowH) - 2
                조각(g, New Rectangle(inner.X + 1, cy + 1, gx - 2, ch), If(종류 = 4, Color.FromArgb(46, 100, 88), Color.FromArgb(228, 235, 244)), If(종류 = 3, Color.FromArgb(60, 80, 110), CType(Nothing, Color)), If(종류 = 3, 0, 3))
                For k = 0 To 4
                    Dim cell = New Rectangle(CInt(inner.X + gx + k * colW) + 1, cy + 1, CInt(colW) - 2, ch)
                    ' In the last row, columns 2 and 4 are left as empty slots. Styles 1 and 2
                    ' show them only as a dotted outline, while styles 3 and 4 draw the cell but
                    ' no text bar.
                    Dim adam As Boolean = (t = 4 AndAlso (k = 2 OrElse k = 4))
                    Select Case 종류
                        Case 1, 2
                            If adam Then
                                Using pen = New Pen(Color.FromArgb(214, 222, 231)) With {.DashStyle = DashStyle.Dot}
                                    g.DrawRectangle(pen, cell)
                                End Using
                            Else
                                조각(g, cell, 물든땅((t + k) Mod 4), rad:=4)
                            End If
                        Case 3 : 조각(g, cell, Color.White, Color.FromArgb(70, 90, 120))
                            ' The single text bar is 4px thick and centred vertically in the cell,
                            ' starting at its midline minus 2.
                            If Not adam Then 글줄(g, cell.X + 6, cell.Y + cell.Height \ 2 - 2, cell.Width - 12, 1, 0, Color.FromArgb(70, 90, 120), 4, False)
                        Case 4 : 조각(g, cell, Color.FromArgb(44, 98, 86), Color.FromArgb(110, 160, 148))
                            If Not adam Then 글줄(g, cell.X + 6, cell.Y + cell.Height \ 2 - 2, cell.Width - 12, 1, 0, Color.FromArgb(225, 240, 235), 4, False)
                    End Select
                Next
            Next
            '  아래 줄 — 칠판이면 분필색
            글줄(g, inner.X, inner.Bottom - 6, CInt(inner.Width * 0.45), 1, 0,
                 If(선면, Color.FromArgb(190, 215, 208), Color.FromArgb(170, 182, 196)), 3, False)
        End Sub

        ' 달력 12달: 머리시늉 + 달 칸 12개(3열 × 4행)
        Private Shared Sub 뼈대_달력12(g As Graphics, r As Rectangle)
            머리시늉(g, r)
            ' Here gx holds the top Y of the month grid, not an X offset.
            Dim gx As Integer = r.Y + 34
            Dim gh As Integer = r.Bottom - 14 - gx
            Dim cw As Single = r.Width / 3.0F
            Dim ch As Single = gh / 4.0F
            For i = 0 To 11
                ' Months fill row by row in 3 columns. For example, i = 7 lands at column 1, row
                ' 2.
                Dim col As Integer = i Mod 3, row As Integer = i \ 3
                Dim x As Integer = CInt(r.X + col * cw) + 2
                Dim y As Integer = CInt(gx + row * ch) + 2
                Dim w As Integer = CInt(cw) - 4, h As Integer = CInt(ch) - 4
                조각(g, New Rectangle(x, y, w, h), Color.FromArgb(250, 252, 254), Color.FromArgb(216, 225, 234), 3)
                조각(g, New Rectangle(x + 6, y + 4, CInt(w * 0.4), 4), Color.FromArgb(60, 84, 118))
                Dim unit As Single = (w - 12) / 7.0F
                ' Each month shows at least 2 rows of 7 day marks, spaced 6px apart from 12px
                ' below the cell top. A 60px-high cell gives (60 − 16) \ 6 = 7 rows.
                Dim trows As Integer = Math.Max(2, (h - 16) \ 6)
                For c = 0 To trows * 7 - 1
                    Dim px As Integer = CInt(x + 6 + (c Mod 7) * unit)
                    Dim py As Integer = y + 12 + (c \ 7) * 6
                    Dim bg As Color = Color.FromArgb(216, 224, 232)
                    ' The two modular tests mark a scattering of day marks in red or blue. When
                    ' both hit, blue wins because it is assigned last; for example, i = 0, c = 0
                    ' passes both tests.
                    If (i * 7 + c) Mod 17 = 0 Then bg = Color.FromArgb(240, 162, 162)
                    If (i * 5 + c) Mod 23 = 0 Then bg = Color.FromArgb(150, 190, 230)
                    Using fill = New SolidBrush(bg)
                        g.FillRectangle(fill, New Rectangle(px, py, Math.Max(2, CInt(unit) - 1), 3))
                    End Using
                Next
            Next
        End Sub

        Private Shared Sub 뼈대_흐름띠(g As Graphics, r As Rectangle)
            머리시늉(g, r)
            '  흐름띠
            Dim band As Integer = r.Y + 52
            ' The four percentages add up to 100, so the segments fill the width left to right.
            ' With r.Width = 200 the segments are 92, 28, 60 and 20px wide. Label chips are capped
            ' at 50px whatever the segment width.
            Dim ratio As Integer() = {46, 14, 30, 10}
            Dim rx As Integer = r.X
            For k = 0 To 3
                Dim cw = CInt(r.Width * ratio(k) / 100.0)
                조각(g, New Rectangle(rx + 1, band - 17, Math.Min(cw - 3, 50), 12), Color.FromArgb(46, 70, 100), rad:=3)
                rx += cw
            Next
            ' rx is reset so that the coloured segments line up under the label chips from the
            ' first pass.
            rx = r.X
            Dim jam As Color() = {Color.FromArgb(36, 92, 140), Color.FromArgb(214, 106, 96),
                Color.FromArgb(58, 128, 180), Color.FromArgb(226, 150, 140)}
            For k = 0 To 3
                Dim cw = CInt(r.Width * ratio(k) / 100.0)
                조각(g, New Rectangle(rx, band, cw - 2, 38), jam(k))
                rx += cw
            Next
            조각(g, New Rectangle(r.X, band + 52, CInt(r.Width * 0.55), 9), Color.FromArgb(52, 74, 100), rad:=3)
            ' Five label-and-line rows at a 15px pitch, starting 68px below the band top, end at
            ' band + 141, just above the next section's title at band + 136.
            For k = 0 To 4
                Dim y = band + 68 + k * 15
                조각(g, New Rectangle(r.X, y, CInt(r.Width * 0.24), 13), Color.FromArgb(238, 243, 249))
                글줄(g, r.X + CInt(r.Width * 0.28), y + 4, CInt(r.Width * 0.66), 1, 0, Color.FromArgb(206, 214, 224), 4, False)
            Next
            '  주간 평가 묶음
            Dim sec As Integer = band + 150
            조각(g, New Rectangle(r.X, sec - 14, CInt(r.Width * 0.5), 8), Color.FromArgb(178, 66, 60), rad:=3)
            ' The eight boxes form 4 columns and 2 rows: k Mod 4 picks the column and k \ 4 picks
            ' the row, 21px apart.
            For k = 0 To 7
                조각(g, New Rectangle(r.X + (k Mod 4) * (r.Width \ 4), sec + (k \ 4) * 21, r.Width \ 4 - 6, 16), Color.FromArgb(253, 232, 230), Color.FromArgb(240, 200, 196), 4)
            Next
        End Sub

        '  표: 열 수만큼 균등한 칸. 머리는 색면, 본문은 줄무늬 + 글줄 + 가는 세로줄.
        Private Shared Sub 뼈대_표(g As Graphics, r As Rectangle, 열수 As Integer)
            머리시늉(g, r)
            Dim ty As Integer = r.Y + 36
            조각(g, New Rectangle(r.X, ty, r.Width, 14), Color.FromArgb(40, 66, 104))
            ' Callers pass 3 or 4 columns. The width per column is kept as a float and rounded per
            ' column, so the last column ends at r.Right.
            Dim colW As Single = r.Width / CSng(열수)
            ty += 14
            Dim body As Integer = 16
            ' The body fills down to 10px above the bottom, but never has fewer than 4 rows even
            ' on a short sheet. Example: r.Y = 0 and Bottom = 300 give ty = 50 and (290 − 50) \ 16
            ' = 15 rows.
            Dim rows As Integer = Math.Max(4, (r.Bottom - 10 - ty) \ body)
            For i = 0 To rows - 1
                Dim strip = New Rectangle(r.X, ty + i * body, r.Width, body)
                If i Mod 2 = 0 Then
                    조각(g, strip, Color.FromArgb(246, 249, 252))
                End If
                Using pen = New Pen(Color.FromArgb(224, 231, 238))
                    g.DrawLine(pen, strip.X, strip.Bottom, strip.Right, strip.Bottom)
                End Using
                For c = 0 To 열수 - 1
                    Dim x As Integer = CInt(r.X + c * colW) + 6
                    Dim w As Integer = CInt(colW) - 12
                    글줄(g, x, strip.Y + 6, If(c = 0, CInt(w * 0.7), w), 1, 0,
                            If(c = 0, Color.FromArgb(160, 174, 192), Color.FromArgb(206, 214, 224)), 4, False)
                Next
            Next
            '  산뜻한 세로줄
            For c = 1 To 열수 - 1
                Using pen = New Pen(Color.FromArgb(228, 234, 241))
                    g.DrawLine(pen, CInt(r.X + c * colW), r.Y + 36, CInt(r.X + c * colW), ty + rows * body)
                End Using
            Next
        End Sub

        '  카드 묶음: 머리시늉 + 둥근 카드 6장(3열×2행) + 아래 목록
        Private Shared Sub 뼈대_카드묶음(g As Graphics, r As Rectangle)
            머리시늉(g, r)
            Dim ty As Integer = r.Y + 36
            조각(g, New Rectangle(r.X, ty, CInt(r.Width * 0.45), 8), Color.FromArgb(150, 110, 30), rad:=3)
            ' Cards are 54px high at a 60px pitch, so the two rows end at ty + 114. The list below
            ' starts at ty + 130.
            ty += 14
            Dim cw As Single = r.Width / 3.0F
            For i = 0 To 5
                Dim x As Integer = CInt(r.X + (i Mod 3) * cw) + 2
                Dim y As Integer = ty + (i \ 3) * 60
                조각(g, New Rectangle(x, y, CInt(cw) - 4, 54), Color.FromArgb(255, 250, 238),
                        Color.FromArgb(232, 210, 170), 5)
                조각(g, New Rectangle(x + 8, y + 9, CInt(cw) - 28, 8), Color.FromArgb(70, 92, 120), rad:=3)
                글줄(g, x + 8, y + 24, CInt(cw) - 24, 2, 10, Color.FromArgb(208, 216, 226), 4)
            Next
            '  아래 목록
            Dim sec As Integer = ty + 130
            조각(g, New Rectangle(r.X, sec, r.Width \ 3, 8), Color.FromArgb(52, 74, 100), rad:=3)
            For k = 0 To 5
                Dim y As Integer = sec + 16 + k * 13
                ' Rows that would pass 8px above the bottom are dropped. Because nothing follows
                ' the loop, Exit Sub only ends the list.
                If y > r.Bottom - 8 Then Exit Sub
                조각(g, New Rectangle(r.X, y, CInt(r.Width * 0.2), 4), Color.FromArgb(160, 174, 192))
                글줄(g, r.X + CInt(r.Width * 0.24), y, CInt(r.Width * 0.7), 1, 0, Color.FromArgb(212, 220, 230), 4, False)
            Next
        End Sub

        ''' <summary>
        ''' This skeleton does not call 머리시늉. It draws its own letter header: a left-hand title
        ''' band, two short lines flush right, and a 2px rule at r.Y + 19.
        ''' </summary>
        Private Shared Sub 뼈대_통신문(g As Graphics, r As Rectangle)
            '  문서 머리: 왼쪽 머리글 띠 + 오른쪽 끝 두 줄
            조각(g, New Rectangle(r.X, r.Y, CInt(r.Width * 0.35), 9), Color.FromArgb(40, 66, 104), rad:=3)
            글줄(g, r.Right - 66, r.Y + 1, 66, 2, 8, Color.FromArgb(200, 210, 222), 3, False)
            Using pen = New Pen(Color.FromArgb(40, 66, 104), 2.0F)
                g.DrawLine(pen, r.X, r.Y + 19, r.Right, r.Y + 19)
            End Using
            조각(g, New Rectangle(r.X + r.Width \ 4, r.Y + 28, r.Width \ 2, 10), Color.FromArgb(52, 74, 100), rad:=4)
            조각(g, New Rectangle(r.X, r.Y + 48, r.Width, 32), Color.FromArgb(243, 247, 251), Color.FromArgb(219, 228, 238), 4)
            글줄(g, r.X + 8, r.Y + 56, r.Width - 18, 2, 11, Color.FromArgb(202, 212, 224), 4)
            '  표: 머리 띠 + 본문 줄무늬 6줄
            Dim ty As Integer = r.Y + 90
            조각(g, New Rectangle(r.X, ty, r.Width, 12), Color.FromArgb(40, 66, 104))
            For k = 0 To 5
                Dim strip = New Rectangle(r.X, ty + 12 + k * 14, r.Width, 14)
                If k Mod 2 = 0 Then 조각(g, strip, Color.FromArgb(246, 249, 252))
                글줄(g, strip.X + 6, strip.Y + 5, CInt(r.Width * 0.22), 1, 0, Color.FromArgb(152, 168, 188), 4, False)
                글줄(g, strip.X + CInt(r.Width * 0.3), strip.Y + 5, CInt(r.Width * 0.56), 1, 0, Color.FromArgb(208, 216, 226), 4, False)
            Next
            '  아래 사인칸
            Dim sigY As Integer = ty + 12 + 6 * 14 + 12
            조각(g, New Rectangle(r.X + r.Width \ 3, sigY, r.Width \ 3, 9), Color.FromArgb(60, 84, 118), rad:=3)
            Using pen = New Pen(Color.FromArgb(190, 200, 212)) With {.DashStyle = DashStyle.Dash}
                g.DrawLine(pen, r.X, sigY + 20, r.Right, sigY + 20)
            End Using
            조각(g, New Rectangle(r.X, sigY + 28, r.Width, 30), Color.White, Color.FromArgb(60, 84, 118), 4)
            ' The three signature bars are spaced 32% of the width apart, each 24% wide, inside
            ' the 30px outlined box.
            For k = 0 To 2
                글줄(g, r.X + 8 + CInt(k * r.Width * 0.32), sigY + 41, CInt(r.Width * 0.24), 1, 0, Color.FromArgb(182, 194, 208), 3, False)
            Next
        End Sub

        ' 월별 카드: 머리시늉 + 둥근 카드 4장, 카드마다 점 + 글줄
        Private Shared Sub 뼈대_월별카드(g As Graphics, r As Rectangle)
            머리시늉(g, r)
            Dim ty As Integer = r.Y + 36
            ' The remaining height is split into 4 equal slots. Each card is 6px shorter than its
            ' slot to leave a gap, and its 14px head bar reuses the card's radius so the top
            ' corners match.
            Dim ch As Integer = (r.Bottom - 8 - ty) \ 4
            For i = 0 To 3
                Dim y As Integer = ty + i * ch
                조각(g, New Rectangle(r.X, y, r.Width, ch - 6), Color.FromArgb(250, 252, 254),
                        Color.FromArgb(216, 225, 234), 5)
                조각(g, New Rectangle(r.X, y, r.Width, 14), Color.FromArgb(40, 66, 104), rad:=5)
                ' At least one dot line is drawn, and more fit at a 12px pitch. For example, ch =
                ' 70 gives (70 − 28) \ 12 = 3 lines. Lines with k Mod 3 = 1 (k = 1, 4, …) get the
                ' green dot instead of the blue one.
                For k = 0 To Math.Max(1, (ch - 28) \ 12) - 1
                    Dim dot As Color = If(k Mod 3 = 1, Color.FromArgb(64, 150, 108), Color.FromArgb(90, 130, 180))
                    조각(g, New Rectangle(r.X + 8, y + 21 + k * 12, 8, 6), dot)
                    글줄(g, r.X + 22, y + 22 + k * 12, r.Width - 40, 1, 0, Color.FromArgb(208, 216, 226), 4, False)
                Next
            Next
        End Sub

#End Region

#End Region

    End Class
End Namespace

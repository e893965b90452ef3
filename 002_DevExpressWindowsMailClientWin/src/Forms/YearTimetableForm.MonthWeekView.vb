' Paints two views of the timetable in the active Spread sheet onto a supplied Graphics: a month
' grid and a Monday-to-Friday week grid, each below a bar drawn by DrawNavBar. Both take their
' date from mvDate and their periods per day from _maxPeriods. For each date they call GridLocOf
' to find its sheet row and first period column. They then read each period's text and Tag from
' the sheet, color it with CalCellColor, and add detail from MvCellContent and the event and
' holiday name maps. As they draw, they append rectangles paired with sheet row and column to
' mvDayHit, mvEmptyHit and mvChipHit.
Namespace Forms
    Partial Public Class YearTimetableForm
        Inherits EduXtraForm


        ''' <summary>
        ''' Draws Monday-based weeks covering mvDate's month, one row per week. Each in-month
        ''' weekday shows a holiday chip, a vacation chip, or one chip per period stacked down the
        ''' cell until the cell is full.
        ''' </summary>
        Private Sub DrawMonthView(g As System.Drawing.Graphics)
            Dim navH As Integer = DrawNavBar(g, CStr(mvDate.Year) & "년 " & CStr(mvDate.Month) & "월")
            Dim w As Integer = Math.Min(multiHost.ClientSize.Width, MvMaxWidth)
            Dim hTotal As Integer = multiHost.ClientSize.Height
            Dim labelH As Integer = 28
            Dim gridY As Integer = navH + labelH
            Dim firstOfMonth As Date = New Date(mvDate.Year, mvDate.Month, 1)
            ' Converts DayOfWeek to a Monday-based index: Monday (1) gives 0 and Sunday (0) gives
            ' 6, so mvStart is the Monday on or before the 1st.
            Dim dow As Integer = (CInt(firstOfMonth.DayOfWeek) + 6) Mod 7
            Dim mvStart As Date = firstOfMonth.AddDays(-dow)
            Dim mvEnd As Date = firstOfMonth.AddMonths(1).AddDays(-1)
            ' Counts the week rows from mvStart to the last day of the month. Example: a 31-day
            ' month starting on Wednesday has dow 2, so the span is 32 days, 32 \ 7 = 4, plus 1
            ' gives 5 rows. The result is clamped to 1..6.
            Dim weekCount As Integer = ((mvEnd - mvStart).Days \ 7) + 1
            If weekCount < 1 Then weekCount = 1
            If weekCount > 6 Then weekCount = 6
            ' Splits the height below the weekday labels evenly among the rows, keeping a 6-pixel
            ' bottom margin.
            Dim rowH As Integer = (hTotal - gridY - 6) \ weekCount
            Dim evtMap As Dictionary(Of Date, String) = BuildEventNameMap()
            Dim holMap As Dictionary(Of Date, String) = BuildHolNameMap()
            Dim sheet As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
            Dim showSat As Boolean = False
            ' Offset i*7+5 is that week's Saturday. The Saturday column appears only when some
            ' in-month Saturday has an event name.
            For i As Integer = 0 To weekCount - 1
                Dim cd As Date = mvStart.AddDays(i * 7 + 5)
                If cd.Month = mvDate.Month AndAlso evtMap.ContainsKey(cd.Date) Then
                    showSat = True
                    Exit For
                End If
            Next
            ' Sunday is never drawn, so the grid has five columns, or six with Saturday.
            Dim ncol As Integer = If(showSat, 6, 5)
            Dim colW As Integer = w \ ncol
            Dim dayNames6() As String = {"월", "화", "수", "목", "금", "토"}
            Using hb As New SolidBrush(Color.FromArgb(236, 242, 249))
                g.FillRectangle(hb, 0, navH, colW * ncol, labelH)
            End Using
            Using hf As New Font("맑은 고딕", 10.5F, FontStyle.Bold)
                Dim sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                For c As Integer = 0 To ncol - 1
                    ' Column 5 is Saturday, and its heading gets the same blue used for Saturday
                    ' date labels below.
                    Dim hc As Color = If(c = 5, Color.FromArgb(55, 100, 190), Color.FromArgb(70, 85, 105))
                    Using hbr As New SolidBrush(hc)
                        g.DrawString(dayNames6(c), hf, hbr, New RectangleF(c * colW, navH, colW, labelH), sf)
                    End Using
                Next
            End Using
            ' These fonts span the whole loop and are disposed explicitly at the end of the method
            ' rather than by Using.
            Dim headerFont As New Font("맑은 고딕", 10.5F, FontStyle.Bold)
            Dim dateFont As New Font("맑은 고딕", 11.0F, FontStyle.Bold)
            Dim leftSF As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
            For w_i As Integer = 0 To weekCount - 1
                For di As Integer = 0 To ncol - 1
                    Dim cdx As Date = mvStart.AddDays(w_i * 7 + di)
                    Dim cx As Integer = di * colW
                    Dim cy As Integer = gridY + w_i * rowH
                    Dim isSat As Boolean = (di = 5)
                    Dim curMo As Boolean = (cdx.Month = mvDate.Month)
                    Dim isHol As Boolean = holMap.ContainsKey(cdx.Date)
                    ' Days outside the month get a grey fill and holidays a pale red fill; all
                    ' other days are white.
                    Dim cellBg As Color = If(Not curMo, Color.FromArgb(247, 248, 250), If(isHol, Color.FromArgb(255, 245, 245), Color.White))
                    Using bb As New SolidBrush(cellBg)
                        g.FillRectangle(bb, cx, cy, colW, rowH)
                    End Using
                    Using bp As New Pen(Color.FromArgb(172, 185, 202))
                        g.DrawRectangle(bp, cx, cy, colW, rowH)
                    End Using
                    ' Date label color priority is: outside the month, then holiday, then
                    ' Saturday, then the default.
                    Dim dbColor As Color = If(Not curMo, Color.FromArgb(180, 186, 194), If(isHol, Color.FromArgb(200, 60, 60), If(isSat, Color.FromArgb(55, 100, 190), Color.FromArgb(70, 80, 95))))
                    Using ddBr As New SolidBrush(dbColor)
                        g.DrawString(cdx.Month & "/" & cdx.Day, dateFont, ddBr,
                                     cx + 6, cy + 4)
                    End Using
                    ' Days from neighbouring months get only a background and a date label, with
                    ' no chips and no hit entries.
                    If Not curMo Then Continue For
                    Dim chipTop As Integer = cy + 28
                    ' Saturday cells show only an event chip, never period chips. On weekdays a
                    ' holiday chip replaces the periods entirely.
                    If isSat Then
                        If evtMap.ContainsKey(cdx.Date) Then
                            Dim er As New Rectangle(cx + 6, chipTop, colW - 12, 22)
                            FillRound(g, er, 5, AppSettings.ClrEventBg, Color.FromArgb(196, 220, 246))
                            Using et As New SolidBrush(AppSettings.ClrEventFg)
                                g.DrawString(evtMap(cdx.Date), headerFont, et, er, leftSF)
                            End Using
                        End If
                    ElseIf isHol Then
                        Dim hr As New Rectangle(cx + 6, chipTop, colW - 12, 22)
                        FillRound(g, hr, 5, AppSettings.ClrHolidayBg, Color.FromArgb(238, 205, 205))
                        Using ht As New SolidBrush(AppSettings.ClrHolidayFg)
                            g.DrawString(holMap(cdx.Date), headerFont, ht, hr, leftSF)
                        End Using
                    Else
                        Dim sE As Integer, cOff As Integer, dcE As Integer
                        ' GridLocOf gives the sheet row sE and the first period column dcE for the
                        ' date. If the date is not found, the cell keeps only its date label.
                        If Not GridLocOf(cdx, sE, cOff, dcE) Then Continue For
                        ' A missing Tag becomes an empty string, so the comparisons below work on
                        ' cells without a tag.
                        Dim cellTag As String = If(sheet.Cells(sE, dcE).Tag, "").ToString()

                        ' ── 방학 셀: 칸 전체를 회색 방학 칩으로 표시 ──
                        If cellTag = "vacation" Then
                            ' The vacation chip is keyed on the Tag of the day's first period
                            ' column only.
                            Dim vr As New Rectangle(cx + 6, chipTop, colW - 12, 22)
                            FillRound(g, vr, 5, Color.FromArgb(226, 232, 242), Color.FromArgb(200, 210, 226))
                            Using vt As New SolidBrush(Color.FromArgb(90, 105, 135))
                                g.DrawString("방학", headerFont, vt, vr, leftSF)
                            End Using
                            ' Vacation days skip the mvDayHit entry, so only days with period
                            ' chips are registered as whole-cell hits.
                            Continue For
                        End If

                        ' Registers the whole day cell with its sheet row and first period column,
                        ' before any of its chips are drawn.
                        mvDayHit.Add(Tuple.Create(New Rectangle(cx, cy, colW, rowH), sE, dcE))
                        ' Chip height shares the space below the date label among the periods,
                        ' bounded to 15..22 px. Example: rowH 130 with 7 periods gives 100 \ 7 =
                        ' 14, raised to 15. Max(1, …) avoids division by zero when _maxPeriods is
                        ' 0.
                        Dim chipH As Integer = Math.Min(22, Math.Max(15, (rowH - 30) \ Math.Max(1, _maxPeriods)))
                        For p As Integer = 0 To _maxPeriods - 1
                            ' Period p of the day is the sheet column p places after dcE. Scanning
                            ' stops at the sheet's last column or at COL_BIGO.
                            Dim eC As Integer = dcE + p
                            If eC >= sheet.ColumnCount OrElse eC >= COL_BIGO Then Exit For
                            ' Stops once the next chip would cross the cell's bottom edge, so
                            ' later periods are simply not shown in short rows.
                            If chipTop + chipH > cy + rowH - 1 Then Exit For
                            Dim chipRect As New Rectangle(cx + 6, chipTop, colW - 12, chipH - 2)
                            Dim sub_ As String = SafeGetText(sheet, sE, eC).Trim()

                            ' An empty period becomes a dashed placeholder labelled with its
                            ' period number. It is recorded in mvEmptyHit rather than mvChipHit.
                            If sub_ = "" Then
                                Using bgb As New SolidBrush(Color.FromArgb(250, 251, 253))
                                    g.FillPath(bgb, MvRoundPath(chipRect, 4))
                                End Using
                                Using dpn2 As New Pen(Color.FromArgb(220, 226, 234))
                                    dpn2.DashStyle = System.Drawing.Drawing2D.DashStyle.Dash
                                    g.DrawPath(dpn2, MvRoundPath(chipRect, 4))
                                End Using
                                Using px3L As New SolidBrush(Color.FromArgb(190, 196, 206)), emptyF As New Font("맑은 고딕", 8.5F)
                                    g.DrawString((p + 1).ToString() & "교시",
                                                 emptyF,
                                                 px3L,
                                                 New RectangleF(cx + 8, chipTop, colW - 16, chipH - 2), leftSF)
                                End Using
                                mvEmptyHit.Add(Tuple.Create(chipRect, sE, eC))
                                chipTop += chipH
                                Continue For
                            End If

                            Dim subTag As String = If(sheet.Cells(sE, eC).Tag, "").ToString()
                            ' From the returned array, index 0 and index 2 go to FillRound and
                            ' index 1 becomes the text color.
                            Dim cellClr() As Color = CalCellColor(subTag, sub_)

                            FillRound(g, chipRect, 4, cellClr(0), cellClr(2))

                            Dim displaySub As String = SubjFull(sub_)
                            ' Event-tagged chips append the event name for that date. Other chips
                            ' append the title from MvCellContent, falling back to index 0, cut to
                            ' its first 10 characters.
                            If subTag = "event" AndAlso evtMap.ContainsKey(cdx.Date) Then
                                displaySub = SubjFull(sub_) & "(" & evtMap(cdx.Date) & ")"
                            Else
                                Dim mvc() As String = MvCellContent(sE, eC)
                                Dim mvCont As String = If(mvc(3) <> "", mvc(3), mvc(0))
                                If mvCont <> "" Then
                                    If mvCont.Length > 10 Then mvCont = mvCont.Substring(0, 10)
                                    displaySub = SubjFull(sub_) & " (" & mvCont & ")"
                                End If
                            End If
                            Using px3T As New SolidBrush(cellClr(1))
                                g.DrawString(displaySub,
                                             headerFont,
                                             px3T,
                                             New RectangleF(cx + 8, chipTop, colW - 16, chipH - 2), leftSF)
                            End Using

                            ' ── 변경된 셀 강조 ──
                            If mvChangedCells.Contains(sE & "_" & eC) Then
                                ' The highlight key is "row_column", for example "4_7". An alpha
                                ' of 70 lets the chip show through the yellow overlay, which gets
                                ' a thicker yellow outline.
                                Using hlb As New SolidBrush(Color.FromArgb(70, 255, 235, 0))
                                    g.FillPath(hlb, MvRoundPath(chipRect, 4))
                                End Using
                                Using hlp As New Pen(Color.FromArgb(240, 190, 0), 2.2F)
                                    g.DrawPath(hlp, MvRoundPath(chipRect, 4))
                                End Using
                            End If

                            ' Only chips with text reach this point, so mvChipHit never holds the
                            ' placeholders added to mvEmptyHit.
                            mvChipHit.Add(Tuple.Create(chipRect, sE, eC))
                            chipTop += chipH
                        Next
                    End If
                Next
            Next
            headerFont.Dispose()
            dateFont.Dispose()
        End Sub

        ''' <summary>
        ''' Draws a period-by-day table for the Monday-to-Friday week containing mvDate. Each filled
        ''' period becomes a chip showing the subject, content line, memo and lesson footer, as far
        ''' as the chip height allows.
        ''' </summary>
        Private Sub DrawWeekView(g As System.Drawing.Graphics)
            ' Uses the same Monday-based index as the month view. A Sunday mvDate gives 6, so the
            ' week shown is the one starting six days earlier.
            Dim mvDow As Integer = (CInt(mvDate.DayOfWeek) + 6) Mod 7
            Dim mvStart As Date = mvDate.AddDays(-mvDow).Date
            Dim navH As Integer = DrawNavBar(g, CStr(mvStart.Month) & "월 " &
                                             CStr(mvStart.Day) & "일 주  (" & mvStart.ToString("M.d") & "~" & mvStart.AddDays(4).ToString("M.d") & ")")

            Dim w As Integer = Math.Min(multiHost.ClientSize.Width, MvMaxWidth)
            Dim hTotal As Integer = multiHost.ClientSize.Height
            Dim pColW As Integer = 46
            ' The 46-pixel period-number column is taken out first, and the rest is split into
            ' five equal day columns.
            Dim dayW As Integer = (w - pColW) \ 5
            Dim dateH As Integer = 30
            Dim gridY As Integer = navH + dateH
            ' At least five period rows are drawn, even when _maxPeriods is smaller.
            Dim pCount As Integer = Math.Max(5, _maxPeriods)
            Dim pRowH As Integer = (hTotal - gridY - 6) \ pCount
            Dim evtMap As Dictionary(Of Date, String) = BuildEventNameMap()
            Dim holMap As Dictionary(Of Date, String) = BuildHolNameMap()
            Dim sheet As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet

            Dim centerSF As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
            Using navTop As New SolidBrush(Color.FromArgb(236, 242, 249))
                g.FillRectangle(navTop, 0, navH, pColW + dayW * 5, dateH)
            End Using
            Using pf As New Font("맑은 고딕", 10.5F, FontStyle.Bold)
                Using pBr As New SolidBrush(Color.FromArgb(90, 100, 115)), pHdrF As New Font("맑은 고딕", 9, FontStyle.Bold)
                    g.DrawString("교시", pHdrF, pBr, New RectangleF(0, navH, pColW, dateH), centerSF)
                End Using

                For di As Integer = 0 To 4
                    Dim colDate As Date = mvStart.AddDays(di)
                    Dim ccx As Integer = pColW + di * dayW
                    Using dbr As New SolidBrush(Color.FromArgb(55, 75, 100))
                        g.DrawString(dayNames6(di) & " " & colDate.Month & "." & colDate.Day,
                                     pf, dbr, New RectangleF(ccx, navH, dayW, dateH), centerSF)
                    End Using
                Next
            End Using

            Dim monF As New Font("맑은 고딕", 13.0F, FontStyle.Bold)
            Dim pSubF As New Font("맑은 고딕", 10.5F)

            For p As Integer = 0 To pCount - 1
                Dim py As Integer = gridY + p * pRowH
                Using socBr As New SolidBrush(Color.FromArgb(245, 248, 251))
                    g.FillRectangle(socBr, 0, py, pColW, pRowH)
                End Using
                Using socPn As New Pen(Color.FromArgb(222, 228, 236))
                    g.DrawRectangle(socPn, 0, py, pColW, pRowH)
                End Using
                Using pnum As New SolidBrush(Color.FromArgb(120, 132, 148)), pnumF As New Font("맑은 고딕", 12, FontStyle.Bold)
                    g.DrawString((p + 1).ToString(), pnumF, pnum, New RectangleF(0, py, pColW, pRowH), centerSF)
                End Using

                For di As Integer = 0 To 4
                    Dim cx As Integer = pColW + di * dayW
                    Using cellPen2 As New Pen(Color.FromArgb(222, 228, 236))
                        g.DrawRectangle(cellPen2, cx, py, dayW, pRowH)
                    End Using
                    Dim colDate As Date = mvStart.AddDays(di)

                    Dim sE As Integer, cOff As Integer, dcE As Integer
                    ' A date that GridLocOf cannot find leaves all its period cells as empty
                    ' bordered boxes.
                    If Not GridLocOf(colDate, sE, cOff, dcE) Then Continue For
                    Dim eC As Integer = dcE + p
                    If eC >= sheet.ColumnCount OrElse eC >= COL_BIGO Then Continue For
                    Dim subName As String = SafeGetText(sheet, sE, eC).Trim()

                    ' Unlike the month view, empty periods draw nothing beyond the cell border and
                    ' add no hit entry.
                    If subName = "" Then Continue For

                    Dim subTag As String = If(sheet.Cells(sE, eC).Tag, "").ToString()

                    Dim cellClr() As Color = CalCellColor(subTag, subName)
                    Dim chipRect As New Rectangle(cx + 6, py + 6, dayW - 12, pRowH - 12)
                    FillRound(g, chipRect, 6, cellClr(0), cellClr(2))

                    ' Whole-day tags show only the centered cell text in the large font. They skip
                    ' the details and the mvChipHit entry below.
                    If subTag = "holiday" OrElse subTag = "eventday" OrElse subTag = "vacation" Then
                        Using wsb As New SolidBrush(cellClr(1))
                            g.DrawString(subName, monF, wsb, New RectangleF(chipRect.X, chipRect.Y, chipRect.Width, chipRect.Height), New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center})
                        End Using
                        Continue For
                    End If

                    Dim wkMetaRect As New Rectangle(chipRect.Right - 24, chipRect.Y + 4, 20, 20)
                    Using wsb As New SolidBrush(cellClr(1))
                        g.DrawString(SubjFull(subName), monF, wsb, chipRect.X + 10, chipRect.Y + 6)
                    End Using

                    Dim mvwc() As String = MvCellContent(sE, eC)
                    ' MvCellContent results are read by position: 1 is the lesson number, 2 the
                    ' memo, 3 the title, 4 a second memo text, and 0 is the fallback content when
                    ' the title is empty.
                    Dim wcLesson As String = mvwc(1), wcMemo As String = mvwc(2)
                    Dim wcTit As String = mvwc(3), wcMemoH As String = mvwc(4)
                    Dim wcCont As String = If(wcTit <> "", wcTit, mvwc(0))
                    ' On event-tagged periods the event name replaces the content, and the second
                    ' memo text is suppressed.
                    If subTag = "event" AndAlso evtMap.ContainsKey(colDate.Date) Then
                        wcCont = evtMap(colDate.Date) : wcMemoH = ""
                    End If

                    Dim weeklyTextW As Single = chipRect.Width - 18
                    ' Body text starts 32 px below the chip top, under the subject line. The
                    ' footer (lesson label, then memo) is laid out upward from 6 px above the chip
                    ' bottom.
                    Dim weeklyTop As Integer = chipRect.Y + 32
                    Dim chipBottom As Integer = chipRect.Bottom - 6
                    Using weeklyFmt As New StringFormat With {.Trimming = StringTrimming.EllipsisCharacter, .FormatFlags = StringFormatFlags.LineLimit}
                        Using cwFont As New Font("맑은 고딕", 8.5F), cmFont As New Font("맑은 고딕", 9.5F), clFont As New Font("맑은 고딕", 9.0F, FontStyle.Bold)

                            Dim lblH As Integer = If(wcLesson <> "", 18, 0)
                            Dim memoH As Integer = 0
                            If wcMemo <> "" Then
                                ' The memo area is capped at two text lines, using the height of
                                ' one measured glyph as the line height. Example: lineH 15 and a
                                ' wrapped height of 45 give memoH 30.
                                Dim lineH As Integer = CInt(Math.Ceiling(g.MeasureString("가", cwFont).Height))
                                Dim fullH As Integer = CInt(Math.Ceiling(g.MeasureString(wcMemo, cwFont, CInt(weeklyTextW), weeklyFmt).Height))
                                memoH = Math.Min(fullH, lineH * 2)
                            End If

                            ' When space is short, the memo is dropped first, keeping room for a
                            ' 20-pixel content line; only then is the lesson label dropped.
                            If weeklyTop + 20 + lblH + memoH > chipBottom Then memoH = 0
                            If weeklyTop + lblH + memoH > chipBottom Then lblH = 0

                            Dim bodyGap As Integer = If(lblH > 0 AndAlso memoH > 0, 2, 0)
                            ' memoBottom is where the footer begins. Example: chip Y 100 and
                            ' height 120 give chipBottom 214; with lblH 18, memoH 30 and a gap of
                            ' 2, memoBottom is 164.
                            Dim memoBottom As Integer = chipBottom - lblH - memoH - bodyGap

                            ' Continuing that example, weeklyTop 132 plus 20 is 152, which is
                            ' within 164, so the content line is drawn and weeklyTop becomes 154.
                            If wcCont <> "" AndAlso weeklyTop + 20 <= memoBottom Then
                                Using mcb As New SolidBrush(Color.FromArgb(60, 72, 88))
                                    g.DrawString(wcCont, pSubF, mcb,
                                                 New RectangleF(chipRect.X + 10, weeklyTop, weeklyTextW, 22), weeklyFmt)
                                End Using
                                weeklyTop += 22
                            End If

                            ' The second memo text fills the space left above the footer. It is
                            ' skipped when it repeats the content or when less than 16 px remain;
                            ' the example above leaves 10 px, so it is skipped.
                            If wcMemoH <> "" AndAlso wcMemoH <> wcCont AndAlso (memoBottom - weeklyTop) >= 16 Then
                                Using wmb As New SolidBrush(Color.FromArgb(105, 116, 132))
                                    g.DrawString(wcMemoH, cmFont, wmb,
                                                 New RectangleF(chipRect.X + 10, weeklyTop, weeklyTextW, memoBottom - weeklyTop), weeklyFmt)
                                End Using
                            End If
                            ' The footer stacks the lesson label and then the memo from memoBottom
                            ' downward, with the same 2-pixel gap counted in bodyGap.
                            Dim footerY As Integer = memoBottom

                            If lblH > 0 Then
                                Using lesB As New SolidBrush(Color.FromArgb(110, 122, 140))
                                    g.DrawString(wcLesson & " 차시",
                                                 clFont, lesB,
                                                 New RectangleF(chipRect.X + 10, footerY, weeklyTextW, lblH), weeklyFmt)
                                End Using
                                footerY += lblH + 2
                            End If
                            If memoH > 0 Then
                                Using memoB As New SolidBrush(Color.FromArgb(70, 110, 160))
                                    g.DrawString(wcMemo, cwFont, memoB,
                                                 New RectangleF(chipRect.X + 10, footerY, weeklyTextW, memoH), weeklyFmt)
                                End Using
                            End If
                        End Using
                    End Using

                    ' Registers the chip only after all its text is drawn, keyed by its sheet row
                    ' and period column.
                    mvChipHit.Add(Tuple.Create(chipRect, sE, eC))
                Next

            Next
            ' Disposes the fonts that were shared across every period row.
            monF.Dispose()
            pSubF.Dispose()
        End Sub


    End Class
End Namespace

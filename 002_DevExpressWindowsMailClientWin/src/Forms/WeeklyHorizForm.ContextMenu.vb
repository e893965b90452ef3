' Holds a debug-only check that a weekly grid's dates and days line up, plus the right-click menu
' handlers for the horizontal weekly plan spreadsheet. The check sets currentWeek to each week in
' turn and calls LoadWeekData. It then reads fpSpread1.ActiveSheet back, and a Finally puts the
' original week back. The menu handlers work on the active sheet's active cell or selection and
' quietly drop most errors. All code here assumes the same row layout: five day blocks of
' periodsPerDay rows start at row 2, then the footer begins, and FOOT_GAJEONG and FOOT_SISU are
' offsets within it.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly

Namespace Forms

    ''' <summary>
    ''' 주간계획 (가로형) 폼
    ''' </summary>
    Partial Public Class WeeklyHorizForm
        Inherits EduXtraForm


#If DEBUG Then
        ''' <summary>
        ''' 주차별 날짜·요일·과목 매칭을 점검해 결과 문자열을 돌려준다.
        ''' 점검이 끝나면 currentWeek 를 원래대로 되돌린다.
        ''' </summary>
        Friend Function 날짜과목검증(maxWeeks As Integer) As String
            Dim sb As New System.Text.StringBuilder()
            Dim DayNames() As String = {"월", "화", "수", "목", "금"}
            Dim shiftCount As Integer = 0
            Dim checkedCells As Integer = 0
            Try
                sb.AppendLine("[주차↔날짜·과목 검증] " & thak & "학년 " & tban & "반 " & hakki & " " & tyear)
                sb.AppendLine("주차 수: " & If(weekRanges Is Nothing, 0, weekRanges.Count) _
                             & " · 학기 범위(절대): " & semStartWeek & "~" & semEndWeek _
                             & " · 현재(절대 " & currentWeek & " = 표시 " & 표시주차(currentWeek) & "주)")
                sb.AppendLine()

                ' Weeks are 1-based, but weekRanges is indexed from 0, so week absW reads
                ' weekRanges(absW - 1). When weekRanges is Nothing the limit is 0 and the loop
                ' never runs.
                Dim limit As Integer = Math.Min(maxWeeks, If(weekRanges Is Nothing, 0, weekRanges.Count))
                Dim savedWeek As Integer = currentWeek
                ' The Try/Finally puts currentWeek and the grid back even if a week fails. The
                ' exception still reaches the outer Catch.
                Try
                For absW As Integer = 1 To limit
                    currentWeek = absW
                    ' The sheet and currentData reads below depend on LoadWeekData having loaded
                    ' week absW first.
                    LoadWeekData()
                    Dim sheet As SheetView = fpSpread1.ActiveSheet

                    sb.AppendLine("── " & absW & "주차  시작 " & weekRanges(absW - 1).StartMd _
                                 & "  (" & weekRanges(absW - 1).DaysCount & "일)")

                    For d As Integer = 0 To 4
                        ' An empty or unparsable date leaves the verdict "?" and is left out of
                        ' checkedCells, so it can never count as a shift.
                        Dim dateStr As String = ComputeCellDate(d)
                        Dim verdict As String = "?"
                        If dateStr <> "" Then
                            Dim parsed As DateTime
                            If DateTime.TryParse(dateStr, parsed) Then
                                ' (DayOfWeek + 6) Mod 7 maps Monday to 0 and Sunday to 6. For
                                ' example, Wednesday is (3 + 6) Mod 7 = 2, which matches d = 2.
                                ' Saturday and Sunday give 5 and 6, which Min clamps to index 4
                                ' for the label, and they never match d.
                                Dim actualDayKor As String = DayNames(Math.Min(4, (CInt(parsed.DayOfWeek) + 6) Mod 7))
                                Dim dayMatch As Boolean = ((CInt(parsed.DayOfWeek) + 6) Mod 7 = d)
                                verdict = If(dayMatch, "OK", "★밀림(" & actualDayKor & ")")
                                checkedCells += 1
                                If Not dayMatch Then shiftCount += 1
                            End If
                        End If
                        ' 교시별 "과목(교사 장소)" 한 칸
                        Dim tokens As New List(Of String)()
                        For p As Integer = 0 To periodsPerDay - 1
                            ' The subject sits in column 3 of row 2 + d * periodsPerDay + p. For
                            ' example, with 7 periods, Tuesday (d = 1) period 1 is row 9.
                            Dim subj As String = SafeCellText(sheet, 2 + d * periodsPerDay + p, 3)
                            If subj = "" Then Continue For
                            Dim marks As String = ""
                            Try
                                ' GetLesson takes a 1-based period, hence p + 1. If currentData is
                                ' Nothing, ln is Nothing and no marks are added.
                                Dim ln = currentData?.GetLesson(d, p + 1)
                                If ln IsNot Nothing Then
                                    If ln.SubjectCode = "행" OrElse ln.Tag = "event" Then marks &= "◆"
                                    If ln.IsFixed Then marks &= "*"
                                End If
                            Catch
                                ' currentData 접근 실패는 무시
                            End Try
                            Dim fc = SafeCellText(sheet, 2 + d * periodsPerDay + p, 7)
                            ' The text from column 7 is cut to 24 characters and column 8 to none,
                            ' so each token stays short enough for one report line.
                            If fc.Length > 24 Then fc = fc.Substring(0, 24)
                            Dim room = SafeCellText(sheet, 2 + d * periodsPerDay + p, 8)
                            ' Tokens look like subject+marks(fc room). The parentheses are left
                            ' out when column 7 is empty, and the room is shown only inside them.
                            tokens.Add(subj & marks & If(fc <> "", "(" & fc & If(room <> "", " " & room, "") & ")", ""))
                        Next
                        ' PadRight lines up the date and verdict columns across the day lines.
                        sb.AppendLine("   " & DayNames(d) & "  " _
                                     & dateStr.PadRight(12) & verdict.PadRight(14) _
                                     & String.Join(" ", tokens))
                    Next

                    ' The footer starts right after the five day blocks, at row 37 for 7 periods.
                    ' Each footer slot takes two rows, so slot si is read at footerStart + si * 2.
                    Dim footerStart As Integer = 2 + periodsPerDay * 5
                    Dim activeAll() As String = ActiveSlots()
                    For si As Integer = 0 To activeAll.Length - 1
                        Dim dateVal As String = SafeCellText(sheet, footerStart + si * 2, 3)
                        ' Each footer slot's label comes from FooterLabelOf and its value is cut
                        ' to 30 characters.
                        If dateVal.Length > 30 Then dateVal = dateVal.Substring(0, 30)
                        sb.AppendLine("     [" & FooterLabelOf(activeAll(si)).PadRight(8) & "] " & dateVal)
                    Next

                    sb.AppendLine()
                Next
                Finally
                    ' This reload runs even after an error, so the form goes back to showing the
                    ' week it had before the check.
                    currentWeek = savedWeek
                    LoadWeekData()
                End Try
                ' 가정통신 보이는 줄 점검
                Try
                    Dim show As SheetView = fpSpread1.ActiveSheet
                    Dim footerStart As Integer = 2 + periodsPerDay * 5
                    Dim gaVisibleCount As Integer = 0
                    Dim gaTokens As New List(Of String)()
                    ' This reads 13 rows starting at footerStart + FOOT_GAJEONG. A row counts as
                    ' visible only if Visible is set and its height is over 1. A row shown as V0
                    ' or V1 is therefore listed but not counted.
                    For gi As Integer = 0 To 12
                        Dim rowIdx As Integer = footerStart + FOOT_GAJEONG + gi
                        Dim isVis As Boolean = show.Rows(rowIdx).Visible AndAlso show.Rows(rowIdx).Height > 1.0F
                        If isVis Then gaVisibleCount += 1
                        gaTokens.Add((If(show.Rows(rowIdx).Visible, "V", "-")) & CInt(show.Rows(rowIdx).Height))
                    Next
                    sb.AppendLine("가정통신 보이는 줄: " & gaVisibleCount & " / 13   [" & String.Join(" ", gaTokens) & "]")
                    ' The first row read is printed next to _gaDebug so the two can be compared by
                    ' eye.
                    sb.AppendLine("검증이 읽은 첫 행=" & (footerStart + FOOT_GAJEONG) & "   " & _gaDebug)
                Catch
                    ' 화면 조회 실패는 무시
                End Try

                sb.AppendLine("검사한 칸 " & checkedCells & " · 어긋남 " & shiftCount)
                ' PASS only means no parsed date fell on the wrong day. A run where no date could
                ' be parsed also reports PASS, with 0 cells checked.
                sb.AppendLine(If(shiftCount = 0,
                                 "PASS — 요일 줄과 날짜가 모두 맞습니다.",
                                 "FAIL — 위 ★ 줄을 보십시오."))
            Catch ex As Exception
                ' Errors are written into the report rather than thrown, so the caller always gets
                ' a string back.
                sb.AppendLine("오류: " & ex.ToString())
            End Try
            Return sb.ToString()
        End Function

#End If


        ' ============================================================
        ' 우클릭 메뉴 핸들러들
        ' ============================================================

        Private Sub OnContextCut(sender As Object, e As EventArgs)
            Try
                Dim sheet As SheetView = fpSpread1.ActiveSheet
                Dim r As Integer = sheet.ActiveRowIndex
                Dim c As Integer = sheet.ActiveColumnIndex
                ' A negative index means there is no active cell, so there is nothing to cut.
                If r < 0 OrElse c < 0 Then Return
                ' Clipboard.SetText throws on an empty string. For an empty cell the Catch is
                ' reached before the cell is cleared.
                Clipboard.SetText(SafeCellText(sheet, r, c))
                sheet.Cells(r, c).Value = Nothing
            Catch
            End Try
        End Sub

        Private Sub OnContextCopy(sender As Object, e As EventArgs)
            Try
                Dim sheet As SheetView = fpSpread1.ActiveSheet
                Dim r As Integer = sheet.ActiveRowIndex
                Dim c As Integer = sheet.ActiveColumnIndex
                If r < 0 OrElse c < 0 Then Return
                Dim s As String = SafeCellText(sheet, r, c)
                ' The empty check avoids the exception Clipboard.SetText raises for an empty
                ' string.
                If s <> "" Then Clipboard.SetText(s)
            Catch
            End Try
        End Sub

        Private Sub OnContextPaste(sender As Object, e As EventArgs)
            Try
                Dim sheet As SheetView = fpSpread1.ActiveSheet
                Dim r As Integer = sheet.ActiveRowIndex
                Dim c As Integer = sheet.ActiveColumnIndex
                If r < 0 OrElse c < 0 Then Return
                If Clipboard.ContainsText() Then
                    ' The whole clipboard text, line breaks included, becomes the value of the
                    ' single active cell. It is not spread over several cells.
                    sheet.Cells(r, c).Value = Clipboard.GetText()
                End If
            Catch
            End Try
        End Sub

        Private Sub OnContextAlignLeft(sender As Object, e As EventArgs)
            SetActiveAlignment(CellHorizontalAlignment.Left)
        End Sub
        Private Sub OnContextAlignCenter(sender As Object, e As EventArgs)
            SetActiveAlignment(CellHorizontalAlignment.Center)
        End Sub
        Private Sub OnContextAlignRight(sender As Object, e As EventArgs)
            SetActiveAlignment(CellHorizontalAlignment.Right)
        End Sub

        ''' <summary>
        ''' Shared by the three alignment handlers, it changes only the active cell, not the
        ''' selection.
        ''' </summary>
        Private Sub SetActiveAlignment(align As CellHorizontalAlignment)
            Try
                Dim sheet As SheetView = fpSpread1.ActiveSheet
                Dim r As Integer = sheet.ActiveRowIndex
                Dim c As Integer = sheet.ActiveColumnIndex
                If r < 0 OrElse c < 0 Then Return
                sheet.Cells(r, c).HorizontalAlignment = align
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' 셀 폰트 변경 다이얼로그(FontDialog)를 엽니다.
        ''' 사용자가 [확인]을 누르면 선택된 범위(드래그 영역)에 일괄 적용하고,
        ''' 선택 영역이 없으면 활성 셀에 적용합니다.
        ''' </summary>
        Private Sub OnContextFont(sender As Object, e As EventArgs)
            Try
                If fpSpread1.Sheets.Count = 0 Then Return
                Dim sheet As SheetView = fpSpread1.ActiveSheet
                Dim row As Integer = sheet.ActiveRowIndex
                Dim col As Integer = sheet.ActiveColumnIndex

                Using dlg As New FontDialog()
                    dlg.ShowEffects = True  ' 취소선·밑줄 옵션 표시
                    dlg.ShowColor = False
                    ' 현재 활성 셀의 폰트를 초기값으로
                    Try
                        ' The dialog starts from the active cell's font when there is one.
                        ' Otherwise it opens with its default font.
                        If row >= 0 AndAlso col >= 0 AndAlso sheet.Cells(row, col).Font IsNot Nothing Then
                            dlg.Font = sheet.Cells(row, col).Font
                        End If
                    Catch
                        ' 잘못된 폰트 속성 값 → 기본 폰트로 진행
                    End Try

                    ' Cancelling leaves every cell unchanged.
                    If dlg.ShowDialog() <> DialogResult.OK Then Return
                    Dim f As Font = dlg.Font

                    ' 선택 영역 일괄 적용 (드래그 범위) — 영역이 없으면 활성 셀
                    Dim selections() As FarPoint.Win.Spread.Model.CellRange = sheet.GetSelections()
                    If selections IsNot Nothing AndAlso selections.Length > 0 Then
                        For Each rng As FarPoint.Win.Spread.Model.CellRange In selections
                            Dim rStart As Integer = Math.Max(0, rng.Row)
                            ' A negative RowCount or ColumnCount marks a whole-row or whole-column
                            ' selection, so the range runs to the sheet's end. For example, Row =
                            ' -1 and RowCount = -1 give rows 0 to RowCount - 1.
                            Dim rEnd As Integer = If(rng.RowCount < 0, sheet.RowCount - 1, rng.Row + rng.RowCount - 1)
                            Dim cStart As Integer = Math.Max(0, rng.Column)
                            Dim cEnd As Integer = If(rng.ColumnCount < 0, sheet.ColumnCount - 1, rng.Column + rng.ColumnCount - 1)
                            ' The loops are clamped to the sheet's size, so a range reaching past
                            ' it cannot index out of bounds.
                            For r As Integer = rStart To Math.Min(rEnd, sheet.RowCount - 1)
                                For c As Integer = cStart To Math.Min(cEnd, sheet.ColumnCount - 1)
                                    sheet.Cells(r, c).Font = f
                                Next
                            Next
                        Next
                    ElseIf row >= 0 AndAlso col >= 0 Then
                        sheet.Cells(row, col).Font = f
                    End If
                End Using
            Catch ex As Exception
                ' Errors go only to debug output, and the user sees nothing.
                Debug.WriteLine("OnContextFont 오류: " & ex.Message)
            End Try
        End Sub

        Private Sub OnContextEduEdit(sender As Object, e As EventArgs)
            Try
                Dim ecef As New EduCurriculumEditForm()
                ' The form opens modeless and unowned, so this form stays usable while it is open.
                ecef.Show()
            Catch
            End Try
        End Sub

        Private Sub OnContextSisuEdit(sender As Object, e As EventArgs)
            ' 우클릭 → "시수 누계 수정" — 시수사용 영역 전용 모달 편집 창 열기
            OpenSisuNugeEdit()
        End Sub

        ''' <summary>
        ''' 실제 "시수 누계 수정" 로직.
        ''' </summary>
        Private Sub OpenSisuNugeEdit()
            Try
                Dim subjList() As String = GetSisuSubjectOrder()
                ' 이번 주 과목코드별 시수 집계
                Dim sisuCalc As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)()
                If currentData IsNot Nothing AndAlso currentData.Lessons IsNot Nothing Then
                    For Each l As PeriodLesson In currentData.Lessons
                        If l Is Nothing OrElse l.IsEmpty Then Continue For
                        Dim code As String = l.SubjectCode
                        If code = "" Then Continue For
                        If sisuCalc.ContainsKey(code) Then
                            sisuCalc(code) += 1
                        Else
                            sisuCalc(code) = 1
                        End If
                    Next
                End If
                ' 이번 주 종료일까지의 고정 누계
                Dim fullSisuMap As Dictionary(Of String, Integer) =
                    WeeklyMode.FixedAccumUpTo(thak, hakki, tyear, If(currentData IsNot Nothing, currentData.EndMd, ""), tban)

                Using dlg As New SisuNugeEditForm(thak, hakki, tyear, subjList, sisuCalc, fullSisuMap)
                    dlg.ShowDialog(Me)
                    ' The sisu table in the footer is redrawn only when the dialog reports Saved.
                    ' Closing it any other way leaves the grid as it was.
                    If dlg.Saved Then
                        Dim subRow As Integer = 2 + periodsPerDay * 5
                        ' The sisu table starts FOOT_SISU rows after the footer start, which is
                        ' the first row after the five day blocks.
                        FillSisuTable(fpSpread1.ActiveSheet, subRow + FOOT_SISU)

                        footerLabel.Text = "  시수누계가 수정되었습니다."

                    End If
                End Using
            Catch ex As Exception
                ' A failure is shown in the footer label instead of in a message box.
                footerLabel.Text = "  시수누계 수정 열기 실패: " & ex.Message
            End Try
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            ' components is disposed only on an explicit Dispose and only if it exists. The base
            ' form then releases its own resources.
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace

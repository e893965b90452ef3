' Reworks the year timetable grid of the specialist-teacher form and manages the embedded
' hours-summary window that sits in the header band. ApplyWeeklyColumnVisibility lays out one
' weekly column per subject of the teacher, plus a "계" column, with headers in rows 0 and 1.
' ConvertTongToBarSeulJeul rewrites integrated-subject cells for grades 1–2 from a list built from
' the curriculum database or an .ss7 file. CreateSisuFloatingForm rebuilds SisuPreviewForm and
' moves fpHoursSummary into it, and ApplySisuScrollLock freezes that sheet and installs a wheel
' filter. The remaining members write diagnostic text, screenshots and handler counts.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Text.Json
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
    Partial Public Class JeondamYearTimetableForm
        Inherits EduXtraForm

#Region "Fields"


#End Region ' Fields

#Region "Methods"

        ''' <summary>과목 열 가시성 + 헤더(과목명/반/계)</summary>
        Private Sub ApplyWeeklyColumnVisibility()
            ' Nothing is changed when the spread has no sheet, so every later step can assume an
            ' active sheet.
            If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return
            Dim sheet As SheetView = SpreadView.ActiveSheet

            ' 1) 주간 열(70~97번째)만 숨김
            For j As Integer = COL_WEEKLY_START To Math.Min(97, sheet.ColumnCount - 1)
                sheet.Columns(j).Visible = False
            Next

            ' 2) 교사의 과목 순서대로 주간 열에 재배치
            _jeondamWeeklySubjects = GetTeacherSubjectList()
            ' The list is kept in _jeondamWeeklySubjects for other members; when it is empty the
            ' weekly columns stay hidden and no headers are written.
            If _jeondamWeeklySubjects.Count = 0 Then Return

            Dim startCol As Integer = COL_WEEKLY_START
            ' The "계" column follows the last subject column: with 5 subjects, columns startCol to
            ' startCol+4 hold subjects and startCol+5 holds the total.
            Dim gyeColNum As Integer = startCol + _jeondamWeeklySubjects.Count
            ' With 28 or more subjects there is no room left for a total column.
            If gyeColNum >= COL_BIGO Then gyeColNum = COL_BIGO

            ' Both fonts are identical; headerFont is used for rows 0 and 1 and subjFont for the
            ' data rows.
            Dim headerFont As New Font("맑은 고딕", 10.0F, FontStyle.Bold)
            Dim subjFont As New Font("맑은 고딕", 10.0F, FontStyle.Bold)
            For si As Integer = 0 To _jeondamWeeklySubjects.Count - 1
                Dim targetCol As Integer = startCol + si
                ' Subjects past COL_BIGO or past the sheet's last column are dropped, so the
                ' weekly block never overlaps the COL_BIGO column.
                If targetCol >= COL_BIGO OrElse targetCol >= sheet.ColumnCount Then Exit For
                sheet.Columns(targetCol).Visible = True
                sheet.Columns(targetCol).Width = 50
            Next
            If gyeColNum < COL_BIGO AndAlso gyeColNum < sheet.ColumnCount Then
                sheet.Columns(gyeColNum).Visible = True
                sheet.Columns(gyeColNum).Width = 40
            End If

            ' The COL_BIGO column gets a fixed width and a 2-pixel black border on one side of
            ' every row, with the other three sides removed.
            If COL_BIGO < sheet.ColumnCount Then
                sheet.Columns(COL_BIGO).Width = 160
                Dim thickRight As New ComplexBorderSide(Color.Black, 2)
                Dim zeroSide As New ComplexBorderSide(ComplexBorderSideStyle.None)
                Dim rightBorder As ComplexBorder = New ComplexBorder(thickRight, zeroSide, zeroSide, zeroSide)
                For ri As Integer = 0 To sheet.RowCount - 1
                    sheet.Cells(ri, COL_BIGO).Border = rightBorder
                Next
            End If

            ' visCount is the number of subject columns actually shown; with 5 subjects it is 5,
            ' and spanCount becomes 6 so the row-0 title also covers the "계" column.
            Dim visCount As Integer = Math.Min(_jeondamWeeklySubjects.Count, COL_BIGO - startCol)
            If visCount > 0 AndAlso startCol < sheet.ColumnCount Then
                Dim spanCount As Integer = visCount + 1
                If gyeColNum < COL_BIGO AndAlso gyeColNum < sheet.ColumnCount Then
                    ' If the span cannot be added the exception is swallowed and the title stays
                    ' in the single cell at startCol.
                    Try
                        sheet.AddSpanCell(0, startCol, 1, spanCount)
                    Catch
                    End Try
                Else
                    ' Without a "계" column the span covers only the subject columns, and a single
                    ' subject column needs no span.
                    If visCount > 1 Then
                        Try
                            sheet.AddSpanCell(0, startCol, 1, visCount)
                        Catch
                        End Try
                    End If
                End If
                sheet.Cells(0, startCol).Value = "과 목 (학년 - 반)"
                sheet.Cells(0, startCol).Font = headerFont
                sheet.Cells(0, startCol).BackColor = EasyEduColors.GridHeaderSkyBg
                sheet.Cells(0, startCol).ForeColor = EasyEduColors.GridHeaderSkyFg
            End If

            ' Row 1 gets one subject name per visible weekly column, in the same order and with
            ' the same cut-off as the visibility loop.
            For si As Integer = 0 To _jeondamWeeklySubjects.Count - 1
                Dim targetCol As Integer = startCol + si
                If targetCol >= COL_BIGO OrElse targetCol >= sheet.ColumnCount Then Exit For
                sheet.Cells(1, targetCol).Value = _jeondamWeeklySubjects(si)
                sheet.Cells(1, targetCol).Font = headerFont
                sheet.Cells(1, targetCol).BackColor = EasyEduColors.GridHeaderSkyBg
                sheet.Cells(1, targetCol).ForeColor = EasyEduColors.GridHeaderSkyFg
                sheet.Cells(1, targetCol).HorizontalAlignment = CellHorizontalAlignment.Center
            Next
            If gyeColNum < COL_BIGO AndAlso gyeColNum < sheet.ColumnCount Then
                sheet.Cells(1, gyeColNum).Value = "계"
                sheet.Cells(1, gyeColNum).Font = headerFont
                sheet.Cells(1, gyeColNum).BackColor = EasyEduColors.GridHeaderSkyBg
                sheet.Cells(1, gyeColNum).ForeColor = EasyEduColors.GridHeaderSkyFg
                sheet.Cells(1, gyeColNum).HorizontalAlignment = CellHorizontalAlignment.Center
                ' Unlike the subject header cells, the "계" header cell is explicitly unlocked.
                sheet.Cells(1, gyeColNum).Locked = False
            End If

            ' Rows from 2 down only get font and centring; their values are left as they are.
            For row As Integer = 2 To sheet.RowCount - 1
                For si As Integer = 0 To _jeondamWeeklySubjects.Count - 1
                    Dim targetCol As Integer = startCol + si
                    If targetCol >= COL_BIGO OrElse targetCol >= sheet.ColumnCount Then Exit For
                    sheet.Cells(row, targetCol).Font = subjFont
                    sheet.Cells(row, targetCol).HorizontalAlignment = CellHorizontalAlignment.Center
                Next
                If gyeColNum < COL_BIGO AndAlso gyeColNum < sheet.ColumnCount Then
                    sheet.Cells(row, gyeColNum).Font = subjFont
                    sheet.Cells(row, gyeColNum).HorizontalAlignment = CellHorizontalAlignment.Center
                End If
            Next

        End Sub

        ''' <summary>
        ''' 통합 교과 셀(바/슬/즐/통)을 교육과정의 활동명(바/슬/즐) 순서대로 바꿉니다.
        ''' 1~2학년 전담 연간시간표에만 적용합니다.
        ''' </summary>
        Private Sub ConvertTongToBarSeulJeul()
            ' Only grades 1 and 2 are rewritten; for higher grades the method returns before any
            ' lookup.
            If selectedGrade > 2 Then Return
            If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return
            Dim sheet As SheetView = SpreadView.ActiveSheet
            Dim basePath As String = GetBasePath()

            ' The yearly view reads the first-semester curriculum, so both "연간" and "1학기" query
            ' the same data.
            Dim sem As String = If(hakki = "연간", "1학기", hakki)

            ' ── 교육과정 DB에서 통합 활동명(바/슬/즐) 수집 ──
            Dim tonghapSubjects As New List(Of String)
            Try
                ' Any database error is swallowed, leaving the list empty so the .ss7 file
                ' fallback runs.
                Dim dtEdu As DataTable = Data.EasyEduDb.Get교육과정(selectedGrade, sem, "통", AppSettings.gYear)
                If dtEdu IsNot Nothing AndAlso dtEdu.Rows.Count > 0 Then
                    For Each eduRow As DataRow In dtEdu.Rows
                        ' The 교과서활용 column is preferred; 활동유형 is read only when the first is
                        ' missing or blank. Each matching row appends one entry, so the list keeps
                        ' curriculum order and may repeat.
                        Dim katsuyu As String = If(eduRow.Table.Columns.Contains("교과서활용"), eduRow("교과서활용").ToString().Trim(), "")
                        If katsuyu = "" AndAlso eduRow.Table.Columns.Contains("활동유형") Then
                            katsuyu = eduRow("활동유형").ToString().Trim()
                        End If
                        If katsuyu = "바" OrElse katsuyu = "바생" OrElse katsuyu = "바른생활" Then tonghapSubjects.Add("바")
                        If katsuyu = "슬" OrElse katsuyu = "슬생" OrElse katsuyu = "슬기로운생활" Then tonghapSubjects.Add("슬")
                        If katsuyu = "즐" OrElse katsuyu = "즐생" OrElse katsuyu = "즐거운생활" Then tonghapSubjects.Add("즐")
                    Next
                End If
            Catch
            End Try

            ' ── fallback: .ss7 파일에서 활동명 수집 ──
            If tonghapSubjects.Count = 0 Then
                ' The file path combines the base path, a grade folder and a name built from
                ' grade, semester and "통"; a missing file leaves the list empty.
                Try
                    Dim ssPath As String = System.IO.Path.Combine(basePath, $"{selectedGrade}학년교육과정", "교육과정내용", $"{selectedGrade}{sem}통.ss7")
                    If System.IO.File.Exists(ssPath) Then
                        ' A separate FpSpread opens the file off-screen and is disposed after
                        ' reading, even when opening or reading fails inside the inner Try.
                        Dim tmpFp As New FpSpread()
                        Try
                            tmpFp.Open(ssPath)
                            Dim tmpSheet As SheetView = tmpFp.ActiveSheet
                            ' Row 0 is skipped, and only column 5 of each later row is matched,
                            ' against short and abbreviated names but not the full names accepted
                            ' from the database.
                            For r As Integer = 1 To tmpSheet.RowCount - 1
                                Dim cat As String = ""
                                Try : cat = (If(tmpSheet.Cells(r, 5).Value, "")).ToString().Trim() : Catch : End Try
                                If cat = "바" OrElse cat = "바생" Then tonghapSubjects.Add("바")
                                If cat = "슬" OrElse cat = "슬생" Then tonghapSubjects.Add("슬")
                                If cat = "즐" OrElse cat = "즐생" Then tonghapSubjects.Add("즐")
                            Next
                        Catch
                        End Try
                        tmpFp.Dispose()
                    End If
                Catch
                End Try
            End If

            ' When the collected list is empty or used up, cells cycle through 바, 슬, 즐 by poolIdx
            ' Mod 3.
            Dim fallbackPool As String() = {"바", "슬", "즐"}
            Dim poolIdx As Integer = 0

            ' Cells are visited row by row and left to right, and poolIdx counts every replaced
            ' cell, so the Nth integrated cell takes the Nth list entry.
            For r As Integer = 2 To sheet.RowCount - 1
                If Not sheet.Rows(r).Visible Then Continue For
                Dim rowTag As String = If(sheet.Cells(r, 0).Tag, "").ToString()
                ' Summary rows and the second-semester separator row are skipped, as are hidden
                ' rows.
                If rowTag = "summary" OrElse rowTag = "sem2_separator" Then Continue For

                ' Only columns 8 through 67 are scanned, clamped to the sheet width.
                For c As Integer = 8 To Math.Min(67, sheet.ColumnCount - 1)
                    Dim cellTag As String = If(sheet.Cells(r, c).Tag, "").ToString()
                    ' Cells tagged fixed, holiday or vacation keep their text even if it matches.
                    If cellTag = "fixed" OrElse cellTag = "holiday" OrElse cellTag = "vacation" Then Continue For

                    Dim v As String = SafeGetText(sheet, r, c).Trim()
                    If v = "바" OrElse v = "슬" OrElse v = "즐" OrElse v = "통" Then
                        Dim replaceWith As String
                        ' With a 4-entry list, cells 0 to 3 take the list entries; cell 4 has
                        ' poolIdx 4, so it takes fallbackPool(4 Mod 3) = 슬.
                        If tonghapSubjects.Count > 0 AndAlso poolIdx < tonghapSubjects.Count Then
                            replaceWith = tonghapSubjects(poolIdx)
                        Else
                            replaceWith = fallbackPool(poolIdx Mod 3)
                        End If
                        sheet.Cells(r, c).Value = replaceWith
                        ' Every rewritten cell is also recoloured, including cells whose text did
                        ' not change.
                        sheet.Cells(r, c).BackColor = AppSettings.ClrTonghapBg
                        poolIdx += 1
                    End If
                Next
            Next
        End Sub

        ''' <summary>시수표 창의 현재 상태를 한 줄 문자열로 돌려준다 (진단용).</summary>
        Friend Function Sisu상태글() As String
            ' Any exception is turned into "EX " plus its message, so callers always receive a
            ' string.
            Try
                If sisuForm Is Nothing Then Return "sisuForm=Nothing"
                If sisuForm.IsDisposed Then Return "sisuForm=Disposed"
                ' The string joins visibility, top-level flag, bounds, parent name, spread size,
                ' column count of the spread's active sheet (-1 if none) and headerPanel height.
                Return String.Format("vis={0} top={1} bounds={2} ", sisuForm.Visible, sisuForm.TopLevel, sisuForm.Bounds) &
                       String.Format("부모={0} ", If(sisuForm.Parent Is Nothing, "없음", sisuForm.Parent.Name)) &
                       String.Format("표vis={0} 표={1}x{2} ", fpHoursSummary.Visible, fpHoursSummary.Width, fpHoursSummary.Height) &
                       String.Format("열={0} 띠={1}", If(fpHoursSummary.ActiveSheet IsNot Nothing, fpHoursSummary.ActiveSheet.ColumnCount, -1), headerPanel.Height)
            Catch ex As Exception
                Return "EX " & ex.Message
            End Try
        End Function

        ''' <summary>시수표 창을 새로 만들어 머리 띠 안에 넣고 시수표 시트를 옮겨 담는다.</summary>
        Private Sub CreateSisuFloatingForm()
            ' The old panel is hidden because the summary spread is shown inside the embedded
            ' window instead.
            pnlHoursSummary.Visible = False
            If sisuForm IsNot Nothing AndAlso Not sisuForm.IsDisposed Then
                Try
                    ' fpHoursSummary is moved back to this form before the old window is closed
                    ' and disposed; disposing a form also disposes the controls it contains, which
                    ' would take the shared spread with it.
                    If fpHoursSummary IsNot Nothing AndAlso Not fpHoursSummary.IsDisposed AndAlso sisuForm.Contains(fpHoursSummary) Then
                        fpHoursSummary.Parent = Me
                        fpHoursSummary.Visible = False
                    End If
                Catch
                End Try
                Try
                    sisuForm.Close()
                Catch
                End Try
                Try
                    If Me.Controls.Contains(sisuForm) Then Me.Controls.Remove(sisuForm)
                Catch
                End Try
                Try
                    sisuForm.Dispose()
                Catch
                End Try
            End If

            ' A fresh window is built for the current grade and class on every call.
            sisuForm = New SisuPreviewForm(selectedGrade, selectedBan)
            Try
                sisuForm.SetJeondamTitle(teacherName)
            Catch
            End Try
            Try
                sisuForm.UseJeondamChrome()
            Catch
            End Try
            ' The shared fpHoursSummary takes the place of the window's own Spread, which is
            ' hidden, so the window shows this form's summary sheet.
            fpHoursSummary.Parent = sisuForm.Spread.Parent
            fpHoursSummary.Dock = DockStyle.Fill
            fpHoursSummary.Visible = True
            sisuForm.Spread.Visible = False
            ' TopLevel must be False before the form is added to headerPanel, because WinForms
            ' rejects a top-level form as a child control.
            sisuForm.TopLevel = False
            sisuForm.Embedded = True
            Try
                sisuForm.HideCloseButton()
            Catch
            End Try
            headerPanel.Controls.Add(sisuForm)
            AddHandler sisuForm.SizeChanged, AddressOf AlignSisuWithBand
            ' Removing before adding keeps exactly one Resize handler however often the window is
            ' rebuilt; SizeChanged is attached to the new window only.
            RemoveHandler Me.Resize, AddressOf RefreshSisuPosition
            AddHandler Me.Resize, AddressOf RefreshSisuPosition
            sisuForm.Show()
            ' Sizing to the spread comes after Show, and positioning over the band comes after
            ' sizing, so the position uses the fitted size.
            sisuForm.AutoFitSize(fpHoursSummary)
            PositionSisuOverBand()
            Try
                UpdateHoursSummary()
            Catch
            End Try
            Try
                sisuForm.EnsureSlim()
            Catch
            End Try
            SyncSisuViewHakki()
            ' The slim view is toggled once only when both environment variables are "1".
            If Environment.GetEnvironmentVariable("EASYEDU_SISUFULL") = "1" AndAlso Environment.GetEnvironmentVariable("EASYEDU_TESTRUN") = "1" Then
                Try
                    sisuForm.ToggleSlim()
                Catch
                End Try
            End If
            Try
                sisuForm.Visible = True
            Catch
            End Try
        End Sub

        ''' <summary>현재 학기를 시수표 창에 알려준다.</summary>
        Private Sub SyncSisuViewHakki()
            ' A missing or disposed window is ignored, so this can be called before the window
            ' exists or after it is gone.
            Try
                If sisuForm Is Nothing OrElse sisuForm.IsDisposed Then Return
                sisuForm.ViewHakki = hakki
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' 전담 연간: 시수표(fpHoursSummary)의 모든 행을 고정행으로 두고,
        ''' 시수표 위의 휠 스크롤을 막는 메시지 필터를 건다.
        ''' </summary>
        Private Sub ApplySisuScrollLock()
            ' frz stays "?" when there is no active sheet or reading it fails; otherwise it
            ' becomes "frozen/total", such as "12/12".
            Dim frz As String = "?"
            Try
                Dim sv As SheetView = fpHoursSummary.ActiveSheet
                If sv IsNot Nothing Then
                    ' Freezing every row is tried first; if that throws, all but the last row are
                    ' frozen, and if that also fails the count is left as is.
                    Try : sv.FrozenRowCount = sv.RowCount
                    Catch
                        Try : sv.FrozenRowCount = Math.Max(0, sv.RowCount - 1)
                        Catch : End Try
                    End Try
                    frz = sv.FrozenRowCount.ToString() & "/" & sv.RowCount.ToString()
                End If
            Catch
            End Try

            Try
                DevExpress.WindowsMailClient.Win.Utils.StartupTimer.Log("085 전담연간시간표", "시수표 고정행=" & frz)
            Catch
            End Try

            Try
                ' The filter is registered with the application once; later calls only point the
                ' existing filter at the current spread.
                If _sisuWheelBlocker Is Nothing Then
                    _sisuWheelBlocker = New SisuWheelBlocker() With {.Target = fpHoursSummary}
                    Application.AddMessageFilter(_sisuWheelBlocker)
                Else
                    _sisuWheelBlocker.Target = fpHoursSummary
                End If
            Catch
            End Try
        End Sub

        ''' <summary>디버깅: 학기별 시수표 화면을 이미지로, 조회되는 행을 로그로 실행 폴더에 저장.</summary>
        Private Sub CaptureSisuShots()
            ' Without a live window there is nothing to capture, so no files are written.
            If sisuForm Is Nothing OrElse sisuForm.IsDisposed Then Return
            Dim folder As String = System.Windows.Forms.Application.StartupPath

            ' 디버깅: 각 학기에서 조회되는 과목행을 기록
            Dim rowLog As New System.Text.StringBuilder()
            Dim sems As String() = {"연간", "1학기", "2학기"}
            For Each sem As String In sems
                Try
                    ' Each semester is chosen by matching the combo box item text; a semester not
                    ' in the list leaves the selection unchanged.
                    For si As Integer = 0 To cboSemester.Items.Count - 1
                        If cboSemester.Items(si).ToString() = sem Then
                            cboSemester.SelectedIndex = si
                            Exit For
                        End If
                    Next
                Catch
                End Try
                ' Messages are pumped before and after a 600 ms pause so the window repaints
                ' before the capture.
                Application.DoEvents() : System.Threading.Thread.Sleep(600) : Application.DoEvents()
                ShotSisuTo(System.IO.Path.Combine(folder, "sisu085_" & sem & "_slim.png"))
                DumpSisuRows(rowLog, "슬림/" & sem)
            Next

            ' The full view is captured by toggling once and then toggling back, leaving the
            ' window in the same mode it had before.
            Try
                ' 전체 보기: '전체보기' 토글을 눌러 행을 펼친다
                sisuForm.ToggleSlim()
                Application.DoEvents() : System.Threading.Thread.Sleep(600) : Application.DoEvents()
                ShotSisuTo(System.IO.Path.Combine(folder, "sisu085_full.png"))
                DumpSisuRows(rowLog, "전체보기")
                sisuForm.ToggleSlim() ' 다시 접기
            Catch
            End Try

            Try
                ' All semester and full-view row dumps go into one UTF-8 log file, replacing any
                ' earlier file.
                System.IO.File.WriteAllText(System.IO.Path.Combine(folder, "sisu085_rows.log"),
                                            rowLog.ToString(), System.Text.Encoding.UTF8)
            Catch
            End Try
        End Sub

        ''' <summary>창을 캡처해 시수표 아래까지 잘라 PNG로 저장한다 (진단용).</summary>
        Private Sub ShotSisuTo(ByVal path As String)
            ' Any failure, including an unwritable path, is swallowed and no file is written.
            Try
                Dim w As Integer = Me.Width
                Dim h As Integer = Me.Height
                If w <= 0 OrElse h <= 0 Then Return
                Using bmp As New Bitmap(w, h)
                    Using g As Graphics = Graphics.FromImage(bmp)
                        Dim hdc As IntPtr = g.GetHdc()
                        ' The whole form is drawn through its window handle into the bitmap's
                        ' device context, which is released before the bitmap is read.
                        PrintWindow(Me.Handle, hdc, &H2UI)
                        g.ReleaseHdc(hdc)
                    End Using
                    ' 시수표 아래 여백까지만 잘라 저장
                    Dim cropH As Integer = Math.Min(h, Math.Max(220, (If(sisuForm Is Nothing, 220, sisuForm.Bottom)) + 170))
                    Using cb As New Bitmap(w, cropH)
                        Using cg As Graphics = Graphics.FromImage(cb)
                            cg.DrawImage(bmp, New Rectangle(0, 0, w, cropH), New Rectangle(0, 0, w, cropH), GraphicsUnit.Pixel)
                        End Using
                        cb.Save(path, System.Drawing.Imaging.ImageFormat.Png)
                    End Using
                End Using
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Reads the form's private event list through reflection and returns how many delegates
        ''' are attached to c's Click event: 0 when none, -1 when the reflection lookup fails.
        ''' </summary>
        Private Function ClickHandlerCount(ByVal c As Control) As Integer
            Try
                Dim f As System.Reflection.FieldInfo = GetType(Control).GetField("EventClick", System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.NonPublic)
                Dim key As Object = f.GetValue(Nothing)
                Dim pi As System.Reflection.PropertyInfo = GetType(System.ComponentModel.Component).GetProperty("Events", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance)
                Dim list As System.ComponentModel.EventHandlerList = CType(pi.GetValue(c, Nothing), System.ComponentModel.EventHandlerList)
                Dim h As [Delegate] = list(key)
                Return If(h Is Nothing, 0, h.GetInvocationList().Length)
            Catch
                Return -1
            End Try
        End Function

#End Region ' Methods

    End Class
End Namespace

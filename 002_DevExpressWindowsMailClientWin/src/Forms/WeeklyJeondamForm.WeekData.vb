' Loads one week of lessons into a spread sheet and keeps the sheet in step with the database. The
' sheet uses rows 0–1 as headers and rows 2 to 2+periods×5−1 as the lesson grid (rows 2–41 with 8
' periods), followed by a six-row hours table. Clicks in columns 2 and 3 shift a lesson's chasi,
' rewrite the matching curriculum content and save each touched row. The same grid feeds the HTML
' preview, WeeklyJeondamHwpExporter output (HWP/DOCX/PDF) and the web upload. Bulk writes set
' isSavingCell for their duration and clear it in Finally, and curriculum lists are cached per
' grade and subject.
Imports System.IO
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms

    ''' <summary>
    ''' 주간학습 전담자형 (스프레드 편집 + DB 저장/로드)
    ''' </summary>
    Partial Public Class WeeklyJeondamForm
        Inherits EduXtraForm

        ' ─── 상태 ───

        ' ============================================================
        '  출력용 임시 행 높이 조절
        '    주용지는 A4 1매. 행 수가 많으면 균등 축소해 한 장에.
        '    인쇄 후 RestoreGridHeight로 원복 (DB 영향 없음)
        ' ============================================================
        Private Function FitGridHeightForPrint(s As FarPoint.Win.Spread.SheetView) As Dictionary(Of Integer, Integer)
            ' Returns original heights only for rows it actually changed, keyed by row index; the
            ' caller passes this dictionary to RestoreGridHeight after printing. An empty
            ' dictionary means nothing was changed.
            Dim saved As New Dictionary(Of Integer, Integer)
            Try
                Dim ppd As Integer = GetPeriodsPerDay()
                Dim gridStart As Integer = 2
                ' With 8 periods per day, gridEnd = 2 + 40 − 1 = 41, so the grid spans rows 2–41.
                Dim gridEnd As Integer = 2 + ppd * 5 - 1

                ' 기본 행 0,1 과 그리드 이후 행들 — 고정 높이 유지
                Dim headerTotal As Integer = 0
                For r As Integer = 0 To 1
                    If r < s.RowCount Then headerTotal += CInt(s.Rows(r).Height)
                Next
                ' Up to six rows after the grid (the hours table) count as fixed height, along
                ' with rows 0 and 1.
                For r As Integer = gridEnd + 1 To Math.Min(s.RowCount - 1, gridEnd + 6)
                    headerTotal += CInt(s.Rows(r).Height)
                Next

                ' 누적 높이 계산: 높이가 있는 행만 포함
                Dim gridRows As New List(Of Integer)
                Dim gridTotal As Integer = 0
                For r As Integer = gridStart To Math.Min(gridEnd, s.RowCount - 1)
                    Dim h As Integer = CInt(s.Rows(r).Height)
                    ' Rows with zero height stay hidden; they are neither scaled nor counted
                    ' toward gridTotal.
                    If h < 1 Then Continue For
                    gridRows.Add(r) : gridTotal += h
                Next
                If gridRows.Count = 0 Then Return saved

                ' 출력 가능 영역: A4 720pt - 여백 80pt - 상단고정영역
                Dim available As Integer = 640 - headerTotal
                If available < 100 Then Return saved  ' 이미 너무 큼, 조절 안 함

                ' No change when the grid already fills 90–100% of the space. Outside that band
                ' the ratio can also be above 1, which enlarges a short grid.
                If gridTotal <= available AndAlso gridTotal >= CInt(available * 0.9) Then
                    Return saved
                End If

                ' 축소율 적용 (최소 16, 최대 60)
                Dim ratio As Double = CDbl(available) / gridTotal
                For Each r As Integer In gridRows
                    Dim oldH As Integer = CInt(s.Rows(r).Height)
                    Dim newH As Integer = CInt(Math.Floor(oldH * ratio))
                    ' Because of the 16–60 clamp, the new total can differ from available.
                    If newH < 16 Then newH = 16
                    If newH > 60 Then newH = 60
                    If newH <> oldH Then
                        saved(r) = oldH
                        s.Rows(r).Height = newH
                    End If
                Next
            Catch ex As Exception
                ' If an exception occurs partway, rows already changed are still in saved, so
                ' RestoreGridHeight can undo them.
                Debug.WriteLine("FitGridHeightForPrint 오류: " & ex.Message)
            End Try
            Return saved
        End Function

        Private Sub RestoreGridHeight(saved As Dictionary(Of Integer, Integer))
            ' Works on fpSpread1.ActiveSheet, so it restores the intended rows only when that is
            ' the sheet passed to FitGridHeightForPrint. Keys at or beyond the current RowCount
            ' are skipped.
            If saved Is Nothing OrElse saved.Count = 0 Then Return
            Try
                Dim s = fpSpread1.ActiveSheet
                For Each kv In saved
                    If kv.Key < s.RowCount Then s.Rows(kv.Key).Height = kv.Value
                Next
            Catch
            End Try
        End Sub

        ' ============================================================
        '  OnHwpExportClick -- 출력 미리보기창 → HWP/DOCX 변환
        ' ============================================================
        ' 미리보기 HTML 이 있으면 미리보기창에서 HWP/DOCX/웹 변환을 고르고,
        ' 없으면 바로 변환한다.
        Private Sub OnHwpExportClick(sender As Object, e As EventArgs)
            Try
                ' Builds a fresh exporter on each call, so each button in the preview exports the
                ' grid, hours rows and approval setting as they are at that moment.
                Dim aExp = Function()
                               Dim x = New WeeklyJeondamHwpExporter(
                                   basePath, selectedGrade, selectedBan, hakki, tyear, currentWeek,
                                   fpSpread1, GetPeriodsPerDay()) With {
                                   .SisuRows = BuildJeondamSisuExportRows(),
                                   .UseApproval = approvalOn
                               }
                               Return x
                           End Function
                Dim previewHtml As String = BuildPreviewHtml()
                ' An empty string from BuildPreviewHtml covers both a missing sheet and any
                ' failure; in either case the export runs directly without a preview.
                If previewHtml <> "" Then
                    Using previewForm As New WeeklyPrintPreviewForm(
                        "전담 주간학습 (" & currentWeek & "주) — 출력 미리보기", previewHtml)
                        ' The HWP and DOCX buttons share the same exporter factory and differ only
                        ' in the format name passed.
                        previewForm.MakeHwp = Function() Export(aExp(), "Hwp")
                        previewForm.MakeDocx = Function() Export(aExp(), "Docx")
                        previewForm.RunWeb = Sub()
                                                 OnWebPageExportClick(Nothing, EventArgs.Empty)
                                             End Sub
                        previewForm.ShowDialog(Me)
                    End Using
                    Return
                End If
                ' Uses the same three flags as the web upload path.
                aExp().Export(False, False, False)
            Catch ex As Exception
                EduMsg.Show("HWP 변환 오류: " & ex.Message, "한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>미리보기용 HTML 생성 (2·3열 숨김 후 생성, 끝나면 복원).</summary>
        Private Function BuildPreviewHtml() As String
            Try
                ' Callers read "" as "no preview available".
                If fpSpread1 Is Nothing OrElse fpSpread1.Sheets.Count = 0 Then Return ""
                Dim s = fpSpread1.ActiveSheet
                Dim htmlPath = System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "주간전담미리보기.html")
                ' Defaults to True, so if reading visibility fails the Finally block makes both
                ' columns visible.
                Dim prevB As Boolean = True, prevC As Boolean = True
                Try
                    ' Columns 2 and 3 are the chasi-move buttons handled by TryMoveChasi; they are
                    ' hidden so they do not appear in the output.
                    prevB = s.Columns(2).Visible : prevC = s.Columns(3).Visible
                    s.Columns(2).Visible = False : s.Columns(3).Visible = False
                Catch
                End Try
                Try
                    Return Modules.Output.SpreadHtmlBuilder.Build(s, "전담 주간학습 (" & currentWeek & "주)",
                        AppSettings.gSchool & "   ·   " & tyear & "학년도",
                        htmlPath, "", "", True)
                Finally
                    Try
                        s.Columns(2).Visible = prevB : s.Columns(3).Visible = prevC
                    Catch
                    End Try
                End Try
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>QA 전용: 현재 화면 상태로 주간전담 주용지 HTML 생성 (WebView 검증용)</summary>
        Friend Function BuildPreviewForVerify() As String
            ' Returns exactly what the preview path would render for the current sheet state.
            Return BuildPreviewHtml()
        End Function

        ''' <summary>QA 전용: 현재 화면 상태로 주간전담 HWP 즉시 생성 (weekOverride 지정 시 해당 주 로드 후 생성)</summary>
        Public Sub ExportHwpForTest(Optional weekOverride As Integer = 0)
            ' A weekOverride of 0 (the default) or any value outside 1..maxWeek keeps the current
            ' week and skips reloading.
            If weekOverride >= 1 AndAlso weekOverride <= maxWeek Then
                currentWeek = weekOverride
                LoadWeekData()
            End If
            Dim exporter = New WeeklyJeondamHwpExporter(
                basePath, selectedGrade, selectedBan, hakki, tyear, currentWeek,
                fpSpread1, GetPeriodsPerDay())
            exporter.SisuRows = BuildJeondamSisuExportRows()
            exporter.UseApproval = approvalOn
            ' Differs from the click-driven direct export only in the second flag, which is True
            ' here.
            exporter.Export(False, True, False)
        End Sub

        ' ============================================================
        '  OnContextWebUpload -- 웹에 올리기
        ' ============================================================
        ''' <summary>
        ''' 주간계획 PDF 를 만든 뒤 EasyEduWebApi.SaveWeeklyToWeb 으로 웹에 게시.
        ''' </summary>
        Private Sub OnContextWebUpload(sender As Object, e As EventArgs)
            Try
                Dim exporter = New WeeklyJeondamHwpExporter(basePath, selectedGrade, selectedBan, hakki, tyear, currentWeek,
                                                           fpSpread1, GetPeriodsPerDay())
                exporter.SisuRows = BuildJeondamSisuExportRows()
                exporter.UseApproval = approvalOn
                exporter.Export(False, False, False)
                ' LastPdfPath is read after Export returns; an empty path or a missing file stops
                ' the upload before any web call.
                Dim pdfPath As String = exporter.LastPdfPath
                If pdfPath = "" OrElse Not File.Exists(pdfPath) Then
                    EduMsg.Show("PDF 생성 실패로 웹 업로드를 건너뜁니다.", "웹에 올리기", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If
                ' Whatever string the web call returns is shown as an information message, without
                ' inspecting its content.
                Dim result As String = EasyEduWebApi.SaveWeeklyToWeb(selectedGrade, selectedBan, hakki, tyear, currentWeek, pdfPath, "전담형")
                EduMsg.Show(result, "웹에 올리기", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                EduMsg.Show("웹에 올리기 오류: " & ex.Message, "웹에 올리기", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ' ============================================================
        '  LoadWeekData -- 현재 주차 DB 로드
        ' ============================================================
        Private Sub LoadWeekData()
            If fpSpread1.Sheets.Count = 0 Then Return
            Dim s As FarPoint.Win.Spread.SheetView = fpSpread1.ActiveSheet
            ' Reset in the Finally block, so the flag is cleared even if loading throws.
            isSavingCell = True   ' block in-memory sync during load (prevents wipe-out of lessons list)
            Try

                ' 1) 수업 행 초기화 (행 2~)
                For r As Integer = 2 To s.RowCount - 1
                    For c As Integer = 4 To COL_NOTE
                        s.Cells(r, c).Value = Nothing   ' 주간계획 내역 전체 정리 (4~11 열)
                        s.Cells(r, c).ForeColor = Color.Black
                        s.Cells(r, c).Font = fontData
                        s.Cells(r, c).Locked = False
                    Next

                    '  요일 배경색
                    Dim dayIdx As Integer = (r - 2) \ GetPeriodsPerDay()
                    If dayIdx >= 0 AndAlso dayIdx <= 4 Then
                        Dim pd As Integer = (r - 2) Mod GetPeriodsPerDay() + 1
                        Dim bg As Color = dayColors(dayIdx)
                        Dim cellBg As Color
                        ' Even periods are darkened by 8 per RGB channel, floored at 0, producing
                        ' alternating stripes within each day.
                        If pd Mod 2 = 0 Then
                            cellBg = Color.FromArgb(Math.Max(0, bg.R - 8), Math.Max(0, bg.G - 8), Math.Max(0, bg.B - 8))
                        Else
                            cellBg = bg
                        End If
                        For c As Integer = 4 To COL_NOTE
                            s.Cells(r, c).BackColor = cellBg
                        Next
                    End If
                Next
                For r As Integer = 2 To s.RowCount - 1
                    s.Cells(r, 1).Font = fontJeondam
                Next

                ' 저장된 주차 플랜 로드 — 전담 본인 과목 우선, 없으면 학급기준 fallback
                Try
                    currentData = Nothing
                    ' Loads the teacher-specific plan first. A missing or empty lesson list falls
                    ' back to the class-level week and sets _noMyYearPlan, which selects the
                    ' footer warning below.
                    If jeondamTeacherName <> "" Then
                        currentData = repo.LoadWeekForJeondam(jeondamTeacherName, selectedGrade, selectedBan, hakki, tyear, currentWeek)
                    End If
                    If currentData Is Nothing OrElse currentData.Lessons Is Nothing OrElse currentData.Lessons.Count = 0 Then
                        currentData = repo.LoadWeek(selectedGrade, selectedBan, hakki, tyear, currentWeek)
                        _noMyYearPlan = True
                    Else
                        _noMyYearPlan = False
                    End If
                Catch ex As Exception
                    ' If loading throws, the flag keeps its previous value and an empty
                    ' placeholder plan is used instead.
                    Debug.WriteLine("LoadWeek (200) 오류: " & ex.Message)
                    EduMsg.Show("주간학습 불러오기 오류: " & ex.Message, "주간학습", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    currentData = Nothing
                End Try

                ' Guarantees a non-null plan and lesson list for the placement loop.
                If currentData Is Nothing Then
                    currentData = New WeeklyPlanData With {
                .Haknyun = selectedGrade, .Ban = selectedBan
            }
                End If

                If currentData.Lessons Is Nothing Then
                    currentData.Lessons = New List(Of PeriodLesson)()
                End If
                Dim periodsPerDay = GetPeriodsPerDay()
                For Each rec In currentData.Lessons
                    If rec Is Nothing OrElse rec.IsEmpty Then Continue For
                    ' Records with a day outside 0–4 or a period outside 1..periodsPerDay are
                    ' skipped rather than placed on a wrong row.
                    If rec.DayIndex < 0 OrElse rec.DayIndex > 4 Then Continue For
                    If rec.Period < 1 OrElse rec.Period > periodsPerDay Then Continue For

                    ' Example: DayIndex 2 and Period 3 with 8 periods give base 18 and row 20.
                    Dim base = 2 + rec.DayIndex * periodsPerDay

                    Dim r = base + (rec.Period - 1)
                    If r >= s.RowCount Then Continue For

                    Dim 과목코드 As String = "", 학반 As String = ""
                    ' Splits codes such as "과학(3-2)" into a subject and a class; see
                    ' ParseJeondamCell.
                    ParseJeondamCell(rec.SubjectCode, 과목코드, 학반)
                    ' When the teacher has a subject list, lessons for other subjects are skipped.
                    ' A lesson with an empty parsed code is still shown.
                    If mySubjects.Count > 0 AndAlso 과목코드 <> "" AndAlso Not mySubjects.Contains(과목코드) Then
                        Continue For
                    End If

                    s.Cells(r, 4).Value = SubjFullName(과목코드)
                    If 학반 <> "" Then
                        s.Cells(r, 1).Value = 학반
                        s.Cells(r, 1).ForeColor = Color.FromArgb(40, 60, 110)
                    End If
                    ' 단원_학습내용: UnitName 접두사 포함해 표시 (예: "아. 얼음_얼음과 물의 상태 변화")
                    Dim 학습내용표시 As String = rec.LearningContent
                    ' With both parts present the cell shows UnitName_LearningContent; with only a
                    ' unit, it shows the unit alone.
                    If rec.UnitName <> "" Then
                        학습내용표시 = If(학습내용표시 <> "", rec.UnitName & "_" & 학습내용표시, rec.UnitName)
                    End If
                    If 학습내용표시 <> "" Then s.Cells(r, 6).Value = 학습내용표시
                    If rec.Chasi <> "" Then s.Cells(r, 7).Value = rec.Chasi : s.Cells(r, 7).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    If rec.Page <> "" Then s.Cells(r, 5).Value = rec.Page : s.Cells(r, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    If rec.Material <> "" Then s.Cells(r, 9).Value = rec.Material
                    If rec.Note <> "" Then s.Cells(r, COL_NOTE).Value = rec.Note

                    ' 행사 — 학년·반 / 과목 / 학습내용 셀에 파랑 적용
                    If rec.SubjectCode = "행" OrElse rec.Tag = "event" Then
                        s.Cells(r, 4).ForeColor = Color.Blue    ' 과목
                        s.Cells(r, 6).ForeColor = Color.Blue   ' 학습내용

                        s.Cells(r, 1).ForeColor = Color.Blue   ' 학반 (학년·반)

                    End If
                    ' Set after the event colour, so a fixed event shows its learning content in
                    ' deep blue rather than blue.
                    If rec.IsFixed Then
                        s.Cells(r, 6).ForeColor = Color.FromArgb(30, 60, 150)   ' 딥블루
                    End If

                Next
                ' These passes run after the lessons are placed and each sees the sheet as the
                ' previous pass left it, so reordering them can change which marking wins on a
                ' shared cell.
                CaptureYearOriginCells(s)
                Apply전담주간진도(s)
                ApplyHolidays(s)
                ApplyHangsaToWeek(s)
                ApplyAnniversaries(s)
                Apply비교과ToWeek(s)
                HighlightSelectedClassRows(s)

                ' 빈 교시 행 정리 후 시수표 채우기
                TrimEmptyPeriodRows(s)
                ' Filled after trimming, into the six rows directly under the grid.
                FillJeondamSisu(s)

                ' 그리드 과목 열(4)에 내용이 하나도 없으면 연간시간표 없음 안내
                Dim hasContent As Boolean = False
                Dim ppd As Integer = GetPeriodsPerDay()
                ' Only column 4 of grid rows is checked; hours-table rows do not count as content.
                For rr As Integer = 2 To Math.Min(s.RowCount - 1, 2 + ppd * 5 - 1)
                    If SafeGet(s, rr, 4) <> "" Then hasContent = True : Exit For
                Next
                ' Runs before the warnings are set, so the footer text written below is what stays
                ' on screen.
                UpdateDisplay()
                If Not hasContent Then
                    footerLabel.Text = String.Format(
                    "  ⚠ {0} 선생님의 {1}학년 {2}반 {3} 연간시간표가 없습니다 — 위 [연간시간표] 단추에서 만들어 저장하십시오",
                    If(jeondamTeacherName, ""), selectedGrade, selectedBan, hakki)
                ElseIf _noMyYearPlan Then
                    footerLabel.Text = String.Format(
                    "  ⚠ {0} 선생님의 {1}학년 {2}반 {3} 연간시간표가 없어 학급 시간표로 보여 주고 있습니다",
                    If(jeondamTeacherName, ""), selectedGrade, selectedBan, hakki)
                End If
            Finally
                isSavingCell = False
            End Try
        End Sub

        Private Function GetPeriodsPerDay() As Integer
            ' Fixed at 8; every row-to-day/period calculation in this class derives from this
            ' value.
            Return 8
        End Function

        ' ============================================================
        '  차시이동 — 2열(앞으로)/3열(뒤로) 클릭: 해당 행 차시 ±1, 아래 같은 과목 행은 이어서 밀림
        ' ============================================================
        ' CellClick 과 편집기 알림이 함께 들어올 수 있으므로 400ms 내 같은 셀은 무시.
        Private Sub OnMoveChasiClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs)
            ' Clicks on row or column headers are ignored.
            If e.RowHeader OrElse e.ColumnHeader Then Return
            TryMoveChasi(e.Row, e.Column)
        End Sub

        ' 차시 셀 위에 표시되는 편집기(버튼) 단일클릭 대응
        Private Sub OnMoveChasiButton(sender As Object, e As FarPoint.Win.Spread.EditorNotifyEventArgs)
            TryMoveChasi(e.Row, e.Column)
        End Sub

        Private Sub TryMoveChasi(row As Integer, col As Integer)
            ' Acts only on columns 2 and 3 within grid rows 2..gridEnd.
            If col <> 2 AndAlso col <> 3 Then Return
            Dim gridEnd As Integer = 2 + GetPeriodsPerDay() * 5 - 1
            If row < 2 OrElse row > gridEnd Then Return
            Dim key As String = row & "|" & col
            Dim tick As Integer = Environment.TickCount
            ' A second event for the same cell within 400 ms is dropped. Clicking a different cell
            ' resets the key, so it is processed at once.
            If key = lastMoveKey AndAlso tick - lastMoveTick < 400 Then Return
            lastMoveKey = key
            lastMoveTick = tick
            MoveChasiCore(row, col)
        End Sub

        Private Function MoveChasiCore(row As Integer, col As Integer) As Boolean
            Dim s As FarPoint.Win.Spread.SheetView = fpSpread1.ActiveSheet
            Dim 과목셀 As String = SafeGet(s, row, 4)
            Dim 반셀 As String = SafeGet(s, row, 1)
            If 과목셀 = "" Then
                footerLabel.Text = "  ⚠ 과목이 비어있어 차시이동 불가"
                Return False
            End If

            ' 해당 행의 학년: 반 셀의 첫 숫자(예: "2-1" → 2), 없으면 selectedGrade
            Dim reqGrade As Integer = selectedGrade
            ' Only the first character is read: "2-1" gives grade 2. A class cell that does not
            ' start with a digit keeps selectedGrade.
            If 반셀.Length > 0 AndAlso Char.IsDigit(반셀(0)) Then
                Integer.TryParse(반셀(0).ToString(), reqGrade)
            End If

            ' The cell holds the full subject name, so it is converted back to the abbreviation
            ' used as the curriculum key.
            Dim 교육과정 As List(Of CurriculumRow) = LoadJeondamCurriculum(reqGrade, SubjAbbr(과목셀))
            If 교육과정 Is Nothing OrElse 교육과정.Count = 0 Then
                footerLabel.Text = String.Format("  ⚠ {0}학년 {1} 교육과정 데이터 없음 (전담 교육과정편집에서 저장 필요)", reqGrade, 과목셀)
                Return False
            End If

            ' "5/34" parses to 5; an empty or non-numeric cell gives 0.
            Dim curSun As Integer = ParseSun(SafeGet(s, row, 7))
            ' An empty chasi starts at 0 for column 3, so moving back gives chasi 1. For column 2
            ' it starts at 1, so moving forward gives 0 and is refused below.
            If curSun <= 0 Then curSun = If(col = 3, 0, 1)
            Dim newSun As Integer = curSun + If(col = 2, -1, 1)   ' 2열: 한 칸 앞으로, 3열: 한 칸 뒤로

            If newSun < 1 Then
                footerLabel.Text = "  ⚠ 첫 차시 — 더 앞으로 이동 불가"
                Return False
            End If
            ' Example: with 34 curriculum rows, moving from 34 with column 3 gives 35 and is
            ' refused.
            If newSun > 교육과정.Count Then
                footerLabel.Text = String.Format("  ⚠ 마지막 차시({0}/{1}) — 더 뒤로 이동 불가", curSun, 교육과정.Count)
                Return False
            End If

            Try
                ' Held during the cell writes and saves, as in LoadWeekData, and cleared in
                ' Finally.
                isSavingCell = True
                Dim ppd As Integer = GetPeriodsPerDay()
                ' 이동 대상 셀: 새 차시로
                ApplyCurriculumToCell(s, row, newSun, 교육과정)
                Dim selDayIdx As Integer = (row - 2) \ ppd
                Dim selPeriod As Integer = (row - 2) Mod ppd + 1
                ' Each rewritten row is saved on its own as its day and period, derived from the
                ' row the same way LoadWeekData places records.
                SaveCellRowToDb(selDayIdx, selPeriod, row)

                ' 아래쪽 같은 반·같은 과목 행: 행사 칸은 건너뛰고 차시를 이어서 배정
                Dim newS As Integer = newSun
                Dim gridEnd As Integer = 2 + ppd * 5 - 1
                Dim pushed As Integer = 0
                For rr As Integer = row + 1 To Math.Min(gridEnd, s.RowCount - 1)
                    ' The class cell must match exactly, including being empty.
                    If SafeGet(s, rr, 1) <> 반셀 Then Continue For          ' 같은 학년/반
                    If SubjAbbr(SafeGet(s, rr, 4)) <> SubjAbbr(과목셀) Then Continue For   ' 같은 과목
                    Dim pDayIdx As Integer = (rr - 2) \ ppd
                    Dim pPeriod As Integer = (rr - 2) Mod ppd + 1
                    If hangsaSlots.Contains(pDayIdx & "|" & pPeriod) Then Continue For
                    newS += 1
                    ' Once the numbers pass the curriculum length, the remaining rows keep their
                    ' old content.
                    If newS > 교육과정.Count Then Exit For
                    ApplyCurriculumToCell(s, rr, newS, 교육과정)
                    SaveCellRowToDb(pDayIdx, pPeriod, rr)
                    pushed += 1
                Next

                Dim pushMsg As String = If(pushed > 0, String.Format(" (뒤 {0}칸 함께 밀림)", pushed), "")
                footerLabel.Text = String.Format("  {0}{1} 차시이동: {2} → {3}{4}", 반셀, 과목셀, curSun, newSun, pushMsg)
                Return True
            Catch ex As Exception
                footerLabel.Text = "  차시이동 오류: " & ex.Message
                Return False
            Finally
                isSavingCell = False
            End Try
        End Function

        Private Function LoadJeondamCurriculum(grade As Integer, 과목코드 As String) As List(Of CurriculumRow)
            ' The key holds only grade and subject; hakki and tyear are read at first load. Empty
            ' results are cached too; a failed load is not cached, so it is fetched again.
            Dim cacheKey As String = grade & "-" & 과목코드
            ' Returns the cached list instance itself, so later calls for the same key share it.
            If curriculumCache.ContainsKey(cacheKey) Then Return curriculumCache(cacheKey)
            Dim rows As New List(Of CurriculumRow)()
            Try
                Dim json As String = EasyEduDb.Get교육과정2(grade, hakki, 과목코드, tyear)
                ' A parse failure leaves rows empty and uncached, so the next call fetches again.
                rows = WeeklyPlanService.ParseCurriculumJson(json, False)
                curriculumCache(cacheKey) = rows
            Catch
            End Try
            Return rows
        End Function

        Private Shared Function ParseSun(chasi As String) As Integer
            ' Examples: " 3 / 34 " gives 3, "/5" gives 0 because a slash at position 0 is not cut,
            ' and "abc" gives 0.
            If String.IsNullOrWhiteSpace(chasi) Then Return 0
            Dim t As String = chasi.Trim()
            Dim slash As Integer = t.IndexOf("/"c)
            If slash > 0 Then t = t.Substring(0, slash)
            Dim n As Integer = 0
            Integer.TryParse(t.Trim(), n)
            Return n
        End Function

        Private Sub ApplyCurriculumToCell(s As FarPoint.Win.Spread.SheetView, gridRow As Integer, sun As Integer, rows As List(Of CurriculumRow))
            Dim row As CurriculumRow = Nothing
            ' Looks for a row whose Sun equals sun. If none matches, it falls back to position
            ' sun−1. If neither exists, the cell is left unchanged.
            For Each r In rows
                If r.Sun = sun Then row = r : Exit For
            Next
            If row Is Nothing AndAlso sun >= 1 AndAlso sun <= rows.Count Then row = rows(sun - 1)
            If row Is Nothing Then Return

            ' The topic is preferred over the activity, and the unit name is prefixed with "_",
            ' matching the format LoadWeekData displays.
            Dim 단원명 As String = If(row.학습주제 <> "", row.학습주제, row.학습활동)
            Dim 학습내용 As String = ""
            If row.단원명 <> "" Then
                학습내용 = row.단원명
                If 단원명 <> "" Then 학습내용 &= "_" & 단원명
            ElseIf 단원명 <> "" Then
                학습내용 = 단원명
            End If

            s.Cells(gridRow, 6).Value = 학습내용
            ' Uses the row's own chasi text, otherwise "sun/count", e.g. "6/34".
            s.Cells(gridRow, 7).Value = If(Not String.IsNullOrWhiteSpace(row.차시), row.차시, sun & "/" & rows.Count)
            ' Empty page, material and related fields leave those cells as they were.
            If row.쪽수 <> "" Then s.Cells(gridRow, 5).Value = row.쪽수
            If row.준비물 <> "" Then s.Cells(gridRow, 9).Value = row.준비물
            If row.관련영역 <> "" Then s.Cells(gridRow, COL_RELATED).Value = row.관련영역
        End Sub

        Private Shared Sub ParseJeondamCell(raw As String, ByRef 과목 As String, ByRef 학반 As String)
            ' Examples: "과학(3-2)" gives 과학 and 3-2, "음악3-1" gives 음악 and 3-1, and "국어(보충)" is kept
            ' whole because the parentheses hold no hyphen.
            Dim t As String = If(raw, "").Trim()
            과목 = t
            학반 = ""
            If t = "" Then Return
            ' 행사("◆초등연구학교발대식...(2학년)" 등): 학반이 없으므로 전체를 과목으로 유지
            If t.EndsWith("학년)") OrElse t.EndsWith("학년") Then Return
            Dim p As Integer = t.IndexOf("("c)
            If p > 0 Then
                ' Only a hyphen after the first character of the inner text marks a class;
                ' otherwise the whole text stays as the subject.
                Dim inside As String = t.Substring(p + 1).TrimEnd(")"c)
                If inside.IndexOf("-"c) > 0 Then
                    과목 = t.Substring(0, p).Trim()
                    학반 = inside.Trim()
                End If
            Else
                Dim idx As Integer = -1
                For i As Integer = 0 To t.Length - 1
                    If Char.IsDigit(t(i)) Then idx = i : Exit For
                Next
                ' A digit at index 0 leaves idx 0, so text such as "3-1" is kept whole as the
                ' subject.
                If idx > 0 Then
                    Dim tail As String = t.Substring(idx)
                    If tail.IndexOf("-"c) > 0 Then
                        학반 = tail.Trim()
                        과목 = t.Substring(0, idx).Trim()
                    End If
                End If
            End If
        End Sub

        ' 그리드 아래 6행에 시수표(과목 행 + 시수 5행) 채우기
        Private Sub FillJeondamSisu(s As FarPoint.Win.Spread.SheetView)
            Try
                ' With 8 periods this is row 42, and the table needs rows 42–47 to exist.
                Dim gr As Integer = 2 + GetPeriodsPerDay() * 5   ' 첫 시수표 행
                If gr + 6 - 1 >= s.RowCount Then Return

                Dim src As List(Of String()) = BuildJeondamSisuExportRows()
                ' The last source row holds the totals, so at least one subject row plus the
                ' totals row is required.
                If src Is Nothing OrElse src.Count < 2 Then Return

                Dim subjColList As New List(Of String)()
                Dim h1 As New List(Of String)(), s2 As New List(Of String)(), s3 As New List(Of String)()
                Dim s4 As New List(Of String)(), s5 As New List(Of String)()
                For i As Integer = 0 To src.Count - 2
                    Dim r = src(i)
                    ' 과목열: 앞부분 + 공백 + 마지막 글자(과목 약자)의 전체 이름
                    Dim subjName As String
                    ' The label's last character is treated as a subject abbreviation and
                    ' expanded: a label "XY" becomes "X " followed by SubjFullName("Y").
                    If r(0).Length >= 2 Then
                        subjName = r(0).Substring(0, r(0).Length - 1) & " " & SubjFullName(r(0).Substring(r(0).Length - 1))
                    Else
                        subjName = r(0)
                    End If
                    subjColList.Add(subjName)
                    ' Val turns non-numeric text into 0 before SisuNum formats it.
                    h1.Add(SisuNum(CInt(Val(r(1)))))
                    s2.Add(SisuNum(CInt(Val(r(2)))))
                    s3.Add(SisuNum(CInt(Val(r(3)))))
                    s4.Add(SisuNum(CInt(Val(r(4)))))
                    ' The fifth value is shown as-is when positive, otherwise "-".
                    s5.Add(If(CInt(Val(r(5))) > 0, r(5), "-"))
                Next
                Dim tr As String() = src(src.Count - 1)

                ' 시수표 글자 크기 9.5
                Dim fSisu As New Font("굴림체", 9.5F)
                For rr As Integer = gr To gr + 6 - 1
                    If rr >= s.RowCount Then Exit For
                    s.Cells(rr, 4).Font = fSisu
                    s.Cells(rr, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
                    s.Cells(rr, 4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                Next

                ' Each of the six rows gets the per-subject list plus the matching totals value,
                ' with "합계" heading the subject-name row.
                s.Cells(gr + 0, 4).Value = BuildJeondamRow(subjColList, "합계")
                s.Cells(gr + 1, 4).Value = BuildJeondamRow(h1, tr(1))
                s.Cells(gr + 2, 4).Value = BuildJeondamRow(s2, tr(2))
                s.Cells(gr + 3, 4).Value = BuildJeondamRow(s3, tr(3))
                s.Cells(gr + 4, 4).Value = BuildJeondamRow(s4, tr(4))
                s.Cells(gr + 5, 4).Value = BuildJeondamRow(s5, If(CInt(Val(tr(5))) > 0, tr(5), "-"))
            Catch ex As Exception
                Debug.WriteLine("FillJeondamSisu 오류: " & ex.Message)
            End Try
        End Sub

    End Class
End Namespace

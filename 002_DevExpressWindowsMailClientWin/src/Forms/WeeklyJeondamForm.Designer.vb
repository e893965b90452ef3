Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.Edufine
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Namespace Forms
    Partial Public Class WeeklyJeondamForm
        Inherits EduXtraForm

        Private ReadOnly basePath As String

        Private Const COL_RELATED As Integer = 10  ' 관련영역
        Private Const COL_NOTE As Integer = 11
        Private Const TOTAL_COLS As Integer = 12   ' 요일, 학년-반, 이동(2칸), 과목, 쪽수, 학습내용, 차시, 개인준비물, 참고자료, 관련영역, 비고
        Private ReadOnly dayColors() As Color

        Friend WithEvents gradeSelectPanel As System.Windows.Forms.FlowLayoutPanel
        Friend WithEvents fpSpread1 As FpSpread

#Region "인쇄 설정 메서드"

        ''' <summary>
        ''' 선택 범위 또는 Active Cell의 셀들에 가로 정렬 적용
        ''' </summary>
        Private Sub SetActiveAlignment(align As CellHorizontalAlignment)
            Try
                Dim sh = fpSpread1.ActiveSheet
                Dim selRanges = sh.GetSelections()

                If selRanges IsNot Nothing AndAlso selRanges.Length > 0 Then
                    For Each rng As CellRange In selRanges
                        Dim r0 = Math.Max(0, rng.Row)
                        Dim r1 = If(rng.RowCount < 0, sh.RowCount - 1, rng.Row + rng.RowCount - 1)
                        Dim c0 = Math.Max(0, rng.Column)
                        Dim c1 = If(rng.ColumnCount < 0, sh.ColumnCount - 1, rng.Column + rng.ColumnCount - 1)

                        For r = r0 To Math.Min(r1, sh.RowCount - 1)
                            For c = c0 To Math.Min(c1, sh.ColumnCount - 1)
                                sh.Cells(r, c).HorizontalAlignment = align
                            Next
                        Next
                    Next
                Else
                    Dim ar = sh.ActiveRowIndex
                    Dim ac = sh.ActiveColumnIndex
                    If ar >= 0 AndAlso ac >= 0 Then
                        sh.Cells(ar, ac).HorizontalAlignment = align
                    End If
                End If
            Catch
            End Try
        End Sub

#End Region

#Region "우클릭 컨텍스트 메뉴 핸들러"

        Private Sub OnContextEduEdit(sender As Object, e As EventArgs)
            Try
                Dim form As New JeondamCurriculumForm()
                form.Show()
                Try
                    Dim sh = fpSpread1.ActiveSheet
                    Dim row = sh.ActiveRowIndex
                    Dim periodsPerDay = GetPeriodsPerDay()
                    Dim maxDataRow = 2 + periodsPerDay * 5 - 1
                    If row >= 2 AndAlso row <= maxDataRow Then
                        Dim subj = SafeGet(sh, row, 4)
                        Dim grade = SafeGet(sh, row, 1)
                        If subj <> "" AndAlso grade.Contains("-") Then
                            Dim parts = grade.Split("-"c)
                            Dim gr, bn As Integer
                            If Integer.TryParse(parts(0).Trim(), gr) AndAlso Integer.TryParse(parts(1).Trim(), bn) Then
                                form.SwitchToSemesterForDual(hakki, SubjAbbr(subj), gr, bn)
                            End If
                        End If
                    End If
                Catch ex As Exception
                    EduMsg.Show("교육과정편집 학기 전환 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End Try
            Catch ex As Exception
                Debug.WriteLine("전담 교육과정편집 열기 오류: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' 현재 주차를 HTML 파일로 저장
        ''' </summary>
        Private Sub OnContextHtmlExport(sender As Object, e As EventArgs)
            Try
                Dim exporter As New Modules.Weekly.WeeklyJeondamHwpExporter(basePath, selectedGrade, selectedBan, hakki, tyear, currentWeek, fpSpread1, GetPeriodsPerDay())
                exporter.SisuRows = BuildJeondamSisuExportRows()
                exporter.UseApproval = approvalOn
                exporter.Export(True, False, False)
                Dim path As String = exporter.LastHtmlPath
                If path <> "" AndAlso IO.File.Exists(path) Then
                    EduMsg.Show("HTML 파일로 저장했습니다.", "HTML로 저장", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    EduMsg.Show("HTML 저장에 실패했습니다.", "HTML로 저장", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Catch ex As Exception
                EduMsg.Show("HTML 저장 오류: " & ex.Message, "HTML로 저장", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' 현재 주차부터 마지막 주차까지 한글파일로 일괄 저장
        ''' </summary>
        Private Sub OnContextAllWeeksExport(sender As Object, e As EventArgs)
            Dim savedWeek = currentWeek
            Try
                Dim totalWeeks = maxWeek - savedWeek + 1
                If EduMsg.Show($"{savedWeek}주 ~ {maxWeek}주 전체를 한글파일로 일괄 변환합니다." & vbCrLf &
                               $"(총 {totalWeeks}개, 시간이 걸릴 수 있습니다)",
                               "전체 주 일괄 한글변환", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then Return

                Dim cnt = 0
                Dim failedWeeks As New List(Of String)()
                For w As Integer = savedWeek To maxWeek
                    currentWeek = w
                    LoadWeekData()
                    Try
                        Dim exporter As New Modules.Weekly.WeeklyJeondamHwpExporter(basePath, selectedGrade, selectedBan, hakki, tyear, currentWeek, fpSpread1, GetPeriodsPerDay())
                        exporter.SisuRows = BuildJeondamSisuExportRows()
                        exporter.UseApproval = approvalOn
                        exporter.Export(False, True, False)
                        cnt += 1
                    Catch exWeek As Exception
                        failedWeeks.Add($"{w}주: {exWeek.Message}")
                    End Try
                Next
                If failedWeeks.Count > 0 Then
                    EduMsg.Show($"일괄 변환 완료: {cnt}개 주차" & vbCrLf & $"실패 {failedWeeks.Count}개 주차:" & vbCrLf & String.Join(vbCrLf, failedWeeks) & vbCrLf & "한글출력자료 폴더를 확인하세요.", "전체 주 일괄 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    EduMsg.Show($"일괄 변환 완료: {cnt}개 주차" & vbCrLf & "한글출력자료 폴더를 확인하세요.", "전체 주 일괄 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As Exception
                EduMsg.Show("일괄 변환 오류: " & ex.Message, "전체 주 일괄 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                currentWeek = savedWeek
                Try
                    LoadWeekData()
                Catch
                End Try
            End Try
        End Sub

        Private Sub OnContextBackup(sender As Object, e As EventArgs)
            Try
                Dim backupPath = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.BackupDatabase()
                If backupPath <> "" Then
                    EduMsg.Show("자료를 백업했습니다.", "자료 백업", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    EduMsg.Show("백업에 실패했습니다.", "자료 백업", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Catch ex As Exception
                EduMsg.Show("백업 오류: " & ex.Message, "자료 백업", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

#End Region

#Region "학년-반 선택 패널"

        Private Sub CreateGradeClassSelector()
            gradeSelectPanel.Controls.Clear()
            gradeClassButtons.Clear()

            Dim hasJeondam As New HashSet(Of String)()

            Try
                ' 1) 먼저 로컬 교과전담 반 정보 확인
                Dim classes = EasyEduDb.GetJeondamTeacherClasses(jeondamTeacherName, hakki, tyear)
                If classes IsNot Nothing Then
                    For Each cls In classes
                        hasJeondam.Add($"{cls(0)}-{cls(1)}")
                    Next
                End If

                ' 2) 서버 TukPlan에서 담당 반 조회
                Try
                    If EduApiClient.UseServerApi() Then
                        Dim tid = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamRoster.ResolveTeacherId(jeondamTeacherName, tyear)
                        If tid <> "" Then
                            Dim sem As String = If(hakki.Contains("2"), "2학기", "1학기")
                            Dim rows = EduApiClient.TukPlanLoad(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""), tyear, sem, tid)
                            If rows IsNot Nothing AndAlso rows.Count > 0 Then
                                Dim tukGrades As New HashSet(Of String)
                                mySubjects.Clear()
                                For Each r In rows
                                    Dim gr = FirstIntOf(If(r.ContainsKey("grade"), r("grade"), ""))
                                    Dim bn = FirstIntOf(If(r.ContainsKey("cls"), r("cls"), ""))
                                    If gr >= 1 AndAlso gr <= 6 AndAlso bn >= 1 Then tukGrades.Add($"{gr}-{bn}")
                                    Dim sub2 = (If(r.ContainsKey("subject"), r("subject"), "")).Trim()
                                    If sub2 <> "" Then mySubjects.Add(SubjAbbr(sub2))
                                Next
                                If tukGrades.Count > 0 Then
                                    hasJeondam = tukGrades
                                End If
                            End If
                        End If
                    End If
                Catch
                End Try
            Catch
            End Try

            Dim isJeondamFiltered = hasJeondam.Count > 0

            For g = 1 To 6
                ' 학년에 관련 반이 하나도 없으면 스킵
                If isJeondamFiltered Then
                    Dim hasAny = False
                    For b = 1 To 9
                        If hasJeondam.Contains($"{g}-{b}") Then
                            hasAny = True
                            Exit For
                        End If
                    Next
                    If Not hasAny Then Continue For
                End If

                Dim gradeLbl As New System.Windows.Forms.Label()
                gradeLbl.Text = $"{g}학년"
                gradeLbl.Font = New Font("맑은 고딕", 9, FontStyle.Bold)
                gradeLbl.ForeColor = Color.FromArgb(30, 90, 160)
                gradeLbl.Size = New Size(60, 36)
                gradeLbl.TextAlign = ContentAlignment.MiddleCenter
                gradeLbl.Margin = New Padding(If(g > 1, 12, 6), 0, 2, 0)
                gradeSelectPanel.Controls.Add(gradeLbl)

                Dim banCount = If(isJeondamFiltered, 9, 5)
                For b = 1 To banCount
                    ' 전담 필터 시 해당 반에 전담 수업이 없으면 스킵
                    If isJeondamFiltered AndAlso Not hasJeondam.Contains($"{g}-{b}") Then
                        Continue For
                    End If

                    Dim tag = $"{g}-{b}"
                    Dim btn As New System.Windows.Forms.Button()
                    btn.Text = tag
                    btn.Tag = tag
                    btn.TextAlign = ContentAlignment.MiddleCenter
                    btn.FlatStyle = System.Windows.Forms.FlatStyle.Flat
                    btn.FlatAppearance.BorderColor = Color.FromArgb(200, 210, 225)
                    btn.FlatAppearance.BorderSize = 1
                    btn.Font = New Font("맑은 고딕", 9, FontStyle.Bold)
                    btn.Size = New Size(54, 30)
                    btn.Margin = New Padding(2, 3, 2, 3)
                    btn.BackColor = Color.FromArgb(252, 253, 255)
                    btn.ForeColor = Color.FromArgb(60, 80, 110)
                    btn.Cursor = System.Windows.Forms.Cursors.Hand
                    AddHandler btn.Click, AddressOf OnGradeClassClick
                    AddHandler btn.MouseEnter, Sub(s, ev)
                                                   Dim b2 = DirectCast(s, System.Windows.Forms.Button)
                                                   If b2.Tag.ToString() <> selectedGradeClass Then b2.BackColor = Color.FromArgb(230, 240, 255)
                                               End Sub
                    AddHandler btn.MouseLeave, Sub(s, ev)
                                                   Dim b2 = DirectCast(s, System.Windows.Forms.Button)
                                                   If b2.Tag.ToString() <> selectedGradeClass Then b2.BackColor = Color.White
                                               End Sub
                    gradeSelectPanel.Controls.Add(btn)
                    gradeClassButtons.Add(btn)

                    ' 내 연간계획이 있는 반을 우선 선택
                    If isJeondamFiltered AndAlso selectedGradeClass <> "" AndAlso Not _pickedSavedClass Then
                        If HasMyYearPlan(g, b) Then
                            selectedGradeClass = ""
                            _pickedSavedClass = True
                        End If
                    End If

                    If isJeondamFiltered AndAlso selectedGradeClass = "" Then
                        selectedGradeClass = tag
                        selectedGrade = g
                        selectedBan = b
                        btn.BackColor = clrAccent
                        btn.ForeColor = Color.White
                        btn.FlatAppearance.BorderColor = clrAccent
                        btn.FlatAppearance.BorderSize = 2
                    End If
                Next

                If g < 6 Then
                    Dim sep As New System.Windows.Forms.Label()
                    sep.Text = ""
                    sep.Size = New Size(1, 28)
                    sep.BackColor = Color.FromArgb(200, 200, 210)
                    sep.Margin = New Padding(4, 3, 4, 3)
                    gradeSelectPanel.Controls.Add(sep)
                End If
            Next
        End Sub

        Private Sub OnGradeClassClick(sender As Object, e As EventArgs)
            Dim btn = DirectCast(sender, System.Windows.Forms.Button)
            For Each b In gradeClassButtons
                b.BackColor = Color.White
                b.ForeColor = Color.FromArgb(60, 60, 70)
                b.FlatAppearance.BorderColor = Color.FromArgb(180, 180, 190)
                b.FlatAppearance.BorderSize = 1
            Next
            btn.BackColor = clrAccent
            btn.ForeColor = Color.White
            btn.FlatAppearance.BorderColor = clrAccent
            btn.FlatAppearance.BorderSize = 2
            selectedGradeClass = btn.Tag.ToString()

            ' 하이라이트 대상 학년-반 설정
            Dim tagParts = selectedGradeClass.Split("-"c)
            If tagParts.Length = 2 Then
                Integer.TryParse(tagParts(0), highlightGrade)
                Integer.TryParse(tagParts(1), highlightBan)
            End If

            HighlightSelectedClassRows(fpSpread1.ActiveSheet)
            UpdateDisplay()
        End Sub

#End Region

#Region "전담 그리드 빌드"

        Private Sub BuildGrid()

            If fpSpread1.Sheets.Count = 0 Then
                fpSpread1.Sheets.Add(New SheetView())
            End If

            Dim sh = fpSpread1.ActiveSheet
            Dim periodsPerDay = GetPeriodsPerDay()
            Dim totalPeriods = periodsPerDay * 5
            Dim totalDataRows = 2 + totalPeriods
            Dim totalRows = totalDataRows + 6
            sh.RowCount = totalRows
            sh.ColumnCount = TOTAL_COLS

            sh.FrozenRowCount = 2
            sh.FrozenColumnCount = 2

            sh.Columns(0).Width = 44
            sh.Columns(1).Width = 58
            sh.Columns(2).Width = 37
            sh.Columns(3).Width = 37
            sh.Columns(4).Width = 76
            sh.Columns(5).Width = 96
            sh.Columns(6).Width = 230
            sh.Columns(7).Width = 46
            sh.Columns(8).Width = 104
            sh.Columns(9).Width = 112
            sh.Columns(COL_RELATED).Width = 112
            sh.Columns(COL_NOTE).Width = 60

            Dim headerTexts() As String = {"요 일", "학년-반", "1차시이동", "1차시이동", "과 목",
                                           "쪽 수", "학 습 내 용", "차시", "개인준비물", "참고자료",
                                           "관련영역", "비 고"}
            For c = 0 To COL_NOTE
                sh.Cells(0, c).Value = headerTexts(c)
                sh.Cells(0, c).Font = fontHeader
                sh.Cells(0, c).BackColor = clrAccent
                sh.Cells(0, c).ForeColor = Color.White
                sh.Cells(0, c).HorizontalAlignment = CellHorizontalAlignment.Center
                sh.Cells(0, c).VerticalAlignment = CellVerticalAlignment.Center
                sh.Cells(0, c).Locked = True
            Next
            sh.AddSpanCell(0, 2, 1, 2)
            Dim singleCols() As Integer = {0, 1, 4, 5, 6, 7, 8, COL_NOTE}
            For Each colIdx In singleCols
                sh.AddSpanCell(0, colIdx, 2, 1)
            Next

            Dim fontSmall As New Font("맑은 고딕", 8)
            For c = 2 To 3
                sh.Cells(1, c).Value = If(c = 2, "←", "→")
                sh.Cells(1, c).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
                sh.Cells(1, c).BackColor = clrAccent
                sh.Cells(1, c).ForeColor = Color.White
                sh.Cells(1, c).HorizontalAlignment = CellHorizontalAlignment.Center
                sh.Cells(1, c).VerticalAlignment = CellVerticalAlignment.Center
                sh.Cells(1, c).Locked = True
            Next
            Dim row1Labels = New Object()() {
                New Object() {9, "(인쇄안됨)"},
                New Object() {COL_RELATED, "(주안에포함)"}
                }
            For Each lbl In row1Labels
                Dim c = CInt(lbl(0))
                sh.Cells(1, c).Value = lbl(1).ToString()
                sh.Cells(1, c).Font = fontSmall
                sh.Cells(1, c).BackColor = clrAccent
                sh.Cells(1, c).ForeColor = Color.FromArgb(220, 230, 255)
                sh.Cells(1, c).HorizontalAlignment = CellHorizontalAlignment.Center
                sh.Cells(1, c).Locked = True
            Next

            sh.Rows(0).Height = 34
            sh.Rows(1).Height = 22

            Dim dataRow = 2
            For d = 0 To 4
                Dim dayColor = dayColors(d)
                For p = 1 To periodsPerDay
                    If p = 1 Then
                        sh.AddSpanCell(dataRow, 0, periodsPerDay, 1)
                        sh.Cells(dataRow, 0).Value = dayNames(d)
                        sh.Cells(dataRow, 0).Font = fontDay
                        sh.Cells(dataRow, 0).HorizontalAlignment = CellHorizontalAlignment.Center
                        sh.Cells(dataRow, 0).VerticalAlignment = CellVerticalAlignment.Center
                        sh.Cells(dataRow, 0).BackColor = dayColor
                        sh.Cells(dataRow, 0).Locked = True
                        Select Case d
                            Case 0 : sh.Cells(dataRow, 0).ForeColor = Color.FromArgb(30, 100, 180)
                            Case 1 : sh.Cells(dataRow, 0).ForeColor = Color.FromArgb(180, 100, 30)
                            Case 2 : sh.Cells(dataRow, 0).ForeColor = Color.FromArgb(30, 140, 60)
                            Case 3 : sh.Cells(dataRow, 0).ForeColor = Color.FromArgb(120, 60, 160)
                            Case 4 : sh.Cells(dataRow, 0).ForeColor = Color.FromArgb(180, 50, 50)
                        End Select
                    End If

                    sh.Cells(dataRow, 1).HorizontalAlignment = CellHorizontalAlignment.Center
                    sh.Cells(dataRow, 1).VerticalAlignment = CellVerticalAlignment.Center
                    sh.Cells(dataRow, 1).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
                    sh.Cells(dataRow, 1).BackColor = dayColor
                    For c = 2 To 3
                        Dim btnCt As New FarPoint.Win.Spread.CellType.ButtonCellType()
                        btnCt.Text = If(c = 2, "←", "→")
                        btnCt.ButtonColor = Color.FromArgb(238, 243, 250)
                        btnCt.TextColor = Color.FromArgb(45, 90, 160)
                        sh.Cells(dataRow, c).CellType = btnCt
                        sh.Cells(dataRow, c).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                        sh.Cells(dataRow, c).HorizontalAlignment = CellHorizontalAlignment.Center
                        sh.Cells(dataRow, c).VerticalAlignment = CellVerticalAlignment.Center
                    Next

                    sh.Cells(dataRow, 4).Locked = True

                    Dim ctWrap As New FarPoint.Win.Spread.CellType.TextCellType()
                    ctWrap.Multiline = True
                    ctWrap.WordWrap = True
                    sh.Cells(dataRow, 6).CellType = ctWrap
                    sh.Cells(dataRow, 6).VerticalAlignment = CellVerticalAlignment.Center

                    sh.Cells(dataRow, 4).HorizontalAlignment = CellHorizontalAlignment.Center
                    For c = 4 To COL_NOTE
                        sh.Cells(dataRow, c).Font = fontData
                        sh.Cells(dataRow, c).VerticalAlignment = CellVerticalAlignment.Center
                    Next

                    sh.Rows(dataRow).Height = DataRowHeight()

                    Dim rowBg As Color
                    If p Mod 2 = 0 Then
                        rowBg = Color.FromArgb(Math.Max(0, dayColor.R - 8), Math.Max(0, dayColor.G - 8), Math.Max(0, dayColor.B - 8))
                    Else
                        rowBg = dayColor
                    End If
                    For c = 4 To COL_NOTE
                        sh.Cells(dataRow, c).BackColor = rowBg
                    Next

                    Dim thinStd As New FarPoint.Win.ComplexBorderSide(Color.FromArgb(205, 212, 222), 1)
                    Dim thickSep As New FarPoint.Win.ComplexBorderSide(Color.FromArgb(170, 178, 190), 2)
                    For c = 0 To COL_NOTE
                        If p = 1 AndAlso d > 0 Then
                            sh.Cells(dataRow, c).Border = New FarPoint.Win.ComplexBorder(thinStd, thickSep, thinStd, thinStd)
                        Else
                            sh.Cells(dataRow, c).Border = New FarPoint.Win.ComplexBorder(thinStd, thinStd, thinStd, thinStd)
                        End If
                    Next

                    dataRow += 1
                Next
            Next

            sh.GrayAreaBackColor = clrGridGray
            sh.ColumnHeader.Visible = False
            sh.RowHeader.Visible = False

            sh.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, Color.FromArgb(190, 205, 220))
            sh.VerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, Color.FromArgb(190, 205, 220))
            sh.DefaultStyle.Font = fontData

            SetupJeondamFooter(sh, 2 + totalPeriods)

            sh.Protect = True
            FitGridWidth()
        End Sub

#End Region

    End Class
End Namespace

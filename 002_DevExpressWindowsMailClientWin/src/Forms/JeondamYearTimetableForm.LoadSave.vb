Option Strict Off

Imports System
Imports System.IO
Imports System.ComponentModel
Imports System.Data.SQLite
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Namespace Forms
    Partial Public Class JeondamYearTimetableForm
        Inherits EduXtraForm

        ' ═══════════════════════════════════════════════════════════════
        ' JeondamYearTimetableForm.vb  (전담 연간시간표)
        ' 열  : 배치(주/기간/횟수) + 월~토 × 10교시 + 비고
        ' ═══════════════════════════════════════════════════════════════

#Region "멤버변수"

        ' 학기별 기준 주당시수 (LoadData 시 저장, 검증용)
        ' 편집 허용 여부 (학기에 따라 리본저장 제어)
        ' 되살리기 잔상 방지 — 1회 렌더 후 해제
        ' ★ 특활 빈칸 컴팩트 보기 (빈칸 숨기기)

#End Region

#Region "데이터 로드"

        ''' <summary>
        ''' Order matters: open or build the grid, clear the data area, fill the dates, then load DB
        ''' events, so events are the only content. isLoading stays True until the Finally block,
        ''' even when loading fails.
        ''' </summary>
        Private Sub LoadData()
            되살리기비우기()
            isLoading = True
            Me.Cursor = Cursors.WaitCursor
            Dim loadSuccess As Boolean = False

            Try
                Dim basePath As String = IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료")
                Dim jeondamFp As String = Path.Combine(basePath, "전담연간시간표.ss9")
                Dim originFp As String = Path.Combine(basePath, "연간시간표.ss9")

                ' 전담 전용 템플릿이 있으면 열고, 없으면 원본 열어서 전담용으로 변환
                Dim jeondamOpened As Boolean = False
                If File.Exists(jeondamFp) Then
                    Try
                        SpreadView.Open(jeondamFp)
                        jeondamOpened = True
                    Catch
                        ' 로드 실패 — 원본으로 fallback
                    End Try
                End If

                If Not jeondamOpened AndAlso File.Exists(originFp) Then
                    Try
                        SpreadView.Open(originFp)
                        jeondamOpened = True
                        ' ★ 원본 .ss9 열었을 때 데이터 영역 값/태그 초기화
                        Dim sw As SheetView = SpreadView.ActiveSheet
                        If sw IsNot Nothing Then
                            ' Rows 0–1 are the two header rows, so clearing starts at row 2.
                            ' Math.Min keeps a sheet narrower than COL_BIGO from indexing past its
                            ' last column.
                            For r As Integer = 2 To sw.RowCount - 1
                                For c As Integer = 0 To Math.Min(COL_BIGO, sw.ColumnCount - 1)
                                    sw.Cells(r, c).Value = Nothing
                                    sw.Cells(r, c).Tag = Nothing
                                Next
                            Next
                        End If
                        ' 전담용 템플릿으로 저장
                        Try
                            ' Saves the cleared copy as the jeondam template so the next load
                            ' takes the first branch. If the save fails, the next load converts
                            ' the original again.
                            SpreadView.Save(jeondamFp, False)
                        Catch
                            ' 저장 실패해도 계속 진행
                        End Try
                    Catch
                        ' 로드 실패 — 빈 그리드로 fallback
                    End Try
                End If

                ' 2. 프로그램으로 빈 양식 생성 (파일 열기 모두 실패 또는 파일 없을 때)
                If Not jeondamOpened Then
                    BuildGridProgrammatically()
                End If

                ApplyColumnWidths()

                ' 3. 고정 행/열 + 데이터 영역 초기화
                If SpreadView.Sheets.Count > 0 AndAlso SpreadView.ActiveSheet IsNot Nothing Then
                    Dim sv As SheetView = SpreadView.ActiveSheet
                    ' Freeze 설정 — 첫 두 줄 + 앞 8열 고정
                    sv.FrozenRowCount = 2
                    sv.FrozenColumnCount = 8
                    ' ★ 데이터 영역 초기화 — 사전입력 등 잔재 제거
                    For r As Integer = 2 To sv.RowCount - 1
                        For c As Integer = 0 To Math.Min(COL_BIGO, sv.ColumnCount - 1)
                            sv.Cells(r, c).Value = Nothing
                            sv.Cells(r, c).Tag = Nothing
                            sv.Cells(r, c).Locked = False
                        Next
                    Next
                End If

                ' 4. DB 초기화 + 이벤트 로드
                If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(GetBasePath())

                ' ★ 전체 행 표시 — 빈 행 숨김 로직 없음
                If SpreadView.Sheets.Count > 0 AndAlso SpreadView.ActiveSheet IsNot Nothing Then
                    Dim svAll As SheetView = SpreadView.ActiveSheet
                    For r As Integer = 2 To svAll.RowCount - 1
                        svAll.Rows(r).Visible = True
                        ' 행 높이 최소 보장
                        If svAll.Rows(r).Height < 10 Then svAll.Rows(r).Height = 30
                    Next
                    ' ★ 모든 행의 날짜 열 자동 채움
                    PopulateWeeklyDates(svAll)
                End If

                ' ★ 교시별 매핑 빌드 (월~토 전 교시)
                BuildPeriodDayToGradeMap()

                LoadEventsFromDb()

                ' ★ 비교과 셀 배경색
                Try : Apply비교과Cells(SpreadView.ActiveSheet) : Catch : End Try
                ' ★ 학기 범위 밖 날짜 → 방학중 표시
                MarkOutOfSemesterDaysAsVacation()
                ' ★ 전체 정렬
                Try : RunFullSort(False, True) : Catch : End Try

                UpdateInfoLabel()
                UpdateFooter()
                UpdateHoursSummary()

                ApplyCellStyles()
                ' 연간 보기가 아닐 때 학기 필터 적용 (비해당 학기 배경색 변경)
                If hakki <> "연간" Then
                    ApplySemesterFilter()
                End If
                ' Cleared here for the load itself. It is cleared again below because the later
                ' steps run after isLoading is already False.
                isDirty = False
            Catch ex As Exception
                EduMsg.Show("데이터 로드 오류: " & ex.Message & vbCrLf & ex.StackTrace, "오류",
                          MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Finally
                Me.Cursor = Cursors.Default
                isLoading = False
            End Try

            ' ★ 열/행 헤더 숨기기 — 매번 강제 설정
            If SpreadView.Sheets.Count > 0 AndAlso SpreadView.ActiveSheet IsNot Nothing Then
                ' Placed after the Try block so the headers are hidden even when loading failed.
                SpreadView.ActiveSheet.ColumnHeaderVisible = False
                SpreadView.ActiveSheet.RowHeaderVisible = False
            End If
            ' 주당시수 요약 갱신
            Try : ApplyWeeklyColumnVisibility() : UpdateWeeklyHours() : Catch : End Try
            ' 드래그 선택 정책
            Try
                SpreadView.ActiveSheet.SelectionPolicy = SelectionPolicy.MultiRange
                SpreadView.ActiveSheet.SelectionUnit = SelectionUnit.Cell
            Catch
                ' 시트 정책 변경 실패 시 무시
            End Try
            ' ★ FpSpread 내장 드래그 드롭 비활성화
            Try
                SpreadView.AllowDragDrop = False
            Catch
                ' 속성 미지원 버전은 무시
            End Try
            ' ★ 한번에전체보기 설정 복원 — 교시 칸수 (6~10, 기본 8)
            Try
                Dim savedMax As Integer = 0
                ' On a failed parse savedMax stays 0. Any value outside 6–10 leaves _maxPeriods
                ' unchanged.
                Integer.TryParse(EasyEduDb.GetSetting("MaxPeriods", "8"), savedMax)
                If savedMax >= 6 AndAlso savedMax <= 10 Then _maxPeriods = savedMax
                cboMaxPeriod.SelectedItem = _maxPeriods.ToString()
            Catch
                ' DB 읽기 실패 시 기본값 사용
            End Try

            ' ★ 특활 빈칸 컴팩트 보기 — 레지스트리 읽기
            Try
                ' The flag is raised while the checkbox is set from the stored value, so the
                ' change can be told apart from a user click.
                _suppressCompactEvent = True
                chkCompact.Checked = (ReadCompactRegistry() = "1")
                _compactView = chkCompact.Checked
                _suppressCompactEvent = False
            Catch
            End Try
            ' Runs even if reading the stored value failed, using the current _compactView.
            ApplyCompactView()

            ' ★ 기준값 스냅샷 — LoadData 완료 직후 설정
            Try
                ' The snapshot is taken only after every load step. It is copied into new
                ' dictionaries, so later changes to h1/h2 do not move the baseline. On failure the
                ' previous baselines remain.
                Dim h1 As New Dictionary(Of String, Integer)
                Dim h2 As New Dictionary(Of String, Integer)
                CalcSubjectHoursBySemester(h1, h2)
                baselineHours1 = New Dictionary(Of String, Integer)(h1)
                baselineHours2 = New Dictionary(Of String, Integer)(h2)
            Catch : End Try

            ' Any change flagged by the settings restore above is not counted as an edit.
            isDirty = False  ' 초기 로드 완료

            ' ★ 격리 샌드박스 자동 실행 — 로드 후 (격리 창에서 시작 시에만)
            ' 화면이 다 그려진 뒤로 미루어(타이머) 실행
            Try
                If Environment.GetEnvironmentVariable("EASYEDU_JEONDAM_SAFE") = "1" Then
                    ' Each of these timers stops itself on its first tick, so its action runs once
                    ' after the screen has been drawn.
                    Dim t = New Timer With {.Interval = 3000}
                    AddHandler t.Tick, Sub()
                                           t.Stop()
                                           OpenSafeSandbox()
                                       End Sub
                    t.Start()
                End If
            Catch
            End Try
            ' ★ 사용자 데이터 자동 복원 — 재시작 시 같은 학기/학년/반 자동 진입
            ' 화면이 다 그려진 뒤로 지연(행 소실 방지).
            Try
                ' No new restore is scheduled while a restored view is still active.
                If Environment.GetEnvironmentVariable("EASYEDU_RESTOREVIEW") = "1" AndAlso Not restoreViewActive Then
                    Dim rt = New Timer With {.Interval = 2500}
                    AddHandler rt.Tick, Sub()
                                            rt.Stop()
                                            TryRestoreSavedView()
                                        End Sub
                    rt.Start()
                End If
            Catch
            End Try
            ' ★ 스크롤 맨 아래
            Try
                If Environment.GetEnvironmentVariable("EASYEDU_SCROLLBOTTOM") = "1" Then
                    Dim st = New Timer With {.Interval = 2000}
                    AddHandler st.Tick, Sub()
                                            If SpreadView.ActiveSheet IsNot Nothing Then
                                                Dim rc = SpreadView.ActiveSheet.RowCount - 1
                                                ' Shows roughly the last 23 rows; with 62 rows, rc =
                                                ' 61 and TopRow = 39.
                                                SpreadView.ActiveSheet.TopRow = (rc - 22)
                                            End If
                                            st.Stop()
                                        End Sub
                    st.Start()
                End If
            Catch
            End Try
        End Sub

        ''' <summary>템플릿 대신 프로그램으로 전담 연간시간표 양식을 구성</summary>
        Private Sub LoadTemplate(bp As String)
            ' bp is not used; the form is always built in code.
            BuildGridProgrammatically()
        End Sub

        ''' <summary>
        ''' 전담 그리드 초기화 — 전 교시(10) 프로그래밍 구성.
        ''' </summary>
        Private Sub ConvertToJeondamSs9(s As SheetView)
            If s Is Nothing Then Return
            ' ★ 열/행 수 확장 — 10교시 레이아웃 수용
            If s.RowCount < 62 Then s.RowCount = 62   ' 2(row0,1 headers) + 60일
            If s.ColumnCount < 100 Then s.ColumnCount = 100  ' 98(bigo) + 여유 2

            ' ★ Freeze 2행 + 8열
            s.FrozenRowCount = 2
            s.FrozenColumnCount = 8

            ' 고정열(주/기간/횟수) 폭 — col0=주(34), col1=기간(100), col2=횟수(34)
            s.Columns(0).Width = 34
            s.Columns(1).Width = 100
            s.Columns(2).Width = 34

            ' ★ col 3~7: 사용하지 않음 → 폭 0 / 숨김
            For c = 3 To 7
                s.Columns(c).Width = 0
                s.Columns(c).Visible = False
            Next

            ' 교시 열 폭 55 + 줄바꿈
            Dim wrapCt As New TextCellType()
            wrapCt.WordWrap = True
            ' 60 columns = 6 days × 10 periods. The day blocks in dayCols are assumed to fall
            ' inside 8–67.
            For c = 8 To 67
                s.Columns(c).Width = 55
                s.Columns(c).CellType = wrapCt
            Next

            ' 비고 열 폭
            s.Columns(COL_BIGO).Width = 60

            ' ── 행 높이 (0=요일 헤더, 1=교시번호, 2~=데이터) ──
            s.Rows(0).Height = 28
            s.Rows(1).Height = 22
            For r = 2 To s.RowCount - 1
                s.Rows(r).Height = 42
            Next

            ' 헤더 글꼴/색
            Dim hdrFont As New Font("맑은 고딕", 10, FontStyle.Bold)
            Dim periodFont As New Font("맑은 고딕", 8.5)
            Dim hdrBg As Color = EasyEduColors.GridHeaderSkyBg
            Dim hdrFg As Color = EasyEduColors.GridHeaderSkyFg

            ' row 0 — 주/기간/횟수 헤더
            s.Cells(0, 0).Value = "주"
            s.Cells(0, 1).Value = "기 간"
            s.Cells(0, 2).Value = "횟수"
            For c = 0 To 7
                s.Cells(0, c).Font = hdrFont
                s.Cells(0, c).BackColor = hdrBg
                s.Cells(0, c).ForeColor = hdrFg
                s.Cells(0, c).HorizontalAlignment = CellHorizontalAlignment.Center
                s.Cells(0, c).VerticalAlignment = CellVerticalAlignment.Center
                s.Cells(1, c).BackColor = hdrBg   ' ★ Row1 배경 통일
                s.Cells(1, c).ForeColor = hdrFg
            Next
            ' ★ 요일명 — 10교시씩 병합
            For idx As Integer = 0 To 5
                Try
                    ' Removes any existing span first, for example one from an opened template, so
                    ' the new span does not overlap it. A failed removal is ignored.
                    s.RemoveSpanCell(0, dayCols(idx))
                Catch
                End Try
                ' One row by ten columns: the day name sits over its ten period columns.
                s.AddSpanCell(0, dayCols(idx), 1, 10)
                s.Cells(0, dayCols(idx)).Value = dayNames6(idx)
                s.Cells(0, dayCols(idx)).Font = hdrFont
                s.Cells(0, dayCols(idx)).BackColor = hdrBg
                s.Cells(0, dayCols(idx)).ForeColor = hdrFg
                s.Cells(0, dayCols(idx)).HorizontalAlignment = CellHorizontalAlignment.Center
            Next

            '   row 0: 비고 헤더
            s.Cells(0, COL_BIGO).Value = "비 고"
            s.Cells(0, COL_BIGO).Font = hdrFont
            s.Cells(0, COL_BIGO).BackColor = hdrBg
            s.Cells(0, COL_BIGO).ForeColor = hdrFg

            ' Row 1: 교시번호("1"~"10" 문자열로 저장)
            s.Cells(1, 0).Value = ""
            s.Cells(1, 1).Value = ""
            s.Cells(1, 2).Value = ""
            For idx As Integer = 0 To 5
                For p As Integer = 0 To 9
                    ' Period numbers are stored as the strings "1"–"10", not numbers.
                    s.Cells(1, dayCols(idx) + p).Value = (p + 1).ToString()
                    s.Cells(1, dayCols(idx) + p).Font = periodFont
                    s.Cells(1, dayCols(idx) + p).BackColor = hdrBg
                    s.Cells(1, dayCols(idx) + p).ForeColor = hdrFg
                    s.Cells(1, dayCols(idx) + p).HorizontalAlignment = CellHorizontalAlignment.Center
                Next
            Next
            s.Cells(1, COL_BIGO).Value = ""
            s.Cells(1, COL_BIGO).BackColor = hdrBg

            ' 배경색, 기본 텍스트 색상 — 데이터 영역
            Dim dataFont As New Font("맑은 고딕", 9)
            For r = 2 To s.RowCount - 1
                For c = 0 To Math.Min(COL_BIGO, s.ColumnCount - 1)
                    s.Cells(r, c).Value = Nothing
                    s.Cells(r, c).Tag = Nothing
                    s.Cells(r, c).Locked = False
                    s.Cells(r, c).Font = dataFont
                    s.Cells(r, c).ForeColor = EasyEduColors.CellText
                    s.Cells(r, c).HorizontalAlignment = CellHorizontalAlignment.Center
                    s.Cells(r, c).VerticalAlignment = CellVerticalAlignment.Center
                Next
                ' 주(col 0)/횟수(col 2)는 회색, 기간(col 1)은 흰색
                s.Cells(r, 0).BackColor = EasyEduColors.GridLabelBg
                s.Cells(r, 0).ForeColor = EasyEduColors.LabelText
                s.Cells(r, 1).BackColor = Color.White
                s.Cells(r, 2).BackColor = EasyEduColors.GridLabelBg
                s.Cells(r, 2).ForeColor = EasyEduColors.LabelText
            Next

            ' ★ 그리드 바깥 빈 공간
            s.GrayAreaBackColor = EasyEduColors.GridGrayArea

            ' 테두리 — 기본 1pt 선 + 요일 시작 열 2pt 굵은선
            Dim lb As New LineBorder(EasyEduColors.GridLine, 1)
            s.DefaultStyle.Border = lb
            Dim kb As New LineBorder(Color.FromArgb(160, 180, 200), 2)
            For idx As Integer = 0 To 5
                For r = 0 To s.RowCount - 1
                    Try
                        ' Replaces the cell's whole border with only a 2pt left side. It runs for
                        ' every row, headers included, marking where each day starts.
                        s.Cells(r, dayCols(idx)).Border = New ComplexBorder(
                        New ComplexBorderSide(Color.FromArgb(160, 180, 200), 2), Nothing, Nothing, Nothing)  ' ★ 왼쪽 굵은선
                    Catch : End Try
                Next
            Next

            ' 행 헤더 숨기기
            s.RowHeaderVisible = False
        End Sub

#End Region

#Region "미저장 / 저장 구현"

        ''' <summary>
        ''' When editing is not allowed, this always reports nothing unsaved, so no save prompt
        ''' appears.
        ''' </summary>
        Public Overrides Function 미저장있음() As Boolean
            ' ★ 편집 허용된 학기에서 변경사항 있을 때만 리본저장 활성화
            Return isDirty AndAlso editAllowed
        End Function

        Public Overrides Function 지금저장() As Boolean
            ' A read-only semester counts as saved successfully.
            If Not editAllowed Then Return True
            Try
                SaveData()
            Catch
                Return False
            End Try
            ' SaveData catches its own errors and shows them, so success is judged by isDirty.
            ' Errors from ValidateBeforeSave are not caught there and reach the Catch above.
            Return Not isDirty
        End Function

        Public Overrides Function 저장이름() As String
            Return "전담 연간시간표"
        End Function

#End Region

#Region "저장"

        Private Sub SaveData()
            If Not editAllowed Then Return
            ValidateBeforeSave()
            Me.Cursor = Cursors.WaitCursor
            Try
                SaveToDb()
                ' Cleared right after the DB write, so failures in the history or footer steps
                ' below do not mark the data unsaved.
                isDirty = False  ' 저장 성공

                ' ★ 편성 시수 합계
                Dim subH = CalcSubjectHours()
                ' Total is the sum over subjects; for example, 3 + 2 hours gives 5.
                Dim totalHour As Integer = subH.Values.Sum()
                Try : WriteSaveHistory(totalHour) : Catch : End Try

                Try
                    저장이력.기록(이력구분(), $"{hakki} · {selectedGrade}학년 {selectedBan}반 · 편성 {totalHour}시간")
                Catch
                End Try

                footerLabel.Text = $"  저장 완료  |  {DateTime.Now.ToString("HH:mm:ss")}  |  {selectedGrade}학년 {selectedBan}반 {hakki}  |  총 편성시수: {totalHour}"

                ' ★ 최근저장: 저장이력.최근() 으로 통일
                Try
                    Dim lastSaveStr As String = 저장이력.최근(이력구분())
                    If lastSaveStr <> "" Then
                        footerLabel.Text &= "  |  최종 저장: " & lastSaveStr
                    End If
                Catch
                End Try

                ' ★ 저장 배지 — 다른 학년/반을 선택해도 표시되도록 시수테이블 기반 갱신
                Try : J배지갱신Async() : Catch : End Try
            Catch ex As Exception
                EduMsg.Show("저장 오류: " & ex.Message, "오류",
                          MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        Private Sub PromptSaveAndClose()
            If isDirty Then
                Dim result As DialogResult = EduMsg.Show("변경사항을 저장하시겠습니까?",
                                           "저장 확인", MessageBoxButtons.YesNoCancel,
                                           MessageBoxIcon.Question)
                If result = DialogResult.Yes Then
                    If Not 지금저장() Then Return
                ElseIf result = DialogResult.Cancel Then
                    ' Cancel leaves the form open and keeps the changes.
                    Return
                End If
            End If
            MyBase.Close()
        End Sub

#End Region

    End Class
End Namespace

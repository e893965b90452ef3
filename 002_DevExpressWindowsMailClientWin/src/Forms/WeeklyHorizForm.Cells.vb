Option Explicit On

Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly

Namespace Forms

    Partial Public Class WeeklyHorizForm
        Inherits EduXtraForm

        '' ── 주차 관리 필드 ────────────────────────────────────────────────────
        '' ── 그리드 열 상수 ──────────────────────────────────────────────────

        '' ── 푸터 슬롯명 배열 ────────────────────────────────────────────────


        ''' <summary>
        ''' 셀 row에서 교과코드(1글자) 추출.
        ''' 우선순위: D열(인덱스4) 코드 → C열(인덱스3) 과목명의 첫 글자
        ''' </summary>
        Private Function ResolveSubjectCode(ByVal s As SheetView, ByVal row As Integer) As String
            '' 1순위: D열 코드 직접
            Dim 코드직접 As String = SafeCellText(s, row, 4)
            ' Only the first character of column 4 is used as the code.
            If 코드직접 <> "" Then Return 코드직접.Substring(0, 1)
            '' 2순위: C열 과목명 첫 글자
            Dim 과목명 As String = SafeCellText(s, row, 3).Replace(" ", "")
            If 과목명 = "" Then Return ""
            Return 과목명.Substring(0, 1)
        End Function

        ''' <summary>
        ''' 그리드 셀 차시값(H열)에서 "sun"만 뽑아 반환한다.
        ''' 저장/읽기 정책상 H열은 "sun/total" 형식이어야 하므로
        ''' 전체 문자열을 정수로 파싱하려 하지 않고, "/" 이전 값만 추출한다.
        ''' </summary>
        Private Function ParseSunFromChasi(ByVal chasi As String) As Integer
            If String.IsNullOrWhiteSpace(chasi) Then Return 0

            Dim c = chasi.Trim()
            Dim slashIndex = c.IndexOf("/"c)

            '' 저장 시에는 항상 "현재차시/전체차시" 형식이어야 한다.
            '' 단, 기존 데이터/수동입력값이 sun만 있을 수 있으므로
            '' "/"가 없으면 전체 값을 sun 후보로 간주한다.
            Dim sunText = If(slashIndex > 0, c.Substring(0, slashIndex), c)
            Dim sun = 0

            ' Unparseable text leaves sun at 0, which matches no real lesson.
            Integer.TryParse(sunText.Trim(), sun)
            Return sun
        End Function

        ''' <summary>
        ''' 해당 과목 코드의 교육과정 rows를 반환한다.
        ''' 같은 렌더링 사이클 내에서는 캐시된 결과를 반환하여
        ''' DB 쿼리 반복 호출을 방지한다.
        ''' </summary>
        Private Function LoadCurriculumCached(ByVal 과목코드 As String) As List(Of DevExpress.WindowsMailClient.Win.Modules.Weekly.CurriculumRow)
            ' Entries are keyed by subject code only, so cached rows belong to the current thak,
            ' hakki and tyear.
            If curriculumCache.ContainsKey(과목코드) Then Return curriculumCache(과목코드)
            Dim rows As List(Of DevExpress.WindowsMailClient.Win.Modules.Weekly.CurriculumRow)
            Try
                Dim json = EasyEduDb.Get교육과정2(thak, hakki, 과목코드, tyear)
                rows = DevExpress.WindowsMailClient.Win.Modules.Weekly.WeeklyPlanService.ParseCurriculumJson(json, False)
                curriculumCache(과목코드) = rows
            Catch
                ' A failed load is not cached, so the next call queries the subject again.
                rows = New List(Of DevExpress.WindowsMailClient.Win.Modules.Weekly.CurriculumRow)()
            End Try
            Return rows
        End Function

        ''' <summary>
        ''' 교육과정 row 정보를 지정된 그리드 행 셀에 채워 넣는다.
        ''' </summary>
        Private Sub ApplyCurriculumRowToCell(ByVal gridRow As Integer,
                                              ByVal sun As Integer,
                                              ByVal rows As List(Of DevExpress.WindowsMailClient.Win.Modules.Weekly.CurriculumRow))
            ' Matches by the sun part of each row's chasi first, then falls back to position: sun
            ' 3 takes rows(2).
            Dim cr = rows.FirstOrDefault(Function(r) ParseSunFromChasi(r.차시) = sun)
            If cr Is Nothing AndAlso sun >= 1 AndAlso sun <= rows.Count Then
                cr = rows(sun - 1)
            End If
            If cr Is Nothing Then Exit Sub
            Dim s = fpSpread1.ActiveSheet
            Dim 주제 = If(cr.학습주제 <> "", cr.학습주제, cr.학습활동)

            '' 단원명 + 주제 조합
            '' - 단원명/주제가 모두 있으면: "단원명 주제"
            '' - 단원명만 있으면: 단원명
            '' - 주제만 있으면: 주제
            Dim 단원포함주제 As String = ""
            If cr.단원명 <> "" Then
                단원포함주제 = cr.단원명
                If 주제 <> "" Then 단원포함주제 &= " " & 주제
            ElseIf 주제 <> "" Then
                단원포함주제 = 주제
            End If

            ' Columns 7 and COL_RELATED are always overwritten, even with "". Page and material
            ' below are only written when the row has a value, so existing cell text is kept
            ' otherwise.
            s.Cells(gridRow, 7).Value = 단원포함주제
            If Not String.IsNullOrWhiteSpace(cr.차시) Then
                '' 셀 출력의 차시는 화면에서 선택한 주차 순서값이 아니라 DB의 실제입력차시를 사용한다.
                s.Cells(gridRow, 8).Value = cr.차시
            Else
                '' DB 차시가 없으면 sun/total 형식으로 만든다.
                s.Cells(gridRow, 8).Value = String.Format("{0}/{1}", sun, rows.Count)
            End If

            If cr.쪽수 <> "" Then s.Cells(gridRow, 5).Value = cr.쪽수
            If cr.준비물 <> "" Then s.Cells(gridRow, 10).Value = cr.준비물
            s.Cells(gridRow, COL_RELATED).Value = cr.관련영역
        End Sub

        Private Sub fpSpread1_DblClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) _
        Handles fpSpread1.CellDoubleClick
            If e.RowHeader OrElse e.ColumnHeader Then Exit Sub
            Dim row = e.Row, col = e.Column
            '' 푸터 행 시작 좌표 = 1(헤더) + periodsPerDay*5(수업행) + 1(날짜행)
            Dim FOOT_TOP As Integer = 2 + periodsPerDay * 5

            '' 행사/기념일/전달사항 영역 더블클릭
            Dim footRow As Integer = row - FOOT_TOP

            '' 연간/월간/기념일은 FooterContentManageForm (양식지 업로드 포함 CRUD 관리폼)
            '' 전달사항/가정통신/기타 → GajeongEditForm (기존 단순편집폼)
            If footRow >= 0 AndAlso footRow <= 9 Then
                '' ── 푸터 콘텐츠 관리 (footRow 0~9, 슬롯당 2행) ────────────────
                Dim footSlot As String = footerSlots(footRow \ 2)
                Using frm As New FooterContentManageForm(footSlot)
                    frm.ShowDialog(Me)
                End Using
                Try : LoadFooterData(fpSpread1.ActiveSheet) : Catch : End Try

            ElseIf footRow = FOOT_ANNIV OrElse footRow = FOOT_ANNIV + 1 Then
                '' ── 기념일 영역(FOOT_ANNIV+0, +1 = 2행) → FooterContentManageForm ──
                Using frm As New FooterContentManageForm("기념일")
                    frm.ShowDialog(Me)
                End Using
                Try : LoadFooterData(fpSpread1.ActiveSheet) : Catch : End Try

            ElseIf footRow >= FOOT_GAJEONG AndAlso footRow < FOOT_GAJEONG + 13 Then
                OpenGajeongEditForm()

            ElseIf footRow >= FOOT_SISU AndAlso footRow <= FOOT_SISU + 4 Then
                OpenSisuNugeEdit()

            Else
                If col = 9 Then
                    '' ── J열 관련URL ─────────────────────────────────────
                    Dim urlCell As String = SafeCellText(fpSpread1.ActiveSheet, row, col)
                    If urlCell.StartsWith("http://") OrElse urlCell.StartsWith("https://") Then
                        Try
                            Process.Start(New ProcessStartInfo() With {.FileName = urlCell, .UseShellExecute = True})
                        Catch : End Try
                        Exit Sub
                    End If
                End If

                '' ── 셀배열 영역 (행2 ~ periodsPerDay*5+1) → 교육과정편집 ───────────
                ''    단, 5~8열은 더블클릭으로 편집폼을 열지 않음
                Dim lastRow As Integer = 2 + periodsPerDay * 5 - 1
                Dim firstRow As Integer = 2
                ' Columns 5 to 8 never open the editor on double-click, so they can be edited in
                ' place.
                If row >= firstRow AndAlso row <= lastRow AndAlso col <> 6 AndAlso col <> 7 AndAlso col <> 5 AndAlso col <> 8 Then
                    '' ★ 비교과행사: (비교과) 표시가 있는 행을 더블클릭하면
                    ''    비교과행사입력폼을 열고 해당 일정으로 이동
                    Try
                        Dim s = fpSpread1.ActiveSheet
                        Dim 과목글 As String = SafeCellText(s, row, 7)
                        ' A "(비교과)" suffix in column 7 routes to the event form instead of the
                        ' curriculum editor; the suffix is stripped to get the event name.
                        If 과목글.EndsWith("(비교과)") Then
                            Dim 행사명 As String = 과목글.Replace("(비교과)", "").Trim()
                            ' Lesson rows are grouped by day, then period: with periodsPerDay = 6,
                            ' row 9 gives dayIndex 1 and, in the editor path, period 2.
                            Dim dayIndex As Integer = (row - 2) \ periodsPerDay
                            Dim form_b As New BigyoHangsaForm()
                            form_b.Show(Me)
                            Try : form_b.BringToFront() : form_b.Activate() : Catch : End Try
                            form_b.행사로이동(행사명, ComputeCellDate(dayIndex))
                            footerLabel.Text = $"  비교과행사 — {행사명}"
                            Exit Sub
                        End If
                    Catch : End Try

                    Try
                        Dim s = fpSpread1.ActiveSheet

                        '' D열(4) 우선, 없으면 C열 과목명에서 코드 역매핑
                        Dim 교육과정편집_과목화살 As String = SafeCellText(s, row, 4).Trim()
                        If 교육과정편집_과목화살 = "" Then
                            교육과정편집_과목화살 = SubNameToCode(SafeCellText(s, row, 3).Trim())
                        End If
                        '' 바/슬/즐 분리 설정이 꺼져 있으면 통합 코드로 정규화
                        If Not AppSettings.gBaSeulJeulSplit AndAlso (교육과정편집_과목화살 = "바" OrElse 교육과정편집_과목화살 = "슬" OrElse 교육과정편집_과목화살 = "즐") Then 교육과정편집_과목화살 = "통"

                        '' H열 차시 파싱
                        Dim 교육과정편집_차시 As Integer = 0
                        Dim 교육과정편집_차시셀 As String = SafeCellText(s, row, 8).Trim()
                        If 교육과정편집_차시셀 <> "" Then
                            Integer.TryParse(교육과정편집_차시셀.Split("/"c)(0).Trim(), 교육과정편집_차시)
                        End If
                        Dim 수업_학습내용 As String
                        Dim form As EduCurriculumEditForm
                        '' ★ 셀 Tag 값을 직접 읽어 차시 오류 방지
                        ''    과목바뀌어도 항상 정확한 차시로 이동
                        Try
                            ' A positive integer Tag on the H cell overrides the chasi parsed from
                            ' its text.
                            Dim tagVal = s.Cells(row, 8).Tag
                            Dim tagNum As Integer = 0
                            If tagVal IsNot Nothing AndAlso Integer.TryParse(tagVal.ToString(), tagNum) AndAlso tagNum > 0 Then
                                교육과정편집_차시 = tagNum
                            End If
                        Catch : End Try

                        '' ★ 편집폼 실행 시 해당 차시로 이동
                        ''    currentData에서 실제 수업(학습내용) 추출
                        수업_학습내용 = ""
                        Try
                            Dim 편집_dayIdx As Integer = (row - 2) \ periodsPerDay
                            Dim 편집_period As Integer = (row - 2) Mod periodsPerDay + 1
                            Dim pl = If(currentData Is Nothing, Nothing, currentData.GetLesson(편집_dayIdx, 편집_period))
                            If pl IsNot Nothing Then
                                수업_학습내용 = If(pl.LearningContent, "").Trim()
                                If 수업_학습내용 = "" Then 수업_학습내용 = If(pl.UnitName, "").Trim()
                            End If
                        Catch : End Try
                        '' 없으면 셀(6, 7열)에서 내용 추출
                        If 수업_학습내용 = "" Then 수업_학습내용 = SafeCellText(s, row, 6).Trim()
                        If 수업_학습내용 = "" Then 수업_학습내용 = SafeCellText(s, row, 7).Trim()

                        '' 교과편집폼에서 해당 과목+차시로 이동
                        '' 과목코드가 있으면 해당 탭으로 이동 후 차시로 스크롤
                        '' 과목코드가 빈문자열이면 첫 번째 탭
                        If 교육과정편집_과목화살 <> "" Then
                            form = New EduCurriculumEditForm(hakki, 교육과정편집_과목화살)
                        Else
                            form = New EduCurriculumEditForm()
                        End If
                        form.Show(Me)
                        Try : form.BringToFront() : form.Activate() : Catch : End Try
                        ' Navigation runs only when there is a chasi or some lesson text to search
                        ' for; otherwise the editor stays at its default position.
                        If 교육과정편집_차시 > 0 OrElse 수업_학습내용 <> "" Then
                            form.차시로이동(교육과정편집_차시, 수업_학습내용)
                        End If

                        footerLabel.Text = If(교육과정편집_차시 > 0, $"  교육과정편집 — {SubCodeName(교육과정편집_과목화살)} {교육과정편집_차시}차시",
                                                           "  교육과정편집 폼 열림")
                    Catch ex As Exception
                        footerLabel.Text = "  교육과정편집 열기 실패: " & ex.Message
                    End Try
                End If
            End If
        End Sub

        Private Sub OpenGajeongEditForm()
            '' ── 전달사항/가정통신/기타 영역 더블클릭 → 기존 GajeongEditForm ────
            Try
                Dim s = fpSpread1.ActiveSheet
                Dim FOOT_TOP As Integer = 2 + periodsPerDay * 5

                Using editForm As New GajeongEditForm(thak, tban, hakki, tyear, currentWeek)

                '' 로드: D열(3)의 가정통신 행들을 줄 단위로 모은다
                Dim ssRows As New List(Of String)
                ' Reads the 13 notice rows 0 to 12, the same span the double-click range
                ' FOOT_GAJEONG + 13 covers.
                For rn = 0 To 12
                    ' Line breaks inside a cell become LF so the CRLF join and split below keep
                    ' one entry per grid row.
                    ssRows.Add(SafeCellText(s, FOOT_TOP + FOOT_GAJEONG + rn, 3).Replace(vbCrLf, vbLf))
                Next
                editForm.Content = String.Join(vbCrLf, ssRows).TrimEnd()

                If editForm.ShowDialog(Me) = DialogResult.OK Then
                    '' D열(3) 쓰기: 순수 content
                    Dim exLines = (If(editForm.Content, "")).Split(New String() {vbCrLf}, StringSplitOptions.None)
                    For rn = 0 To 12
                        ' Lines past the 13th are dropped and rows without a line are cleared.
                        s.Cells(FOOT_TOP + FOOT_GAJEONG + rn, 3).Value = If(rn < exLines.Length, exLines(rn), "")
                    Next
                    '' 가정통신 행 간격 조정
                    AdjustGajeongRows(s, FOOT_TOP, If(editForm.Content, ""))
                    SaveFooterToDb()
                    footerLabel.Text = "  가정통신 저장됨"
                End If
                End Using
            Catch ex As Exception
                footerLabel.Text = "  가정통신 편집 오류: " & ex.Message
            End Try
        End Sub

        Private Sub fpSpread1_Change(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.ChangeEventArgs) _
        Handles fpSpread1.Change
            ' While a save is running, Change events are ignored so the save is not re-entered.
            If isSavingCell Then Exit Sub
            Dim row = e.Row, col = e.Column
            Dim lastRow As Integer = 2 + periodsPerDay * 5 - 1
            Dim FOOT_TOP As Integer = 2 + periodsPerDay * 5
            If row >= 2 AndAlso row <= lastRow Then
                '' ── 셀배열 영역 (행2 ~ periodsPerDay*5+1) ─────────────────────
                If col = 3 Then HandleSubjectChange(row)
                '' 3열 또는 5~12열 변경만 저장
                If col <> 3 AndAlso (col < 5 OrElse col > 12) Then Exit Sub
                Dim dayIndex = (row - 2) \ periodsPerDay
                Dim period = (row - 2) Mod periodsPerDay + 1
                SaveCellRowToDb(dayIndex, period, row)
            Else
                '' ── 푸터 영역: 슬롯(0~9행) + 전달사항 영역 ──
                Dim footRow As Integer = row - FOOT_TOP
                ' Only column 3 edits in the five footer slots or the 13 notice rows save the
                ' footer.
                If col = 3 AndAlso ((footRow >= 0 AndAlso footRow <= 9) OrElse (footRow >= FOOT_GAJEONG AndAlso footRow < FOOT_GAJEONG + 13)) Then
                    SaveFooterToDb()
                End If
            End If
        End Sub

#Region "셀저장"
        ''' <summary>
        ''' 푸터 영역 셀입력 → 주간정보 저장.
        ''' </summary>
        Private Sub SaveFooterToDb()
            Try
                isSavingCell = True
                Dim s = fpSpread1.ActiveSheet
                Dim FpT As Integer = 2 + periodsPerDay * 5
                '' 슬롯 5개, 슬롯당 2행
                Dim vals(4) As String
                For i As Integer = 0 To 4
                    Dim line1 = SafeCellText(s, FpT + i * 2, 3)
                    Dim line2 = SafeCellText(s, FpT + i * 2 + 1, 3)
                    vals(i) = If(line2 <> "", line1 & vbCrLf & line2, line1)
                Next
                '' ★ 전달사항 저장 전 끝줄 공백 제거
                Dim gajeongLines As New List(Of String)
                For rn = 0 To 12
                    gajeongLines.Add(SafeCellText(s, FpT + FOOT_GAJEONG + rn, 3).Replace(vbCrLf, vbLf))
                Next
                ' Trailing blank rows are dropped so empty notice rows are not stored as extra
                ' line breaks.
                While gajeongLines.Count > 0 AndAlso gajeongLines(gajeongLines.Count - 1).Trim = ""
                    gajeongLines.RemoveAt(gajeongLines.Count - 1)
                End While
                Dim gajeongEtc = String.Join(vbCrLf, gajeongLines)
                ' The slot values go out in the order 4, 2, 0, 3, 1, not grid order; keep this in
                ' step with the Save주간정보 parameter order when moving slots.
                EasyEduDb.Save주간정보(thak, tban, hakki, tyear, currentWeek,
                                    gajeongEtc,   '' 전달사항
                                    vals(4),
                                    vals(2),
                                    vals(0),
                                    vals(3),
                                    vals(1))

                footerLabel.Text = String.Format("  ✓ 푸터 저장됨  |  {0}주차", currentWeek)
            Catch ex As Exception
                footerLabel.Text = "  ⚠ 푸터 저장 실패: " & ex.Message
                Debug.WriteLine("SaveFooterToDb 오류: " & ex.Message)
            Finally
                isSavingCell = False
            End Try
        End Sub

        Private Sub SaveCellRowToDb(ByVal dayIndex As Integer, ByVal period As Integer, ByVal gridRow As Integer)
            Try
                isSavingCell = True
                Dim s = fpSpread1.ActiveSheet

                Dim 화면행사명 As String = SafeCellText(s, gridRow, 3)
                Dim 화면학습주제 As String = 겹친꼬리표뗀값(SafeCellText(s, gridRow, 7), SafeCellText(s, gridRow, COL_RELATED))
                Dim 화면학습내용 As String = SafeCellText(s, gridRow, 6)
                Dim 화면차시 As String = SafeCellText(s, gridRow, 8)
                Dim 화면쪽수 As String = SafeCellText(s, gridRow, 5)
                If 화면쪽수 = "-" Then 화면쪽수 = ""
                Dim 화면개별학습 As String = SafeCellText(s, gridRow, 9)
                Dim 화면기타 As String = SafeCellText(s, gridRow, COL_NOTE)

                Dim dbDate = ComputeCellDate(dayIndex)
                ' Without a computable date nothing is written to the database, not even a delete.
                If dbDate = "" Then
                    footerLabel.Text = "  ⚠ 저장 실패: 주차 시작일 계산 불가"
                    Exit Sub
                End If

                '' ★ 빈 셀 → 구형태는 override에 삭제행(빈행) 저장, 신형태는 고정시간 삭제
                ''   override 빈행 → 다시 로드 시 빈셀 (삭제 유지)
                Dim dayName = WeeklyPlanData.GetDayName(dayIndex)

                ' Column 4 is not counted, so a row holding only a subject code is still treated
                ' as empty and deleted.
                Dim 입력값없음 As Boolean = (화면행사명 = "" AndAlso 화면학습내용 = "" AndAlso 화면학습주제 = "" AndAlso
                                               화면차시 = "" AndAlso 화면쪽수 = "" AndAlso 화면개별학습 = "" AndAlso 화면기타 = "")

                If 입력값없음 Then
                    '' 삭제행(빈행) 저장 — 구형태/기본시간표 양쪽 경로는 config로만 분기.
                    Try
                        ' In the older layout an empty row is stored as a deleted override so a
                        ' reload keeps the cell blank. Otherwise the fixed-time row for that date
                        ' and period is removed.
                        If WeeklyMode.Is기존형태() Then
                            EasyEduDb.Save주간override(thak, tban, hakki, tyear, currentWeek, dayName, period,
                                                "", "", "", "", "", "", "", "", True)  '' isDeleted=True
                        Else
                            '' 빈셀을 기본시간표 모드에서도 override/base row로 부활시키지 않기 위해 삭제한다.
                            EasyEduDb.Delete교과고정시간(thak, hakki, tyear, dbDate, period, tban)
                        End If
                    Catch ex As Exception
                        footerLabel.Text = "  ⚠ 저장 실패: " & ex.Message
                        Exit Sub
                    End Try
                    ' The in-memory lesson is cleared only after the database call above succeeds.
                    Dim delLesson = If(currentData Is Nothing, Nothing, currentData.GetLesson(dayIndex, period))
                    If delLesson IsNot Nothing Then
                        delLesson.SubjectCode = ""
                        delLesson.UnitName = ""
                        delLesson.LearningContent = ""
                        delLesson.Chasi = ""
                        delLesson.Page = ""
                        delLesson.Material = ""
                        delLesson.Note = ""
                        delLesson.IsFixed = False
                    End If
                    footerLabel.Text = $"  ✓ 삭제됨  |  {dayName}({dbDate}) {period}교시"
                    Exit Sub
                End If

                '' 일반 저장
                Dim 코드 = SafeCellText(s, gridRow, 4).Trim()
                ' Code lookup order: column 4, then the school subject-name mapping, then the
                ' first character of the event name.
                If 코드 = "" Then 코드 = SubNameToCode(화면행사명)
                If 코드 = "" AndAlso 화면행사명.Length > 0 AndAlso 화면행사명.Substring(0, 1) <> " " Then 코드 = 화면행사명.Substring(0, 1)
                If WeeklyMode.Is기존형태() Then
                    '' 구형태 경로의 저장 계약은 EasyEduDb.Save주간override에서 처리한다.
                    EasyEduDb.Save주간override(thak, tban, hakki, tyear, currentWeek,
                                        dayName, period,
                                        화면행사명, 코드, 화면학습내용,
                                        화면학습주제, 화면차시, 화면쪽수,
                                        화면개별학습, 화면기타, False)
                Else
                    '' 신형태는 교과고정시간으로 직접 저장.
                    EasyEduDb.Save교과고정시간Full(
                        thak, hakki, tyear, dbDate, dayName, period, 화면행사명, 코드, 화면학습내용,
                        화면학습주제, 0, 화면차시, 화면쪽수,
                        화면개별학습, "", "", "", "", 화면기타, tban)
                End If
                If currentData IsNot Nothing Then
                    Dim updLesson = currentData.GetLesson(dayIndex, period)
                    If updLesson Is Nothing Then
                        ' A period with no lesson in currentData gets a new one, so later reads
                        ' see the saved values.
                        updLesson = New PeriodLesson() With {.DayIndex = dayIndex, .DayName = dayName, .Period = period}
                        currentData.Lessons.Add(updLesson)
                    End If
                    updLesson.SubjectCode = 코드
                    updLesson.UnitName = 화면학습내용
                    updLesson.LearningContent = 화면학습주제
                    updLesson.Chasi = 화면차시
                    updLesson.Page = 화면쪽수
                    updLesson.Material = 화면개별학습
                    updLesson.Note = 화면기타
                    ' IsFixed is True after a save and False after a delete.
                    updLesson.IsFixed = True
                End If
                footerLabel.Text = $"  ✓ 저장됨  |  {dayName}({dbDate}) {period}교시  |  {If(화면행사명 <> "", 화면행사명, "(빈 셀)")}"
            Catch ex As Exception
                footerLabel.Text = "  ⚠ 저장 실패: " & ex.Message
                Debug.WriteLine("SaveCellRowToDb 오류: " & ex.Message)
            Finally
                isSavingCell = False
            End Try
        End Sub

        ''' <summary>
        ''' C열(행사) 변경 시 D열(과목코드) 자동채움 및 시수표 갱신
        ''' </summary>
        Private Sub HandleSubjectChange(ByVal gridRow As Integer)
            '' C열(col=3) 직접 수정 시 D열(col=4) 자동 업데이트
            '' 셀 저장은 SaveCellRowToDb가 담당하고,
            '' 여기서는 D열 autofill + 시수표 갱신에만 집중
            Try
                Dim s = fpSpread1.ActiveSheet
                Dim typed_c As String = SafeCellText(s, gridRow, 3).Trim()

                '' 지워진 경우: 3~12열 클리어
                If typed_c = "삭 제" OrElse typed_c = "삭제" OrElse typed_c = "" Then
                    For Each c In {3, 4, 5, 6, 7, 8, 9, 10, COL_RELATED, COL_NOTE}
                        s.Cells(gridRow, c).Value = Nothing
                    Next
                    Exit Sub
                End If

                '' D열 자동채움 — 학교기본설정 과목명 기준 우선
                Dim typed_c_norm As String = typed_c.Replace(" ", "")

                '' ① 학교설정 과목명→코드 우선 조회
                Dim 코드_d As String = SubNameToCode(typed_c)
                ' Tries the name as typed, then with spaces removed, e.g. "창의 체험" is also looked
                ' up as "창의체험".
                If 코드_d = "" Then 코드_d = SubNameToCode(typed_c_norm)

                '' ② 폴백: 하드코딩 맵
                If 코드_d = "" Then
                    Select Case typed_c_norm
                        Case "창체종합", "종합" : 코드_d = "종"
                        Case "자율" : 코드_d = "자"
                        Case "동아리", "동화" : 코드_d = "동"
                        Case "진로" : 코드_d = "진"
                        Case "봉사" : 코드_d = "봉"
                        Case "안전" : 코드_d = "안"
                        Case "행사" : 코드_d = "행"
                        Case "환경" : 코드_d = "환"
                        Case "외국어" : 코드_d = "외"
                        Case "방과" : 코드_d = "방"
                        Case "우리들" : 코드_d = "우"
                        Case "----", "" : 코드_d = ""
                        Case Else
                            ' Unmapped names fall back to their first character as the code.
                            If typed_c_norm.Length >= 1 Then 코드_d = typed_c_norm.Substring(0, 1)
                    End Select
                End If

                If 코드_d <> "" Then
                    '' D열(col=4) 자동채움
                    s.Cells(gridRow, 4).Value = 코드_d
                End If

                '' 행사변경 → 시수표 갱신
                Dim _FOOT_TOP As Integer = 2 + periodsPerDay * 5
                ' Any subject change refreshes the hour-count table at FOOT_SISU below the footer
                ' top.
                FillSisuTable(s, _FOOT_TOP + FOOT_SISU)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' 셀 값을 안전하게 문자열로 읽음.
        ''' SheetView.Cells[row, col].Value 은 Object 이므로 .ToString() 필요.
        ''' </summary>
        Private Function SafeCellText(ByVal s As SheetView, ByVal row As Integer, ByVal col As Integer) As String
            Try
                Dim v = s.Cells(row, col).Value
                If v Is Nothing Then Return ""
                ' Values come back trimmed, and a read that throws returns "", so callers never
                ' see Nothing.
                Return v.ToString().Trim()
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' ★ 날짜 계산 전용 함수 (weekRanges 사용)
        ''' currentData는 regular 수업 데이터로만 사용.
        ''' </summary>
        Private Function ComputeCellDate(ByVal dayIndex As Integer) As String
            '' weekRanges의 currentWeek 기준 계산
            If weekRanges Is Nothing OrElse currentWeek < 1 OrElse currentWeek > weekRanges.Count Then Return ""
            ' currentWeek is 1-based and checked against weekRanges.Count above, so index
            ' currentWeek - 1 is always in range.
            Dim weekRange = weekRanges(currentWeek - 1)
            If String.IsNullOrEmpty(weekRange.StartMd) Then Return ""
            ' StartMd must be "month.day", e.g. "3.4"; any other shape returns "" and the cell is
            ' not saved.
            Dim parts = weekRange.StartMd.Split("."c)
            If parts.Length <> 2 Then Return ""
            Dim sMonth As Integer, sDay As Integer
            If Not Integer.TryParse(parts(0), sMonth) OrElse Not Integer.TryParse(parts(1), sDay) Then Return ""
            Dim tyearInt As Integer = 0
            Integer.TryParse(tyear, tyearInt)
            If tyearInt = 0 Then Return ""
            Try
                Dim calYear As Integer = tyearInt
                ' Second-semester weeks that start in January or February belong to the next
                ' calendar year, so a week start of month 1 with tyear 2024 is built in 2025.
                If hakki.Contains("2") AndAlso sMonth <= 2 Then calYear = tyearInt + 1
                Dim startDt = New Date(calYear, sMonth, sDay)
                Dim dow = CInt(startDt.DayOfWeek)
                ' Maps DayOfWeek (Sunday = 0) to days since Monday: Monday gives 0, Wednesday
                ' gives 2 and Sunday gives 6, so a Sunday start steps back six days to the Monday
                ' before.
                Dim dow_offset = (dow + 6) Mod 7
                Dim monday = startDt.AddDays(-dow_offset)
                ' dayIndex 0 is Monday, so the week grid always counts from the Monday on or
                ' before StartMd.
                Return monday.AddDays(dayIndex).ToString("yyyy-MM-dd")
            Catch : Return ""
            End Try
        End Function
#End Region

    End Class
End Namespace

Imports System.Collections.Concurrent
Imports System.IO
Imports System.Runtime.InteropServices
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraScheduler

Namespace Forms
	Partial Public Class EduCurriculumEditForm
		Inherits EduXtraForm

#Region "초기화"

#End Region

#Region "로더"
		''' <summary>
		''' Loads one subject into fpSpread in a fixed order: open a template, unprotect it, fill it
		''' from the database (one semester, or both for "연간"), then run the fill, colour,
		''' protection, layout and numbering steps, and finally clear isDirty. Nearly every step has
		''' its own empty Try/Catch, so a failing step is skipped and the later steps still run.
		''' Only errors outside those blocks reach the outer Catch, which shows a load-error
		''' message.
		''' </summary>
		Private Sub LoadSubjectDataCore(subjectCode As String)
			' The trace line is written only when the EASYEDU_130TEST environment variable is "1".
			' Any failure to write it is ignored.
			If Environment.GetEnvironmentVariable("EASYEDU_130TEST") = "1" Then
				Try
					File.AppendAllText(
						Path.Combine(AppContext.BaseDirectory, "130test.log"),
						$"[로드코어] subject={subjectCode} hakki={hakki}" & Environment.NewLine, System.Text.Encoding.UTF8)
				Catch
				End Try
			End If

			' 종 / 학 요약 서브폼 분기
			If subjectCode = "종" Then
				' For "종", a summary view is shown and the method returns before any template or
				' grid work.
				LoadChangcheSummary()
				Return
			ElseIf subjectCode = "학" AndAlso Not _학일반로드 Then
				' "학" takes the summary path only while _학일반로드 is False; otherwise it falls
				' through to the normal grid load.
				LoadSchoolAutonomySummary()
				Return
			End If

			' ===== 스프레드 헤더/스크롤바/UI 복원 =====
			Try
				Update종합단추(False)
			Catch
			End Try

			' ===== 데이터 초기화 =====
			Try
				' Both original-value collections are emptied before the new subject is filled, so
				' entries from the previous load are not kept.
				_비교과원본.Clear()
			Catch
			End Try
			Try
				_행사원본.Clear()
			Catch
			End Try

			' The wait cursor set here is restored in the Finally block on every path, including
			' failures.
			Me.Cursor = Cursors.WaitCursor
			FlickerLog("LoadSubjectData(" & subjectCode & ") 시작")
			Try
				' ====================================================
				' 2. 스프레드 템플릿 로드
				' ====================================================
				Dim 창체과목 As Boolean = (Array.IndexOf(changcheSubjects, subjectCode) >= 0)

				' Subjects listed in changcheSubjects use the "교육창체내용폼" template. Other subjects
				' use "교육과정내용폼", or "교육과정내용폼12" when that .ss7 exists under basePath\프로그램자료.
				Dim 파일명 As String
				If 창체과목 Then
					파일명 = "교육창체내용폼"
				Else
					파일명 = "교육과정내용폼"
					' 12열 버전 SS7 존재 시 사용
					Dim ss7_12 As String = Path.Combine(basePath, "프로그램자료", "교육과정내용폼12.ss7")
					If File.Exists(ss7_12) Then
						파일명 = "교육과정내용폼12"
					End If
				End If

				Dim ss9Path As String = Path.Combine(ss9Dir, 파일명 & ".ss9")
				Dim ss7Path As String = Path.Combine(basePath, "프로그램자료", 파일명 & ".ss7")

				' The .ss9 in ss9Dir is preferred over the .ss7. When only the .ss7 exists, it is
				' opened, restyled by ApplyCleanStyle and saved as .ss9, so later loads open the
				' .ss9 without restyling. If neither file exists, fpSpread keeps the sheet it
				' already had.
				If File.Exists(ss9Path) Then
					Try
						fpSpread.Open(ss9Path)
					Catch
					End Try
				ElseIf File.Exists(ss7Path) Then
					Try
						fpSpread.Open(ss7Path)
						ApplyCleanStyle()
						If Not Directory.Exists(ss9Dir) Then Directory.CreateDirectory(ss9Dir)
						fpSpread.Save(ss9Path, False)
					Catch
					End Try
				End If

				' Open() 후 pending StopRedraw 살아 있으면 재적용
				Try
					' This runs only when a redraw suspension is pending and the control already
					' has a window handle, because SetRedrawTree works on fpSpread.Handle.
					If _redrawDepth > 0 AndAlso fpSpread.IsHandleCreated Then
						SetRedrawTree(fpSpread.Handle, False)
					End If
				Catch
				End Try
				FlickerLog("템플릿 Open 직후")

				' 과목 시트: SelectionPolicy 보정
				Try
					If fpSpread.Sheets.Count > 0 Then
						fpSpread.ActiveSheet.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange
					End If
				Catch
				End Try

				' 창체 템플릿: 콤보에서 봉사 제거
				If 창체과목 Then
					Try
						Remove봉사FromCombos()
					Catch
					End Try
				End If

				Try
					' ApplyVb6ColumnWidths divides the widths on every call, so it must run once
					' per freshly opened template. Running it twice would shrink the columns
					' again.
					ApplyVb6ColumnWidths()
				Catch
				End Try
				FlickerLog("ApplyVb6ColumnWidths 직후")

				' ====================================================
				' 4. 학기/연간 확인
				' ====================================================
				' 템플릿에서 DefaultStyle.Locked=True로 저장되어 있음
				' 모든 셀 입력 허용 후 Protect 설정
				Try
					If fpSpread.Sheets.Count > 0 Then
						' The sheet is unlocked and unprotected so that the loaders below can
						' write to any cell. Protection is switched back on only after all the
						' fills.
						fpSpread.ActiveSheet.DefaultStyle.Locked = False
						fpSpread.ActiveSheet.Protect = False
					End If
				Catch
				End Try

				Dim 학기이름 As String
				' Any hakki that contains "1" gives "1학기", and every other value gives "2학기". In
				' the "연간" branch 학기이름 is not used, because that branch reads both semesters.
				If hakki.Contains("1") Then
					학기이름 = "1학기"
				Else
					학기이름 = "2학기"
				End If

				Dim bLoaded As Boolean = False
				' The value -1 means there is no semester separator. It stays -1 for
				' single-semester loads, and also when the annual branch throws before the
				' separator is computed.
				_연간2학기시작행 = -1

				If hakki = "연간" Then
					' ==============================================================
					' 연간: 2학기 스프레드 로드 후 단일 스프레드에 병합
					' ==============================================================
					Try
						If Environment.GetEnvironmentVariable("EASYEDU_130TEST") = "1" Then
							File.AppendAllText(
								Path.Combine(AppContext.BaseDirectory, "130test.log"),
								$"[연간로드] 진입 subject={subjectCode} 자료시작={자료시작행()}" & Environment.NewLine, System.Text.Encoding.UTF8)
						End If
						' Both semesters are read before anything is written. A JSON string of 10
						' characters or fewer counts as no data.
						Dim json연간 As String = EasyEduDb.Get교육과정2(thak, "1학기", subjectCode, tyear)
						Dim json연간2 As String = EasyEduDb.Get교육과정2(thak, "2학기", subjectCode, tyear)

						' 1학기 데이터: 단일 스프레드에 로드
						Dim n1 As Integer = 0
						If json연간 IsNot Nothing AndAlso json연간.Length > 10 Then
							JsonToCurriculumGrid(json연간, Nothing, True)
							n1 = CurriculumGridJson.CountRows(json연간)
							bLoaded = True
						End If

						' 학기 구분행: 1학기 월 배치 RowCount(실제 데이터) 이후에 삽입
						Dim sem1배치 As Integer = 0
						' hakki is switched to "1학기" so that GetSubjectScheduleFromDb returns
						' semester-1 entries, and the loop counts those whose 월뽑기 month is 3
						' through 7. The loop's Catch swallows errors, so hakki is restored even
						' if the loop fails.
						Dim 기존학기 As String = hakki
						Try
							hakki = "1학기"
							For Each eSem1 In GetSubjectScheduleFromDb()
								Dim sm1 As Integer = 월뽑기(eSem1)
								If sm1 >= 3 AndAlso sm1 <= 7 Then sem1배치 += 1
							Next
						Catch
						End Try
						hakki = 기존학기
						' The separator sits 10 rows past the larger of the semester-1 JSON row
						' count and the March–July entry count. For example, 자료시작행()=2, n1=30 and
						' sem1배치=34 give row 46, and semester-2 data starts at row 47.
						_연간2학기시작행 = 자료시작행() + Math.Max(Math.Max(0, n1), sem1배치) + 10

						If Environment.GetEnvironmentVariable("EASYEDU_130TEST") = "1" Then
							File.AppendAllText(
								Path.Combine(AppContext.BaseDirectory, "130test.log"),
								$"[연간로드] n1={n1} sem1배치={sem1배치} → 2학기구분행={_연간2학기시작행} (json1={If(json연간 Is Nothing, "null", json연간.Length.ToString())} json2={If(json연간2 Is Nothing, "null", json연간2.Length.ToString())})" & Environment.NewLine, System.Text.Encoding.UTF8)
						End If
						' 2학기 데이터: 구분선 아래에 추가
						If json연간2 IsNot Nothing AndAlso json연간2.Length > 10 Then
							Dim n2 As Integer = CurriculumGridJson.CountRows(json연간2)
							' 그리드 행 수 확보
							Try
								' The sheet is only grown here, never shrunk. For example,
								' separator 46 with n2=35 needs 46+1+35=82 rows.
								Dim needRows As Integer = _연간2학기시작행 + 1 + n2
								If fpSpread.ActiveSheet.RowCount < needRows Then
									fpSpread.ActiveSheet.RowCount = needRows
								End If
							Catch
							End Try
							' 2학기 데이터를 구분선 다음 줄부터 채움 (seq 덮어쓰지 않음)
							CurriculumGridJson.ApplyJsonToSheet(fpSpread.ActiveSheet, json연간2, _연간2학기시작행 + 1, Nothing, False)
							bLoaded = True
						End If

					Catch ex As Exception
						' The annual-load exception is appended to 130load_error.log with the
						' time, grade and subject, and the load continues with whatever was
						' already filled.
						Try
							File.AppendAllText(
								Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "130load_error.log"),
								Date.Now.ToString("HH:mm:ss") & " " & thak & "학년 연간 [" & subjectCode & "] 예외: " & ex.ToString() & Environment.NewLine, System.Text.Encoding.UTF8)
						Catch
						End Try
					End Try
				Else
					Try
						Dim json1 As String = EasyEduDb.Get교육과정2(thak, 학기이름, subjectCode, tyear)
						' The single-semester load writes through JsonToCurriculumGrid, and its
						' third argument here is False where the annual semester-1 call passes
						' True.
						If json1 IsNot Nothing AndAlso json1.Length > 10 Then
							JsonToCurriculumGrid(json1, Nothing, False)
							bLoaded = True
						End If
					Catch ex As Exception
						Try
							File.AppendAllText(
								Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "130load_error.log"),
								Date.Now.ToString("HH:mm:ss") & " " & thak & "학년 " & 학기이름 & " [" & subjectCode & "] 예외: " & ex.ToString() & Environment.NewLine, System.Text.Encoding.UTF8)
						Catch
						End Try
					End Try
				End If

				' ====================================================
				' 창체 행별 영역 빈 셀 채우기
				' ====================================================
				Try
					Fill창체영역빈칸()
				Catch
				End Try

				' ====================================================
				' 7. 교과서 정보 로드
				' ====================================================
				Try
					LoadTextbookInfo(subjectCode)
				Catch
				End Try

				' ====================================================
				' 8. RowCount 확장
				' ====================================================
				Try
					If fpSpread.Sheets.Count > 0 Then
						' The sheet is guaranteed at least 20 rows more than the number of
						' schedule entries returned for the current hakki. For example, 40 entries
						' give at least 60 rows; a sheet that is already larger is left as it is.
						Dim schCount = GetSubjectScheduleFromDb().Count
						Dim sheet = fpSpread.ActiveSheet
						Dim minRows As Integer = schCount + 20
						If sheet.RowCount < minRows Then
							sheet.RowCount = minRows
						End If
					End If
				Catch
				End Try

				' ====================================================
				' 9. 월뽑기 → 행번호 매기기 (행머리 배경색)
				' ====================================================
				Try
					ApplyScheduleToRowHeader(Nothing)
				Catch
				End Try

				' ====================================================
				' 10. 고정 지표 로드
				' ====================================================
				Try
					LoadFixedIndicators()
				Catch
				End Try

				' ====================================================
				' 이벤트 고정 충돌 탐지
				' ====================================================
				Try
					ValidateEventFixedConflicts()
				Catch
				End Try

				' ====================================================
				' 14. 통합 과목 교과 열 설정 (통 과목만)
				' ====================================================
				Try
					If fpSpread.Sheets.Count > 0 Then
						Dim 통sh = fpSpread.ActiveSheet
						' Column 29 is handled only on sheets with more than 29 columns. For "통",
						' it is shown, filled from column 5, given a combo list and coloured like
						' column 27. Grades up to 2 also get 국어 and 수학 in the list. Every other
						' subject has column 29 hidden.
						If 통sh.ColumnCount > 29 Then
							If subjectCode = "통" Then
								' 추가 열(29) 표시
								통sh.Columns(29).Visible = True
								통sh.Columns(29).Width = 80.0F
								' 컬럼명 "교과" 설정
								Try
									통sh.ColumnHeader.Cells(통sh.ColumnHeaderRowCount - 1, 28).Value = "교과"
								Catch
								End Try

								' 과목코드 col5 → 교과 col29 복사
								If 통sh.ColumnCount > 5 Then
									' Row 0 is skipped. A row's column-29 value is overwritten
									' only where column 5 holds non-blank text; rows with a blank
									' column 5 keep their current column-29 value.
									Dim 행수 As Integer = 통sh.RowCount - 1
									For ri_tong As Integer = 1 To 행수
										Try
											Dim v_tong = 통sh.Cells(ri_tong, 5).Value
											If v_tong IsNot Nothing AndAlso v_tong.ToString().Trim() <> "" Then
												통sh.Cells(ri_tong, 29).Value = v_tong
											End If
										Catch
										End Try
									Next
								End If

								' col29(교과) ComboBoxCellType 설정
								Dim 통교과콤보 As New FarPoint.Win.Spread.CellType.ComboBoxCellType()
								' 1~2학년은 국어·수학 포함
								If thak <= 2 Then
									통교과콤보.Items = New String() {"", "바생", "슬생", "즐생", "국어", "수학"}
								Else
									통교과콤보.Items = New String() {"", "바생", "슬생", "즐생"}
								End If
								통교과콤보.Editable = True
								통교과콤보.MaxDrop = 8
								통sh.Columns(29).CellType = 통교과콤보

								' col29 배경색 복사
								For ri_bg As Integer = 0 To 통sh.RowCount - 1
									Try
										' A column-27 colour that is empty or fully transparent is
										' replaced with clrSheetBg, so column 29 never ends up
										' transparent.
										Dim bg29 As Color = 통sh.Cells(ri_bg, 27).BackColor
										통sh.Cells(ri_bg, 29).BackColor = If(bg29.IsEmpty OrElse bg29.A = 0, clrSheetBg, bg29)
									Catch
									End Try
								Next
							Else
								' 비통합 과목: 숨기기
								통sh.Columns(29).Visible = False
							End If
						End If
					End If
				Catch
				End Try

				' ====================================================
				' 15. 통합 고정과목 정정
				' ====================================================
				Try
					통고정과목정정()
				Catch
				End Try

				' ====================================================
				' auto1: 관련영역 콤보 설정
				' ====================================================
				Try
					SetupRelatedAreaCombos()
				Catch
				End Try

				' ====================================================
				' 교과서 발행년도 버튼 색상
				' ====================================================
				Try
					RefreshPublisherButtons()
				Catch
				End Try

				' ====================================================
				' 16. 행사 행 채우기
				' ====================================================
				Try
					FillEventRows()
				Catch
				End Try

				' ====================================================
				' 17. 비교과셀
				' ====================================================
				Try
					Fill비교과Rows()
				Catch
				End Try

				' ====================================================
				' 18. 검사단추 (겹침 점검)
				' ====================================================
				Try
					겹침점검()
				Catch
				End Try

				' ====================================================
				' 통합과목 빈줄 처리 (테스트 실행 시 제외)
				' ====================================================
				If subjectCode = "통" AndAlso Environment.GetEnvironmentVariable("EASYEDU_TESTRUN") <> "1" Then
					Try
						Dim 마지막확장행 As Integer = -1
						' The rows and 마지막확장행 are captured by the lambda. BeginInvoke posts the
						' fill to the UI message queue, so it runs only after this load, including
						' its Finally block, has finished.
						Dim 비어있는행들 = Me.통합교과빈줄(마지막확장행)
						If 비어있는행들.Count > 0 Then
							BeginInvoke(New VoidAction(Sub()
															Me.통합행자동채우기(비어있는행들, 마지막확장행)
														End Sub))
						End If
					Catch
					End Try
				End If

				' ====================================================
				' 배경색 정리: 밝은 회색 배경을 시트 배경색으로 대체
				' 모든 채우기 완료 후 (색을 읽어야 하므로)
				' ====================================================
				' ===== 색/정렬/서식 =====
				Try
					If fpSpread.Sheets.Count > 0 Then
						Dim sheet = fpSpread.ActiveSheet
						For ri As Integer = 1 To sheet.RowCount - 1
							For ci As Integer = 0 To sheet.ColumnCount - 1
								Try
									Dim fc As Color = sheet.Cells(ri, ci).BackColor
									' A cell counts as light grey when R, G and B are equal and
									' each is 200 or more. Pure white (255,255,255) also matches,
									' so white cells become clrSheetBg too. Row 0 is skipped.
									If fc.R = fc.G AndAlso fc.G = fc.B AndAlso fc.R >= 200 Then
										sheet.Cells(ri, ci).BackColor = clrSheetBg
									End If
								Catch
								End Try
							Next
						Next
					End If
				Catch
				End Try

				' ====================================================
				' 창체 영역별 분리 구간 설정
				' ====================================================
				Try
					ApplyChangcheRegionRule(subjectCode)
				Catch
				End Try

				' ====================================================
				' 시트 보호 설정
				' 잠긴 과목이면 모든 셀 잠금
				' ====================================================
				Try
					If fpSpread.Sheets.Count > 0 Then
						' Protection is turned on for every subject. Because DefaultStyle.Locked
						' was set to False earlier, cells stay editable unless they carry their
						' own Locked flag or the subject is locked.
						fpSpread.ActiveSheet.Protect = True
					End If
				Catch
				End Try

				Try
					' For a locked subject, every cell is locked and painted
					' AppSettings.ClrTonghapBg. This overwrites any colours the earlier fill and
					' clean-up steps applied.
					If fpSpread.Sheets.Count > 0 AndAlso IsCurrentSubjectLocked() Then
						Dim sheet = fpSpread.ActiveSheet
						sheet.DefaultStyle.Locked = True
						For ri As Integer = 0 To sheet.RowCount - 1
							For ci As Integer = 0 To sheet.ColumnCount - 1
								Try
									sheet.Cells(ri, ci).Locked = True
									sheet.Cells(ri, ci).BackColor = AppSettings.ClrTonghapBg
								Catch
								End Try
							Next
						Next
						sheet.Protect = True
					End If
				Catch
				End Try

				' ===== 세로 가운데 정렬 =====
				Try
					Dim sheet = fpSpread.ActiveSheet
					sheet.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
					For ri As Integer = 0 To sheet.RowCount - 1
						For ci As Integer = 0 To sheet.ColumnCount - 1
							Try
								sheet.Cells(ri, ci).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
							Catch
							End Try
						Next
					Next
				Catch
				End Try

				' ===== 행높이 맞추기 =====
				' 모든 텍스트 입력이 끝난 후 최종 단계.
				Try
					ApplyVb6RowHeights()
				Catch
				End Try

				' ===== 저장된 줌 복원 =====
				Try
					LoadGridZoom()
				Catch
				End Try

				' ===== 압축보기 적용 =====
				Try
					' The current chk축소 state is reapplied, so a reload keeps the compact view the
					' user already had.
					ApplyCompactView(chk축소.Checked)
				Catch
				End Try

				' ===== 행번호 재정렬 (1열 번호 매기기) =====
				Try
					' Seq renumbering and marking the top guide row happen only for the 창체 layout.
					' Other layouts keep the numbering the earlier steps left.
					If Is창체양식() Then
						Try
							RenumberSeq(fpSpread.ActiveSheet)
						Catch
						End Try
						' 안내줄 맨 위 표시
						Mark맨위안내줄(fpSpread.ActiveSheet)
					End If
				Catch
				End Try

				' ===== RowTrace 저장 =====
				Try
					RowTrace저장()
				Catch
				End Try

				' isDirty is cleared only after every step, so the loader's own writes do not
				' count as user edits. If the outer Catch runs, isDirty is left as it was.
				isDirty = False
				UpdateFooter()

				' ===== 조회 필터 갱신 =====
				Try
					UpdateJohoeFilter()
				Catch
				End Try
			Catch ex As Exception
				ForceResumeGridPaint()
				EduMsg.Show("로드 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
			Finally
				Me.Cursor = Cursors.Default
				FlickerLog("LoadSubjectData 끝")
			End Try
		End Sub

		''' <summary>
		''' stretchOrigW is cleared first. Each visible column with a positive width is then divided
		''' by Vb6Scale; hidden and zero-width columns are left alone. On the 창체 layout, column 5
		''' then grows by 10% and column 3 shrinks by 15%. For example, if Vb6Scale were 1.5, a
		''' width of 120 would become 80, and for column 5 it would then become 88.
		''' </summary>
		Private Sub ApplyVb6ColumnWidths()
			If fpSpread Is Nothing OrElse fpSpread.Sheets.Count = 0 Then Return
			Dim sheet = fpSpread.ActiveSheet
			stretchOrigW.Clear()
			Try
				' 템플릿 값 전체 / Vb6Scale
				For ci As Integer = 0 To sheet.ColumnCount - 1
					If Not sheet.Columns(ci).Visible Then Continue For
					Dim w As Single = sheet.Columns(ci).Width
					If w > 0 Then
						sheet.Columns(ci).Width = w / Vb6Scale
					End If
				Next
				' 창체양식: 영역(col5) 10% 넓힘, 활동내용(col3) 15% 줄임
				If Is창체양식() AndAlso sheet.ColumnCount > 5 Then
					If sheet.Columns(5).Visible Then sheet.Columns(5).Width = sheet.Columns(5).Width * 1.1F
					If sheet.Columns(3).Visible Then sheet.Columns(3).Width = sheet.Columns(3).Width * 0.85F
				End If
				' The row-header width is set to a fixed value rather than divided by Vb6Scale, so
				' it is the same whatever the template held.
				sheet.RowHeader.Columns(0).Width = 98.666664F
			Catch
			End Try
		End Sub

#End Region

	End Class
End Namespace

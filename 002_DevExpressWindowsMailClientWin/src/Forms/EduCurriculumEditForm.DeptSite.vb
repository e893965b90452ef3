' Keeps the curriculum grid's zoom level in the current user's registry, shows it in the zoom
' button tooltips, and opens the fixed-timetable manager for the current class, term and subject.
' It also builds two dialogs in code: a department list editor stored as one pipe-joined setting,
' and a link-site dialog prefilled from the active grid row. The pieces share form state such as
' fpSpread, thak, tban, tyear, hakki and currentSubjectName. LoadSubjectData suspends grid
' painting, runs LoadSubjectDataCore, then resets _lastResizeW and resumes painting in that order.
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread

Namespace Forms
    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

#Region "변수"

        ' ★추가: 조회 기간 변수

        ' 과목이름

        ' ★추가: 파란색 강조용 색상 (중학교 스타일)
        ' 기존 THEME_BROWN_DARK(갈색) 대신 사용합니다.

#End Region

#Region "그리드글씨키우기"

        ' ★수정없음_그리드글씨크게,작게
        'icon_zoomIn16

        '그리드 zoomFactor를 레지스트리에 저장/복원
        Private Sub LoadGridZoom()
            FlickerLog("LoadGridZoom")
            Try
                ' Zoom applies to ActiveSheet, so with no sheets loaded there is nothing to
                ' restore.
                If fpSpread.Sheets.Count = 0 Then Exit Sub
                ' OpenSubKey returns Nothing when the key has never been written, for example
                ' before the first SaveGridZoom, and the saved zoom is then skipped.
                Using rk = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(AppSettings.RegRoot & "\FormSettings")
                    If rk Is Nothing Then Exit Sub
                    ' TryCast yields Nothing if the stored value is not a string, and TryParse
                    ' then fails, so the zoom stays as it is.
                    Dim s = TryCast(rk.GetValue("교육과정Zoom", ""), String)
                    Dim z As Single
                    ' Invariant culture matches the format SaveGridZoom writes, so "1.2" parses
                    ' the same on systems whose decimal separator is a comma.
                    If Single.TryParse(s, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, z) Then
                        ' Values outside ZOOM_MIN..ZOOM_MAX are ignored rather than clamped,
                        ' leaving the current zoom in place.
                        If z >= ZOOM_MIN AndAlso z <= ZOOM_MAX Then
                            fpSpread.ActiveSheet.ZoomFactor = z
                            UpdateZoomTip(z)
                        End If
                    End If
                End Using
            Catch
            End Try
        End Sub

        Private Sub SaveGridZoom(ByVal z As Single)
            Try
                ' CreateSubKey opens the key or creates it, so the first save works without any
                ' setup.
                Using rk = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(AppSettings.RegRoot & "\FormSettings")
                    ' Stored with one decimal place, so a zoom of 1.1 is written as "1.1" and
                    ' finer values come back rounded.
                    rk.SetValue("교육과정Zoom", z.ToString("0.0", System.Globalization.CultureInfo.InvariantCulture))
                End Using
            Catch
            End Try
        End Sub

        '버튼 툴팁에 현재 배율 표시
        Private Sub UpdateZoomTip(ByVal z As Single)
            Try
                ' CInt rounds the percentage, so z = 1.2 shows as "120%".
                Dim s As String = "그리드 글씨 크게/작게 (현재 " & CInt(z * 100) & "%)"
                btnFontUp.ToolTip = s
                btnFontDown.ToolTip = s
            Catch
            End Try
        End Sub

        '★추가!
        ' [수정 완료] 고정시간표 바로가기 이벤트 핸들러
        Private Sub OnFixedView(sender As Object, e As EventArgs) Handles btn고정보기.Click

            ' 1. 학기 정보 가져오기 ("1학기" 또는 "2학기" 문자열로 변환)
            Dim targetTerm As String
            ' Any hakki containing "1" maps to the first term, and every other value, including an
            ' empty one, maps to the second term.
            If hakki.Contains("1") Then
                targetTerm = "1학기"
            Else
                targetTerm = "2학기"
            End If

            ' 2. 관리 폼 띄우기 (현재 과목 정보 전달)
            Using frm As New FixedTimeManagerForm(thak, tban, targetTerm, tyear, currentSubjectName)
                frm.ShowDialog(Me)
            End Using

            ' 3. [갱신] 창을 닫고 돌아오면 그리드 지표를 다시 로드 
            ' (화면 전체를 다시 로드할 수 있으나, 가벼운 지표만 갱신하는 것이 좋음.
            '  LoadSubjectData는 대량 데이터라 느릴 수 있으므로 지표 로드 함수만 호출하거나
            '  사용자 경험상 '조회' 버튼을 유도하는 것이 안전합니다.
            '  여기서는 지표만 새로고침 합니다.)
            Try
                ' Only the indicators are reloaded after the manager closes, and any failure is
                ' swallowed so closing the dialog cannot raise an error here.
                LoadFixedIndicators()
            Catch
            End Try
        End Sub

#End Region

#Region "부서입력창"

        '담당업무 부서 입력창 나타나기 - 디자인 개선됨
        '이미지 아이콘 - letter;19
        Private Sub ShowDeptDialog()
            ' The whole dialog is built in code, and Using disposes it after ShowDialog returns.
            Using frmDept As New Form
                frmDept.Text = "담당업무 부서입력"
                frmDept.Size = New Size(500, 550)
                frmDept.StartPosition = FormStartPosition.CenterParent
                frmDept.Font = New Font("맑은 고딕", 9.5F)

                ' 1. 상단 타이틀 추가
                Dim lblDeptTitle As New Label
                lblDeptTitle.Text = AppSettings.gSchool & " 업무부서        " & tyear & " 학년도"
                lblDeptTitle.Font = New Font("맑은 고딕", 11, FontStyle.Bold)
                lblDeptTitle.ForeColor = clrBlue ' 파란색 적용
                lblDeptTitle.Location = New Point(20, 15)
                lblDeptTitle.Size = New Size(440, 30)
                frmDept.Controls.Add(lblDeptTitle)

                ' 2. 스프레드시트 설정
                Dim deptSpread As New FpSpread
                deptSpread.Location = New Point(20, 55)
                deptSpread.Size = New Size(440, 380)
                deptSpread.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

                Dim sheet1 As New SheetView
                ' Row 0 is the header and rows 1-14 take entries, which gives 15 rows; freezing
                ' one row keeps the header visible while scrolling.
                sheet1.RowCount = 15
                sheet1.ColumnCount = 3
                sheet1.FrozenRowCount = 1

                ' 헤더 스타일
                sheet1.Cells(0, 0).Value = "순" : sheet1.Columns(0).Width = 40
                sheet1.Cells(0, 1).Value = "부서명" : sheet1.Columns(1).Width = 250
                sheet1.Cells(0, 2).Value = "비고" : sheet1.Columns(2).Width = 120

                For c As Integer = 0 To 2
                    sheet1.Cells(0, c).BackColor = Color.Yellow
                    sheet1.Cells(0, c).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                    sheet1.Cells(0, c).HorizontalAlignment = CellHorizontalAlignment.Center
                    sheet1.Cells(0, c).Locked = True
                Next

                ' 순번 자동 입력
                For i As Integer = 1 To 14
                    ' Sequence numbers are locked so users only edit the name and note columns.
                    sheet1.Cells(i, 0).Value = i
                    sheet1.Cells(i, 0).Locked = True
                    sheet1.Cells(i, 0).HorizontalAlignment = CellHorizontalAlignment.Center
                Next

                ' 데이터 로드
                Dim savedData As String = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.GetSetting("업무부서목록", "")
                If savedData <> "" Then
                    Dim depts As String() = savedData.Split("|"c)
                    ' Loads at most 14 names into rows 1-14; with 20 saved names only the first 14
                    ' are shown, and Save writes back only what those rows hold.
                    For i As Integer = 0 To Math.Min(depts.Length - 1, 13)
                        sheet1.Cells(i + 1, 1).Value = depts(i)
                    Next
                End If

                ' The default sheets are cleared so sheet1 is the only sheet in this spread.
                deptSpread.Sheets.Clear()
                deptSpread.Sheets.Add(sheet1)
                frmDept.Controls.Add(deptSpread)

                ' 3. 하단 안내 문구
                Dim lblNote As New Label
                lblNote.Text = "*업무부서는 학교/학년행사 입력시 담당업무를 구분하기 위해 필요합니다."
                lblNote.Font = New Font("맑은 고딕", 8.5F)
                lblNote.ForeColor = Color.Gray
                lblNote.Location = New Point(20, 445)
                lblNote.Size = New Size(440, 20)
                lblNote.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left

                frmDept.Controls.Add(lblNote)

                ' 4. 저장 버튼
                Dim btnSave As New Button
                btnSave.Text = "저장"
                btnSave.Size = New Size(100, 35)
                btnSave.Location = New Point(360, 470)
                btnSave.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
                btnSave.FlatStyle = FlatStyle.Flat
                btnSave.BackColor = clrBlue
                btnSave.ForeColor = Color.White

                ' Save rebuilds the string from column 1 of rows 1-14, trimming each value and
                ' skipping blanks, so rows "교무", "", "연구" give "교무|연구".
                AddHandler btnSave.Click, Sub(s, ev)
                                              Dim saveStr As String = ""
                                              For i As Integer = 1 To 14
                                                  ' If turns an empty cell into "" before ToString, so
                                                  ' blank rows do not throw.
                                                  Dim val As String = ((If(sheet1.Cells(i, 1).Value, ""))).ToString.Trim
                                                  If val <> "" Then
                                                      If saveStr <> "" Then saveStr &= "|"
                                                      saveStr &= val
                                                  End If
                                              Next
                                              DevExpress.WindowsMailClient.Win.Data.EasyEduDb.SetSetting("업무부서목록", saveStr)
                                              ' Closing ends the ShowDialog call below. Closing
                                              ' the window any other way discards the edits,
                                              ' because only this handler saves.
                                              frmDept.Close()
                                          End Sub
                frmDept.Controls.Add(btnSave)
                ' Modal, so this method returns only after the dialog closes.
                frmDept.ShowDialog(Me)
            End Using
        End Sub

#End Region

#Region "차시별링크사이트 입력창"

        '차시별 링크사이트 입력창 나타나기 - (완전 개선된)
        '이미지 아이콘 - icon_웹 이미지 넣기
        Private Sub ShowSiteDialog()

            '그리드 상태 확인
            If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then
                ' Needs a loaded active sheet, because the dialog reads its data from the selected
                ' row.
                Exit Sub
            End If

            Dim sheet As SheetView = fpSpread.ActiveSheet
            Dim currentRow As Integer = sheet.ActiveRowIndex

            '선택행 데이터 - 단원명 차시 쪽수
            If currentRow < 1 Then Exit Sub  ' 헤더 제외

            '데이터 가져오기 - If states 추가
            Dim danwonName As String = (If((If(sheet.Cells(currentRow, 2)?.Value, "")).ToString(), ""))
            Dim chasi As String = (If((If(sheet.Cells(currentRow, 3)?.Value, "")).ToString(), ""))
            Dim pagenumber As String = (If((If(sheet.Cells(currentRow, 4)?.Value, "")).ToString(), ""))

            Using frmSite As New Form
                frmSite.Text = "차시별 링크사이트로 이동"
                frmSite.Size = New Size(550, 350)
                frmSite.StartPosition = FormStartPosition.CenterParent
                frmSite.Font = New Font("맑은 고딕", 10)

                '대단원 타이틀 추가
                Dim lblDanwon As New Label
                lblDanwon.Text = $"단원명: {danwonName}"
                lblDanwon.Font = New Font("맑은 고딕", 11, FontStyle.Bold)
                lblDanwon.ForeColor = Color.Red   '강조
                lblDanwon.Location = New Point(20, 20)
                lblDanwon.Size = New Size(400, 25)
                frmSite.Controls.Add(lblDanwon)

                '선택행의 차시 & 쪽수
                Dim lblChasi As New Label
                lblChasi.Text = $"차시: {chasi}    쪽수: {pagenumber}"
                lblChasi.Location = New Point(40, 50)
                lblChasi.Size = New Size(400, 22)
                frmSite.Controls.Add(lblChasi)

                '입력할 텍스트박스
                Dim txtSearch As New TextBox
                ' Prefilled search text joins unit, subject and grade; for example unit "분수",
                ' subject "수학" and grade 3 give "분수 수학 3학년".
                txtSearch.Text = $"{danwonName} {currentSubjectName} {thak}학년"
                txtSearch.Location = New Point(20, 90)
                txtSearch.Size = New Size(490, 30)
                frmSite.Controls.Add(txtSearch)

                '해당차시 사이트 바로 가기
                Dim lblLink As New Label
                ' Only a label: no click handler is attached to it in this method.
                lblLink.Text = "* 해당차시 사이트 바로 가기"
                lblLink.ForeColor = Color.Blue
                lblLink.Location = New Point(20, 135)
                lblLink.Size = New Size(300, 22)
                frmSite.Controls.Add(lblLink)

                ' 창 닫기 버튼
                Dim btnChgFace As New Button()
                ' Despite its caption, this button's only action is to close the dialog and return
                ' to the edit form.
                btnChgFace.Text = "교육과정편집"
                btnChgFace.Size = New Size(120, 50)
                btnChgFace.Location = New Point(400, 200)
                btnChgFace.FlatStyle = FlatStyle.Flat
                btnChgFace.BackColor = Color.FromArgb(230, 230, 230)

                AddHandler btnChgFace.Click, Sub(s, ev)
                                                 frmSite.Close()
                                             End Sub

                frmSite.Controls.Add(btnChgFace)
                frmSite.ShowDialog(Me)
            End Using
        End Sub

#End Region

        '★추가 그리드 스프레이드 로드 프리즈 묶기
        Private Sub LoadSubjectData(ByVal subjectCode As String)
            ' SuspendGridPaint returns the earlier suspend state, which is passed back to
            ' ResumeGridPaint in Finally so that state is restored afterwards.
            Dim prevSuspend As Boolean = SuspendGridPaint()
            Dim hBefore As IntPtr = IntPtr.Zero
            Try
                ' The handle is captured before loading so that a recreated grid handle can be
                ' detected and logged afterwards; reading Handle is wrapped because it can throw.
                hBefore = fpSpread.Handle  ' [진단] 호출 전 핸들 스냅샷
            Catch
            End Try
            Try
                Call LoadSubjectDataCore(subjectCode)
                Try
                    ' This comparison only writes a log line; loading continues either way.
                    If fpSpread.Handle <> hBefore Then
                        FlickerLog("🔴그리드 핸들 재생성됨(멈춤 풀림 의심) " & hBefore.ToString() & "→" & fpSpread.Handle.ToString())
                    End If
                Catch
                End Try
            Finally
                ' Reset in Finally, so it runs and painting resumes even when LoadSubjectDataCore
                ' throws.
                _lastResizeW = -1
                ResumeGridPaint(prevSuspend)
            End Try
        End Sub

    End Class
End Namespace

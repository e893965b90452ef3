' Builds the pop-ups and actions for two kinds of special cells in the year timetable sheet:
' specialist-teacher (전담) lessons, shown read-only with a button that opens the specialist's year
' timetable, and fixed periods, which can be set, released or inspected. Each action first calls
' GetDateFromCell, which turns a sheet row and column into a calendar date and period using the
' week-range text in column 2 and the dayCols block offsets. Fixing and releasing go through
' EasyEduDb with thak, tban, AppSettings.gYear and the semester from 고정학기. On success they restyle
' the cell and set its Tag to "fixed" or clear it, and both 고정막는까닭 and the release path read that
' Tag. The 전담 pop-up is tracked in eventEditForm so that opening a new one closes the previous
' one, while the fixed-time pop-up disposes itself when closed.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports DevExpress.XtraScheduler
Imports DevExpress.XtraScheduler.Drawing
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType
Imports System.Data.SQLite
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraRichEdit.API.Native


Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    '=== 멤버 변수 ===
    ' 전담 셀 소유자 추적: key="row,col" -> (전담교사, 전담시간표 셀값)

    ' ========== 전담 수업 편집 팝업 ==========
    Private Sub Show전담ViewDialog(row As Integer, col As Integer)
        ' 팝업 위치: 현재 마우스 위치
        Dim popupPos = System.Windows.Forms.Cursor.Position
        ' Without sheets or a resolvable date there is nothing to show, so the pop-up is skipped
        ' without a message.
        If Spread.Sheets.Count = 0 Then Exit Sub

        Dim dateInfo As CellDateInfo = GetDateFromCell(row, col)
        If dateInfo Is Nothing Then Exit Sub

        Try
            Dim newEventForm As Form
            ' The key has the same "row,col" form as jeondamCellOwner, e.g. row 5 and column 14
            ' give "5,14"; an absent key leaves teacher and cell value empty, and the teacher line
            ' later shows "(알 수 없음)".
            Dim shnInfo As String = row & "," & col
            Dim teacherBox As String = ""
            Dim jtCell As String = ""      ' 전담 시간표의 셀 원본값

            ' 전담 셀 조회
            If jeondamCellOwner.ContainsKey(shnInfo) Then
                teacherBox = jeondamCellOwner(shnInfo).Item1
                jtCell = jeondamCellOwner(shnInfo).Item2
            End If

            ' 본시간표 과목 정보
            Dim boSubj As String = SafeGetText(Spread.ActiveSheet, row, col)

            ' ========== 전담 시간표의 원본 셀값 사용 ==========
            ' 전담 시간표 셀값에서 과목 부분을 꺼내 사용
            If jtCell <> "" Then
                ' The subject defaults to the main sheet's text and is replaced only when
                ' splitting the stored specialist cell yields a non-empty subject part, so a cell
                ' with no recorded owner still shows what the sheet displays.
                Dim jtMok As String = ""
                Dim jtRest As String = ""
                JeondamCell.Split(jtCell, jtMok, jtRest)
                If jtMok <> "" Then boSubj = jtMok
            End If

            ' 기존 팝업이 열려 있으면 닫기
            Try
                ' Closing the previous pop-up has its own Try, so a failure there cannot stop the
                ' new one from opening; the empty Catch swallows it.
                If eventEditForm IsNot Nothing AndAlso Not eventEditForm.IsDisposed Then
                    eventEditForm.Close()
                End If
            Catch
            End Try

            newEventForm = New Form()
            eventEditForm = newEventForm
            ' The closed handler clears eventEditForm only if it still refers to this form, so
            ' closing an older pop-up after a newer one was assigned does not drop the reference
            ' to the newer one.
            AddHandler newEventForm.FormClosed, Sub(s, e)
                If eventEditForm Is newEventForm Then eventEditForm = Nothing
            End Sub
            ' Losing focus closes the pop-up, so clicking anywhere else dismisses it like a menu;
            ' with no border and TopMost set, the banner X and the 닫기 button are the other ways
            ' out.
            AddHandler newEventForm.Deactivate, Sub(s, e) newEventForm.Close()
            newEventForm.Text = "전담 수업"
            newEventForm.StartPosition = FormStartPosition.Manual
            newEventForm.Font = New Font("맑은 고딕", 10)
            newEventForm.BackColor = Color.White
            newEventForm.FormBorderStyle = FormBorderStyle.None
            newEventForm.ShowInTaskbar = False
            newEventForm.TopMost = True

            Dim popW As Integer = 430
            Dim clrGreen As Color = Color.FromArgb(0, 132, 62)
            ' dragStart holds the press point in banner coordinates; each mouse move shifts the
            ' form by the pointer's offset from it, so the grabbed point stays under the cursor.
            Dim dragStart As Point = Point.Empty

            ' ===== 드래그 배너 =====
            Dim banner As New Panel With {.Dock = DockStyle.Top, .Height = 40, .BackColor = clrGreen, .Cursor = Cursors.SizeAll}
            Dim bannerLabel As New Label With {.Text = "전담 수업", .Font = New Font("맑은 고딕", 12, FontStyle.Bold),
                .ForeColor = Color.White, .Location = New Point(12, 7), .AutoSize = True, .Cursor = Cursors.SizeAll}
            banner.Controls.Add(bannerLabel)

            ' 드래그로 팝업 이동
            AddHandler banner.MouseDown, Sub(s, e)
                If e.Button = MouseButtons.Left Then dragStart = e.Location
            End Sub
            AddHandler banner.MouseMove, Sub(s, e)
                If e.Button = MouseButtons.Left Then
                    newEventForm.Left += e.X - dragStart.X
                    newEventForm.Top += e.Y - dragStart.Y
                End If
            End Sub

            Dim btnX As New Button With {
                .Text = "X", .Size = New Size(36, 40), .Dock = DockStyle.Right,
                .FlatStyle = FlatStyle.Flat, .BackColor = clrGreen, .ForeColor = Color.White,
                .Font = New Font("맑은 고딕", 11, FontStyle.Bold), .Cursor = Cursors.Hand
            }
            btnX.FlatAppearance.BorderSize = 0
            AddHandler btnX.Click, Sub(s, e) newEventForm.Close()
            banner.Controls.Add(btnX)
            newEventForm.Controls.Add(banner)

            ' ===== 콘텐츠 영역 =====
            Dim lblW As Integer = 77

            ' addLabel and addRow build the two columns of each info line: captions at x=20 and 77
            ' px wide, values at x=105 and 300 px wide, so a value ends at 405 inside the 430 px
            ' pop-up.
            Dim addLabel As Func(Of String, Integer, Label) =
                Function(txt, ly) New Label With {
                    .Text = txt, .Location = New Point(20, ly),
                    .AutoSize = False, .Size = New Size(lblW, 25),
                    .TextAlign = ContentAlignment.MiddleLeft
                }

            Dim addRow As Func(Of String, Integer, Label) =
                Function(txt, ly) New Label With {
                    .Text = txt, .Location = New Point(105, ly),
                    .AutoSize = False, .Size = New Size(300, 25),
                    .TextAlign = ContentAlignment.MiddleLeft
                }

            ' yv starts just below the 40 px banner and grows per line; traced through, the date
            ' line sits at 52, subject at 87, teacher at 122, the notice at 157 and the buttons at
            ' 191, giving a client height of 191 + 55 = 246.
            Dim yv As Integer = 52

            ' === 날짜/교시 ===
            newEventForm.Controls.Add(New Label With {
                .Text = "날짜:  " & dateInfo.DateStr & "  " & dateInfo.Period & "교시",
                .Location = New Point(20, yv), .AutoSize = True,
                .Font = New Font("맑은 고딕", 10, FontStyle.Bold)
            })
            yv += 35
            newEventForm.Controls.Add(addLabel("과목:", yv))
            newEventForm.Controls.Add(addRow(boSubj, yv))
            yv += 35
            newEventForm.Controls.Add(addLabel("전담교사:", yv))
            newEventForm.Controls.Add(addRow(If(teacherBox <> "", teacherBox, "(알 수 없음)"), yv))

            ' ===== 안내 문구 =====
            yv += 35
            Dim lblInfo As New Label With {
                .Text = "전담 시간표는 전담 선생님이 관리합니다.",
                .Location = New Point(20, yv), .AutoSize = False,
                .Size = New Size(popW - 40, 24),
                .TextAlign = ContentAlignment.MiddleLeft,
                .Font = New Font("맑은 고딕", 9),
                .ForeColor = Color.FromArgb(120, 120, 120)
            }
            newEventForm.Controls.Add(lblInfo)
            yv += 34

            ' ===== 하단 버튼 행 (2개) =====
            Dim btnShowFull As New Button With {
                .Text = "전담연간시간표 보기", .Size = New Size(200, 34),
                .Location = New Point(20, yv)
            }
            EasyEduDesign.ApplyBarButton(btnShowFull, clrGreen, Nothing)
            ' The specialist's year timetable is opened with teacherBox, which is empty when this
            ' cell had no recorded owner.
            AddHandler btnShowFull.Click, Sub(s, e)
                ' 전담연간시간표 양식 열기
                frmLoadOrSave(teacherBox, "전담연간시간표")
            End Sub
            newEventForm.Controls.Add(btnShowFull)

            ' The close button is right-aligned with a 20 px margin: 430 − 90 − 20 puts it at
            ' x=320.
            Dim btnCanc As New Button With {
                .Text = "닫  기", .Size = New Size(90, 34),
                .Location = New Point(popW - 90 - 20, yv)
            }
            EasyEduDesign.ApplyBarButton(btnCanc, Color.FromArgb(90, 100, 110), Nothing)
            AddHandler btnCanc.Click, Sub(s, e)
                newEventForm.Close()
            End Sub
            newEventForm.Controls.Add(btnCanc)

            newEventForm.ClientSize = New Size(popW, yv + 55)

            ' Chrome and positioning come after the final ClientSize is set; Show(Me) makes the
            ' timetable window the owner, so the pop-up stays tied to it.
            ApplyPopupChrome(newEventForm)
            PositionPopupAtPoint(newEventForm, popupPos)
            newEventForm.Show(Me)
            Try : newEventForm.BringToFront() : Catch : End Try

        Catch ex As Exception
            ' Any failure while building the pop-up is reported as a warning instead of
            ' propagating to the caller.
            EduMsg.Show("전담 수업 팝업 오류: " & ex.Message, "전담 수업", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ' ========== 선택한 칸 전부에 고정시간 걸기 ==========
    ' 고정/해제 대상 칸들 — 서로 이어 고른 칸들(2칸 이상이면), 아니면 우클릭한 칸 하나
    Private Function 고정대상칸들(row As Integer, col As Integer) As List(Of Point)
        ' Points are stored as (X=column, Y=row), the reverse of this method's parameter order,
        ' and callers read p.Y as row and p.X as column; the selection is copied, so the returned
        ' list is separate from _고른칸들.
        Dim 칸들 As New List(Of Point)()
        ' A single selected cell does not count as a multi-selection, so the right-clicked cell is
        ' used; with two or more selected, the right-clicked cell is ignored unless it is among
        ' them.
        If _고른칸들.Count > 1 Then
            For Each p In _고른칸들 : 칸들.Add(p) : Next
        Else
            칸들.Add(New Point(col, row))
        End If
        Return 칸들
    End Function

    ' 칸 하나를 왜 고정으로 못 거는지(걸 수 있으면 "")
    Private Function 고정막는까닭(s As FarPoint.Win.Spread.SheetView, row As Integer, col As Integer) As String
        ' A missing Tag becomes an empty string and falls through to the text check; tags are
        ' checked first, so a holiday cell with text still reports 공휴일, and the returned reason
        ' doubles as the counting key in the summary.
        Dim 성질 = If(s.Cells(row, col).Tag, "").ToString()
        Select Case 성질
            Case "holiday" : Return "공휴일"
            Case "eventday" : Return "행사일"
            Case "vacation" : Return "방학"
            Case "event" : Return "행사·비교과"
            Case "jeondam", "jtime" : Return "전담"
            Case "ttime" : Return "특별실"
            Case "summary", "sem2_separator" : Return "표 줄"
            Case "fixed" : Return "이미 고정"
        End Select
        If SafeGetText(s, row, col).Trim() = "" Then Return "빈 칸"   ' 칸은 있으나 내용 없음
        Return ""  ' 걸 수 있는 칸
    End Function

    Private Sub 시간고정걸기(칸들 As List(Of Point))
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
        Dim s As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
        Dim 걸은수 As Integer = 0
        Dim 못건까닭 As New Dictionary(Of String, Integer)   ' 왜 안 걸렸는지 → 칸 수 (신고용)
        ' Indexed by DayOfWeek, which counts Sunday as 0, so a Monday maps to "월".
        Dim 요일이름 As String() = {"일", "월", "화", "수", "목", "금", "토"}
        Try
            For Each p In 칸들
                ' Each point is unpacked as Y=row and X=column, matching 고정대상칸들.
                Dim row As Integer = p.Y, col As Integer = p.X
                ' 공휴일/행사/방학/행사·비교과/전담/특별실/표줄/이미고정 칸은 건너뛴다
                Dim 원인 = 고정막는까닭(s, row, col)
                ' A blocked cell increments the count for its reason; a missing key reads as 0, so
                ' the first 공휴일 cell stores 1 and the next stores 2.
                If 원인 <> "" Then
                    못건까닭(원인) = If(못건까닭.ContainsKey(원인), 못건까닭(원인), 0) + 1
                    Continue For
                End If
                Dim di = GetDateFromCell(row, col)
                If di Is Nothing Then
                    못건까닭("날짜를 못 셈") = If(못건까닭.ContainsKey("날짜를 못 셈"), 못건까닭("날짜를 못 셈"), 0) + 1
                    Continue For
                End If
                Dim 칸과목 As String = SafeGetText(s, row, col).Trim()
                ' The cell text becomes a subject key via AiFitKey and is saved with its display
                ' name from SubjectCodeToName, so a code with no summary name is saved under the
                ' code itself.
                Dim aiKey As String = AiFitKey(칸과목)

                ' The semester comes from each cell's own date, not the viewed semester, so in the
                ' annual view every cell is still saved under 1학기 or 2학기.
                Dim 학기 As String = 고정학기(di.DateStr)
                Dim 요일 As String = ""
                Try
                    Dim dt As DateTime
                    ' If the date does not parse, 요일 stays empty and the row is still saved.
                    If DateTime.TryParse(di.DateStr, dt) Then 요일 = 요일이름(CInt(dt.DayOfWeek))
                Catch : End Try
                ' 교과 고정시간 저장
                EasyEduDb.Save교과고정시간(thak, 학기, AppSettings.gYear, di.DateStr, 요일, di.Period, SubjectCodeToName(aiKey), aiKey, "", "", 0, tban)
                ' The cell is restyled and locked only after the save call returns; the "fixed"
                ' Tag is what 고정막는까닭 and 시간고정풀기 test for later.
                s.Cells(row, col).Tag = "fixed"
                s.Cells(row, col).BackColor = AppSettings.ClrFixedBg
                s.Cells(row, col).ForeColor = AppSettings.ClrFixedFg
                s.Cells(row, col).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                s.Cells(row, col).Locked = True
                걸은수 += 1
            Next
        Catch ex As Exception
            ' An exception stops the loop at that cell: cells handled before it stay saved and
            ' restyled, and no summary is shown.
            EduMsg.Show("고정 오류: " & ex.Message, "이 시간 고정", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End Try
        ' With three cells fixed and two skipped as holidays, the summary reads "3칸을 고정했습니다." then
        ' "못 건 칸: 공휴일 2칸" on a new line, with several reasons joined by " · ".
        Dim 말 As String
        If 걸은수 = 0 Then
            말 = "고정할 수 있는 칸이 없습니다."
        Else
            말 = $"{걸은수}칸을 고정했습니다."
        End If
        If 못건까닭.Count > 0 Then
            말 &= vbCrLf & "못 건 칸: " & String.Join(" · ", 못건까닭.Select(Function(kv) $"{kv.Key} {kv.Value}칸"))
        End If
        If _고정검사중 Then Return   ' 학년 전체 고정 검사 중 — 단건 알림은 띄우지 않음
        ' The icon is informational when at least one cell was fixed and an exclamation when none
        ' was.
        EduMsg.Show(Me, 말, "이 시간 고정", MessageBoxButtons.OK, If(걸은수 > 0, MessageBoxIcon.Information, MessageBoxIcon.Exclamation))
    End Sub

    ' ========== 선택한 칸들의 고정시간 전부 풀기 (자기 반 것만 — 다른 반 것은 손대지 않음) ==========
    Private Sub 시간고정풀기(칸들 As List(Of Point))
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
        Dim s As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
        Dim 공통건너뜀 As Integer = 0
        Try
            For Each p In 칸들
                Dim row As Integer = p.Y, col As Integer = p.X
                ' Only cells tagged "fixed" are considered; others, and cells whose date cannot be
                ' worked out, are skipped without being counted.
                If (If(s.Cells(row, col).Tag, "").ToString() <> "fixed") Then Continue For
                Dim di = GetDateFromCell(row, col)
                If di Is Nothing Then Continue For
                ' 이 반 것만 지운다.
                Dim 지운줄 = EasyEduDb.Delete교과고정시간ThisBan(thak, 고정학기(di.DateStr), AppSettings.gYear, di.DateStr, di.Period, tban)
                If 지운줄 = 0 Then
                    ' 행이 없다 = 학년 공통으로 걸린 고정이다.
                    ' 여기서 풀면 같은 학년 다른 반까지 풀리므로 건너뛰고 끝에 알린다.
                    공통건너뜀 += 1
                    Continue For
                End If
                ' Restoring mirrors what 시간고정걸기 set: tag cleared, normal colours, regular font,
                ' and the cell unlocked for editing again.
                s.Cells(row, col).Tag = Nothing
                s.Cells(row, col).ForeColor = AppSettings.ClrNormalFg
                s.Cells(row, col).BackColor = Color.White
                s.Cells(row, col).Font = New Font("맑은 고딕", 10, FontStyle.Regular)
                s.Cells(row, col).Locked = False
            Next
        Catch ex As Exception
            ' An exception ends the loop; cells already deleted stay released and no skipped-cell
            ' notice is shown.
            EduMsg.Show("고정 해제 오류: " & ex.Message, "고정 해제", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End Try
        ' 건너뛴 칸이 있으면 알린다(학년 전체 검사 중에는 알리지 않음).
        If 공통건너뜀 > 0 AndAlso Not _고정검사중 Then
            ' The ** markers are stripped with Replace before display, so the message box shows
            ' plain text.
            EduMsg.Show(Me, (String.Format("{0}칸은 **학년 공통**으로 걸린 고정입니다 — 여기서 풀면 같은 학년 다른 반까지 풀립니다.", 공통건너뜀) & vbCrLf & "「교육과정 편집」에서 푸세요.").Replace("**", ""), "고정 해제", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ' ========== 고정 대상 학기 산출 ==========
    Private Function 고정학기(dateStr As String) As String
        Dim d As Date
        ' An unparseable date falls back to hakki: "2학기" stays 2학기 and any other value, including
        ' "연간", becomes 1학기.
        If Not DateTime.TryParse(dateStr, d) Then Return If(hakki = "2학기", "2학기", "1학기")
        ' March to July is the first semester and August to February the second, so a January date
        ' maps to 2학기.
        Return If(d.Month >= 3 AndAlso d.Month <= 7, "1학기", "2학기")
    End Function

    Private Function SubjectCodeToName(code As String) As String
        ' 과목코드 → 요약 과목명 (없으면 코드 그대로)
        Dim r = ShortToSummaryName(code)
        ' An empty result from ShortToSummaryName means no summary name is known, and the code
        ' itself is returned.
        Return If(r = "", code, r)
    End Function

    ' ========== 고정시간 정보 팝업 ==========
    Private Sub ShowFixedEditDialog(row As Integer, col As Integer)
        If Spread.Sheets.Count = 0 Then Exit Sub
        ' sheet is captured here, so the unfix action works on the sheet that was active when the
        ' pop-up opened.
        Dim sheet As SheetView = Spread.ActiveSheet
        Dim dateInfo As CellDateInfo = GetDateFromCell(row, col)
        If dateInfo Is Nothing Then Exit Sub

        Try
            ' 학기 + 연도(AppSettings.gYear)로 고정 행 조회
            Dim hk As String = If(hakki = "연간", "1학기", hakki)
            ' In the annual view the query starts with 1학기, and hk stays 1학기, which is also what
            ' DoUnfix later receives.
            Dim dt As DataTable = EasyEduDb.Get교과고정시간(thak, hk, AppSettings.gYear, -1)
            ' 연간이면 2학기도 합침
            If hakki = "연간" Then
                ' Second-semester rows are added only when there are any; if the first query
                ' returned nothing, the second table is used as is instead of merging into an
                ' empty or missing one.
                Dim dt2 As DataTable = EasyEduDb.Get교과고정시간(thak, "2학기", AppSettings.gYear, -1)
                If dt2 IsNot Nothing AndAlso dt2.Rows.Count > 0 Then
                    If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                        dt = dt2
                    Else
                        dt.Merge(dt2)
                    End If
                End If
            End If
            ' If neither query returned a table, the pop-up is skipped without a message; an empty
            ' table instead reaches the not-found notice below.
            If dt Is Nothing Then Exit Sub

            ' 해당 날짜+교시와 일치하는 행 찾기
            Dim matchRow As DataRow = Nothing
            ' Each stored 날짜 is re-formatted as yyyy-MM-dd before comparing, so rows in another
            ' parseable format still match GetDateFromCell's output; rows with unparseable dates
            ' are ignored, and the first match on date and 교시 wins.
            For Each r As DataRow In dt.Rows
                Dim dDate As DateTime
                If Not DateTime.TryParse(r("날짜").ToString(), dDate) Then Continue For
                Dim cellDateStr As String = dDate.ToString("yyyy-MM-dd")
                If cellDateStr <> dateInfo.DateStr Then Continue For
                If Convert.ToInt32(r("교시")) = dateInfo.Period Then
                    matchRow = r : Exit For
                End If
            Next
            If matchRow Is Nothing Then
                EduMsg.Show("고정시간 정보를 찾을 수 없습니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            ' 팝업 폼
            Dim infoForm As New Form()
            infoForm.Text = "고정시간 정보"
            infoForm.StartPosition = FormStartPosition.Manual
            infoForm.Font = New Font("맑은 고딕", 10)
            infoForm.BackColor = Color.White
            infoForm.FormBorderStyle = FormBorderStyle.None
            infoForm.ShowInTaskbar = False
            infoForm.TopMost = True
            ' Losing focus closes the form and closing disposes it, so each pop-up is discarded
            ' rather than reused.
            AddHandler infoForm.Deactivate, Sub(s, e) infoForm.Close()
            AddHandler infoForm.FormClosed, Sub(s, e)
                infoForm.Dispose()
            End Sub
            ' 클릭한 셀 바로 아래에 표시
            Try
                ' The form is placed under the clicked cell by converting the cell rectangle of
                ' the first viewport to screen coordinates; if that throws, it is centered on its
                ' owner instead.
                Dim cellRect = Spread.GetCellRectangle(0, 0, row, col)
                Dim belowPt = Spread.PointToScreen(New Point(cellRect.Left, cellRect.Bottom))
                infoForm.Location = belowPt
            Catch
                infoForm.StartPosition = FormStartPosition.CenterParent
            End Try

            ' 헤더/드래그 바
            Dim dragPoint As System.Drawing.Point = Point.Empty
            ' dragPoint is shared by the banner and its label and kept in banner coordinates in
            ' both cases.
            Dim Banner = New Panel With {.Dock = DockStyle.Top, .Height = 40, .BackColor = AppSettings.ClrFixedFg, .Cursor = Cursors.SizeAll}
            Dim bannerLabel = New Label With {.Text = "고정시간 정보",
                                            .Font = New Font("맑은 고딕", 12, FontStyle.Bold),
                                            .ForeColor = Color.White,
                .Location = New Point(12, 7), .AutoSize = True, .Cursor = Cursors.SizeAll}
            Banner.Controls.Add(bannerLabel)
            AddHandler Banner.MouseDown, Sub(s, e)
                                             If e.Button = MouseButtons.Left Then dragPoint = e.Location
                                         End Sub
            AddHandler Banner.MouseMove, Sub(s, e)
                                             If e.Button = MouseButtons.Left Then
                                                 infoForm.Left += e.X - dragPoint.X
                                                 infoForm.Top += e.Y - dragPoint.Y
                                             End If
                                         End Sub
            ' The label's own coordinates are shifted by its position inside the banner, so
            ' dragging on the title text moves the form the same way as dragging on the bare
            ' banner, even though the label receives those mouse events itself.
            AddHandler bannerLabel.MouseDown, Sub(s, e)
                                                  If e.Button = MouseButtons.Left Then
                                                      Dim c = CType(s, Control)
                                                      dragPoint = New Point(e.X + c.Left, e.Y + c.Top)
                                                  End If
                                              End Sub
            AddHandler bannerLabel.MouseMove, Sub(s, e)
                                                  If e.Button = MouseButtons.Left Then
                                                      Dim c = CType(s, Control)
                                                      infoForm.Left += e.X + c.Left - dragPoint.X
                                                      infoForm.Top += e.Y + c.Top - dragPoint.Y
                                                  End If
                                              End Sub
            Dim btnX = New Button With {.Text = "X", .Size = New Size(36, 40),
                                        .FlatStyle = FlatStyle.Flat, .BackColor = AppSettings.ClrFixedFg,
                                        .ForeColor = Color.White, .Dock = DockStyle.Right,
                                        .Font = New Font("맑은 고딕", 11, FontStyle.Bold), .Cursor = Cursors.Hand}
            btnX.FlatAppearance.BorderSize = 0
            AddHandler btnX.Click, Sub(s, e) infoForm.Close()
            Banner.Controls.Add(btnX)
            infoForm.Controls.Add(Banner)

            ' 표시 내용
            Dim infoTxt As String = $"날짜: {matchRow("날짜").ToString()}" & Environment.NewLine &
                                $"교시: {matchRow("교시").ToString()}" & Environment.NewLine &
                                $"교과: {matchRow("과목").ToString()}" & Environment.NewLine &
                                $"단원명: {matchRow("단원명").ToString()}" & Environment.NewLine &
                                $"학습내용: {matchRow("학습내용").ToString()}"
            ' MaximumSize caps the width at 500 px, with height 0 meaning no limit, so long 학습내용
            ' text wraps and grows the label downward.
            Dim lblInfo = New Label With {.Text = infoTxt,
                                          .Location = New Point(20, 55),
                                          .AutoSize = True, .MaximumSize = New Size(500, 0),
                                          .Font = New Font("맑은 고딕", 10)}
            infoForm.Controls.Add(lblInfo)

            ' "고정 해제" + "닫기" 버튼
            Dim yB = lblInfo.Bottom + 15
            ' Buttons are laid out from the label's final size: pW is the label's right edge plus
            ' 60, but at least 350, and yB is 15 px below the text.
            Dim pW = Math.Max(lblInfo.Right + 60, 350)

            Dim btnUnfix = New Button With {.Text = "고 정  해 제", .Size = New Size(130, 35),
                                            .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(192, 57, 43),
                                            .ForeColor = Color.White,
                                            .Font = New Font("맑은 고딕", 10, FontStyle.Bold), .Cursor = Cursors.Hand,
                                            .TextAlign = ContentAlignment.MiddleCenter}
            btnUnfix.FlatAppearance.BorderSize = 0
            ' The two buttons sit 20 px apart around the middle: with pW 350 the unfix button
            ' spans 35–165 and the close button 185–285.
            btnUnfix.Location = New Point(pW \ 2 - 140, yB)
            ' DoUnfix receives the captured sheet, the cell, the semester used for the query, the
            ' matched row and this form.
            AddHandler btnUnfix.Click, Sub(s, e) DoUnfix(sheet, row, col, hk, matchRow, infoForm)
            infoForm.Controls.Add(btnUnfix)

            Dim btnClose = New Button With {.Text = "닫 기", .Size = New Size(100, 35),
                                            .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(120, 130, 140),
                                            .ForeColor = Color.White,
                                            .Font = New Font("맑은 고딕", 10, FontStyle.Bold), .Cursor = Cursors.Hand,
                                            .Location = New Point(pW \ 2 + 10, yB),
                                            .TextAlign = ContentAlignment.MiddleCenter}
            btnClose.FlatAppearance.BorderSize = 0
            AddHandler btnClose.Click, Sub(s, e) infoForm.Close()
            infoForm.Controls.Add(btnClose)

            infoForm.ClientSize = New Size(pW, yB + 50)

            ' With no border style, the Paint handler draws a 2 px frame in the fixed colour
            ' around the form.
            AddHandler infoForm.Paint, Sub(s, e)
                                           Dim f = CType(s, Form)
                                           Using borderPen As New Pen(AppSettings.ClrFixedFg, 2)
                                               e.Graphics.DrawRectangle(borderPen, 0, 0, f.Width - 1, f.Height - 1)
                                           End Using
                                       End Sub
            ' Show, BringToFront and Activate together give the pop-up focus, so its Deactivate
            ' handler runs once the user clicks elsewhere.
            infoForm.Show(Me)
            infoForm.BringToFront()
            infoForm.Activate()
        Catch ex As Exception
            EduMsg.Show("고정시간 정보 오류: " & ex.Message, "고정시간 정보", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ' ========== 셀 위치 → 날짜/교시 ==========
    Private Function GetDateFromCell(row As Integer, col As Integer) As CellDateInfo
        If Spread.Sheets.Count = 0 Then Return Nothing
        Dim sheet As SheetView = Spread.ActiveSheet
        ' dayIdx stays -1 when the column lies outside every block, which returns Nothing; period
        ' is 1-based within the block.
        Dim dayIdx As Integer = -1
        Dim period As Integer = 0
        Dim weekText As String

        ' 어느 요일 블록(10칸)에 속하는지 찾기
        For g As Integer = 0 To 5
            ' Six ten-column day blocks are checked; for example, if dayCols(1) were 15, column 17
            ' would fall in block 1 and give period 3.
            If col >= dayCols(g) AndAlso col < dayCols(g) + 10 Then
                dayIdx = g
                period = col - dayCols(g) + 1
                Exit For
            End If
        Next
        If dayIdx < 0 Then Return Nothing

        ' 주 범위 문자열(예: "3.2~3.6")에서 시작 날짜 얻기
        weekText = SafeGetText(sheet, row, 2)
        ' Column 2 of each row holds the week range; an empty cell means the row has no week, and
        ' Nothing is returned.
        If String.IsNullOrEmpty(weekText) Then Return Nothing
        Try
            ' The range is split on "~" when present, otherwise on "-"; only the normalized start
            ' part is used, and it must contain a month-dot-day separator.
            Dim sep As Char = If(weekText.Contains("~"), "~"c, "-"c)
            Dim parts As String() = weekText.Split(sep)
            If parts.Length < 1 Then Return Nothing
            Dim startStr As String = NormalizeDate(parts(0).Trim())
            If Not startStr.Contains(".") Then Return Nothing
            Dim md As String() = startStr.Split("."c)
            Dim mon As Integer = 0
            Dim dd As Integer = 0
            ' A failed parse leaves the month or day at 0, which makes the DateTime constructor
            ' throw, and the Catch returns Nothing.
            Integer.TryParse(md(0), mon)
            Integer.TryParse(md(1), dd)
            ' An empty gYear falls back to the current year; months 1 and 2 belong to the
            ' following calendar year of the school year, so a February start is placed in gYear +
            ' 1.
            Dim yr As Integer = If(AppSettings.gYear <> "", CInt(AppSettings.gYear), DateTime.Now.Year)
            ' 1·2월은 다음 해
            If mon <= 2 Then yr += 1
            ' The start date is walked back to its Monday, so a range that starts mid-week still
            ' aligns; dayIdx then adds 0 to 5 days, e.g. block 2 in a week whose range starts on a
            ' Wednesday steps back two days and forward two, giving that Wednesday.
            Dim monday As New DateTime(yr, mon, dd)
            Do Until monday.DayOfWeek = DayOfWeek.Monday
                monday = monday.AddDays(-1)
            Loop
            Dim cellDate As DateTime = monday.AddDays(dayIdx)
            ' DateStr uses yyyy-MM-dd, the form ShowFixedEditDialog compares stored rows against
            ' and the one passed on to EasyEduDb.
            Return New CellDateInfo With {.DateStr = cellDate.ToString("yyyy-MM-dd"), .Period = period}
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Class
End Namespace

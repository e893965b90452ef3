' Shows an automatically generated plan as a preview on the weekly timetable grids, then saves it,
' regenerates it or clears it, and can open the yearly timetable. A preview is held in _preview,
' which can link to a second semester through 다른학기. Every routine walks the pieces from 조각들() and
' maps each planned cell to grid row 교시-1 and the four columns that start at 요일*4. Drawing fills
' and tints the cells and then updates the bar, apply saves each semester to the server and
' reloads the teachers, and retry clears the cells and rebuilds each piece. While a preview
' exists, 미리보기중이면막기 stops other actions.
Imports System.Linq
Imports System.Text.Json
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports FarPoint.Win.Spread

Namespace Forms

    Partial Public Class JeondamBasicTukForm
        Inherits EduXtraForm

        ''' <summary>
        ''' Each weekday takes four grid columns, so c \ 4 gives the day: for example c=9 gives day
        ''' 2, and row p=3 matches a new cell with 교시 4 on that day. Only the piece whose grid's
        ''' active sheet is g is checked.
        ''' </summary>
        Private Function 미리보기칸인가(g As SheetView, p As Integer, c As Integer) As Boolean
            If _preview Is Nothing Then Return False
            ' Any of the four columns (subject, grade, class, room) maps to the same day.
            Dim 열요일 As Integer = c \ 4
            For Each 조각 As 미리보기상태 In 조각들()
                If 조각.그리드 Is Nothing OrElse 조각.그리드.ActiveSheet IsNot g Then Continue For
                For Each k As JeondamAutoPlan.칸 In 조각.새칸
                    If k.교시 - 1 = p AndAlso k.요일 = 열요일 Then Return True
                Next
            Next
            Return False
        End Function

        Private Sub 미리보기그리기()
            If _preview Is Nothing Then Exit Sub
            ' loadingGrid stays true while cells are written by code, and Finally resets it even
            ' if a write throws.
            loadingGrid = True
            Try
                For Each 조각 As 미리보기상태 In 조각들()
                    Dim sh As SheetView = 조각.그리드.ActiveSheet
                    For Each k As JeondamAutoPlan.칸 In 조각.새칸
                        Dim r As Integer = k.교시 - 1
                        ' For example, 요일 2 with 교시 3 writes row 2, columns 8 to 11.
                        Dim c0 As Integer = k.요일 * 4
                        ' Cells outside the 6-period by 5-day grid are skipped and not drawn.
                        If r >= 0 AndAlso r < 6 AndAlso k.요일 >= 0 AndAlso k.요일 < 5 Then
                            sh.Cells(r, c0 + 0).Text = k.과목
                            sh.Cells(r, c0 + 1).Text = CStr(k.학년) & "학년"
                            sh.Cells(r, c0 + 2).Text = CStr(k.반) & "반"
                            sh.Cells(r, c0 + 3).Text = If(k.특별실, "")
                            For j As Integer = 0 To 3
                                sh.Cells(r, c0 + j).BackColor = clr미리보기
                            Next
                        End If
                    Next
                Next
            Finally
                loadingGrid = False
            End Try
            ' UpdateWeek runs after loadingGrid is reset, and any error it raises is ignored so
            ' the preview stays drawn.
            Try
                UpdateWeek()
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Resets only the background to white and leaves the text, so applied cells keep their
        ''' content. Any exception is swallowed.
        ''' </summary>
        Private Sub 미리보기색걷기()
            If _preview Is Nothing Then Exit Sub
            Try
                For Each 조각 As 미리보기상태 In 조각들()
                    Dim sh As SheetView = 조각.그리드.ActiveSheet
                    For Each k As JeondamAutoPlan.칸 In 조각.새칸
                        Dim r As Integer = k.교시 - 1
                        Dim c0 As Integer = k.요일 * 4
                        If r >= 0 AndAlso r < 6 Then
                            For j As Integer = 0 To 3
                                sh.Cells(r, c0 + j).BackColor = Color.White
                            Next
                        End If
                    Next
                Next
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Clears both the text and the tint of every preview cell, and uses the same loadingGrid
        ''' guard as drawing.
        ''' </summary>
        Private Sub 미리보기칸비우기()
            If _preview Is Nothing Then Exit Sub
            loadingGrid = True
            Try
                For Each 조각 As 미리보기상태 In 조각들()
                    Dim sh As SheetView = 조각.그리드.ActiveSheet
                    For Each k As JeondamAutoPlan.칸 In 조각.새칸
                        Dim r As Integer = k.교시 - 1
                        Dim c0 As Integer = k.요일 * 4
                        If r >= 0 AndAlso r < 6 Then
                            For j As Integer = 0 To 3
                                sh.Cells(r, c0 + j).Text = ""
                                sh.Cells(r, c0 + j).BackColor = Color.White
                            Next
                        End If
                    Next
                Next
            Finally
                loadingGrid = False
            End Try
        End Sub

        Private Sub 미리보기막대갱신()
            If _preview Is Nothing Then
                pnlPreview.Visible = False
                Exit Sub
            End If
            Dim 문구 As New List(Of String)
            Dim 목록 As List(Of 미리보기상태) = 조각들()
            ' With two semesters each gets its own "filled/target" part, for example "1학기
            ' 10/12시간"; otherwise only _preview's totals are shown.
            If 목록.Count > 1 Then
                For Each s As 미리보기상태 In 목록
                    문구.Add(String.Format("{0} {1}/{2}시간", s.학기, s.채운, s.목표합))
                Next
            Else
                문구.Add(String.Format("{0}/{1}시간", _preview.채운, _preview.목표합))
            End If
            Dim 자리없음합 As Integer = 목록.Sum(Function(s) s.자리없음)
            If 자리없음합 > 0 Then 문구.Add(String.Format("자리 없음 {0}건", 자리없음합))
            ' The attempt number is shown only after a retry, when 시도횟수 is greater than 1.
            If _preview.시도횟수 > 1 Then 문구.Add(String.Format("{0}번째 안", _preview.시도횟수))
            lblPreview.Text = String.Join("  ·  ", 문구)
            ' The text is red when any cell had no place, and brown otherwise.
            lblPreview.ForeColor = If(자리없음합 > 0, Color.FromArgb(180, 40, 40), Color.FromArgb(120, 80, 10))
            lblPreview.AutoSize = True
            ' Width is measured from a worst-case sample string, not the current text, so the
            ' layout does not shift as the numbers change.
            Dim 글폭 As Integer = TextRenderer.MeasureText(If(목록.Count > 1, "1학기 99/99시간  ·  2학기 99/99시간  ·  자리 없음 99건  ·  99번째 안", "99/99시간  ·  자리 없음 99건  ·  99번째 안"), lblPreview.Font).Width
            Dim 버튼폭 As Integer = btnPreviewApply.Width + 8 + btnPreviewRetry.Width + 8 + btnPreviewCancel.Width
            Dim 전체폭 As Integer = 버튼폭 + 18 + 글폭
            ' Space is left for the vertical scrollbar when gridPanel scrolls.
            Dim 가용폭 As Integer = gridPanel.ClientSize.Width - 20 - If(gridPanel.AutoScroll, 18, 0)
            ' Buttons and label are centred as one block: with 가용폭 1000 and 전체폭 600 the block
            ' starts at 200, and it never starts left of 12.
            Dim 왼쪽 As Integer = Math.Max(12, (가용폭 - 전체폭) \ 2)
            For Each btn As Button In New Button() {btnPreviewApply, btnPreviewRetry, btnPreviewCancel}
                btn.Location = New Point(왼쪽, 6)
                왼쪽 += btn.Width + 8
            Next
            ' After the loop, 왼쪽 sits 8 past the last button, so the label starts 18 after it,
            ' matching the 18 counted in 전체폭.
            lblPreview.Left = 왼쪽 + 10
            ' Centres the label vertically in the 44-pixel bar.
            lblPreview.Top = (44 - lblPreview.Height) \ 2
            ' One line per semester that has yearly fitting and a non-empty forecast.
            Dim 연간줄 As List(Of String) = 목록.Where(Function(s) s.연간맞춤 AndAlso s.예상연간 <> "").Select(Function(s) String.Format("예상({0}): ", s.학기) & s.예상연간).ToList()
            If 연간줄.Count > 0 Then
                lblPreviewYear.Text = String.Join(vbCrLf, 연간줄)
                ' Green only when every piece has an error sum of 0.
                lblPreviewYear.ForeColor = If(목록.All(Function(s) s.오차합 = 0), Color.FromArgb(21, 115, 71), Color.FromArgb(150, 60, 20))
                lblPreviewYear.Left = btnPreviewApply.Left
                lblPreviewYear.Top = 44
                lblPreviewYear.Visible = True
            Else
                lblPreviewYear.Visible = False
            End If
            pnlPreview.Visible = True
            pnlPreview.BringToFront()
            Try
                Grid레이아웃()
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Opens the yearly timetable with its automatic run switched on.
        ''' </summary>
        Private Sub 연간시간표열기AI(교사명 As String)
            연간시간표열기(교사명, True)
        End Sub

        Private Sub btnYear_Click(sender As Object, e As EventArgs)
            If 미리보기중이면막기() Then Exit Sub
            Dim 교사명 As String = ""
            ' An out-of-range curIdx leaves the teacher name empty.
            If curIdx >= 0 AndAlso curIdx < teachers.Count Then 교사명 = If(teachers(curIdx).Name, "").Trim
            ' The yearly view uses saved data, so unsaved edits ask for confirmation first.
            If dirty Then
                If EduMsg.Show(Me, "저장하지 않은 기본시간표가 있습니다. 연간시간표는 저장된 것으로 펼칩니다." & vbLf & "그래도 열까요?", "전담 연간시간표", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
            End If
            연간시간표열기(교사명, False)
        End Sub

        Private Sub 연간시간표열기(교사명 As String, 연쇄 As Boolean)
            Dim 시작 As New YearLaunchState()
            시작.AutoRunEnabled = 연쇄
            Try
                ' The teacher name reaches the yearly form through a process environment variable
                ' set before the form is created.
                Environment.SetEnvironmentVariable("EASYEDU_JEONDAM_TEACHER", 교사명)
                창관리.하나만열기(GetType(JeondamYearTimetableForm), New Func(Of Form)(AddressOf 시작.CreateForm), Me)
            Catch ex As Exception
                ' On failure the variable is cleared so a later opening does not pick up this
                ' name.
                Environment.SetEnvironmentVariable("EASYEDU_JEONDAM_TEACHER", "")
                EduMsg.Show(Me, "연간시간표를 열지 못했습니다: " & ex.Message, "자동으로 짜기")
            End Try
        End Sub

        ''' <summary>
        ''' Returns True after telling the user, so callers can Exit Sub while a preview is pending.
        ''' </summary>
        Private Function 미리보기중이면막기() As Boolean
            If _preview Is Nothing Then Return False
            EduMsg.Show(Me, "미리보기를 먼저 [적용] 또는 [취소]하십시오.", "자동으로 짜기", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return True
        End Function

        Private Sub btnPreviewApply_Click(sender As Object, e As EventArgs)
            If _preview Is Nothing Then Exit Sub
            Dim pv As 미리보기상태 = _preview
            Dim 이전커서 As Cursor = Me.Cursor
            Try
                Me.Cursor = Cursors.WaitCursor
                ' The display name is used when 교사명 is empty. It is also the author name when
                ' myName is empty.
                Dim 교사 As String = If(If(pv.교사명, "") <> "", pv.교사명, pv.대상이름)
                Dim 요약 As New List(Of String)
                For Each 조각 As 미리보기상태 In 조각들()
                    ' Existing cells and new cells are sent together, so each save holds the
                    ' semester's full timetable for the target.
                    Dim 모든칸 As List(Of JeondamAutoPlan.칸) = 조각.내칸.Concat(조각.새칸).ToList()
                    Dim 행들 As New List(Of Dictionary(Of String, String))
                    For Each k As JeondamAutoPlan.칸 In 모든칸
                        행들.Add(New Dictionary(Of String, String) From {
                            {"day", k.요일.ToString()},
                            {"time", (k.교시 - 1).ToString()},
                            {"subject", k.과목},
                            {"grade", k.학년.ToString()},
                            {"cls", k.반.ToString()},
                            {"room", If(k.특별실, "")}})
                    Next
                    Dim 결과 As Integer = EduApiClient.TukPlanSave(sido, schoolFull, tyear, 조각.학기, 조각.대상id, 교사, If(myName <> "", myName, 교사), DateTime.Now.ToString("yyyy-MM-dd HH:mm"), 행들)
                    ' -2 means the server refused the save, and its own error text is shown if it
                    ' gave one. Like any other negative result, it stops the loop, so later
                    ' semesters are not sent and the preview stays open.
                    If 결과 = -2 Then
                        EduMsg.Show(조각.학기 & " — " & If(EduApiClient.LastServerError <> "", EduApiClient.LastServerError, "다른 전담과 겹쳐 서버가 저장을 거부했습니다."), "저장 안 됨", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    End If
                    If 결과 < 0 Then
                        EduMsg.Show(Me, 조각.학기 & " 시간표를 서버에 저장하지 못했습니다.", "자동으로 짜기", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Exit Sub
                    End If
                    요약.Add(If(pv.다른학기 IsNot Nothing, 조각.학기 & " ", "") & 조각.대상과목 & " " & CStr(조각.새칸.Count) & "칸")
                Next
                미리보기색걷기()
                ' The preview is cleared only after every semester saved.
                _preview = Nothing
                pnlPreview.Visible = False
                Try
                    Grid레이아웃()
                Catch
                End Try
                LoadTeachers()
                ' Picks a row with the saved id whose Subjects contain the target subject;
                ' otherwise the first row with that id; otherwise the current index.
                Dim 고를 As Integer = -1
                For w As Integer = 0 To teachers.Count - 1
                    If teachers(w).Id = pv.대상id Then
                        If 고를 < 0 Then 고를 = w
                        Dim 과목들 As String = If(teachers(w).Subjects, "")
                        If pv.대상과목 = "" OrElse 과목들.Contains(pv.대상과목) Then
                            고를 = w
                            Exit For
                        End If
                    End If
                Next
                If 고를 >= 0 Then
                    SelectTeacher(고를)
                ElseIf curIdx >= 0 Then
                    SelectTeacher(curIdx)
                End If
                Try
                    방빈칸표시(pv.방빈시간)
                Catch
                End Try
                Dim 안내 As String = String.Format("{0} {1} 적용", JeondamGridStyle.표시아이디(pv.대상이름), String.Join(" · ", 요약))
                If pv.남은과목.Count > 0 Then 안내 &= String.Format("  ·  남은 과목: {0} — 그 줄을 골라 다시 [자동으로 짜기]", String.Join(", ", pv.남은과목))
                lblCheck.Text = 안내
                lblCheck.ForeColor = Color.FromArgb(21, 115, 71)
                ' Offers the yearly follow-up only for yearly-fitting previews, and only when
                ' EASYEDU_088PREVIEWCAP is not "1".
                If pv.연간맞춤 AndAlso Environment.GetEnvironmentVariable("EASYEDU_088PREVIEWCAP") <> "1" Then
                    If EduMsg.Show(Me, "연간시간표로 이어갈까요?" & vbLf & "(전체정렬 → 시수자동맞춤 미리보기)", "자동으로 짜기", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                        연간시간표열기AI(If(If(pv.교사명, "") <> "", pv.교사명, pv.대상이름))
                    End If
                End If
            Catch ex As Exception
                EduMsg.Show(Me, "적용하다 문제가 생겼습니다: " & ex.Message, "자동으로 짜기")
            Finally
                Me.Cursor = 이전커서
            End Try
        End Sub

        Private Sub btnPreviewRetry_Click(sender As Object, e As EventArgs)
            If _preview Is Nothing Then Exit Sub
            Dim pv As 미리보기상태 = _preview
            미리보기칸비우기()
            pnlPreview.Visible = False
            ' The attempt count becomes the retry seed, so the next generation can differ from
            ' this one.
            _재시도씨앗 = pv.시도횟수
            ' The pieces are collected before _preview is cleared.
            Dim 이전조각 As List(Of 미리보기상태) = 조각들()
            _preview = Nothing
            Dim 새조각 As New List(Of 미리보기상태)
            For Each 조각 As 미리보기상태 In 이전조각
                활성학기바꿈(조각.그리드)
                Dim 새안 As 미리보기상태 = 자동짜기다시(조각)
                If 새안 IsNot Nothing Then 새조각.Add(새안)
            Next
            활성학기바꿈(이전조각(0).그리드)
            If 새조각.Count = 0 Then
                EduMsg.Show(Me, "새로 놓을 자리가 없습니다.", "자동으로 짜기")
            Else
                ' The first rebuilt piece becomes the preview, and a second one is linked as the
                ' other semester.
                _preview = 새조각(0)
                If 새조각.Count > 1 Then _preview.다른학기 = 새조각(1)
                미리보기그리기()
                미리보기막대갱신()
            End If
        End Sub

    End Class
End Namespace

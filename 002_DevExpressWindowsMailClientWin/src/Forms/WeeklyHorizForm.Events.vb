' Event-side members of WeeklyHorizForm: thin handlers that forward to the form's navigation,
' reload, save and close routines, plus small nested classes that carry state into callbacks.
' ReloadWeek reloads the week ranges, clamps currentWeek to maxWeek, then loads that week and
' refreshes the display, in that order. ScrollBottomTimer scrolls the spreadsheet once to its last
' visible row, and SwitchTypeHandler switches the form to a stored type. PeriodFilter matches rows
' by Sun, and PreviewHost shows the style dialog over a preview form.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly

Namespace Forms

    Partial Public Class WeeklyHorizForm
        Inherits EduXtraForm

        ' ===== 서식도구모음 폼설정 + 네비게이션 =====

        ' ===== 우측 명령 버튼 =====

        ' ===== 하단 상태바 =====

        ' ===== 스프레드시트 =====

        ' ===== 컨텍스트 메뉴 =====

#Region "===== 연간시간표 수정 시 자동 새로고침 ====="

        ''' <summary>
        ''' Detaches the form from the EasyEduDb change events. An event reached through the type
        ''' keeps its subscribers reachable, so without this a closed form would stay alive and
        ''' still be notified.
        ''' </summary>
        Private Sub UnsubscribeDataChanged()
            RemoveHandler EasyEduDb.교육과정Changed, AddressOf On교육과정Changed외부
            RemoveHandler EasyEduDb.연간시간표Changed, AddressOf On연간시간표Changed외부
        End Sub
#End Region

#Region "===== 주간 네비게이션 ====="

        Private Sub PrevWeek()
            NavigateWeek(-1)
        End Sub

        Private Sub NextWeek()
            NavigateWeek(1)
        End Sub
#End Region

#Region "===== 하단 우측 버튼 이벤트 ====="

        Private Sub ReloadWeek()
            LoadWeekRangesFromDb()

            ' 리로드 후 현재 주차 번호를 최대 주차 이하로 제한
            If currentWeek > maxWeek Then
                currentWeek = maxWeek
            End If

            ' 현재 주차 데이터 로드
            LoadWeekData()

            ' 화면 갱신
            UpdateDisplay()
        End Sub

        Private Sub Dismiss()
            MyBase.Close()
        End Sub
#End Region

#Region "===== 서식폼 설정 ====="

        Private Sub OpenYearTimetable()
            YearTimetableForm.FocusOrCreate(Me)
        End Sub

        Private Sub ToggleMenuPanel()
            ' 서식편집 설정 메뉴 토글
            menuPanel.Visible = Not menuPanel.Visible
            ' The button's arrow mirrors the new panel state: ▲ when the panel is open.
            btnPumsetting.Text = If(menuPanel.Visible, "폼설정 ▲", "폼설정 ▼")
        End Sub
#End Region

#Region "===== 주간학습안내 ====="

        Private Sub SaveBookOfWeekClicked()
            SaveBookOfWeek()
        End Sub

        Private Sub SaveDajimClicked()
            SaveDajim()
        End Sub
#End Region

        Private Sub CloseForm()
            MyBase.Close()
        End Sub

        Friend NotInheritable Class PreviewHost
            Public PreviewForm As WeeklyPrintPreviewForm

            Friend Function ShowStyleDialog() As Boolean
                ' Shown modally with PreviewForm as owner. Saved is read before Using disposes the
                ' form.
                Using styleForm As New WeeklyDocStyleForm()
                    styleForm.ShowDialog(PreviewForm)
                    Return styleForm.Saved
                End Using
            End Function
        End Class

        Friend NotInheritable Class PeriodFilter
            Public SundayValue As Integer

            ''' <summary>
            ''' As an instance method it carries SundayValue into a predicate delegate. It is true
            ''' only for rows whose Sun equals that value.
            ''' </summary>
            Friend Function MatchesSunday(x As CurriculumRow) As Boolean
                Return x.Sun = SundayValue
            End Function
        End Class

        Friend NotInheritable Class ScrollBottomTimer
            Public ScrollTimer As Timer
            Public OwnerForm As WeeklyHorizForm

            ''' <summary>
            ''' Copies only ScrollTimer, so OwnerForm must be assigned before the tick.
            ''' </summary>
            Public Sub New(other As ScrollBottomTimer)
                If other IsNot Nothing Then ScrollTimer = other.ScrollTimer
            End Sub

            Friend Sub OnTick(sender As Object, e As EventArgs)
                ScrollToLastVisibleRow()
            End Sub

            Friend Sub ScrollToLastVisibleRow()
                ' The timer is stopped and disposed first, so the scroll runs once per timer.
                ScrollTimer.Stop()
                ScrollTimer.Dispose()
                Try
                    If OwnerForm.fpSpread1.Sheets.Count = 0 OrElse OwnerForm.fpSpread1.ActiveSheet Is Nothing Then Return
                    Dim sheet As FarPoint.Win.Spread.SheetView = OwnerForm.fpSpread1.ActiveSheet
                    Dim lastRow As Integer = sheet.RowCount - 1
                    For r As Integer = lastRow To 0 Step -1
                        ' Rows 1 or less high count as hidden even when Visible, so the search
                        ' continues upward past them.
                        If sheet.Rows(r).Visible AndAlso sheet.Rows(r).Height > 1.0F Then
                            ' Brings the found row to the bottom of the first row viewport.
                            OwnerForm.fpSpread1.ShowRow(0, r, FarPoint.Win.Spread.VerticalPosition.Bottom)
                            Exit For
                        End If
                    Next
                Catch
                End Try
            End Sub
        End Class

        Friend NotInheritable Class SwitchTypeHandler
            Public TypeId As Integer
            Public OwnerForm As WeeklyHorizForm

            Public Sub New(other As SwitchTypeHandler)
                ' Copies only TypeId, so OwnerForm must be assigned before OnTick runs.
                If other IsNot Nothing Then TypeId = other.TypeId
            End Sub

            Friend Sub OnTick(sender As Object, e As EventArgs)
                SwitchToStoredType()
            End Sub

            Friend Sub SwitchToStoredType()
                OwnerForm.SwitchToType(TypeId)
            End Sub
        End Class

    End Class

End Namespace

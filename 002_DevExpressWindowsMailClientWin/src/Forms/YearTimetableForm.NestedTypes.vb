' Supporting types and small event handlers for the year timetable form. It holds a record pairing
' an event cell with the fixed class it overlaps, a focusable flicker-free panel, and a cell
' snapshot. It also has a screen-capture helper and button, scroll and resize handlers that pass
' their work to other form methods. At namespace level it adds classes shared by both timetable
' windows: a cell's date, a named restore record, a mouse-wheel message filter and a move-history
' entry.
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
    Partial Public Class YearTimetableForm
        Inherits EduXtraForm

        ''' <summary>
        ''' Plain data holder for one event-versus-fixed-class overlap. Its string fields start as
        ''' empty strings, so code can read them without first checking for Nothing, while the
        ''' integer fields start at 0.
        ''' </summary>
        Private Class EventFixedConflict
            Public Row As Integer        ' 전담 행 인덱스 (이동 타겟 검색용)
            Public Col As Integer
            Public 교시 As Integer
            Public LocLabel As String = ""
            Public EventText As String = ""   ' 행사 내용 (원본 셀 값)
            Public FixedText As String = ""   ' 겹친 전담 수업 내용 (고정 시트 셀 값, 예: "체육1")
            ' ── 이 전담 수업의 고정 시간표 항목 필드들 (이동 후 해당 전담이 새 칸으로 옮겨갈 때
            '    이동여행이 이 필드들을 next 레코드에 그대로 복사 — 같은 학년·반·과목·교사·요일·날짜
            '    조건으로 취급) ──
            Public 행사날짜 As String = ""
            Public 고정종류 As String = ""
            Public 고정요일 As String = ""
            Public 고정날짜 As String = ""
            Public 고정학기 As String = ""
            Public 고정학년 As Integer
            Public 고정반 As Integer
            Public 고정연도 As String = ""
        End Class

        Private Class MvPanel
            Inherits Panel
            Public Sub New()
                ' DoubleBuffered with ResizeRedraw repaints the whole surface on every resize
                ' without flicker. The Selectable style and TabStop let the panel take keyboard
                ' focus, which a plain Panel does not.
                DoubleBuffered = True
                ResizeRedraw = True
                SetStyle(ControlStyles.Selectable, True)
                TabStop = True
            End Sub
        End Class

        ' ── 셀 스냅샷 ──
        Private Class CellShot
            ''' <summary>
            ''' One grid cell's row, column, value and text, plus two colours kept as integers that
            ''' default to 0.
            ''' </summary>
            Public R, C As Integer
            Public V As String = ""
            Public T As String = ""
            Public BC As Integer = 0
            Public FC As Integer = 0
        End Class

        ''' <summary>
        ''' Copies what is on screen at the spread's position, so any window covering the grid shows
        ''' up in the image. On any exception, such as a zero-sized spread, the partly built bitmap
        ''' is disposed and Nothing is returned. Callers must check for Nothing and dispose the
        ''' result.
        ''' </summary>
        Private Function CaptureSpreadImage() As System.Drawing.Bitmap
            Dim bmp As System.Drawing.Bitmap = Nothing
            Try
                Dim pt = Spread.PointToScreen(System.Drawing.Point.Empty)
                bmp = New System.Drawing.Bitmap(Spread.Width, Spread.Height)
                Using g = System.Drawing.Graphics.FromImage(bmp)
                    g.CopyFromScreen(pt.X, pt.Y, 0, 0, New System.Drawing.Size(Spread.Width, Spread.Height))
                End Using
                Return bmp
            Catch
                If bmp IsNot Nothing Then bmp.Dispose()
                Return Nothing
            End Try
        End Function

        Private Sub OnFullSortClick(s As Object, ev As EventArgs)
            ' Sorting runs only when thak is 2 or less; otherwise an information box is shown and
            ' nothing is changed.
            If thak > 2 Then
                EduMsg.Show("1-2학년만 해당됩니다.", "알림",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            RunFullSort(True)
        End Sub

        Private Sub OnHoursCheckClick(s As Object, ev As EventArgs)
            UpdateHoursSummary(False)
            ShowHoursComparisonMessage()   ' 검토 기능: 기준 대비 넘치거나 부족한 교과 메시지
        End Sub

        Private Sub OnSaveClick(s As Object, ev As EventArgs)
            ' 한 시트 넘어가면(읽기 시트) 저장 금지
            If BlockIfRestoreView() Then Return
            ' The hours summary is updated only after the restore-view check lets the save go
            ' ahead.
            UpdateHoursSummary(False)
            SaveData()
        End Sub

        Private Sub OnSpreadLeftChanged(sender As Object, e As FarPoint.Win.Spread.LeftChangeEventArgs)
            ' Scrolling and column-width changes both end in PositionToolPanel, so the tool panel
            ' stays aligned with the grid.
            RepositionToolPanelAfterScroll()
        End Sub

        Private Sub RepositionToolPanelAfterScroll()
            PositionToolPanel()
        End Sub

        Private Sub OnColumnWidthChanged(sender As Object, e As FarPoint.Win.Spread.ColumnWidthChangedEventArgs)
            RepositionToolPanelAfterResize()
        End Sub

        Private Sub RepositionToolPanelAfterResize()
            PositionToolPanel()
        End Sub

        Private Sub ResetViewFocus()
            ClearMonthFocus()
            ' The week-view handler works as a toggle, so it is called only when weekly mode is
            ' on, which switches the view off weekly mode.
            If _weeklyMode Then OnWeekViewClick(Nothing, EventArgs.Empty)  ' 월간↔주간 토글
        End Sub

        Private Sub SelectThreeViewMode()
            SetMultiView(3)
        End Sub

        Private Sub SelectTwoViewMode()
            SetMultiView(2)
        End Sub

        Private Sub SelectOneViewMode()
            SetMultiView(1)
        End Sub

        Private Sub FocusMultiHost()
            multiHost.Focus()
        End Sub

        ''' <summary>
        ''' Layout, resize and scroll all lead to the same repositioning of the refill button.
        ''' </summary>
        Private Sub RefillButtonLayoutHandler()
            PositionBigoRefillButton()
        End Sub

        Private Sub RefillButtonResizeHandler()
            PositionBigoRefillButton()
        End Sub

        Private Sub RefillButtonScrollHandler()
            PositionBigoRefillButton()
        End Sub

        Private Sub HideBasicFitBadge()
            ' Any exception raised while hiding the badge is ignored.
            Try : lblBasicFitBadge.Visible = False : Catch : End Try
        End Sub

        Private Function IsAxisSubjectMove(m As AiFitMove) As Boolean
            ' A move counts when either its before or its after key matches AiFitAxisSubject, so
            ' moves both into and out of that subject return True.
            Return AiFitKey(m.Before) = AiFitAxisSubject OrElse AiFitKey(m.After) = AiFitAxisSubject
        End Function
    End Class

    ' 두 연간시간표 창(담임·전담)이 함께 쓰는 칸 날짜, 되살리기 기록, 시수표 휠 막기, 이동 이력
    Friend Class CellDateInfo
        Public DateStr As String   ' "2026-04-22" or "2026-04-06~10"
        Public Period As Integer   ' 어느 교시의 날짜인지
    End Class

    Friend Class 되살리기수
        Public 이름 As String = ""
        ''' <summary>
        ''' Each tuple saves one cell's row, column, text, tag and background colour, so the cell
        ''' can be written back as it was.
        ''' </summary>
        Public 칸들 As New List(Of Tuple(Of Integer, Integer, String, Object, Color))  ' Row, Col, Text, Tag, BackColor
        Public 통건드림 As Boolean = False
    End Class

    Friend Class SisuWheelBlocker
        Implements IMessageFilter
        Public Target As Control
        Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements IMessageFilter.PreFilterMessage
            ' &H20A is WM_MOUSEWHEEL. Returning True swallows the message, so only wheel messages
            ' are ever filtered.
            If m.Msg <> &H20A Then Return False   ' WM_MOUSEWHEEL
            Try
                If Target Is Nothing OrElse Target.IsDisposed OrElse Not Target.Visible Then Return False
                ' The wheel is blocked only while the cursor is over the visible Target's client
                ' area, measured in screen coordinates. A missing, disposed or hidden target, or
                ' any exception, lets the message pass through.
                Return Target.RectangleToScreen(Target.ClientRectangle).Contains(System.Windows.Forms.Cursor.Position)
            Catch
                Return False
            End Try
        End Function
    End Class

    ' ── 이동 이력 (되돌리기/실행취소용) ──
    Friend Class AiFitMove
        ''' <summary>
        ''' One entry of the move history, holding the cell, its week, day and period, and the
        ''' subject text before and after the move.
        ''' </summary>
        Public Row, Col As Integer
        Public Week As String, DayName As String, Period As Integer
        Public Before, After As String            ' 과목 문자열
        Public Note As String = ""                ' ★이동 / ★말 / (빈문자=나빠짐)
        Public Why As String = ""                 ' 그 이유 설명
    End Class
End Namespace

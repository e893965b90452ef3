' Shows a modal lesson-plan dialog for one curriculum grid row. The grade, unit, lesson and period
' are read from the row, and the subject falls back to currentSubject. If no plan text is
' produced, it shows an error message and returns. Otherwise it opens a dialog that renders the
' plan through LessonPlanToText. The dialog also lists other saved plans for the same unit from
' EduApiClient.LessonList, and double-clicking one replaces the text shown. The copy button always
' copies the plan that is currently selected.
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms

    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

        ''' <summary>
        ''' r supplies the current row's column values, and gi is that row's index into both the
        ''' grid and dtAll, so the two must be in the same row order.
        ''' </summary>
        Private Sub ShowLessonPlan(r As DataRow, gi As Integer, dtAll As DataTable, grid As DataGridView)

            ' 셀에서 직접 읽어서 폼에 전달
            Dim curGrade As String = r("de").ToString()
            Dim curUnit As String = r("ju").ToString()
            Dim curLesson As String = r("cha").ToString()
            Dim curPeriod As String = r("haek").ToString()
            Dim curSubj As String = ""
            ' The sub2 column may not exist on every table, so the exception is swallowed and a
            ' blank or missing subject falls back to the form's currentSubject.
            Try
                curSubj = r("sub2").ToString().Trim()
            Catch
            End Try
            If curSubj = "" Then curSubj = currentSubject

            ' 성취기준: 5~7번 열에서 수집
            Dim cutChawons As New List(Of String)
            Try
                For ci As Integer = 5 To 7
                    Dim c As String = (If(grid.Rows(gi).Cells(ci).Value, "")).ToString().Trim()
                    If c <> "" AndAlso Not cutChawons.Contains(c) Then cutChawons.Add(c)
                Next
            Catch
            End Try

            Dim sbPrev As New StringBuilder()
            Dim pStart As Integer = Math.Max(0, gi - 2)
            Dim pEnd As Integer = Math.Min(dtAll.Rows.Count - 1, gi + 2)
            For pi As Integer = pStart To pEnd
                If pi = gi Then Continue For
                sbPrev.AppendLine("- " & dtAll.Rows(pi)("cha").ToString() & " " & dtAll.Rows(pi)("ju").ToString())
            Next

            ' The header block is passed to LessonPlanToText with each sheet. For example,
            ' curLesson "3" yields "3차시  (40분)" on the first line, and curUnit follows on a second
            ' line after vbCrLf.
            Dim unitInfo As String = Me.thak & "학년 " & Me.hakki & "  " & SubjLabel(curSubj) & "  |  " &
                                     curGrade & "  |  " & curLesson & "차시  (40분)" & vbCrLf &
                                     "학습주제 : " & curUnit

            ' completeSheet and lastErr are captured by the busy-run lambda and by the dialog
            ' handlers below. The double-click handler reassigns completeSheet, which is what
            ' makes the copy button follow the selection.
            Dim completeSheet As String = Nothing
            Dim lastErr As String = ""
            EduBusy.Run(Me, "수업설계",
                Sub(ctx)
                End Sub, False)

            ' Both a Nothing and an empty sheet stop here before any dialog control is built, and
            ' lastErr is appended under the message.
            If String.IsNullOrEmpty(completeSheet) Then
                EduMsg.Show("지도안을 만들지 못했습니다." & vbCrLf & lastErr, "수업설계",
                             MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If

            ' Using disposes the dialog and its child controls once ShowDialog returns, so the
            ' handlers that close over these locals cannot fire after that.
            Using dlg As New Form()
                dlg.Text = "수업지도안 — " & curUnit
                dlg.Size = New Size(1280, 860)
                dlg.StartPosition = FormStartPosition.CenterParent
                dlg.Font = New Font("맑은 고딕", 10.0F)
                dlg.BackColor = Color.White

                Dim hdr As New Panel() With {.Dock = DockStyle.Top, .Height = 54,
                                             .BackColor = Color.FromArgb(122, 96, 180)}
                Dim lblT As New Label() With {.Text = "📝 수업지도안 (40분)", .ForeColor = Color.White,
                                              .BackColor = Color.Transparent,
                                              .Font = New Font("맑은 고딕", 13.0F, FontStyle.Bold),
                                              .Location = New Point(20, 12), .AutoSize = True}
                hdr.Controls.Add(lblT)
                dlg.Controls.Add(hdr)

                ' The label shows lastErr even when a sheet exists; an empty lastErr leaves the
                ' line blank.
                Dim lblI As New Label() With {.Text = lastErr,
                                              .Location = New Point(22, 64), .Size = New Size(900, 22),
                                              .ForeColor = Color.FromArgb(150, 60, 60),
                                              .Font = New Font("맑은 고딕", 9.5F)}
                dlg.Controls.Add(lblI)

                ' Anchoring on all four sides lets the text area grow with the dialog. The list
                ' and buttons are anchored right or bottom, so they keep their place beside it.
                Dim rc As New RichTextBox() With {.Location = New Point(22, 92), .Size = New Size(880, 660),
                                                  .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right,
                                                  .ReadOnly = True, .BorderStyle = BorderStyle.FixedSingle,
                                                  .Font = New Font("맑은 고딕", 10.5F), .BackColor = Color.White}
                rc.Text = LessonPlanToText(completeSheet, unitInfo)
                dlg.Controls.Add(rc)

                Dim lblLP As New Label() With {.Text = "같은 차시 다른 지도안", .Location = New Point(920, 92),
                                               .AutoSize = True,
                                               .Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold),
                                               .Anchor = AnchorStyles.Top Or AnchorStyles.Right,
                                               .ForeColor = Color.FromArgb(90, 70, 140)}
                Dim lbLP As New ListBox() With {.Location = New Point(920, 120), .Size = New Size(320, 632),
                                                .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Right,
                                                .Font = New Font("맑은 고딕", 9.5F), .BorderStyle = BorderStyle.FixedSingle}
                dlg.Controls.Add(lblLP)
                dlg.Controls.Add(lbLP)

                ' Only Item4 (the sheet), Item5 (a count appended as "번 봄" when above zero), Item6
                ' and Item7 (the list label) are used. If LessonList throws, savedList stays
                ' Nothing and only the placeholder line appears.
                Dim savedList As List(Of Tuple(Of Integer, String, String, String, Integer, String, String)) = Nothing
                Try
                    savedList = EduApiClient.LessonList(Me.thak, curSubj, curUnit)
                Catch
                End Try
                If savedList IsNot Nothing Then
                    For Each t In savedList
                        lbLP.Items.Add(t.Item6 & " · " & t.Item7 &
                                       If(t.Item5 > 0, " · " & t.Item5 & "번 봄", ""))
                    Next
                End If
                ' The placeholder keeps the list from looking broken. It never maps to a saved
                ' plan because savedList is then Nothing or empty.
                If lbLP.Items.Count = 0 Then lbLP.Items.Add("(아직 없습니다)")

                AddHandler lbLP.DoubleClick, Sub(_s, _e)
                                                ' List indexes map one-to-one onto savedList because
                                                ' the items were added in the same order. The bounds
                                                ' check rejects a click on the placeholder, where
                                                ' idx is 0 and Count is 0.
                                                Dim idx As Integer = lbLP.SelectedIndex
                                                If idx < 0 OrElse savedList Is Nothing OrElse Not (idx < savedList.Count) Then Return
                                                Dim t = savedList(idx)
                                                ' A missing tuple or sheet is ignored and the
                                                ' current text stays. Errors while rendering are
                                                ' swallowed, but completeSheet has already been
                                                ' reassigned at that point.
                                                If t Is Nothing OrElse t.Item4 Is Nothing Then Return
                                                Try
                                                    completeSheet = t.Item4
                                                    rc.Text = LessonPlanToText(completeSheet, unitInfo)
                                                Catch
                                                End Try
                                            End Sub

                Dim btnCopy As New Button() With {.Text = "글자 복사", .Size = New Size(120, 40),
                                                  .Location = New Point(920, 764),
                                                  .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right,
                                                  .FlatStyle = FlatStyle.Flat,
                                                  .BackColor = Color.White, .ForeColor = Color.FromArgb(90, 70, 140),
                                                  .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
                btnCopy.FlatAppearance.BorderColor = Color.FromArgb(122, 96, 180)
                ' The copy handler re-renders from completeSheet at click time, so it copies the
                ' last plan that was double-clicked rather than the first one shown.
                AddHandler btnCopy.Click, Sub(_x, _y) Clipboard.SetText(LessonPlanToText(completeSheet, unitInfo))

                Dim btnClose As New Button() With {.Text = "닫기", .Size = New Size(120, 40),
                                                   .Location = New Point(1120, 764),
                                                   .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right,
                                                   .FlatStyle = FlatStyle.Flat,
                                                   .BackColor = Color.FromArgb(120, 130, 140), .ForeColor = Color.White,
                                                   .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
                btnClose.FlatAppearance.BorderSize = 0
                ' Closing ends ShowDialog, after which the Using block disposes everything.
                AddHandler btnClose.Click, Sub(_x, _y) dlg.Close()

                dlg.Controls.Add(btnCopy)
                dlg.Controls.Add(btnClose)
                ' Me is the owner, which is what CenterParent positions the dialog against.
                dlg.ShowDialog(Me)
            End Using
        End Sub

    End Class
End Namespace

' Thin command handlers route toolbar and menu actions to the form's save, row, undo, restore and
' filter routines, and implement the view toggles, date sort and zoom themselves. The calendar and
' simple-view toggles save their checkbox state as "1" or "0" through EasyEduDb.SetSetting. Layout
' realignment of the input row and bottom bar is queued with BeginInvoke so it runs after the
' current handler returns. Most handlers swallow exceptions silently; only SortByDate reports a
' failure to the user.
Imports System.ComponentModel
Imports System.Security.Cryptography
Imports System.Text.Json
Imports FarPoint.Win.Spread
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTab
Imports DevExpress.WindowsMailClient.Win.Forms.Grade
Imports DevExpress.WindowsMailClient.Win.Forms.TimeTableJoin
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.XtraEditors.Popup

Namespace Forms

    Partial Public Class HangsaAllForm
        Inherits EduXtraForm

#Region " Designer Variables "

#End Region

        Private Sub RunSave()
            SaveData()
        End Sub

        Private Sub RequestSaveAndClose()
            PromptSaveAndClose()
        End Sub

        Private Sub RequestAddRow()
            AddRow()
        End Sub

        Private Sub RequestDeleteRow()
            DeleteRow()
        End Sub

        Private Sub RequestRestoreFromWeb()
            RestoreFromWeb()
        End Sub

        Private Sub RequestShareLive()
            OnShareLive()
        End Sub

        Private Sub RequestHideGradeColumns()
            HideGradeColumns()
        End Sub

        Private Sub FilterGridOnGradeChanged()
            FilterGrid()
        End Sub

        Private Sub FilterGridOnDeptChanged()
            FilterGrid()
        End Sub

        Private Sub SelectAllInEditorDeferred()
            ' Queued rather than called directly, so the select-all runs after the current event
            ' has finished and the editor is active.
            BeginInvoke(New Action(Sub() EduGridEdit.SelectAllInEditor(SpreadGrid)))
        End Sub

        Private Sub RequestApplyGrade()
            ApplyToCurrentGradeHangsa()
        End Sub

        Private Sub RequestLoadLastYear()
            LoadLastYearEvents()
        End Sub

        Private Sub RequestShowRestorePopup()
            ShowRestorePopup()
        End Sub

        Private Sub RefreshHeaderPanel()
            headerPanel.Invalidate()
        End Sub

        Private Sub ToggleCalendarView()

            Try
                ' Without a live calendar form nothing changes, and the setting is not saved.
                If hangsaCalForm Is Nothing OrElse hangsaCalForm.IsDisposed Then Return

                If chk달력60.Checked Then
                    hangsaCalForm.ShowEmbedded()
                Else
                    hangsaCalForm.HideEmbedded()
                End If

                ' A failed settings write is ignored, so the view change still stands for this
                ' session.
                Try
                    EasyEduDb.SetSetting("학교행사_달력보기", If(chk달력60.Checked, "1", "0"))
                Catch
                End Try

                ' Runs after the embedded calendar has been shown or hidden, so alignment measures
                ' the grid's new bounds.
                BeginInvoke(Sub()
                                AlignBottomBarToGrid()
                                AlignInputRowToGrid()
                            End Sub)

            Catch
            End Try

        End Sub

        Private Sub ToggleSimpleView()

            Try
                Dim sheet As SheetView = SpreadGrid.ActiveSheet

                ' Indexes outside the sheet's current column count are skipped instead of
                ' throwing.
                For Each col As Integer In simpleHideCols
                    If col >= 0 AndAlso col < sheet.ColumnCount Then sheet.Columns(col).Visible = Not chkSimple60.Checked
                Next

                Try
                    EasyEduDb.SetSetting("학교행사_간단히보기", If(chkSimple60.Checked, "1", "0"))
                Catch
                End Try

                BeginInvoke(Sub() AlignInputRowToGrid())

            Catch
            End Try

        End Sub

        Private Sub SortByDate()

            Try
                SortDataRows()

                Dim sheet As SheetView = SpreadGrid.ActiveSheet

                ' Starts at row 1, so row 0 is never recoloured; every other row is redone because
                ' sorting moved rows.
                For r As Integer = 1 To sheet.RowCount - 1
                    ApplyRowDateColor(sheet, r)
                    Apply관련영역힌트(sheet, r)
                    Apply시간수색(sheet, r)
                Next

                ' A calendar refresh failure does not undo or abort the sort.
                Try
                    RefreshCalendarEvents()
                Catch
                End Try

                ' The new order counts as an unsaved change and is recorded as a snapshot.
                isDirty = True
                TakeSnapshot()

            Catch ex As Exception
                EduMsg.Show("날짜 정렬 실패: " & ex.Message, "날짜 정렬", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try

        End Sub

        Private Sub RequestUndoLeft()
            UndoLeft()
        End Sub

        Private Sub RequestUndoRight()
            UndoRight()
        End Sub

        Private Sub ZoomGridOut()
            ' Each call steps zoom by 0.1, so two ZoomGridIn calls add 0.2.
            ApplyGridZoom(-0.1F)
        End Sub

        Private Sub ZoomGridIn()
            ApplyGridZoom(0.1F)
        End Sub

        Private Sub InitUndoAndAlign()
            InitUndoSystem()
            ' Alignment waits until the current handler returns, after undo setup has run.
            BeginInvoke(Sub() AlignInputRowToGrid())
        End Sub

    End Class

End Namespace

Imports System.ComponentModel
Imports FarPoint.Win.Spread
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms

    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

        ' =================================================================
        '  다른학교 자료
        ' =================================================================
        Private Sub OnOtherSchoolCurri(sender As Object, e As EventArgs) _
            Handles btn다른학교자료.Click
            ' When 서버자료허용 returns False, the button does nothing and gives no message.
            If Not AppSettings.서버자료허용() Then Exit Sub
            Using dlg As New OtherSchoolCurriForm(thak, hakki, currentSubject, currentSubjectName, tyear)
                ' Cancel, or a dialog without rows, leaves the sheet untouched.
                If dlg.ShowDialog(Me) <> DialogResult.OK OrElse dlg.ResultRows Is Nothing Then Exit Sub
                If dlg.ResultMode = "비교보기" Then
                    OpenCompareView(dlg.ResultRows, dlg.ResultLabel)
                Else
                    MergeOtherSchoolRows(dlg.ResultRows, dlg.ResultMode, dlg.ResultLabel)
                End If
            End Using
        End Sub

        ''' <summary>비교 창 띄우기 (UI 없이 테스트 가능하도록 분리).</summary>
        Friend Sub OpenCompareViewForTest(rows As DataTable, srcLabel As String)
            OpenCompareView(rows, srcLabel)
        End Sub

        ''' <summary>행 삽입(단원·내용)을 UI 없이 실행 — 테스트용. 반환=들어간 행 수.</summary>
        Friend Function MergeInsertRowsForTest(rows As DataTable, includeRelated As Boolean) As Integer
            ' Returns -1 when there is no sheet, so a caller can tell this apart from 0, which
            ' means every row was skipped as a duplicate.
            If fpSpread.Sheets.Count = 0 Then Return -1
            Dim isChangche As Boolean = Array.IndexOf(changcheSubjects, currentSubject) >= 0
            Dim colMap = If(isChangche, CurriculumSeedBuilder.CurriChangcheColMap, CurriculumSeedBuilder.CurriSubjectColMap)
            Dim s As SheetView = fpSpread.ActiveSheet
            Return MergeInsertRows(s, rows, colMap, includeRelated, isChangche)
        End Function

        ''' <summary>가져온 행(rows)을 별도 비교 창으로 띄우고 이 창과 나란히 배치한다.</summary>
        Private Sub OpenCompareView(rows As DataTable, srcLabel As String)
            Try
                ' The compare window is a separate EduCurriculumEditForm built from the imported
                ' rows. Nothing is written to this sheet.
                Dim cmp As New EduCurriculumEditForm(hakki, currentSubject, rows, srcLabel, Me)
                cmp.Show()
                ArrangeSideBySide(Me, cmp)
                ' Called after ArrangeSideBySide so that showing the new window does not leave
                ' this one behind it.
                Me.Activate()   ' 이 창이 뒤로 밀리지 않도록
            Catch ex As Exception
                EduMsg.Show("비교 창을 여는 중 오류: " & ex.Message, "다른학교 자료",
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        ''' <summary>가져온 행을 현재 편집 시트에 모드(모두/내용만/관련영역만)에 따라 넣는다.
        ''' 이미 있는 단원·학습주제는 건너뛰며, [저장(적용)]을 눌러야 확정된다.</summary>
        Private Sub MergeOtherSchoolRows(rows As DataTable, mode As String, srcLabel As String)
            If fpSpread.Sheets.Count = 0 OrElse rows Is Nothing OrElse rows.Rows.Count = 0 Then Exit Sub
            Dim s As SheetView = fpSpread.ActiveSheet
            ' Membership in changcheSubjects decides both the column map and the key column used
            ' for duplicate checks.
            Dim isChangche As Boolean = Array.IndexOf(changcheSubjects, currentSubject) >= 0
            Dim colMap = If(isChangche, CurriculumSeedBuilder.CurriChangcheColMap, CurriculumSeedBuilder.CurriSubjectColMap)
            ' 셀 작업 전 화면이 표준 열 배치인지 확인 (아니면 엉뚱한 칸에 쓰인다)
            Dim maxColIdx = -1
            For Each kv In colMap
                If kv.Value > maxColIdx Then maxColIdx = kv.Value
            Next
            If s.ColumnCount <= maxColIdx Then
                EduMsg.Show("현재 화면의 열 배치가 표준과 달라 가져올 수 없습니다.", "다른학교 자료",
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Exit Sub
            End If
            ' The snapshot is taken before any cell is written. Both guard exits above return
            ' without taking one.
            TakeSnapshot()

            Dim appended As Integer = 0
            ' The previous isLoading value is saved and then restored in Finally, even if the
            ' merge throws. A merge that runs during a load therefore leaves the load state as it
            ' was.
            Dim wasLoading As Boolean = isLoading
            isLoading = True   ' 셀 변경 처리 방지
            Try
                If mode = "관련영역만" Then
                    appended = MergeRelatedAreasOnly(s, rows, colMap, isChangche)
                Else
                    appended = MergeInsertRows(s, rows, colMap, mode = "모두", isChangche)
                    ' 창체가 아닐 때만 일련번호를 다시 매긴다.
                    If Not isChangche Then
                        ' A renumbering failure is ignored. Rows already written stay in the
                        ' sheet.
                        Try : RenumberSeq(s) : Catch : End Try
                    End If
                End If
            Finally
                isLoading = wasLoading
            End Try

            ' Both flags are set even when nothing was added.
            isDirty = True
            _cellChangedSinceSnap = True
            Try : fpSpread.Invalidate() : Catch : End Try

            If mode = "관련영역만" Then
                If appended = 0 Then
                    EduMsg.Show("채울 행을 찾지 못했습니다." & vbCrLf &
                                "관련영역은 편집 화면에 내용 행이 있어야 빈 칸에 채워집니다.", "다른학교 자료",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    EduMsg.Show(srcLabel & " — 빈 관련영역 " & appended & "행을 채웠습니다. [저장(적용)]을 눌러야 확정됩니다.", "다른학교 자료",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                If appended = 0 Then
                    EduMsg.Show("가져올 새 내용이 없습니다." & vbCrLf &
                                "동일한 단원·학습주제가 이미 편집 화면에 있습니다.", "다른학교 자료",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    Dim skipped As String = ""
                    ' The skipped count is the imported row count minus the inserted count. For
                    ' example, 10 imported rows with 7 inserted reports 3 skipped.
                    If appended < rows.Rows.Count Then
                        skipped = vbCrLf & "(동일한 단원·학습주제 " & (rows.Rows.Count - appended) & "행은 건너뛰었습니다)"
                    End If
                    EduMsg.Show(srcLabel & " — " & appended & "행을 가져왔습니다." & skipped & " [저장(적용)]을 눌러야 확정됩니다.", "다른학교 자료",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        End Sub

        ''' <summary>내용 행을 편집 시트의 마지막 내용행 다음에 넣는다(순수 셀 작업). 관련영역은
        ''' includeRelated=True 일 때만 채운다(모두 모드). 이미 들어 있는 단원·학습주제는
        ''' 건너뛴다. 반환 = 들어간 행 수.</summary>
        Private Function MergeInsertRows(s As SheetView, rows As DataTable,
                                         map As Dictionary(Of String, Integer),
                                         includeRelated As Boolean,
                                         Optional isChangche As Boolean = False) As Integer
            ' 1) 마지막으로 비어 있지 않은 행 — 그 바로 다음 행부터 넣는다.
            Dim lastNonEmpty As Integer = 0
            Dim r0 As Integer
            ' Row 0 is never scanned or written. On an empty sheet, lastNonEmpty stays 0, so
            ' insertion starts at row 1.
            For r0 = 1 To s.RowCount - 1
                If Not IsMergeRowEmpty(s, r0, map) Then lastNonEmpty = r0
            Next
            Dim addAt As Integer = lastNonEmpty + 1

            ' 2) 들어갈 행 수만큼 행 확보 (행 추가)
            Dim needEnd As Integer = addAt + rows.Rows.Count
            ' Rows are reserved for every imported row, including ones later skipped as
            ' duplicates. Reserved rows left unwritten stay empty.
            If s.RowCount < needEnd Then s.RowCount = needEnd

            ' 3) 이미 있는 단원·학습주제 → 겹치는 행은 건너뜀.
            Dim ckCol As String = If(isChangche, "de", "so")
            Dim existingKeys As New HashSet(Of String)
            Dim ckColIdx As Integer = -1, jColIdx As Integer = -1
            map.TryGetValue(ckCol, ckColIdx) : map.TryGetValue("ju", jColIdx)
            If ckColIdx >= 0 AndAlso jColIdx >= 0 Then
                For r0 = 1 To lastNonEmpty
                    If IsMergeRowEmpty(s, r0, map) Then Continue For
                    Dim ck As String = MergeNormKey(MergeCellText(s, r0, ckColIdx)) & "|" & MergeNormKey(MergeCellText(s, r0, jColIdx))
                    ' "|" means both key parts are empty. Such rows never count as duplicates.
                    If ck <> "|" Then existingKeys.Add(ck)
                Next
            End If

            ' 4) 반영 대상 열 — 내용(항상) + 관련영역(모두 모드일 때)
            Dim colsToCopy As New List(Of String)(MergeContentCols)
            If includeRelated Then
                colsToCopy.AddRange(MergeRelatedCols)
                colsToCopy.AddRange(MergeExtraCols)
            End If

            Dim fi As Integer = 0
            Dim rIdx As Integer = addAt
            For Each src As DataRow In rows.Rows
                ' When no keys were collected (empty sheet or a key column missing from the map),
                ' no imported row is skipped. Duplicates inside the imported table itself are
                ' never checked, so they are all inserted.
                If existingKeys.Count > 0 Then
                    Dim ck As String = MergeNormKey(src(ckCol).ToString()) & "|" & MergeNormKey(src("ju").ToString())
                    If ck <> "|" AndAlso existingKeys.Contains(ck) Then
                        Continue For
                    End If
                End If

                For Each hd In colsToCopy
                    Dim ci As Integer = -1
                    If Not map.TryGetValue(hd, ci) OrElse ci < 0 OrElse ci >= s.ColumnCount Then Continue For
                    Dim sv As String = If(src(hd) Is DBNull.Value, String.Empty, src(hd).ToString())
                    ' An empty or DBNull source value leaves the target cell unchanged.
                    If sv <> "" Then s.Cells(rIdx, ci).Value = sv
                Next
                ' rIdx and fi advance for every row that is not skipped, even one whose copied
                ' values are all empty.
                rIdx += 1
                fi += 1
            Next

            Return fi
        End Function

        ''' <summary>"관련영역만" — 가져온 행을 새로 넣지 않고, 단원·학습주제가 같은 기존 내용행을
        ''' 찾아 관련영역의 빈 칸만 채운다(FillRelatedCells). 일치하는 행이 전혀 없으면
        ''' 내용행 순서대로 가져온 행(같은 순서)의 관련영역을 채운다. 반환 = 채운 행 수.</summary>
        Private Function MergeRelatedAreasOnly(s As SheetView, rows As DataTable,
                                               map As Dictionary(Of String, Integer),
                                               isChangche As Boolean) As Integer
            Dim ckCol As String = If(isChangche, "de", "so")
            ' 가져온 행을 단원·학습주제 키로 모은다 (같은 키는 처음 것)
            Dim byKey As New Dictionary(Of String, DataRow)
            For Each src As DataRow In rows.Rows
                Dim k As String = MergeNormKey(src(ckCol).ToString()) & "|" & MergeNormKey(src("ju").ToString())
                ' When several imported rows share a key, only the first is kept.
                If k <> "|" AndAlso Not byKey.ContainsKey(k) Then byKey(k) = src
            Next

            Dim appended As Integer = 0
            Dim matched As Integer = 0
            ' 시트의 내용행마다 같은 키의 가져온 행이 있으면 관련영역을 채운다
            For r1 As Integer = 1 To s.RowCount - 1
                If IsMergeRowEmpty(s, r1, map) Then Continue For
                ' Indexing map directly requires both the key column and "ju" to be in the map. A
                ' missing entry throws KeyNotFoundException.
                Dim k As String = MergeNormKey(MergeCellText(s, r1, map(ckCol))) & "|" & MergeNormKey(MergeCellText(s, r1, map("ju")))
                Dim hit As DataRow = Nothing
                If k = "|" OrElse Not byKey.TryGetValue(k, hit) Then Continue For
                matched += 1
                If FillRelatedCells(s, r1, hit, map) Then appended += 1
            Next

            ' This runs only when no row matched by key. Pairing is by position: the n-th content
            ' row gets the n-th imported row. For example, 5 content rows and 3 imported rows fill
            ' only the first 3.
            If matched = 0 Then
                ' ── 예비 경로: 일치하는 행이 없으면 내용행(빈 행 제외) 순서대로
                '   가져온 행(같은 순서)의 관련영역을 채운다.
                Dim contentRows As New List(Of Integer)
                For r1 As Integer = 1 To s.RowCount - 1
                    If Not IsMergeRowEmpty(s, r1, map) Then contentRows.Add(r1)
                Next
                Dim k0 As Integer = 0
                While k0 <= Math.Min(contentRows.Count, rows.Rows.Count) - 1
                    If FillRelatedCells(s, contentRows(k0), rows.Rows(k0), map) Then appended += 1
                    k0 += 1
                End While
            End If
            Return appended
        End Function

        ''' <summary>빈 칸(비어 있는 셀)에만 관련영역 값을 채운다. 채우면 True.</summary>
        Private Function FillRelatedCells(s As SheetView, r As Integer, src As DataRow,
                                          map As Dictionary(Of String, Integer)) As Boolean
            Dim filled As Boolean = False
            For Each hd In MergeRelatedCols
                Dim ci As Integer = -1
                If Not map.TryGetValue(hd, ci) OrElse ci < 0 OrElse ci >= s.ColumnCount Then Continue For
                Dim sv As String = If(src(hd) Is DBNull.Value, String.Empty, src(hd).ToString())
                If sv = "" Then Continue For
                ' 이미 값이 있으면 건드리지 않음 (비어 있는 칸만 채움)
                If String.IsNullOrWhiteSpace(MergeCellText(s, r, ci)) Then
                    s.Cells(r, ci).Value = sv
                    filled = True
                End If
            Next
            Return filled
        End Function

        ''' <summary>행이 비어 있는지 — 주요 채움 열(ju/de/so)이 모두 비면 빈 행.</summary>
        Private Function IsMergeRowEmpty(s As SheetView, r As Integer,
                                         map As Dictionary(Of String, Integer)) As Boolean
            ' A row is empty only if every ju/de/so column present in the map is blank. Columns
            ' missing from the map are ignored, so with none mapped, every row is empty.
            For Each cn In {"ju", "de", "so"}
                Dim ci As Integer = -1
                If map.TryGetValue(cn, ci) AndAlso ci >= 0 AndAlso ci < s.ColumnCount Then
                    If Not String.IsNullOrWhiteSpace(MergeCellText(s, r, ci)) Then Return False
                End If
            Next
            Return True
        End Function

        Private Function MergeCellText(s As SheetView, r As Integer, c As Integer) As String
            ' Out-of-range indexes return "", so callers may pass the -1 left by a failed
            ' TryGetValue.
            If c < 0 OrElse c >= s.ColumnCount OrElse r < 0 OrElse r >= s.RowCount Then Return ""
            Return If(s.Cells(r, c).Text, "")
        End Function

        Private Function MergeNormKey(v As String) As String
            If v Is Nothing Then Return ""
            ' Removes the ◆ and ● markers and every ordinary space, not just the outer ones. For
            ' example, "◆ 1. 수와 연산" becomes "1.수와연산". Trim then removes any remaining outer
            ' whitespace such as tabs.
            Return v.Replace("◆", "").Replace("●", "").Replace(" ", "").Trim()
        End Function

        ' --------------------------------------------------------------
        '  외부에서 자료가 바뀌었을 때 열려 있는 화면을 다시 불러온다.
        '  · 변경 사항(isDirty)이 있으면 다시 불러오지 않는다(작성 중인 내용 보존).
        '  · 관련영역설정 창이 열려 있으면 함께 새로 고친다.
        ' --------------------------------------------------------------
        Public Sub RefreshFromExternal()
            Try
                If Me.IsDisposed OrElse Me.Disposing Then Return
                ' Calls from other threads are re-posted to the UI thread. BeginInvoke returns
                ' immediately, so the caller does not wait for the reload.
                If Me.InvokeRequired Then
                    Me.BeginInvoke(New Action(AddressOf RefreshFromExternal))
                    Return
                End If
                ' A dirty form is never reloaded, so unsaved edits are not replaced by the
                ' external data.
                If isDirty Then Return   ' 작성 중 — 건드리지 않음
                ' isLoading keeps cell-change handling from reacting to the reload's own writes.
                isLoading = True
                Try
                    LoadSubjectData(currentSubject)
                Finally
                    isLoading = False
                End Try
                UpdateHeader()
                UpdateInfoPanel()
                ' 관련영역설정 창이 이미 열려 있으면 함께 새로 고친다
                Try
                    ' The related-area window is refreshed in its own Try, so a failure there does
                    ' not affect the reload that already finished.
                    If relAreaForm IsNot Nothing AndAlso Not relAreaForm.IsDisposed Then
                        relAreaForm.RefreshData(thak)
                    End If
                Catch
                End Try
            Catch
            End Try
        End Sub

        '=====================================================================
        '  겹침 점검 (행사와 비교과 일정 겹침)
        '  백그라운드로 겹치는 것을 찾아, 겹치면 띠로 표시한다.
        '  겹침 알림창은 처음 한 번만 띄우고, 이후엔 띠만 표시한다.
        '=====================================================================

        Private Sub Edu_겹침점검OnShown(ByVal sender As Object, ByVal e As EventArgs) _
            Handles Me.Shown
            '폼이 다 열렸으면, 열리기 전에 건너뛰었던 점검을 이제 실행한다.
            If Not _겹침점검대기 Then Exit Sub
            _겹침점검대기 = False
            Try : 겹침점검() : Catch : End Try
        End Sub

        Private Sub 겹침점검()
            '폼 핸들이 아직 없으면 점검하지 않고 대기한다 (열리면 위 Shown 에서 실행)
            If Not Me.IsHandleCreated Then
                _겹침점검대기 = True
                Exit Sub
            End If
            ' The fields are copied into locals before Task.Run, so the background check uses the
            ' values current when it started.
            Dim th As Integer = thak
            Dim bn As Integer = tban
            Try
                System.Threading.Tasks.Task.Run(Sub()
                                                    Dim lst = Modules.Hangsa.HangsaBigyoConflict.검사(th, bn)
                                                    '창이 이미 닫혔거나 핸들이 없으면 표시하지 않는다
                                                    If Me.IsDisposed OrElse Not Me.IsHandleCreated Then Exit Sub
                                                    '화면갱신 실패가 UI 흐름·알림창 전환을 방해하지 않게 분리
                                                    Try : Me.BeginInvoke(New System.Action(Sub() 겹침표시(lst))) : Catch : End Try
                                                End Sub)
            Catch
            End Try
        End Sub

        Private Sub 겹침표시(ByVal lst As List(Of Modules.Hangsa.HangsaBigyoConflict.겹침))
            '화면갱신 문제는 조용히 처리 — 흐름(알림창 전환)을 막지 않는다
            Try
                _겹침목록 = lst
                ' A null result is treated the same as an empty list.
                Dim n As Integer = If(lst Is Nothing, 0, lst.Count)
                If n = 0 Then
                    Try : 겹침배너Panel.Visible = False : Catch : End Try
                    Modules.Hangsa.HangsaBigyoConflict.로그("130 교육과정편집", thak, tban, lst, "띠=숨김 알림창=없음")
                    Exit Sub
                End If
                Try
                    lbl겹침배너.Text = "⚠ 행사와 비교과가 겹칩니다 — " & n & "건 : " & lst(0).한줄 _
                                        & If(n > 1, "  외 " & (n - 1) & "건", "") _
                                        & "     (겹친 비교과는 진도에 나오지 않습니다)"
                    겹침배너Panel.Visible = True
                    겹침배너Panel.BringToFront()
                Catch
                End Try
                ' The log text is computed before the flag flips, so the first call records "예(처음
                ' 한 번)".
                Dim 알림 As String = If(_겹침알림함, "아니오(이미 알림)", "예(처음 한 번)")
                Modules.Hangsa.HangsaBigyoConflict.로그("130 교육과정편집", thak, tban, lst, "띠=표시 알림창=" & 알림)
                ' The message box appears at most once per form instance. The banner is updated on
                ' every check.
                If Not _겹침알림함 Then
                    _겹침알림함 = True
                    ' 안내문 gets 15 here. The detail button passes 30.
                    Try : EduMsg.Show(Modules.Hangsa.HangsaBigyoConflict.안내문(lst, 15), "행사와 비교과가 겹칩니다", MessageBoxButtons.OK, MessageBoxIcon.Exclamation) : Catch : End Try
                End If
            Catch
            End Try
        End Sub

        '띠의 "자세히" — 겹침 안내창을 다시 보여 준다
        Private Sub btn겹침자세히_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn겹침자세히.Click
            Try
                ' With no stored conflicts, the detail button also hides the banner.
                If _겹침목록 Is Nothing OrElse _겹침목록.Count = 0 Then
                    EduMsg.Show("지금은 겹치는 것이 없습니다.", "행사 ↔ 비교과", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Try : 겹침배너Panel.Visible = False : Catch : End Try
                    Exit Sub
                End If
                EduMsg.Show(Modules.Hangsa.HangsaBigyoConflict.안내문(_겹침목록, 30), "행사와 비교과가 겹칩니다", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' 사용 중인 모든 리소스를 정리합니다.
        ''' </summary>
        ''' <param name="disposing">관리되는 리소스를 삭제해야 하면 true이고, 그렇지 않으면 false입니다.</param>
        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso (components IsNot Nothing) Then
                components.Dispose()
            End If

            MyBase.Dispose(disposing)
        End Sub

    End Class
End Namespace

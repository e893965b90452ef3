' Fills the per-subject summary sheets, special-room notes and labels, specialist (전담) cells and
' the save flow for a form with two semester grids, fpMain and fpMain2, whose rows 1–8 are periods
' and columns 1–5 are weekdays. RefreshSummary counts filled cells and compares them with
' reference hours. Apply배정특별실 loads room maps on a background task, then on the UI thread stores
' them in _rooms1/_rooms2, writes cell notes and invalidates the grids so the Paint handler draws
' room labels. Apply전담칸 writes and locks cells from LoadMyClassJeondamRooms, which prefers test
' data from environment variables. Saving runs 지금저장 or OnSave, then 저장핵심 (the database write must
' succeed), then 저장뒤예상흐름, which projects annual hours and may open YearTimetableForm.
Imports System.Text
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Basic
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class BasicTimetableForm
    Inherits EduXtraForm

#Region "변수"

#Region "업그레이드: 미저장 추적 + 노란 안내"
#End Region

#End Region

#Region "요약"
    ''' <summary>학기 시간표의 과목별 시수를 요약 시트에 채우고, 기준 시수와의 차이를 표시합니다.</summary>
    Private Sub RefreshSummary(semNum As Integer)
        ' A semNum of 1 selects the first-semester grid and summary; any other value selects the
        ' second-semester pair.
        Dim fpSrc As FarPoint.Win.Spread.FpSpread = If(semNum = 1, fpMain, fpMain2)
        Dim fpSum As FarPoint.Win.Spread.FpSpread = If(semNum = 1, fpSummary1, fpSummary2)
        ' Returns without writing anything if either spread is missing or has no sheets.
        If fpSrc Is Nothing OrElse fpSrc.Sheets.Count = 0 Then Return
        If fpSum Is Nothing OrElse fpSum.Sheets.Count = 0 Then Return
        Dim sh As FarPoint.Win.Spread.SheetView = fpSrc.ActiveSheet
        Dim sumSh As FarPoint.Win.Spread.SheetView = fpSum.ActiveSheet
        Dim subjList As String() = GetSummarySubjectList()
        Dim kijun As Dictionary(Of String, Integer) = GetKijunMap()
        Dim subjects As New List(Of String)()

        ' Blank entries are dropped. A name listed twice gets two columns but shares one counter,
        ' so both columns show the same count and its reference hours are added twice.
        For Each s As String In subjList
            Dim v As String = s.Trim()
            If v <> "" Then subjects.Add(v)
        Next

        Dim counts As New Dictionary(Of String, Integer)()
        For Each s As String In subjects
            counts(s) = 0
        Next

        '수업이 든 칸 수와 과목 묶음별 칸 수를 셉니다.
        Dim total As Integer = 0
        ' Every non-blank cell counts toward total, including cells that map to no listed group.
        ' For example, 10 filled cells with 2 in an unlisted group give a total of 10 but only 8
        ' across the subject columns.
        For r As Integer = 1 To 8
            For c As Integer = 1 To 5
                Dim txt As String = SafeGet(sh, r, c).Trim()
                If txt = "" Then Continue For
                total += 1
                Dim grp As String = MapToSummaryGroup(txt)
                If grp <> "" AndAlso counts.ContainsKey(grp) Then
                    counts(grp) += 1
                End If
            Next
        Next

        ' Each entry holds the column, the text and the colour. The entries are collected before
        ' any cell is written so that one font size can be chosen from all the texts first.
        Dim cellsOut As New List(Of Tuple(Of Integer, String, Color))()
        Dim col As Integer = 1
        Dim kijunTotal As Integer = 0
        For Each s As String In subjects
            Dim cnt As Integer = If(counts.ContainsKey(s), counts(s), 0)
            Dim kj As Integer = If(kijun.ContainsKey(s), kijun(s), 0)
            kijunTotal += kj
            ' For example, 5 counted against a reference of 4 gives diff +1, which appends
            ' 과부족표기(1) and uses clrDiffOver; 3 against 4 uses clrDiffUnder; an exact match shows
            ' the bare count in clrSlate.
            Dim diff As Integer = cnt - kj
            If diff <> 0 Then
                cellsOut.Add(Tuple.Create(col, CStr(cnt) & 과부족표기(diff), If(diff > 0, clrDiffOver, clrDiffUnder)))
            Else
                cellsOut.Add(Tuple.Create(col, CStr(cnt), clrSlate))
            End If
            ' Row 2 holds the reference hours in a small regular font; row 1 receives the counts
            ' after the font size is settled.
            sumSh.Cells(2, col).Value = kj
            sumSh.Cells(2, col).ForeColor = clrSlateMid
            sumSh.Cells(2, col).Font = New Font("맑은 고딕", 9.5F)
            col += 1
        Next

        ' The grand total always goes in the sheet's last column, whatever the number of subjects.
        Dim lastCol As Integer = sumSh.ColumnCount - 1
        Dim totalDiff As Integer = total - kijunTotal
        If totalDiff <> 0 Then
            cellsOut.Add(Tuple.Create(lastCol, CStr(total) & 과부족표기(totalDiff), If(totalDiff > 0, clrDiffOver, clrDiffUnder)))
        Else
            cellsOut.Add(Tuple.Create(lastCol, CStr(total), clrSlate))
        End If

        '모든 칸에 들어갈 수 있는 가장 큰 글자 크기를 고릅니다.
        Dim fontSize As Single = 12.0F
        For Each item In cellsOut
            ' The size starts at 12 and only shrinks, so one long text reduces every cell in row 1
            ' to the size that 맞는크기 returns for it.
            fontSize = Math.Min(fontSize, 맞는크기(item.Item2, CInt(sumSh.Columns(item.Item1).Width)))
        Next

        ' One bold font object is shared by all the count cells.
        Dim boldFont As New Font("맑은 고딕", fontSize, FontStyle.Bold)
        For Each item In cellsOut
            sumSh.Cells(1, item.Item1).Value = item.Item2
            sumSh.Cells(1, item.Item1).ForeColor = item.Item3
            sumSh.Cells(1, item.Item1).Font = boldFont
        Next

        sumSh.Cells(2, lastCol).Value = kijunTotal
        sumSh.Cells(2, lastCol).ForeColor = clrSlateMid
        sumSh.Cells(2, lastCol).Font = New Font("맑은 고딕", 9.5F)

        '요일별로 채운 칸 수를 9행에 적습니다.
        For c As Integer = 1 To 5
            ' These per-day counts go into row 9 of the timetable sheet itself, not the summary.
            ' Cell (9,6) receives the same total that was counted above.
            Dim filled As Integer = 0
            For r As Integer = 1 To 8
                If SafeGet(sh, r, c).Trim() <> "" Then filled += 1
            Next
            sh.Cells(9, c).Value = filled
        Next
        sh.Cells(9, 6).Value = total
    End Sub
#End Region

#Region "특별실 배정, 전담"
    ''' <summary>갱신된 특별실 배정을 두 시트 위에 덮어씁니다 (칸 메모 + 칸 아래쪽 방 이름).</summary>
    Private Sub Apply배정특별실()
        ' While a load is running, further calls are dropped rather than queued. The flag is
        ' cleared only in the UI callback's Finally block or when BeginInvoke itself throws.
        If _roomsLoading Then Return
        _roomsLoading = True
        ' These values are captured on the UI thread before the task starts, so the check in the
        ' callback uses the values that were current when the load began.
        Dim Grade As Integer = thak, ClassNumber As Integer = tban, ClassCode As String = AppSettings.gYear
        Task.Run(Sub()
                     Dim r1 As Dictionary(Of Tuple(Of Integer, Integer), String) = Nothing
                     Dim r2 As Dictionary(Of Tuple(Of Integer, Integer), String) = Nothing
                     Dim ok As Boolean = False
                     Try
                         ' Any exception here leaves ok False, and the callback then clears both
                         ' maps.
                         Dim res = 특별실값읽기()
                         r1 = res.Item1
                         r2 = res.Item2
                         ok = True
                     Catch
                     End Try
                     Try
                         ' The results are marshalled to the UI thread because the Paint handler
                         ' and the spreads read these fields there.
                         Me.BeginInvoke(New MethodInvoker(
                             Sub()
                                 Try
                                     ' On failure, or when can배정복구 rejects the captured values,
                                     ' both maps become Nothing and the Paint handler draws no
                                     ' labels. Notes written earlier are left in place.
                                     If Not ok OrElse Not can배정복구(Grade, ClassNumber, ClassCode) Then
                                         _rooms1 = Nothing : _rooms2 = Nothing
                                         Return
                                     End If
                                     _rooms1 = r1
                                     _rooms2 = r2
                                     특별실메모달기(fpMain, _rooms1)
                                     특별실메모달기(fpMain2, _rooms2)
                                     ' Invalidate forces a repaint, and the repaint runs
                                     ' fpMain_RoomOverlayPaint with the new maps.
                                     fpMain.Invalidate() : fpMain2.Invalidate()
                                 Finally
                                     _roomsLoading = False
                                 End Try
                             End Sub))
                     Catch
                         _roomsLoading = False
                     End Try
                 End Sub)
    End Sub

    ''' <summary>특별실 배정 현황을 해당 칸의 메모로 보여줍니다.</summary>
    Private Sub 특별실메모달기(fp As FarPoint.Win.Spread.FpSpread, map As Dictionary(Of Tuple(Of Integer, Integer), String))
        Try
            If fp Is Nothing OrElse fp.Sheets.Count = 0 OrElse map Is Nothing Then Return
            Dim sh As FarPoint.Win.Spread.SheetView = fp.ActiveSheet
            ' The first pass removes only notes that carry the automatic prefix, so old room notes
            ' disappear while any other note stays.
            For ci As Integer = 1 To 8
                For cj As Integer = 1 To 5
                    Dim oldNote As String = sh.Cells(ci, cj).Note
                    If Not String.IsNullOrEmpty(oldNote) AndAlso oldNote.StartsWith("특별실 배정: ", StringComparison.Ordinal) Then
                        sh.Cells(ci, cj).Note = ""
                    End If
                Next
            Next
            For Each kv In map
                ' Map keys are zero-based (day, period): Item2 gives the row and Item1 gives the
                ' column. For example, key (2,3) lands on row 4, column 3. Keys outside the 8×5
                ' grid are skipped.
                Dim i As Integer = 1 + kv.Key.Item2
                Dim j As Integer = 1 + kv.Key.Item1
                If i < 1 OrElse i > 8 OrElse j < 1 OrElse j > 5 Then Continue For
                ' 이미 손으로 단 메모가 있으면 건드리지 않습니다
                If String.IsNullOrEmpty(sh.Cells(i, j).Note) Then
                    sh.Cells(i, j).Note = "특별실 배정: " & kv.Value
                End If
            Next
        Catch
        End Try
    End Sub

    ''' <summary>특별실 배정 칸 아래쪽에 방 이름표만 그립니다. 본문 글자(창체·전담 등)는 전혀 건드리지 않습니다.</summary>
    Private Sub fpMain_RoomOverlayPaint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles fpMain.Paint, fpMain2.Paint
        Try
            Dim fp As FarPoint.Win.Spread.FpSpread = TryCast(sender, FarPoint.Win.Spread.FpSpread)
            If fp Is Nothing Then Return
            ' One handler serves both grids; the sender decides which room map is drawn.
            Dim map As Dictionary(Of Tuple(Of Integer, Integer), String) = If(fp Is fpMain, _rooms1, _rooms2)
            If map Is Nothing OrElse map.Count = 0 Then Return
            Using rf As New Font("맑은 고딕", 8.0F, FontStyle.Bold)
                For Each kv In map
                    Dim i As Integer = 1 + kv.Key.Item2
                    Dim j As Integer = 1 + kv.Key.Item1
                    If i < 1 OrElse i > 8 OrElse j < 1 OrElse j > 5 Then Continue For
                    Dim r As Rectangle = fp.GetCellRectangle(0, 0, i, j)
                    ' The label band is 17 px tall and starts 19 px above the cell's bottom, so
                    ' cells 20 px tall or less, or 8 px wide or less, are skipped. For example, a
                    ' cell with X=100, Bottom=240 and Width=80 gets the label rectangle (102, 221,
                    ' 76, 17).
                    If r.Width <= 8 OrElse r.Height <= 20 Then Continue For
                    Dim tr As New Rectangle(r.X + 2, r.Bottom - 19, r.Width - 4, 17)
                    TextRenderer.DrawText(e.Graphics, kv.Value, rf, tr, Color.FromArgb(128, 64, 0), _
                        TextFormatFlags.Bottom Or TextFormatFlags.EndEllipsis Or TextFormatFlags.HorizontalCenter Or _
                        TextFormatFlags.NoPrefix Or TextFormatFlags.SingleLine)
                Next
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>특별실 배정 화면을 엽니다. 닫은 뒤에는 그리드는 그대로 두고 메모/방 이름만 새 값으로 바꿉니다.</summary>
    Private Sub lblRooms_Click(sender As Object, e As System.EventArgs) Handles lblRooms.Click
        Try
            Using dlg As New SpecialRoomAssignForm()
                dlg.ShowDialog(Me)
            End Using
        Catch ex As Exception
            EduMsg.Show("특별실 배정 화면을 열지 못했습니다: " & ex.Message, "특별실 배정", _
                           MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
        ' The maps are cleared and reloaded even if the dialog failed to open. If a load is
        ' already running, Apply배정특별실 returns at once and that load's result is kept instead.
        _rooms1 = Nothing : _rooms2 = Nothing
        Apply배정특별실()
    End Sub

    ''' <summary>선생님의 전담(과목+특별실)을 해당 학기 그리드 칸에 채우고, 채운 칸 수를 돌려줍니다.</summary>
    Private Function Apply전담칸(target As FarPoint.Win.Spread.FpSpread, semHakki As String, _
                                     jCells As Dictionary(Of Point, String)) As Integer
        Dim ct As Integer = 0
        Try
            ' jCells is cleared first, even on an early return, so the caller's map reflects only
            ' this run.
            jCells.Clear()
            If target Is Nothing OrElse target.Sheets.Count = 0 Then Return 0
            Dim myc = LoadMyClassJeondamRooms(semHakki)
            If myc Is Nothing OrElse myc.Count = 0 Then Return 0
            Dim sh As FarPoint.Win.Spread.SheetView = target.ActiveSheet
            For Each kv In myc
                Dim i As Integer = 1 + kv.Key.Item2 '교시1~8
                Dim j As Integer = 1 + kv.Key.Item1 '요일1~5
                If i < 1 OrElse i > 8 OrElse j < 1 OrElse j > 5 Then Continue For
                ' Entries whose display name comes out empty are skipped without writing or
                ' counting.
                Dim t As String = 전담과목표기(kv.Value.Item1)
                If t = "" Then Continue For
                Dim roomN As String = (If(kv.Value.Item2, "")).Trim()
                ' The Point stores the column in X and the row in Y; Sync전담칸표기 reads it back the
                ' same way.
                jCells(New Point(j, i)) = t
                sh.Cells(i, j).Value = t
                sh.Cells(i, j).ForeColor = Color.FromArgb(0, 132, 62)
                ' A room of "." is treated as no room, so no note is added.
                If roomN <> "" AndAlso roomN <> "." Then sh.Cells(i, j).Note = "전담 수업 · 특별실: " & roomN
                sh.Cells(i, j).Locked = True
                ' If an exception occurs partway through, the count of cells filled so far is
                ' still returned.
                ct += 1
            Next
        Catch
        End Try
        Return ct
    End Function

    ''' <summary>전담 과목 표기를 창체 표시 이름에 맞춥니다. 창체가 아니면 읽어 온 그대로 둡니다.</summary>
    Friend Shared Function 전담과목표기(raw As String) As String
        ' A null input becomes an empty string. An empty result or "." returns an empty string,
        ' and a non-창체 name comes back normalized but otherwise unchanged.
        Dim t As String = NormalizeSubjectName((If(raw, "")).Trim())
        If t = "" OrElse t = "." Then Return ""
        If ChangcheRule.영역판정(t) = 창체영역.아님 Then Return t
        Return ChangcheRule.표시이름(ChangcheRule.모드코드(t))
    End Function

    ''' <summary>전담 칸 표기를 다시 맞춥니다. 일반 수업 칸은 건드리지 않습니다.</summary>
    Private Sub Sync전담칸표기(target As FarPoint.Win.Spread.FpSpread, jCells As Dictionary(Of Point, String))
        Try
            If target Is Nothing OrElse target.Sheets.Count = 0 OrElse jCells Is Nothing Then Return
            Dim sh As FarPoint.Win.Spread.SheetView = target.ActiveSheet
            ' Iterating over a copy of the keys lets the loop overwrite dictionary entries without
            ' disturbing the enumeration.
            For Each key As Point In New List(Of Point)(jCells.Keys)
                Dim t As String = 전담과목표기(jCells(key))
                If t = "" Then Continue For
                jCells(key) = t
                sh.Cells(key.Y, key.X).Value = t
            Next
        Catch
        End Try
    End Sub

    ''' <summary>전담을 넣었다고 안내합니다.</summary>
    Private Sub Notify전담어긋남(cnt As Integer)
        Try
            ' A zero or negative count leaves the label unchanged.
            If cnt <= 0 Then Return
            lblInfo.Text = "전담 " & cnt & "칸을 채웠습니다 — [저장]"
        Catch
        End Try
    End Sub

    ''' <summary>저장본에서 선생님의 전담(과목+특별실)을 읽어 옵니다. 시험용 값이 있으면 그것을 씁니다.
    ''' EASYEDU_JEONDAMBASIC=1이면 읽은 칸을 로그 파일에 남깁니다.</summary>
    Private Function LoadMyClassJeondamRooms(semHakki As String) As Dictionary(Of Tuple(Of Integer, Integer), Tuple(Of String, String))
        ' Test data wins whenever it is present; otherwise the saved data is loaded using Val of
        ' thak and tban.
        Dim d = 시험용전담(semHakki)
        If d Is Nothing Then d = MyClassJeondam.Load(Val(thak), Val(tban), semHakki, tyear)
        If Environment.GetEnvironmentVariable("EASYEDU_JEONDAMBASIC") = "1" Then
            Try
                Dim log As New System.Text.StringBuilder()
                Dim dn As String() = {"월", "화", "수", "목", "금"}
                log.AppendLine($"[{semHakki}] {thak}학년 {tban}반 · 전담이 데려가는 칸 {(If(d Is Nothing, 0, d.Count))}개")
                If d IsNot Nothing Then
                    For Each kv In d
                        Dim xi As Integer = kv.Key.Item1, xj As Integer = kv.Key.Item2
                        ' Day indexes 0–4 are printed as weekday names and any other value is
                        ' printed as a number. Periods are printed one-based.
                        Dim dnn As String = If(xi >= 0 AndAlso xi < 5, dn(xi), xi.ToString)
                        log.AppendLine($"   {dnn} {xj + 1}교시 → 과목[{kv.Value.Item1}] 특별실[{kv.Value.Item2}]")
                    Next
                End If
                ' The log is appended as UTF-8 with a byte-order mark in the application's base
                ' directory. Any write error is ignored.
                System.IO.File.AppendAllText(System.IO.Path.Combine(
                    AppDomain.CurrentDomain.BaseDirectory, "jeondambasic.log"),
                    log.ToString(), New System.Text.UTF8Encoding(True))
            Catch
            End Try
        End If
        Return d
    End Function

    ''' <summary>자동 테스트용 전담 값(선택) — EASYEDU_TESTRUN=1일 때 EASYEDU_JEONDAMFAKE를 읽습니다.
    ''' 형식은 학기|요일|교시|과목|방 묶음을 세미콜론으로 잇습니다.</summary>
    Private Function 시험용전담(semHakki As String) As Dictionary(Of Tuple(Of Integer, Integer), Tuple(Of String, String))
        Try
            ' For example, the value "1학기|0|2|과학|과학실" with semHakki "1학기" yields key (0,2) mapped
            ' to ("과학","과학실"). The fifth field is optional and defaults to an empty room.
            If Environment.GetEnvironmentVariable("EASYEDU_TESTRUN") <> "1" Then Return Nothing
            Dim raw As String = (If(Environment.GetEnvironmentVariable("EASYEDU_JEONDAMFAKE"), "")).Trim()
            If raw = "" Then Return Nothing
            Dim d As New Dictionary(Of Tuple(Of Integer, Integer), Tuple(Of String, String))()
            For Each part In raw.Split(";"c)
                Dim seg = part.Split("|"c)
                If seg.Length < 4 Then Continue For
                If seg(0).Trim() <> semHakki Then Continue For
                ' Val turns non-numeric text into 0, so a malformed day or period falls back to
                ' index 0 instead of failing.
                Dim xi As Integer = CInt(Val(seg(1))), xj As Integer = CInt(Val(seg(2)))
                If xi < 0 OrElse xi > 4 OrElse xj < 0 OrElse xj > 7 Then Continue For
                ' A later entry for the same day and period overwrites an earlier one.
                d(Tuple.Create(xi, xj)) = Tuple.Create(seg(3).Trim(), If(seg.Length > 4, seg(4).Trim(), ""))
            Next
            Return d
        Catch
            ' Any parsing error returns Nothing, so the caller falls back to the saved data.
            Return Nothing
        End Try
    End Function
#End Region

#Region "「저장」이 부를 대목을 떼어 놓은 것"
    ''' <summary>저장하지 않은 변경이 있는지 알려 줍니다.</summary>
    Public Overrides Function 미저장있음() As Boolean
        ' The form counts as unsaved if either semester grid is dirty.
        Return isDirty OrElse isDirty2
    End Function

    Public Overrides Function 지금저장() As Boolean
        Try
            ' Passing Nothing as the sender suppresses the follow-up dialogs in 저장뒤예상흐름.
            OnSave(Nothing, EventArgs.Empty)
        Catch
            Return False
        End Try
        ' Success is judged by the dirty flags. 저장핵심 handles its own errors and leaves the flags
        ' set when it fails, so a failed save returns False here.
        Return Not isDirty AndAlso Not isDirty2
    End Function

    Public Overrides Function 저장이름() As String
        Return "기본시간표"
    End Function

    ''' <summary>저장을 하고, 이어서 예상시수 안내로 넘어갑니다.</summary>
    Private Sub OnSave(sender As Object, e As EventArgs)
        Try
            ' The follow-up runs only after a successful save. A non-null sender, such as a UI
            ' click, allows message boxes.
            If Not 저장핵심() Then Return
            저장뒤예상흐름(sender IsNot Nothing)
        Catch ex As Exception
            EduMsg.Show("저장 실패: " & ex.Message, "오류",
                       MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>기본시간표 2면을 DB·(옛) 웹에 쓰면 끝입니다.</summary>
    Private Function 저장핵심() As Boolean
        Try
            '칸 이름을 한 번 더 맞춥니다.
            NormalizeGridSubjects(fpMain)
            ' Both grids are normalized before either semester is written.
            NormalizeGridSubjects(fpMain2)
            ' The counter is reset before the save calls, so the count checked below starts from
            ' zero.
            skipped창체 = 0
            Try
                SaveGridToDb(fpMain, "1학기")
                SaveGridToDb(fpMain2, "2학기")
            Catch dbEx As Exception
                Debug.WriteLine("기본시간표 DB 저장 실패: " & dbEx.Message)
                ' A database failure is rethrown to the outer Catch, which shows the error and
                ' returns False with the dirty flags still set.
                Throw
            End Try
            Try
                SaveGridToWeb(fpMain, "1학기")
                SaveGridToWeb(fpMain2, "2학기")
            Catch webEx As Exception
                ' A web failure is only logged, and the save still counts as successful.
                Debug.WriteLine("기본시간표 웹 저장 실패: " & webEx.Message)
            End Try

            ' The flags are cleared only after both database writes have succeeded.
            isDirty = False
            isDirty2 = False
            If skipped창체 > 0 Then
                EduMsg.Show("저장했습니다 — 영역 없는 '창체' " & skipped창체 & "칸은 빼고 저장했습니다.", "확인",
                           MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
            Return True

        Catch ex As Exception
            EduMsg.Show("저장 실패: " & ex.Message, "오류",
                       MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function

    ''' <summary>저장 뒤 이어서 띄우는 대화. AI 실행에서는 창만 엽니다.</summary>
    Private Sub 저장뒤예상흐름(창띄우기 As Boolean)
        Try
            ' Val returns a Double, which is narrowed to Integer here.
            Dim myThak As Integer = Val(thak)
            Dim myBan As Integer = Val(tban)

            '이 시간표대로면 예상·오차가 어떤지 학기별로 계산합니다.
            Dim msg As New StringBuilder()
            Dim 총오차 As Integer = 0
            For sem As Integer = 1 To 2
                Dim m As BasicFitEngine.재료 = BasicFitEngine.재료모으기(myThak, myBan, sem, Nothing)
                ' If either semester has no school days, the projection stops for both semesters.
                ' Only the plain confirmation is shown, and only when dialogs are allowed.
                If m.등교일.Count = 0 Then
                    If 창띄우기 Then
                        EduMsg.Show("1,2학기 시간표가 저장되었습니다.", "확인",
                                   MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                    Return
                End If
                ' New String(4, 7) creates a 5×8 array indexed by day and then period, which is
                ' the transpose of the grid. For example, 열(2,0) holds the text of grid row 1,
                ' column 3.
                Dim 열(,) As String = New String(4, 7) {}
                Dim g = If(sem = 1, fpMain, fpMain2)
                Dim sh As FarPoint.Win.Spread.SheetView = g.ActiveSheet
                For st As Integer = 0 To 4
                    For 교 As Integer = 1 To 8
                        열(st, 교 - 1) = Convert.ToString(sh.Cells(교, 1 + st).Text).Trim()
                    Next
                Next
                총오차 += BasicFitEngine.오차합계(열, m)
                msg.AppendLine("【" & sem & "학기】  (예상/목표)")
                For Each s As String In BasicFitEngine.예상글(열, m)
                    msg.AppendLine("    " & s)
                Next
                msg.AppendLine()
            Next

            ' A zero total only updates the label; no dialog appears even when dialogs are
            ' allowed.
            If 총오차 = 0 Then
                lblInfo.Text = "저장했습니다 — 이 시간표대로면 연간시수가 딱 맞습니다 ✓"
                Return
            End If
            lblInfo.Text = "저장했습니다 — 목표와 ±" & 총오차 & " 차이"

            If Not 창띄우기 Then Return

            msg.AppendLine("남은 오차 ±" & 총오차 & " — 연간시간표에서 [AI 시수맞춤] 한 번이면 0이 됩니다.")
            Dim r = EduMsg.Show("저장했습니다. 연간시간표로 이어갈까요?" & vbCrLf & msg.ToString(),
                "저장 · 예상시수", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            ' Yes opens the plain annual-timetable screen, not the AI variant.
            If r = DialogResult.Yes Then
                연간시간표열기()
            End If
        Catch
            ' Any failure in the projection falls back to the plain save confirmation.
            If 창띄우기 Then
                EduMsg.Show("1,2학기 시간표가 저장되었습니다.", "확인",
                           MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Try
    End Sub

    ''' <summary>연간시간표 화면을 열고(이미 열려 있으면 그 창을 앞으로 가져옵니다), AI 연쇄 맞춤을 이어서 실행합니다.</summary>
    Private Sub 연간시간표열기AI()
        Try
            Dim yf As YearTimetableForm = Nothing
            ' The first open YearTimetableForm is reused, so only one instance is ever driven from
            ' here.
            For Each frm As Form In Application.OpenForms
                If TypeOf frm Is YearTimetableForm Then
                    yf = CType(frm, YearTimetableForm) : Exit For
                End If
            Next
            If yf Is Nothing Then
                yf = New YearTimetableForm()
                Try : yf.Owner = Me.Owner : Catch : End Try
                yf.Show()
            Else
                Try : yf.Activate() : Catch : End Try
            End If
            ' DoEvents lets the newly shown or activated form process pending messages before the
            ' AI chain runs on it.
            Application.DoEvents()
            yf.Run기본시간표AI연쇄()
            ' 옛 창이 남아 있으면 헷갈리므로 닫습니다.
            Try : Me.BeginInvoke(DirectCast(AddressOf Me.Close, MethodInvoker)) : Catch : End Try
        Catch ex As Exception
            EduMsg.Show("연간시간표로 잇지 못했습니다: " & ex.Message, "알림",
                           MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>연간시간표 화면을 엽니다(이미 열려 있으면 그 창을 앞으로 가져옵니다).</summary>
    Private Sub 연간시간표열기()
        Try
            Dim yf As YearTimetableForm = Nothing
            For Each frm As Form In Application.OpenForms
                If TypeOf frm Is YearTimetableForm Then
                    yf = CType(frm, YearTimetableForm) : Exit For
                End If
            Next
            If yf Is Nothing Then
                yf = New YearTimetableForm()
                Try : yf.Owner = Me.Owner : Catch : End Try
                yf.Show()
            Else
                Try : yf.Activate() : Catch : End Try
            End If
            ' As in the AI variant, this form closes after the annual-timetable screen is shown or
            ' brought forward.
            Try : Me.BeginInvoke(DirectCast(AddressOf Me.Close, MethodInvoker)) : Catch : End Try
        Catch ex As Exception
            EduMsg.Show("연간시간표를 열지 못했습니다: " & ex.Message, "알림",
                   MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
#End Region

End Class
End Namespace

' Event handlers for a timetable form with two FarPoint grids, fpMain for term 1 and fpMain2 for
' term 2, each holding a five-day by eight-period block in rows 1–8 and columns 1–5. Every bulk
' write sets isLoading and restores it in a Finally block; the checkbox handler returns early
' while the flag is set. Edits mark isDirty or isDirty2 and call RefreshSummary. Automatic filling
' snapshots both grids, then loops: it resets the grids, asks BasicFitEngine for a layout, writes
' it and shows a preview. Retry tries a new seed, OK saves and cancel restores the snapshot.
Imports System.IO
Imports System.Text
Imports DevExpress.DevAV.Common.Widgets
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports Microsoft.VisualBasic.Logging
Imports Microsoft.Win32
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Basic
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class BasicTimetableForm
    Inherits EduXtraForm

#Region "■ 변수·필드 ■ ================================================"



#End Region

#Region "■ 폼 이벤트 ■ ==============================================="

    Private Sub chkChangcheSplit_CheckedChanged(sender As Object, e As EventArgs) Handles chkChangcheSplit.CheckedChanged
        If isLoading Then Return
        ' Only unchecking asks for confirmation. If the count throws, cnt stays 0 and the prompt
        ' is skipped.
        If chkChangcheSplit.Checked = False Then
            Dim cnt As Integer = 0
            Try : cnt = 기타과목칸수() : Catch : End Try
            If cnt > 0 Then
                Dim m = EduMsg.Show(String.Format("창체 통합으로 바꾸면 기타과목 {0}칸이 '창'으로 바뀝니다. 계속할까요?", cnt),
                                    "창체 통합으로 전환", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If m <> DialogResult.Yes Then
                    ' Declining puts the box back without saving, and isLoading keeps that
                    ' programmatic change from running this handler again.
                    isLoading = True : Try : chkChangcheSplit.Checked = True : Catch : End Try : isLoading = False
                    Return
                End If
            End If
        End If
        Try
            ' The setting is saved to the database at once, but the grid cells it rewrites stay
            ' unsaved until [저장]. cnt is the number of changed cells summed over both grids.
            EasyEduDb.Save창체분리(thak, chkChangcheSplit.Checked, False, True)
            Dim cnt As Integer = Apply창체모드ToGrid(fpMain) + Apply창체모드ToGrid(fpMain2)
            ' Each grid is synced with its own _jCell field, so the two calls cannot share one
            ' field.
            Sync전담칸표기(fpMain, _jCell1)
            Sync전담칸표기(fpMain2, _jCell2)
            ' The dirty flags and summaries change only when at least one cell was rewritten;
            ' otherwise only the stored setting changed.
            If cnt > 0 Then
                isDirty = True : isDirty2 = True
                RefreshSummary(1) : RefreshSummary(2)
                lblInfo.Text = "창체 표기를 " & cnt & "칸 바꿨습니다 — [저장]을 눌러야 반영됩니다"
            End If
        Catch ex As Exception
            ' On failure the checkbox keeps its new state even though the save or grid rewrite may
            ' not have completed.
            EduMsg.Show("창체 표기를 바꾸지 못했습니다: " & ex.Message, "창체 표기 전환", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub fpMain_Change(sender As Object, e As FarPoint.Win.Spread.ChangeEventArgs) Handles fpMain.Change
        ' Change events go to a separate handler per grid, while click and leave events go to
        ' shared handlers that take the grid as an argument.
        OnMainGridChanged(sender, e)
    End Sub

    Private Sub fpMain2_Change(sender As Object, e As FarPoint.Win.Spread.ChangeEventArgs) Handles fpMain2.Change
        OnMain2GridChanged(sender, e)
    End Sub

    Private Sub fpMain_CellClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs) Handles fpMain.CellClick
        OnGridCellClick(fpMain, e.Row, e.Column)
    End Sub

    Private Sub fpMain2_CellClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs) Handles fpMain2.CellClick
        OnGridCellClick(fpMain2, e.Row, e.Column)
    End Sub

    Private Sub fpMain_LeaveCell(sender As Object, e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles fpMain.LeaveCell
        ' NewRow and NewColumn are the cell being entered, not the one being left.
        OnGridCellMoved(fpMain, e.NewRow, e.NewColumn)
    End Sub

    Private Sub fpMain2_LeaveCell(sender As Object, e As FarPoint.Win.Spread.LeaveCellEventArgs) Handles fpMain2.LeaveCell
        OnGridCellMoved(fpMain2, e.NewRow, e.NewColumn)
    End Sub

    Private Sub BasicTimetableForm_Click(sender As Object, e As EventArgs) Handles Me.Click
        HidePalette()
    End Sub

    Private Sub fpMain_Enter(sender As Object, e As EventArgs) Handles fpMain.Enter
        ' The grid most recently entered decides which term activeSemForSummary points at.
        activeSemForSummary = 1
    End Sub

    Private Sub fpMain2_Enter(sender As Object, e As EventArgs) Handles fpMain2.Enter
        activeSemForSummary = 2
    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        OnSave(sender, e)
    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnSaveAs_Click(sender As System.Object, e As System.EventArgs) Handles btnSaveAs.Click
        OnSaveAs()
    End Sub

    Private Sub btnSpecialRoom_Click(sender As System.Object, e As System.EventArgs) Handles btnSpecialRoom.Click
        OnSpecialRoom()
    End Sub

    Private Sub btnOtherSchool_Click(sender As Object, e As EventArgs) Handles btnOtherSchool.Click
        ' Only an OK result continues. Each non-null day result is applied to its own grid and
        ' labelled; if both are Nothing, no message appears.
        Using f As New OtherSchoolSiganForm(thak, hakki, tyear)
            If f.ShowDialog(Me) <> DialogResult.OK Then Return
            Dim applied As New List(Of String)()
            If f.ResultDays1 IsNot Nothing Then
                ApplyOtherSchoolDays(f.ResultDays1, 1) : applied.Add("1학기")
            End If
            If f.ResultDays2 IsNot Nothing Then
                ApplyOtherSchoolDays(f.ResultDays2, 2) : applied.Add("2학기")
            End If
            If applied.Count > 0 Then
                EduMsg.Show("다른 학교 공유 시간표(" & String.Join("·", applied) & ")를 가져왔습니다." &
                            vbCrLf & "[저장]을 눌러야 내 자료로 확정됩니다.",
                            "다른학교 참고", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' [1학기 → 2학기 복사]버튼 클릭
    ''' </summary>
    Private Sub btnCopy1To2_Click(sender As System.Object, e As System.EventArgs) Handles btnCopy1To2.Click
        Try
            ' Both grids need at least one sheet, otherwise the copy silently does nothing.
            If fpMain Is Nothing OrElse fpMain.Sheets.Count = 0 Then Return
            If fpMain2 Is Nothing OrElse fpMain2.Sheets.Count = 0 Then Return

            Dim sh1 As FarPoint.Win.Spread.SheetView = fpMain.ActiveSheet
            Dim sh2 As FarPoint.Win.Spread.SheetView = fpMain2.ActiveSheet

            Dim filled1 As Integer = 0
            ' This counts non-blank cells in the day-by-period block only; row 0 and column 0 are
            ' not checked.
            For d As Integer = 0 To 4
                For r As Integer = 1 To 8
                    If Convert.ToString(sh1.Cells(r, 1 + d).Text).Trim() <> "" Then filled1 += 1
                Next
            Next
            If filled1 = 0 Then
                EduMsg.Show("1학기 시간표가 비어 있습니다.", "1학기 → 2학기 복사", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            Dim filled2 As Integer = 0
            For d As Integer = 0 To 4
                For r As Integer = 1 To 8
                    If Convert.ToString(sh2.Cells(r, 1 + d).Text).Trim() <> "" Then filled2 += 1
                Next
            Next
            If filled2 > 0 Then
                Dim m = EduMsg.Show("2학기에 이미 짜 둔 " & filled2 & "칸이 있습니다." & vbCrLf &
                                    "1학기 시간표로 덮어쓸까요?",
                                    "1학기 → 2학기 복사", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If m <> DialogResult.Yes Then Return
            End If

            ' Keys are (day 0–4, zero-based period), so key (2,0) maps to row 1, column 3. Term-2
            ' jeondam entries take priority over the term-1 text.
            Dim jd2 = LoadMyClassJeondamSubjects("2학기")

            ' The previous value is restored rather than cleared, so a caller that already set
            ' isLoading keeps it after the copy.
            Dim prevLoading As Boolean = isLoading
            isLoading = True
            Try
                For d As Integer = 0 To 4
                    For r As Integer = 1 To 8
                        Dim key = Tuple.Create(d, r - 1)
                        If jd2.ContainsKey(key) Then
                            sh2.Cells(r, 1 + d).Value = jd2(key)
                        Else
                            ' The displayed Text of term 1 is copied as the Value of term 2.
                            sh2.Cells(r, 1 + d).Value = Convert.ToString(sh1.Cells(r, 1 + d).Text)
                        End If
                    Next
                Next
            Finally
                isLoading = prevLoading
            End Try

            ' Only the second grid changed, so only its dirty flag and summary are touched.
            isDirty2 = True
            RefreshSummary(2)

            EduMsg.Show("1학기 시간표를 2학기로 옮겼습니다 — [저장]해야 확정됩니다.",
                        "1학기 → 2학기 복사", MessageBoxButtons.OK, MessageBoxIcon.Information)

        Catch ex As Exception
            EduMsg.Show("복사하지 못했습니다: " & ex.Message, "1학기 → 2학기 복사", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' This runs on Shown, once sizes are final. Minimum width is btnCopy1To2.Right + 12 + the gap
    ''' right of btnAutoFit + border width. With client width 1000, btnAutoFit.Left 880,
    ''' btnCopy1To2.Right 700 and border 16, that is 700+12+120+16 = 848. Any error here is ignored.
    ''' </summary>
    Private Sub Ensure단추안겹침(sender As Object, e As System.EventArgs) Handles Me.Shown
        Try
            Dim rightGap As Integer = Me.ClientSize.Width - btnAutoFit.Left
            Dim needed As Integer = btnCopy1To2.Right + 12 + rightGap
            Dim borderW As Integer = Me.Width - Me.ClientSize.Width
            Me.MinimumSize = New Size(needed + borderW, 620)
            If Me.Width < Me.MinimumSize.Width Then Me.Width = Me.MinimumSize.Width
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' [시수에 맞춰 자동 만들기]버튼 클릭
    ''' </summary>
    Private Sub btnAutoFit_Click(sender As System.Object, e As System.EventArgs) Handles btnAutoFit.Click
        Try
            If fpMain Is Nothing OrElse fpMain.Sheets.Count = 0 Then Return
            If fpMain2 Is Nothing OrElse fpMain2.Sheets.Count = 0 Then Return

            Dim hakN As Integer = CInt(Val(thak))
            Dim semN As Integer = CInt(Val(tban))

            ' These arrays are indexed 1 and 2 by term, and index 0 is never used.
            Dim jdMaps = New Dictionary(Of Tuple(Of Integer, Integer), String)(2) {}
            jdMaps(1) = LoadMyClassJeondamSubjects("1학기")
            jdMaps(2) = LoadMyClassJeondamSubjects("2학기")

            Dim gijunWarns = 전담기준검사(jdMaps)
            ' A Yes answer goes ahead with the jeondam cells left in place; any other answer
            ' cancels before the grids are touched.
            If gijunWarns.Count > 0 Then
                Dim m = EduMsg.Show("전담 시간이 기준에서 벗어납니다. 전담 칸은 두고 자동으로 짤까요?" & vbCrLf &
                                    String.Join(vbCrLf, gijunWarns),
                                    "전담 시간 확인", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                If m <> DialogResult.Yes Then Return
            End If

            ' Non-blank cells that are not jeondam cells are counted across both terms. Any such
            ' cell triggers the overwrite prompt, but isNew stays True either way.
            Dim existing As Integer = 0
            For semN = 1 To 2
                Dim shE As FarPoint.Win.Spread.SheetView = If(semN = 1, fpMain, fpMain2).ActiveSheet
                For d1 As Integer = 0 To 4
                    For r As Integer = 1 To 8
                        If jdMaps(semN).ContainsKey(Tuple.Create(d1, r - 1)) Then Continue For
                        If Convert.ToString(shE.Cells(r, 1 + d1).Text).Trim() <> "" Then existing += 1
                    Next
                Next
            Next

            Dim isNew As Boolean = True
            If existing > 0 Then
                Dim m2 = EduMsg.Show("기존 시간표를 지우고 전부 새로 만듭니다. 계속할까요?",
                                     "시수에 맞춰 자동 만들기", MessageBoxButtons.OKCancel, MessageBoxIcon.Question)
                If m2 <> DialogResult.OK Then Return
            End If

            Dim res(2) As BasicFitEngine.배치결과
            Dim seeds(2) As BasicFitEngine.재료

            ' The snapshot is taken once, before any attempt, so every retry starts from it and
            ' cancel or an empty result restores it together with the saved dirty flags.
            Dim baseDA(2)(,) As String
            baseDA(1) = 그리드패턴읽기(fpMain)
            baseDA(2) = 그리드패턴읽기(fpMain2)
            Dim prevDirty, prevDirty2 As Boolean
            prevDirty = isDirty : prevDirty2 = isDirty2

            ' pick is the seed for both the standard-pattern lookup and the engine, and each Retry
            ' increments it to get a different layout.
            Dim pick As Integer = 1
            Do
                Dim sbPrev As New System.Text.StringBuilder
                Dim stds(2)(,) As String
                Dim hasStd As Boolean = False
                Dim prevCur = Me.Cursor
                Me.Cursor = Cursors.WaitCursor
                Try
                    For semN = 1 To 2
                        ' The grids are reset to the snapshot before computing, because 자동짜기계산
                        ' reads current grid text as its starting layout.
                        stds(semN) = 표준안밑그림(hakN, semN, pick)
                        If stds(semN) IsNot Nothing Then hasStd = True
                    Next
                    그리드패턴쓰기(fpMain, baseDA(1))
                    그리드패턴쓰기(fpMain2, baseDA(2))
                    자동짜기계산(jdMaps, isNew, res, sbPrev, seeds, stds, pick)
                Finally
                    Me.Cursor = prevCur
                End Try

                ' If neither term got any filled cell, everything is restored. The message shown
                ' is the first distinct 말 line from seeds, then from results, or a default prompt.
                If (res(1) Is Nothing OrElse res(1).채운칸 = 0) AndAlso (res(2) Is Nothing OrElse res(2).채운칸 = 0) Then
                    그리드패턴쓰기(fpMain, baseDA(1))
                    그리드패턴쓰기(fpMain2, baseDA(2))
                    isDirty = prevDirty : isDirty2 = prevDirty2
                    RefreshSummary(1) : RefreshSummary(2)
                    Dim mk As New List(Of String)
                    For s = 1 To 2
                        If seeds(s) IsNot Nothing Then
                            For Each mm In seeds(s).말
                                If Not mk.Contains(mm) Then mk.Add(mm)
                            Next
                        End If
                        If res(s) IsNot Nothing Then
                            For Each mm In res(s).말
                                If Not mk.Contains(mm) Then mk.Add(mm)
                            Next
                        End If
                    Next
                    Dim nomsg As String = If(mk.Count > 0, mk(0), "학사일정과 시간배당을 먼저 입력해 주세요.")
                    EduMsg.Show(nomsg, "시수에 맞춰 자동 만들기", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If

                자동짜기넣기(res, isNew)
                Using pf As New BasicFitPreviewForm
                    pf.간단모드()
                    pf.표준안모드(hasStd, pick)
                    pf.StartPosition = FormStartPosition.Manual
                    ' The preview is centred horizontally on the form, and its top is max(Top+40,
                    ' Bottom−height−24). With Top 100, Bottom 800 and height 300 that is max(140,
                    ' 476) = 476.
                    pf.Location = New Point(Me.Left + (Me.Width - pf.Width) \ 2,
                                            Math.Max(Me.Top + 40, Me.Bottom - pf.Height - 24))
                    Dim r = pf.ShowDialog(Me)
                    ' Retry recomputes with the next seed, OK leaves the loop to save, and any
                    ' other result reverts to the snapshot.
                    If r = DialogResult.Retry Then
                        pick += 1
                        Continue Do
                    ElseIf r = DialogResult.OK Then
                        Exit Do
                    Else
                        그리드패턴쓰기(fpMain, baseDA(1))
                        그리드패턴쓰기(fpMain2, baseDA(2))
                        isDirty = prevDirty : isDirty2 = prevDirty2
                        RefreshSummary(1) : RefreshSummary(2)
                        Return
                    End If
                End Using
            Loop

            ' If 저장핵심 returns False, the handler stops before the label update and before
            ' 연간시간표열기AI is called.
            If Not 저장핵심() Then Return
            lblInfo.Text = "저장했습니다 — 연간시간표로 이어집니다"

            연간시간표열기AI()
        Catch ex As Exception
            EduMsg.Show("자동으로 만들지 못했습니다: " & ex.Message, "시수에 맞춰 자동 만들기", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' This returns a (day 0–4, period 0–7) array of trimmed cell text from rows 1–8 and columns
    ''' 1–5, the same shape 그리드패턴쓰기 expects.
    ''' </summary>
    Private Function 그리드패턴읽기(fp As FarPoint.Win.Spread.FpSpread) As String(,)
        Dim pat(4, 7) As String
        Dim sh As FarPoint.Win.Spread.SheetView = fp.ActiveSheet
        For d As Integer = 0 To 4
            For r As Integer = 1 To 8
                pat(d, r - 1) = Convert.ToString(sh.Cells(r, 1 + d).Text).Trim()
            Next
        Next
        Return pat
    End Function

    ''' <summary>
    ''' A Nothing pattern is ignored and Nothing entries become empty cells. isLoading is held so
    ''' handlers that check it skip these writes.
    ''' </summary>
    Private Sub 그리드패턴쓰기(fp As FarPoint.Win.Spread.FpSpread, pat As String(,))
        If pat Is Nothing Then Return
        Dim prev As Boolean = isLoading
        isLoading = True
        Try
            Dim sh As FarPoint.Win.Spread.SheetView = fp.ActiveSheet
            For d As Integer = 0 To 4
                For r As Integer = 1 To 8
                    sh.Cells(r, 1 + d).Value = If(pat(d, r - 1), "")
                Next
            Next
        Finally
            isLoading = prev
        End Try
    End Sub

    Private Function 표준안밑그림(hakN As Integer, semN As Integer, seed As Integer) As String(,)
        Try
            ' The standard pattern is requested by year, grade, term label and seed, so a
            ' different seed can return a different pattern.
            Dim hit = DevExpress.WindowsMailClient.Win.Services.EduApiClient.LoadSiganStandard(tyear, CStr(hakN), CStr(semN) & "학기", seed, "")
            If hit Is Nothing OrElse hit.Item1 Is Nothing Then Return Nothing
            Dim pat(4, 7) As String
            ' Each day string is split on '^', field 0 is skipped and fields 1–8 fill periods 0–7.
            ' For "h^A^B", period 0 is A, period 1 is B and the rest are empty. Days beyond those
            ' returned stay Nothing.
            For d As Integer = 0 To Math.Min(4, hit.Item1.Length - 1)
                Dim f() As String = (If(hit.Item1(d), "")).Split("^"c)
                For r As Integer = 1 To 8
                    pat(d, r - 1) = If(r < f.Length, f(r).Trim(), "")
                Next
            Next
            Return pat
        Catch
            ' Any failure yields Nothing, and the caller then treats that term as having no
            ' standard pattern.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Jeondam cells are counted per subject and term, and a warning is added when a count exceeds
    ''' a positive kijun value. For example, 3 cells against a kijun of 2 warns; subjects missing
    ''' from kijun or set to 0 never warn.
    ''' </summary>
    Friend Function 전담기준검사(jdMaps() As Dictionary(Of Tuple(Of Integer, Integer), String)) As List(Of String)
        Dim warns As New List(Of String)
        Try
            Dim kijun = GetKijunMap()
            For semN = 1 To 2
                Dim cnt As New Dictionary(Of String, Integer)()
                For Each kv In jdMaps(semN)
                    cnt(kv.Value) = If(cnt.ContainsKey(kv.Value), cnt(kv.Value), 0) + 1
                Next
                For Each kv In cnt
                    Dim k = If(kijun.ContainsKey(kv.Key), kijun(kv.Key), 0)
                    If k > 0 AndAlso kv.Value > k Then
                        warns.Add("· " & semN & "학기 " & kv.Key & " 전담이 주 " & kv.Value & "시간 — 기준(주 " & k & "시간)보다 많습니다")
                    End If
                Next
            Next
            ' A separate warning appears when term 1 has jeondam cells and term 2 has none.
            If jdMaps(1).Count > 0 AndAlso jdMaps(2).Count = 0 Then
                warns.Add("· 2학기 전담이 없습니다(1학기는 " & jdMaps(1).Count & "칸)")
            End If
        Catch
        End Try
        ' Because errors are swallowed, the list may hold only the warnings gathered before the
        ' failure.
        Return warns
    End Function

    Private Sub 자동짜기계산(jdMaps() As Dictionary(Of Tuple(Of Integer, Integer), String), 새로 As Boolean,
                        결과들() As DevExpress.WindowsMailClient.Win.Modules.Basic.BasicFitEngine.배치결과,
                        sbPrev As System.Text.StringBuilder,
                        Optional 재료들() As DevExpress.WindowsMailClient.Win.Modules.Basic.BasicFitEngine.재료 = Nothing,
                        Optional 밑그림들()(,) As String = Nothing,
                        Optional seed As Integer = 1)
        Dim hakN As Integer = CInt(Val(thak))
        Dim banN As Integer = CInt(Val(tban))
        For semN = 1 To 2
            Dim jd As New Dictionary(Of Integer, String)()
            For Each kv In jdMaps(semN)
                ' The engine keys cells as day*10 + period, with the period counted from 1.
                ' Example: day 2, zero-based period 2 gives 2*10 + 3 = 23.
                jd(kv.Key.Item1 * 10 + (kv.Key.Item2 + 1)) = kv.Value
            Next
            ' The engine's inputs for this term come from the grade, class, term and jeondam map,
            ' and are kept in seeds for the caller's messages.
            Dim free = DevExpress.WindowsMailClient.Win.Modules.Basic.BasicFitEngine.재료모으기(hakN, banN, semN, jd)
            Dim cur(4, 7) As String
            Dim shC As FarPoint.Win.Spread.SheetView = If(semN = 1, fpMain, fpMain2).ActiveSheet
            For d As Integer = 0 To 4
                For r As Integer = 1 To 8
                    cur(d, r - 1) = Convert.ToString(shC.Cells(r, 1 + d).Text).Trim()
                Next
            Next
            Dim firstPat As String(,) = If(밑그림들 IsNot Nothing, 밑그림들(semN), Nothing)
            Dim useNew As Boolean = 새로
            ' Term 2 depends on term 1's result, so terms must run in order 1 then 2. In new mode
            ' it starts from term 1's pattern minus term-1-only jeondam cells and runs non-new
            ' without a standard pattern; otherwise term 1's pattern replaces the standard one.
            If semN = 2 AndAlso 결과들(1) IsNot Nothing AndAlso 결과들(1).패턴 IsNot Nothing AndAlso 결과들(1).채운칸 + 결과들(1).놔둔칸 > 0 Then
                If 새로 Then
                    Dim merged(4, 7) As String
                    For d As Integer = 0 To 4
                        For rr As Integer = 0 To 7
                            Dim v As String = If(결과들(1).패턴(d, rr), "")
                            If jdMaps(1).ContainsKey(Tuple.Create(d, rr)) AndAlso Not jdMaps(2).ContainsKey(Tuple.Create(d, rr)) Then v = ""
                            merged(d, rr) = v
                        Next
                    Next
                    cur = merged
                    useNew = False
                    firstPat = Nothing
                Else
                    firstPat = 결과들(1).패턴
                End If
            End If
            ' The result is stored before the next term runs, which lets term 2 read 결과들(1).
            Dim r2 = BasicFitEngine.자동배치(free, cur, useNew, firstPat, seed)
            결과들(semN) = r2
            If 재료들 IsNot Nothing Then 재료들(semN) = free
            sbPrev.AppendLine("【" & semN & "학기】 채움 " & r2.채운칸 & "칸 (등교일 " & free.등교일.Count & "일)")
            For Each tr In DevExpress.WindowsMailClient.Win.Modules.Basic.BasicFitEngine.예상글(r2.패턴, free)
                sbPrev.AppendLine("   " & tr & "   ← 예상/목표")
            Next
            For Each m In r2.말
                sbPrev.AppendLine("   " & m)
            Next
            sbPrev.AppendLine()
        Next
    End Sub

    ''' <summary>
    ''' Non-empty results are always written, while empty ones overwrite cells only when 새로 is True,
    ''' so non-new mode keeps existing text where the engine left blanks.
    ''' </summary>
    Private Sub 자동짜기넣기(결과들() As DevExpress.WindowsMailClient.Win.Modules.Basic.BasicFitEngine.배치결과, 새로 As Boolean)
        Dim prevLoading As Boolean = isLoading
        isLoading = True
        Try
            For semN = 1 To 2
                Dim sh As FarPoint.Win.Spread.SheetView = If(semN = 1, fpMain, fpMain2).ActiveSheet
                Dim pat = 결과들(semN)
                For d As Integer = 0 To 4
                    For rr As Integer = 1 To 8
                        Dim v As String = If(pat.패턴(d, rr - 1), "")
                        If v <> "" OrElse 새로 Then
                            sh.Cells(rr, 1 + d).Value = v
                        End If
                    Next
                Next
            Next
        Finally
            isLoading = prevLoading
        End Try
        ' Both terms are marked dirty and refreshed after the write.
        isDirty = True : isDirty2 = True
        RefreshSummary(1) : RefreshSummary(2)
    End Sub

#End Region

End Class
End Namespace

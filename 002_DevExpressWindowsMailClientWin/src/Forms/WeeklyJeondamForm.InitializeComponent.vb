' Runs a headless round-trip check that weekly progress edits in the grid survive a save and a
' reload from the SQLite database, then lays out the form's controls. VerifyProgressHeadless
' copies the database file aside and seeds curriculum data. It edits and saves one grid row, moves
' its 차시, and records the row's cells as expected values. It then builds a second form instance
' that reads only from the database, compares the cells, deletes that week's progress and checks
' the row reverts. Its Finally block always copies the backup over the database and writes the
' report. InitializeComponent docks a header, filter and info panel at the top, a footer at the
' bottom, and the fill grid plus a hidden zero-size helper grid.
Imports System.Data.SQLite
Imports System.IO
Imports System.Text
Imports System.Text.Json

Namespace Forms
Partial Public Class WeeklyJeondamForm
    Inherits EduXtraForm

    ' =====================================================
    ' 전담 진도 영속화 왕복 검증
    ' -----------------------------------------------------
    ' 검증 시나리오 (폼을 재생성하여 DB 저장값이 그리드에 복원되는지 대조)
    '   ① 교육과정2 시드
    '   ② 한 행 직접 수정 + 비고 입력/저장
    '   ③ 1차시 이동(→) 후 기대값 기록
    '   ④ 폼 전체 재생성 → 학습내용/비고/쪽수·차시 복원 대조
    '   ⑤ DB 주차 진도 삭제 → 재로딩 후 원본 복귀 확인
    ' 결과: 실패 시 FAIL, 로그에 기대/실제 기록.
    ' 기준점 DB 복원 + jeondamprogress_verify.log 저장.
    ' =====================================================
    Public Sub VerifyProgressHeadless()
        ' These are declared outside the Try so the Finally block can see them; backupPath stays
        ' empty until a backup exists, and the restore step checks for that.
        Dim sb As New System.Text.StringBuilder()
        Dim logPath As String = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "jeondamprogress_verify.log")
        Dim dbPath As String = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.DbPath
        Dim backupPath As String = ""
        Dim restored As Boolean = False
        Dim allPass As Boolean = True
        Dim freshTarget As WeeklyJeondamForm = Nothing

        Try
            sb.AppendLine("=== 200 전담 진도 영속화 왕복 검증 " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")
            sb.AppendLine("DB=" & dbPath)
            sb.AppendLine("교사='" & jeondamTeacherName & "' / 학반=" & selectedGrade & "-" & selectedBan & " / " & hakki & " " & tyear & " / 주차=" & currentWeek)

            ' 백업 (기준점 DB 복원을 위해 1:1 보존)
            SQLiteConnection.ClearAllPools()
            ' Connection pools are cleared just before this so no pooled connection holds the
            ' file; overwrite is on, so a backup left by an earlier run is replaced.
            backupPath = dbPath & ".jdprogverify.bak"
            System.IO.File.Copy(dbPath, backupPath, True)
            sb.AppendLine("백업 생성: " & backupPath)
            sb.AppendLine()

            Dim sp As FarPoint.Win.Spread.SheetView = fpSpread1.ActiveSheet
            ' Every step targets grid row 2; the two zeros and ones below are passed only to
            ' SaveCellRowToDb.
            Dim verifyRow As Integer = 2
            Dim verifySangda As Integer = 0
            Dim verifyChasi As Integer = 1

            ' ---- ① 시드: 교육과정2 한 과목 3차시 ----
            DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Save교육과정2(selectedGrade, hakki, "영", "영어", tyear, BuildVerifyCurriJson(3))
            curriculumCache.Clear()                 ' LoadWeekData 가 DB에서 재로딩하도록 캐시 비움
            sb.AppendLine("① 교육과정2 시드: " & selectedGrade & "학년 '영' 3차시")

            ' ---- ② 셀 수정 + 비고 입력/저장 ----
            isSavingCell = True
            ' Cells are written while isSavingCell is True, and the flag is cleared before the
            ' explicit SaveCellRowToDb call that persists the row.
            sp.Cells(verifyRow, 4).Value = "영어"                    ' 과목
            sp.Cells(verifyRow, 1).Value = selectedGrade & "-" & selectedBan   ' 학반

            sp.Cells(verifyRow, 6).Value = "검증_직접수정"            ' 학습내용 셀 직접 수정
            ' Clearing 차시 makes the later move and reload decide the value shown there.
            sp.Cells(verifyRow, 7).Value = Nothing                   ' 차시 비움
            sp.Cells(verifyRow, COL_NOTE).Value = "왕복검증"            ' 비고
            sp.Cells(verifyRow, 9).Value = "검증참고자료"
            sp.Cells(verifyRow, COL_RELATED).Value = "검증관련영역"
            isSavingCell = False
            SaveCellRowToDb(verifySangda, verifyChasi, verifyRow)
            ' footerLabel text is logged as the save outcome.
            sb.AppendLine("② 셀 수정+저장: " & footerLabel.Text.Trim())

            ' ---- ③ 1차시 이동(→) 후 기대값 기록 ----
            Dim mv1 As Boolean = MoveChasiCore(verifyRow, 3)
            sb.AppendLine("③ 1차시이동(→): " & If(mv1, "성공", "실패") & " — " & footerLabel.Text.Trim())
            ' A failed move marks the run as failed but the remaining steps still run.
            If Not mv1 Then allPass = False

            ' Expected values are read after the move, so the reload is compared against the moved
            ' row rather than the hand-edited one.
            Dim expLh As String = SafeGet(sp, verifyRow, 4)
            Dim expLb As String = SafeGet(sp, verifyRow, 1)
            Dim expLrn As String = SafeGet(sp, verifyRow, 6)
            Dim expCh As String = SafeGet(sp, verifyRow, 7)
            Dim expPg As String = SafeGet(sp, verifyRow, 5)
            Dim expMat As String = SafeGet(sp, verifyRow, 8)
            Dim expNote As String = SafeGet(sp, verifyRow, COL_NOTE)
            Dim expRef As String = SafeGet(sp, verifyRow, 9)
            Dim expRel As String = SafeGet(sp, verifyRow, COL_RELATED)
            sb.AppendLine("   기대값: 과목=" & expLh & " 학반=" & expLb & " 내용=" & expLrn & " 차시=" & expCh & " 쪽수=" & expPg & " 준비물=" & expMat & " 비고=" & expNote)
            sb.AppendLine()

            ' ---- ④ 폼 전체 재생성 → 학습내용/비고/쪽수·차시 복원 대조 ----
            Dim gradeC As Integer = selectedGrade
            Dim banC As Integer = selectedBan
            Dim weekC As Integer = currentWeek
            ' A new instance carries no grid contents or curriculumCache from this form; only
            ' grade, class and week are copied, then week ranges and week data are loaded from the
            ' database.
            freshTarget = New WeeklyJeondamForm()
            freshTarget.selectedGrade = gradeC
            freshTarget.selectedBan = banC
            freshTarget.selectedGradeClass = gradeC & "-" & banC
            freshTarget.currentWeek = weekC
            freshTarget.LoadWeekRangesFromDb()
            freshTarget.LoadWeekData()
            Dim spF As FarPoint.Win.Spread.SheetView = freshTarget.fpSpread1.ActiveSheet
            sb.AppendLine("④ 폼 재생성 후 복원 대조 (" & gradeC & "-" & banC & " " & weekC & "주차):")
            ' Each mismatch clears allPass without stopping, so every field gets its own OK or ✗
            ' line in the log.
            If Not CheckField(sb, "과목", expLh, freshTarget.SafeGet(spF, verifyRow, 4)) Then allPass = False
            If Not CheckField(sb, "학반", expLb, freshTarget.SafeGet(spF, verifyRow, 1)) Then allPass = False
            If Not CheckField(sb, "학습내용", expLrn, freshTarget.SafeGet(spF, verifyRow, 6)) Then allPass = False
            If Not CheckField(sb, "차시", expCh, freshTarget.SafeGet(spF, verifyRow, 7)) Then allPass = False
            If Not CheckField(sb, "쪽수", expPg, freshTarget.SafeGet(spF, verifyRow, 5)) Then allPass = False
            If Not CheckField(sb, "준비물", expMat, freshTarget.SafeGet(spF, verifyRow, 8)) Then allPass = False
            If Not CheckField(sb, "참고자료", expRef, freshTarget.SafeGet(spF, verifyRow, 9)) Then allPass = False
            If Not CheckField(sb, "관련영역", expRel, freshTarget.SafeGet(spF, verifyRow, COL_RELATED)) Then allPass = False
            ' 비고는 기대값 포함 여부로 대조
            Dim gotNote As String = freshTarget.SafeGet(spF, verifyRow, COL_NOTE)
            ' A note passes if it contains the expected text, e.g. expected '왕복검증' inside '왕복검증
            ' 메모' passes, and an empty expectation always passes.
            Dim noteOk As Boolean = (expNote = "") OrElse gotNote.Contains(expNote)
            sb.AppendLine(String.Format("   [{0}] 비고: 기대포함='{1}' 실제='{2}'", If(noteOk, "OK", "✗"), expNote, gotNote))
            If Not noteOk Then allPass = False
            sb.AppendLine()

            ' ---- ⑤ DB 되돌리기 — 주차 진도 삭제 후 원본 복귀 확인 ----
            DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Delete전담주간진도주차(jeondamTeacherName, gradeC, banC, hakki, tyear, weekC)
            ' The fresh form reloads after the week's progress rows are deleted; spF still refers
            ' to its active sheet.
            freshTarget.LoadWeekData()
            Dim revertedLrn As String = freshTarget.SafeGet(spF, verifyRow, 6)
            ' This only checks that the edited content is gone: any value other than expLrn counts
            ' as reverted.
            Dim revertOK As Boolean = (revertedLrn <> expLrn)
            sb.AppendLine("⑤ 되돌리기 후 학습내용='" & revertedLrn & "' → " & If(revertOK, "원본 복귀 OK", "수정분 잔존 ✗"))
            If Not revertOK Then allPass = False

        Catch ex As Exception
            ' An exception at any step fails the run and logs the full stack trace; the Finally
            ' block still restores the database.
            allPass = False
            sb.AppendLine("FATAL: " & ex.ToString())
        Finally
            Try
                ' Errors while disposing the second form are swallowed so they cannot block the
                ' restore that follows.
                If Not freshTarget Is Nothing Then freshTarget.Dispose()
            Catch
            End Try
            ' ---- 1:1 기준점 DB 복원 ----
            Try
                ' Restore runs only when a backup was made; pools are cleared and finalizers run
                ' first so open handles release the file before it is overwritten.
                If backupPath <> "" AndAlso System.IO.File.Exists(backupPath) AndAlso dbPath <> "" Then
                    SQLiteConnection.ClearAllPools()
                    GC.Collect()
                    GC.WaitForPendingFinalizers()
                    System.IO.File.Copy(backupPath, dbPath, True)
                    ' The backup is deleted only after a successful copy; on failure it stays and
                    ' its path is logged below.
                    System.IO.File.Delete(backupPath)
                    restored = True
                End If
            Catch ex As Exception
                sb.AppendLine("복원 오류: " & ex.Message & " (백업 파일 유지: " & backupPath & ")")
            End Try
            sb.AppendLine()
            ' The restore status and verdict are written here, so they appear even after a fatal
            ' error.
            sb.AppendLine("DB 복원: " & If(restored, "완료 (검증 데이터 미잔존)", "미실행/실패 — 확인 필요"))
            sb.AppendLine("결과: " & If(allPass, "PASS", "FAIL"))
        End Try

        Try
            ' The log is written after the whole Try so it includes the Finally lines; a write
            ' failure is ignored and the console line still prints.
            System.IO.File.WriteAllText(logPath, sb.ToString(), System.Text.Encoding.UTF8)
        Catch
        End Try
        Console.WriteLine("jeondamprogressverify 로그 저장: " & logPath)
    End Sub

    ''' <summary>
    ''' Uses exact string equality, so "" and a missing cell read the same only if SafeGet returns
    ''' "" for both.
    ''' </summary>
    Private Shared Function CheckField(sb As StringBuilder, name As String, expv As String, gotv As String) As Boolean
        Dim ok As Boolean = (expv = gotv)
        sb.AppendLine(String.Format("   [{0}] {1}: 기대='{2}' 실제='{3}'", If(ok, "OK", "✗"), name, expv, gotv))
        Return ok
    End Function

    ' 교육과정2 시드
    Private Shared Function BuildVerifyCurriJson(Optional count As Integer = 3) As String
        ' Builds the JSON by string concatenation, as {"rows":[{"cells":[...40 strings...]},...]};
        ' with count 0 it returns {"rows":[]}.
        Dim rowL As New List(Of String)
        For k As Integer = 1 To count
            Dim c(39) As String
            For i As Integer = 0 To 39 : c(i) = "" : Next
            ' For count 3 the second row gets 차시 "2", period "2/3" and index 36 set to "12"; every
            ' other cell is "".
            c(20) = k.ToString()                                ' 차시
            c(24) = "검증단원" & k                              ' 단원
            c(27) = k & "/" & count                             ' 단원기간
            c(31) = "검증주제" & k                              ' 소단원
            c(36) = (10 + k).ToString()
            c(38) = "준비물" & k                       ' 준비물
            Dim cl As New List(Of String) : For Each s In c : cl.Add(Chr(34) & s & Chr(34)) : Next
            rowL.Add("{" & Chr(34) & "cells" & Chr(34) & ":[" & String.Join(",", cl) & "]}")
        Next
        Return "{" & Chr(34) & "rows" & Chr(34) & ":[" & String.Join(",", rowL) & "]}"
    End Function

    ''' <summary>
    ''' Disposes the designer component container when disposing, then lets the base form release
    ''' its controls.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso (components IsNot Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        headerPanel = New Panel()
        btnHome = New Button()
        btnPrint = New Button()
        btnHwpCircle = New Button()
        btnWebCircle = New Button()
        btnRefresh = New Button()
        btnNextWeek = New Button()
        btnPrevWeek = New Button()
        cmbWeekJump = New DevExpress.XtraEditors.ComboBoxEdit()
        btnSiganpyo = New Button()
        lblWeekInfo = New Label()
        headerLabel = New Label()
        gradeSelectPanel = New FlowLayoutPanel()
        infoPanel = New Panel()
        lblDateInfo = New Label()
        footerPanel = New Panel()
        footerLabel = New Label()
        fpSpread1 = New FarPoint.Win.Spread.FpSpread()
        fpHelper = New FarPoint.Win.Spread.FpSpread()
        headerPanel.SuspendLayout()
        infoPanel.SuspendLayout()
        footerPanel.SuspendLayout()
        CType(fpSpread1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(fpHelper, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(cmbWeekJump.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' headerPanel
        ' 
        headerPanel.BackColor = EasyEduColors.HeaderBg
        headerPanel.Controls.Add(btnHwpCircle)
        headerPanel.Controls.Add(btnWebCircle)
        headerPanel.Controls.Add(btnRefresh)
        headerPanel.Controls.Add(btnNextWeek)
        headerPanel.Controls.Add(cmbWeekJump)
        headerPanel.Controls.Add(btnPrevWeek)
        headerPanel.Controls.Add(btnSiganpyo)
        headerPanel.Controls.Add(headerLabel)
        headerPanel.Controls.Add(lblWeekInfo)
        headerPanel.Dock = DockStyle.Top
        headerPanel.Size = New Size(1600, 62)
        headerPanel.Name = "headerPanel"
        ' 
        ' headerLabel
        ' 
        headerLabel.BackColor = Color.Transparent
        headerLabel.Font = New Font("맑은 고딕", 16F, FontStyle.Bold)
        headerLabel.ForeColor = Color.White
        headerLabel.Location = New Point(12, 11)
        headerLabel.Size = New Size(260, 40)
        headerLabel.Text = "전담교사 주간학습"
        headerLabel.TextAlign = ContentAlignment.MiddleLeft
        headerLabel.Name = "headerLabel"
        ' 
        ' btnSiganpyo
        ' 
        btnSiganpyo.BackColor = EasyEduColors.BtnRed
        btnSiganpyo.FlatAppearance.BorderSize = 0
        btnSiganpyo.FlatStyle = FlatStyle.Flat
        btnSiganpyo.Font = EasyEduColors.FontBtn
        btnSiganpyo.ForeColor = Color.White
        btnSiganpyo.Location = New Point(1008, 14)
        btnSiganpyo.Size = New Size(110, 34)
        btnSiganpyo.Text = "연간시간표"
        btnSiganpyo.Cursor = Cursors.Hand
        btnSiganpyo.Name = "btnSiganpyo"
        ' 
        ' btnPrevWeek
        ' 
        btnPrevWeek.BackColor = EasyEduColors.BtnBlue
        btnPrevWeek.FlatAppearance.BorderSize = 0
        btnPrevWeek.FlatStyle = FlatStyle.Flat
        btnPrevWeek.Font = EasyEduColors.FontBtn
        btnPrevWeek.ForeColor = Color.White
        btnPrevWeek.Location = New Point(544, 14)
        btnPrevWeek.Size = New Size(96, 34)
        btnPrevWeek.Text = "< 이전주"
        btnPrevWeek.Cursor = Cursors.Hand
        btnPrevWeek.Name = "btnPrevWeek"
        ' 
        ' btnNextWeek
        ' 
        btnNextWeek.BackColor = EasyEduColors.BtnBlue
        btnNextWeek.FlatAppearance.BorderSize = 0
        btnNextWeek.FlatStyle = FlatStyle.Flat
        btnNextWeek.Font = EasyEduColors.FontBtn
        btnNextWeek.ForeColor = Color.White
        btnNextWeek.Location = New Point(900, 14)
        btnNextWeek.Size = New Size(96, 34)
        btnNextWeek.Text = "다음주 >"
        btnNextWeek.Cursor = Cursors.Hand
        btnNextWeek.Name = "btnNextWeek"
        ' 
        ' cmbWeekJump
        ' 
        cmbWeekJump.Location = New Point(652, 14)
        cmbWeekJump.Size = New Size(236, 34)
        cmbWeekJump.Name = "cmbWeekJump"
        cmbWeekJump.TabIndex = 5
        cmbWeekJump.Properties.Appearance.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        cmbWeekJump.Properties.Appearance.Options.UseFont = True
        cmbWeekJump.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        cmbWeekJump.Properties.Appearance.Options.UseTextOptions = True
        cmbWeekJump.Properties.Appearance.BackColor = Color.White
        cmbWeekJump.Properties.Appearance.ForeColor = Color.FromArgb(28, 70, 130)
        cmbWeekJump.Properties.Appearance.Options.UseBackColor = True
        cmbWeekJump.Properties.Appearance.Options.UseForeColor = True
        cmbWeekJump.Properties.AppearanceDropDown.Font = New Font("맑은 고딕", 10F)
        cmbWeekJump.Properties.AppearanceDropDown.Options.UseFont = True
        cmbWeekJump.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Office2003
        cmbWeekJump.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        cmbWeekJump.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        ' 
        ' lblWeekInfo
        ' 
        lblWeekInfo.BackColor = Color.Transparent
        lblWeekInfo.AutoSize = True
        lblWeekInfo.Font = New Font("맑은 고딕", 11F, FontStyle.Bold)
        lblWeekInfo.ForeColor = Color.Yellow
        lblWeekInfo.Location = New Point(1246, 17)
        lblWeekInfo.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblWeekInfo.Name = "lblWeekInfo"
        ' 
        ' btnRefresh
        ' 
        btnRefresh.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        btnRefresh.BackColor = EasyEduColors.BtnBlue
        btnRefresh.FlatAppearance.BorderSize = 0
        btnRefresh.FlatStyle = FlatStyle.Flat
        btnRefresh.Font = EasyEduColors.FontBtn
        btnRefresh.ForeColor = Color.White
        btnRefresh.Location = New Point(440, 14)
        btnRefresh.Size = New Size(92, 34)
        btnRefresh.Text = "새로고침"
        btnRefresh.Cursor = Cursors.Hand
        btnRefresh.Name = "btnRefresh"
        ' 
        ' btnPrint
        ' 
        btnPrint.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnPrint.BackColor = EasyEduColors.BtnGold
        btnPrint.FlatAppearance.BorderSize = 0
        btnPrint.FlatStyle = FlatStyle.Flat
        btnPrint.Font = EasyEduColors.FontBtn
        btnPrint.ForeColor = Color.White
        btnPrint.Location = New Point(1385, 16)
        btnPrint.Size = New Size(60, 30)
        ' 
        ' btnHwpCircle
        ' 
        btnHwpCircle.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        btnHwpCircle.Location = New Point(1132, 10)
        btnHwpCircle.Name = "btnHwpCircle"
        btnHwpCircle.Size = New Size(42, 42)
        btnHwpCircle.Text = "HWP"
        ' 
        ' btnWebCircle
        ' 
        btnWebCircle.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        btnWebCircle.Location = New Point(1184, 10)
        btnWebCircle.Name = "btnWebCircle"
        btnWebCircle.Size = New Size(42, 42)
        btnWebCircle.Text = "WEB"
        btnPrint.Text = "인쇄"
        btnPrint.Cursor = Cursors.Hand
        btnPrint.Name = "btnPrint"
        ' 
        ' btnHome
        ' 
        btnHome.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnHome.BackColor = EasyEduColors.BtnBlue
        btnHome.FlatAppearance.BorderSize = 0
        btnHome.FlatStyle = FlatStyle.Flat
        btnHome.Font = EasyEduColors.FontBtn
        btnHome.ForeColor = Color.White
        btnHome.Location = New Point(1455, 16)
        btnHome.Size = New Size(120, 30)
        btnHome.Text = "TodayClass"
        btnHome.Cursor = Cursors.Hand
        btnHome.Name = "btnHome"
        ' 
        ' gradeSelectPanel
        ' 
        gradeSelectPanel.AutoScroll = True
        gradeSelectPanel.BackColor = EasyEduColors.FilterBg
        gradeSelectPanel.Dock = DockStyle.Top
        gradeSelectPanel.FlowDirection = FlowDirection.LeftToRight
        gradeSelectPanel.Location = New Point(0, 50)
        gradeSelectPanel.Padding = New Padding(8, 4, 8, 4)
        gradeSelectPanel.WrapContents = False
        gradeSelectPanel.Size = New Size(1600, 52)
        gradeSelectPanel.Name = "gradeSelectPanel"
        ' 
        ' infoPanel
        ' 
        infoPanel.BackColor = Color.White
        infoPanel.Controls.Add(lblDateInfo)
        infoPanel.Dock = DockStyle.Top
        infoPanel.Location = New Point(0, 90)
        infoPanel.Size = New Size(1600, 30)
        infoPanel.Name = "infoPanel"
        ' 
        ' lblDateInfo
        ' 
        lblDateInfo.Font = New Font("맑은 고딕", 9F, FontStyle.Bold)
        lblDateInfo.ForeColor = Color.FromArgb(40, 80, 140)
        lblDateInfo.Location = New Point(10, 6)
        lblDateInfo.Size = New Size(600, 20)
        lblDateInfo.TextAlign = ContentAlignment.MiddleLeft
        lblDateInfo.Name = "lblDateInfo"
        ' 
        ' footerPanel
        ' 
        footerPanel.BackColor = EasyEduColors.FooterBg
        footerPanel.Controls.Add(footerLabel)
        footerPanel.Dock = DockStyle.Bottom
        footerPanel.Size = New Size(1600, 36)
        footerPanel.Name = "footerPanel"
        ' 
        ' footerLabel
        ' 
        footerLabel.BackColor = Color.Transparent
        footerLabel.Dock = DockStyle.Fill
        footerLabel.Font = EasyEduColors.FontFooter
        footerLabel.ForeColor = EasyEduColors.FooterText
        footerLabel.Text = "  EASYEDU 교육과정 2026  |  전담교사 주간학습"
        footerLabel.TextAlign = ContentAlignment.MiddleLeft
        footerLabel.Name = "footerLabel"
        ' 
        ' fpSpread1
        ' 
        fpSpread1.Dock = DockStyle.Fill
        fpSpread1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        fpSpread1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        fpSpread1.Name = "fpSpread1"
        ' 
        ' fpHelper
        ' 
        fpHelper.Location = New Point(0, 0)
        fpHelper.Size = New Size(0, 0)
        fpHelper.Visible = False
        fpHelper.Name = "fpHelper"
        ' 
        ' WeeklyJeondamForm
        ' 
        AutoScaleDimensions = New SizeF(10F, 25F)
        AutoScaleMode = AutoScaleMode.None
        BackColor = Color.White
        ClientSize = New Size(1600, 850)
        Controls.Add(fpSpread1)
        Controls.Add(fpHelper)
        Controls.Add(infoPanel)
        Controls.Add(gradeSelectPanel)
        Controls.Add(headerPanel)
        Controls.Add(footerPanel)
        Font = New Font("맑은 고딕", 9F)
        MinimumSize = New Size(1200, 600)
        Name = "WeeklyJeondamForm"
        StartPosition = FormStartPosition.CenterParent
        Text = "EASYEDU 교육과정 2026 - 전담교사 주간학습"
        WindowState = FormWindowState.Normal
        headerPanel.ResumeLayout(False)
        infoPanel.ResumeLayout(False)
        footerPanel.ResumeLayout(False)
        CType(fpSpread1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(fpHelper, System.ComponentModel.ISupportInitialize).EndInit()
        CType(cmbWeekJump.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

End Class
End Namespace

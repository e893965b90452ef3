Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Modules.Tuk
Imports System.Data.SQLite
Imports System.IO

Namespace Forms
    Partial Public Class SpecialRoomAssignForm
        Inherits EduXtraForm

        Private Sub cboHakki_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboHakki.SelectedIndexChanged
            ' [4] 데이터 바인딩이 콤보 선택을 덮어쓰지 않도록 가드. 미저장 변경이 있으면
            '     확인 후 진행하고, 취소 시 학기를 되돌려 불일치를 막는다.
            If isLoading Then Exit Sub
            If dirty Then
                If Utils.EduMsg.Show("저장하지 않은 변경이 있습니다. 학기를 바꾸면 잃습니다. 계속할까요?", "특별실 배정", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) <> DialogResult.OK Then
                    isLoading = True
                    ' isLoading is raised around the rollback so the SelectedIndex change
                    ' re-enters this handler and exits at once. Index 1 is "2학기" and every other
                    ' value maps to 0.
                    cboHakki.SelectedIndex = If(hakki = "2학기", 1, 0)
                    isLoading = False
                    Exit Sub
                End If
            End If
            ' hakki is updated only after the user confirms, so a cancelled change can still
            ' restore the combo from the old value.
            hakki = cboHakki.Text
            LoadAll()
        End Sub

        ' 창 내부에서 새 학년도를 고르면 그 학년도 자료로 다시 보여준다 (원본: 창 안의 전학년도 콤보).
        ' 저장은 화면의 학년도로 하므로, 다른 학년도 자료는 보기용으로만 확인한다 — 다음 학년 준비용.
        Private Sub cboYear_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboYear.SelectedIndexChanged
            If isLoading Then Exit Sub
            Dim oldY = tyear                                                ' [4] 취소 시 콤보 복구용
            If dirty Then
                If Utils.EduMsg.Show("저장하지 않은 변경이 있습니다. 학년도를 바꾸면 잃습니다. 계속할까요?", "특별실 배정", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) <> DialogResult.OK Then
                    isLoading = True
                    ' The item text is rebuilt from the stored bare year plus the "학년도" suffix,
                    ' because tyear holds the year without it.
                    cboYear.SelectedIndex = cboYear.Items.IndexOf(oldY & "학년도")
                    isLoading = False
                    Exit Sub
                End If
            End If
            ' The suffix is stripped so tyear compares directly with AppSettings.gYear below.
            tyear = cboYear.Text.Replace("학년도", "").Trim()
            LoadAll()
            If tyear <> AppSettings.gYear Then
                lblStatus.Text = tyear & "학년도 자료를 보고 있습니다 — 지난 학년도는 보기용으로만 확인하십시오."
            End If
        End Sub

        Private Sub Form209_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
            ' [4] 저장하지 않은 변경이 있으면 닫기 전에 확인
            If dirty Then
                ' Only Yes closes the form, and any other answer keeps it open.
                If Utils.EduMsg.Show("저장하지 않은 특별실 배정 변경이 있습니다. 저장하지 않고 닫을까요?", "특별실 배정", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) <> DialogResult.Yes Then
                    e.Cancel = True
                End If
            End If
        End Sub

        Private Sub btnHwp_Click(sender As Object, e As EventArgs) Handles btnHwp.Click
            ' [4] 한/글 출력 — 조회한 특별실과 반수를 붙여 넣는다. 특별실이 없으면 경고한다.
            ExportHwp(False)
        End Sub

        Public Function ExportHwp(autoTest As Boolean) As String
            Dim tr = 0
            For Each rm In rooms
                tr += rm.Item2
            Next
            ' tr is zero both when rooms is empty and when every count is zero. In autoTest mode
            ' no message box blocks, and the empty string signals that nothing was exported.
            If tr = 0 Then
                If Not autoTest Then Utils.EduMsg.Show("특별실이 없습니다. [특별실 등록]에서 먼저 등록하세요.", "특별실 전체 배정", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return ""
            End If
            Dim ex = New TukHwpExporter(AppSettings.GetBasePath(), tyear, schoolFull)
            ex.AutoTestMode = autoTest
            Return ex.ExportRoomTotal(fpAssign.ActiveSheet, tr)
        End Function

        ''' <summary>
        ''' [4] 폼을 보이지 않고 특별실배정 왕복을 재현해 검증 로그를 쓴다.
        '''     ①조회 → ②재저장 → ③재조회·대조. "닷넷 실제 실행" 경로이므로 사용자 화면과
        '''     같은 흐름이다.
        ''' </summary>
        Public Sub VerifyHeadless()
            Dim log As New System.Text.StringBuilder()
            log.AppendLine("=== 특별실 배정 검증 " & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")
            log.AppendLine("신분: " & sido & " / " & schoolFull & " / " & tyear & " " & hakki)

            ' ① 현재 화면 상태를 읽어 본다 (폼은 Load에서 자동 조회됨).
            Dim sh = fpAssign.ActiveSheet
            ' The skip test for direct entries reads cells 0 and 1 of each row. That test
            ' therefore drops a row's entries when the row has 0 and a name other than "총괄".
            ' Entries read "name라인tag:value", and an empty sheet gives an empty list.
            Dim visibleEntries = Function(direct As Boolean) As List(Of String)
                           Dim acc As New List(Of String)
                           If sh.RowCount > 0 Then
                               For c As Integer = 2 To sh.ColumnCount - 1
                                   Dim se = CInt(sh.ColumnHeaders(0, c).Tag)
                                   For r As Integer = 0 To sh.RowCount - 1
                                       Dim ad = CInt(sh.Cells(r, 0).Value)
                                       Dim nm = CStr(sh.Cells(r, 1).Value)
                                       If direct AndAlso ad = 0 AndAlso nm <> "총괄" Then Continue For
                                       If sh.Cells(r, c).Value IsNot Nothing Then
                                           acc.Add(CStr(sh.Cells(r, 1).Value) & "라인" & se & ":" & CStr(sh.Cells(r, c).Value))
                                       End If
                                   Next
                               Next
                           End If
                           Return acc
                       End Function

            Dim v1 = visibleEntries(False)
            Dim vd1 = visibleEntries(True)
            log.AppendLine("① 조회: 특별실 " & rooms.Count & "개, 표시 " & v1.Count & "건(직접배정 " & vd1.Count & "건)")
            For Each s In v1
                log.AppendLine("   " & s)
            Next

            ' ② 배정값을 그대로 다시 저장한다.
            Dim sr = SaveCore()
            log.AppendLine("② 재저장: " & sr)

            ' ③ 같은 화면 상태로 다시 조회해 직접배정값을 대조한다.
            LoadAll()
            Dim vd2 = visibleEntries(True)
            ' The comparison depends on order, so the same entries in a different order count as a
            ' mismatch.
            Dim same As Boolean = (vd1.Count = vd2.Count)
            If same Then
                For i = 0 To vd1.Count - 1
                    If vd1(i) <> vd2(i) Then
                        same = False
                        Exit For
                    End If
                Next
            End If
            log.AppendLine("③ 재조회(직접배정): " & vd2.Count & "건 → 대조 " & If(same, "일치 ✓", "불일치 ✗"))
            If Not same Then
                For Each s In vd2
                    log.AppendLine("   " & s)
                Next
            End If

            ' A pass with zero direct entries is reported separately because that round trip
            ' compares nothing.
            log.AppendLine("결과: " & If(same, If(vd1.Count > 0, "PASS", "PASS(직접배정 0건 왕복)"), "FAIL"))
            ' The log file is overwritten on each run, and a failed write is silently ignored.
            Try
                IO.File.WriteAllText(IO.Path.Combine(Application.StartupPath, "roomassign_verify.log"), log.ToString(), System.Text.Encoding.UTF8)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Backslashes and single quotes are doubled, so a'b becomes a''b. Nothing becomes "".
        ''' </summary>
        Private Function Esc(t As String) As String
            If t Is Nothing Then Return ""
            Return t.Replace("\", "\\").Replace("'", "''")
        End Function

#Region "Dispose"
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso (components IsNot Nothing) Then components.Dispose()
            MyBase.Dispose(disposing)
        End Sub
#End Region

    End Class

End Namespace

Namespace Forms

''' <summary>
''' 관련영역 계획설정 — 학년별 관련영역 목록(관련영역 표: 순번·부호·영역명·시수·비고)을 고치고 저장한다.
''' 관련영역 편집(RelatedAreaMapperForm)이 이 목록으로 교육과정 행에 영역을 붙인다.
''' </summary>
Public Class RelatedAreaForm
    Inherits EduXtraForm

    Private ReadOnly cmbGrade As New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(60, 12), .Width = 80}
    Private ReadOnly grid As New DataGridView() With {.Location = New Point(12, 48), .AllowUserToAddRows = True, .RowHeadersWidth = 30,
        .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right}
    Private ReadOnly btnSave As New Button() With {.Text = "저장", .Size = New Size(90, 32), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
    Private ReadOnly btnClose As New Button() With {.Text = "닫기", .Size = New Size(90, 32), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
    ''' <summary>
    ''' Holds the grade (1–6) whose rows the grid shows. It stays 0 until the first load, and
    ''' SaveGrade does nothing while it is 0, so a save can never delete rows for grade 0.
    ''' </summary>
    Private _loaded As Integer = 0

    Public Sub New()
        Text = "관련영역 계획설정"
        ClientSize = New Size(640, 520)
        StartPosition = FormStartPosition.CenterScreen
        Font = New Font("맑은 고딕", 9.5F)
        grid.Size = New Size(616, 414)
        btnSave.Location = New Point(438, 476)
        btnClose.Location = New Point(538, 476)
        ' These names are also the cell keys SaveGrade reads by name, and LoadGrade fills cells in
        ' this same order, so renaming or reordering them affects both.
        For Each c In {"부호", "영역명", "시수", "비고"}
            grid.Columns.Add(c, c)
        Next
        grid.Columns("영역명").Width = 240
        grid.Columns("비고").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        For g As Integer = 1 To 6 : cmbGrade.Items.Add(g & "학년") : Next
        Controls.AddRange(New Control() {New Label() With {.Text = "학년", .Location = New Point(14, 16), .AutoSize = True}, cmbGrade, grid, btnSave, btnClose})
        AddHandler cmbGrade.SelectedIndexChanged, Sub() LoadGrade()
        AddHandler btnSave.Click, Sub() SaveGrade()
        AddHandler btnClose.Click, Sub() Close()
        ' The handler is already attached, so this assignment triggers the first LoadGrade. The
        ' clamp keeps the index in 0..5: a saved grade of 0 gives index 0 (1학년), and 7 gives index
        ' 5 (6학년).
        cmbGrade.SelectedIndex = Math.Max(0, Math.Min(5, AppSettings.gHaknyun - 1))
    End Sub

    ' 그 학년 목록을 읽는다(웹 기본 목록은 학년도마다 한 번 보충).
    Private Sub LoadGrade()
        Dim thak As Integer = cmbGrade.SelectedIndex + 1
        ' A failed web top-up is ignored, and the grid then shows whatever list is already stored.
        Try : Data.RelatedAreaService.EnsureMasterFromWeb(thak) : Catch : End Try
        grid.Rows.Clear()
        For Each r As DataRow In Data.RelatedAreaService.GetMasterList(thak).Rows
            grid.Rows.Add(Convert.ToString(r("부호")), Convert.ToString(r("영역명")), Convert.ToString(r("시수")), Convert.ToString(r("비고")))
        Next
        _loaded = thak
    End Sub

    ' 보이는 차례대로 순번을 1부터 다시 매겨 그 학년 목록을 통째로 바꾼다. 영역명이 빈 줄은 뺀다.
    Private Sub SaveGrade()
        If _loaded = 0 Then Return
        ' Commits the cell being edited, so text still being typed is included in the save.
        grid.EndEdit()
        Try
            Using conn = Data.EasyEduDb.GetConnection()
                Using tx = conn.BeginTransaction()
                    ' The delete and every insert share one transaction. If any step throws,
                    ' Commit is never reached and the grade's earlier rows stay in place.
                    Using cmd As New System.Data.SQLite.SQLiteCommand("DELETE FROM 관련영역 WHERE 학년=@h", conn, tx)
                        cmd.Parameters.AddWithValue("@h", _loaded)
                        cmd.ExecuteNonQuery()
                    End Using
                    Dim seq As Integer = 0
                    For Each row As DataGridViewRow In grid.Rows
                        ' Skips the grid's blank placeholder row for new entries.
                        If row.IsNewRow Then Continue For
                        Dim nm As String = Convert.ToString(row.Cells("영역명").Value).Trim()
                        If nm = "" Then Continue For
                        ' 순번 counts only kept rows. For example, rows named A, blank, B are saved
                        ' as 순번 1 and 2.
                        seq += 1
                        Using c As New System.Data.SQLite.SQLiteCommand("INSERT INTO 관련영역(학년,순번,부호,영역명,시수,비고) VALUES(@h,@s,@b,@n,@si,@bi)", conn, tx)
                            c.Parameters.AddWithValue("@h", _loaded)
                            c.Parameters.AddWithValue("@s", seq)
                            c.Parameters.AddWithValue("@b", Convert.ToString(row.Cells("부호").Value).Trim())
                            c.Parameters.AddWithValue("@n", nm)
                            c.Parameters.AddWithValue("@si", Convert.ToString(row.Cells("시수").Value).Trim())
                            c.Parameters.AddWithValue("@bi", Convert.ToString(row.Cells("비고").Value).Trim())
                            c.ExecuteNonQuery()
                        End Using
                    Next
                    tx.Commit()
                End Using
            End Using
            ' Runs only after the commit succeeds. A failure here is ignored, and the success
            ' message still shows.
            Try : Data.RelatedAreaService.InvalidateChasiCache() : Catch : End Try
            Utils.EduMsg.Show(_loaded & "학년 관련영역을 저장했습니다.", "관련영역", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            ' Connection, delete and insert errors all end here, and the grid keeps the user's
            ' edits so the save can be retried.
            Utils.EduMsg.Show("저장하지 못했습니다: " & ex.Message, "관련영역", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
End Class

End Namespace

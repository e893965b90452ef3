' Adds two tools to the form. The first moves rows whose owner is not on the current roster:
' 옛담당옮기기 loads the raw rows and the roster, counts the rows per unknown owner key, and lets the
' user pick a source and a target in a dialog. 옮기기실행 then writes a backup file, saves the merged
' rows under the target name and clears the old key. After a successful dialog, LoadData reloads
' the form. The second tool, OnShowClassStats, reads the allRows and classByGrade fields, sums
' weekly hours per grade, class and type, and hands the result to ShowClassStatsPopup.
Imports System.IO
Imports System.Text
Imports DevExpress.XtraEditors
Imports DevE = DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
    Partial Public Class BigyoHangsaForm
        Inherits EduXtraForm

        '  [옛 담당 자료 옮기기]
        '   명부에서 옮겨지거나 지워진 옛 담당의 수업은 옛 담당 줄에 머문다.
        '   그래서 명부에 없는 담당의 줄을 찾아, 어느 담당의 것으로 옮길지 고르게 한다.
        Private Sub 옛담당옮기기()
            ' These three settings are read once and reused for the load, the roster lookup and
            ' the save in the click handler, so every call addresses the same data set.
            Dim sido As String = AppSettings.gCity
            Dim school As String = FixSchool(AppSettings.gSchool)
            Dim year As String = AppSettings.gYear
            ' raw is a list of row dictionaries, read below through the keys "owner" and "x1" to
            ' "x16". Nothing means the load failed, and the method stops.
            Dim raw = DevExpress.WindowsMailClient.Win.Services.EduApiClient.BigyoLoadRaw(sido, school, year)
            If raw Is Nothing Then
                EduMsg.Show(Me, "서버에서 자료를 읽지 못했습니다.", "옛 담당 자료 옮기기")
                Return
            End If

            ' 명부 — 이름 바로잡기
            Dim roster As List(Of Dictionary(Of String, String)) = Nothing
            ' A failed roster load is swallowed, so roster stays Nothing and 자리표 is still built
            ' from sido and school.
            Try
                Dim tup = DevExpress.WindowsMailClient.Win.Services.EduApiClient.TukTeacher2Load(sido, school, year, "1학기")
                If tup IsNot Nothing Then roster = tup.Item2
            Catch
            End Try
            Dim 자리표 As String() = Jeondam.BigyoRoster.자리표(sido, school, roster)

            ' 명부에 있는 담당표
            Dim 명부담당 As New List(Of String)
            ' Only indexes 1 to 20 of 자리표 are read. Nothing and empty entries are skipped, and
            ' duplicates are kept once, so the target list follows slot order.
            For i As Integer = 1 To 20
                Dim s As String = If(자리표(i), "")
                If s <> "" AndAlso Not 명부담당.Contains(s) Then 명부담당.Add(s)
            Next

            ' 명부에 없는 옛 담당의 줄 수를 센다.
            Dim candidates As New Dictionary(Of String, Integer)       '  옛 담당표키 → 줄수
            ' The count is keyed by the trimmed owner, but the roster check uses the display name
            ' from 보일이름. For example, owners "A", "A" and " B " that map to no roster name give
            ' {A: 2, B: 1}.
            For Each row As Dictionary(Of String, String) In raw
                Dim owner As String = If(row.ContainsKey("owner"), If(row("owner"), ""), "")
                Dim oldKey As String = owner.Trim()
                If oldKey = "" Then Continue For
                Dim oldName As String = Jeondam.BigyoRoster.보일이름(oldKey, 자리표)
                If 명부담당.Contains(oldName) Then Continue For                 '  현재 명부의 담당 — 옮길 자료가 아니다
                If Not candidates.ContainsKey(oldKey) Then candidates(oldKey) = 0
                candidates(oldKey) += 1
            Next
            ' This is reached when every row has a blank owner or belongs to a roster owner.
            If candidates.Count = 0 Then
                EduMsg.Show(Me, "옮길 자료가 없습니다 — 모든 줄이 지금 담당의 것입니다.", "옛 담당 자료 옮기기")
                Return
            End If

            Using f As New XtraForm()
                f.Text = "옛 담당 자료 옮기기"
                f.StartPosition = FormStartPosition.CenterParent
                f.FormBorderStyle = FormBorderStyle.FixedDialog
                f.MinimizeBox = False
                f.MaximizeBox = False
                f.ShowIcon = False
                f.ShowInTaskbar = False
                f.ClientSize = New Size(560, 430)
                f.BackColor = Color.White
                f.Font = New Font("맑은 고딕", 9.5F)

                Dim title As New Label() With {.Text = "  옛 담당 자료 옮기기", .Dock = DockStyle.Top, .Height = 46,
                    .BackColor = Color.FromArgb(47, 111, 180), .ForeColor = Color.White,
                    .Font = New Font("맑은 고딕", 13, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleLeft}
                Dim guide As New Label() With {.Text = "명부에 없는 담당의 줄입니다. 어느 담당의 것으로 옮길지 고르세요.",
                    .Location = New Point(18, 58), .AutoSize = False, .Size = New Size(520, 22), .ForeColor = Color.FromArgb(100, 112, 124)}
                Dim lblOld As New Label() With {.Text = "옮길 자료", .Location = New Point(18, 92),
                    .AutoSize = True, .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)}
                Dim lbOld As New ListBox() With {.Location = New Point(18, 114), .Size = New Size(250, 210),
                    .Font = New Font("맑은 고딕", 10)}
                ' oldKeys copies candidates.Keys in the same enumeration order as this loop, so a
                ' list index in lbOld maps straight to its owner key.
                For Each kv As KeyValuePair(Of String, Integer) In candidates
                    lbOld.Items.Add(Jeondam.BigyoRoster.보일이름(kv.Key, 자리표) & "   (" & kv.Value & "줄)")
                Next
                '  선택된 옛 담당의 줄을 찾기 위해 옛 담당표키를 순서대로 보관한다
                Dim oldKeys As New List(Of String)(candidates.Keys)
                ' candidates is known to be non-empty here, so index 0 exists.
                lbOld.SelectedIndex = 0
                Dim lblNew As New Label() With {.Text = "옮길 곳", .Location = New Point(292, 92),
                    .AutoSize = True, .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)}
                Dim lbNew As New ListBox() With {.Location = New Point(292, 114), .Size = New Size(250, 210),
                    .Font = New Font("맑은 고딕", 10)}
                For Each 이름 As String In 명부담당
                    lbNew.Items.Add(이름)
                Next
                ' If the roster gave no names, lbNew is left with no selection.
                If lbNew.Items.Count > 0 Then lbNew.SelectedIndex = 0

                Dim btnGo As New DevE.SimpleButton() With {.Text = "옮기기", .Location = New Point(330, 350), .Size = New Size(100, 34)}
                Dim btnClose As New DevE.SimpleButton() With {.Text = "닫기", .Location = New Point(440, 350), .Size = New Size(100, 34),
                    .DialogResult = DialogResult.Cancel}
                ' After the move, setting f.DialogResult to OK closes the dialog once the handler
                ' returns, whatever text 옮기기실행 gave back. The result message is shown before the
                ' dialog closes.
                AddHandler btnGo.Click,
                    Sub(sender As Object, args As EventArgs)
                        Dim 옛키 As String = oldKeys(lbOld.SelectedIndex)
                        Dim 새이름 As String = CStr(lbNew.SelectedItem)
                        Dim 결과 As String = 옮기기실행(sido, school, year, 옛키, 새이름, raw, 자리표)
                        f.DialogResult = DialogResult.OK
                        EduMsg.Show(Me, 결과, "옛 담당 자료 옮기기")
                    End Sub
                f.CancelButton = btnClose
                f.Controls.AddRange(New Control() {guide, lblOld, lbOld, lblNew, lbNew, btnGo, btnClose, title})
                ' Only the move button sets OK, so closing with 닫기 skips the reload. Errors during
                ' the reload are swallowed.
                If f.ShowDialog(Me) = DialogResult.OK Then
                    Try : LoadData() : Catch : End Try
                End If
            End Using
        End Sub

        ' 옛 담당의 줄과 새 담당의 줄을 모아 새 담당의 것으로 저장하고, 옛 담당 화일은 비운다.
        Private Function 옮기기실행(sido As String, school As String, year As String, 옛키 As String, 새이름 As String,
                               raw As List(Of Dictionary(Of String, String)), 표 As String()) As String
            ' Every failure, including exceptions, comes back as a message string for the click
            ' handler to show.
            Try
                '  옮기기 전 사본은 앱 폴더에 둔다.
                Try
                    ' The backup holds the whole raw list, one tab-separated line per row: owner,
                    ' then x1 to x16, with missing keys written as empty. Any error in this block
                    ' is swallowed and the move goes on.
                    Dim bap As String = Path.Combine(Application.StartupPath, "백업")
                    Directory.CreateDirectory(bap)
                    Dim sb As New StringBuilder()
                    For Each row As Dictionary(Of String, String) In raw
                        Dim cells As New List(Of String)
                        cells.Add(If(row.ContainsKey("owner"), row("owner"), ""))
                        For i As Integer = 1 To 16
                            cells.Add(If(row.ContainsKey("x" & i), row("x" & i), ""))
                        Next
                        sb.AppendLine(String.Join(vbTab, cells))
                    Next
                    ' The file name has minute resolution, so two moves in the same minute write
                    ' the same file. UTF8Encoding(True) writes a byte-order mark.
                    File.WriteAllText(Path.Combine(bap, "비교과_옮기기전_" & Date.Now.ToString("yyyyMMdd_HHmm") & ".txt"),
                                      sb.ToString(), New UTF8Encoding(True))
                Catch
                End Try

                ' 저장자리 maps the chosen display name to its stored form, and an empty result falls
                ' back to the name itself.
                Dim 저장표이름 As String = Jeondam.BigyoRoster.저장자리(새이름, 표)
                If 저장표이름 = "" Then 저장표이름 = 새이름
                Dim 옮겨온 As New List(Of Dictionary(Of String, String))
                ' Example: with 옛키 "A" and 새이름 "X", rows owned by "A" and rows whose owner
                ' displays as "X" are collected. Rows of any other owner stay out of this list.
                For Each row As Dictionary(Of String, String) In raw
                    Dim ownerRaw As String = If(row.ContainsKey("owner"), If(row("owner"), ""), "")
                    Dim ownerKey As String = ownerRaw.Trim()
                    Dim ownerName As String = Jeondam.BigyoRoster.보일이름(ownerKey, 표)
                    '   새 담당의 줄이거나 옛 담당의 줄만 옮긴다 (다른 담당의 줄은 건드리지 않는다).
                    If ownerName = 새이름 OrElse ownerKey = 옛키 Then
                        ' Each collected row keeps only x1 to x16, with missing keys as empty, and
                        ' carries no "owner" entry.
                        Dim 한줄 As New Dictionary(Of String, String)
                        For i As Integer = 1 To 16
                            한줄("x" & i) = If(row.ContainsKey("x" & i), row("x" & i), "")
                        Next
                        한줄("x15") = 새이름.Replace("비-", "")    '  "비-" 접두사를 제거한 이름으로 저장
                        옮겨온.Add(한줄)
                    End If
                Next
                ' Nothing and False both count as failure. In that case the old key is not
                ' cleared.
                Dim ok As Boolean? = EduApiClient.BigyoSave(sido, school, year, 새이름, 옮겨온)
                If Not ok.HasValue OrElse Not ok.Value Then Return "옮기지 못했습니다(서버 저장 실패)."
                '   옮긴 뒤 옛 담당 화일을 비운다 — 그대로 두면 다음에 또 옮길 자료로 잡힌다.
                Dim 비움 As Boolean? = EduApiClient.BigyoSaveRawKey(sido, school, year, 옛키, New List(Of Dictionary(Of String, String))())
                If Not 비움.HasValue OrElse Not 비움.Value Then
                    Return 옮겨온.Count & "줄을 " & 새이름 & " 의 것으로 저장했지만 옛 담당 화일을 비우지 못했습니다." & vbCrLf & "다시 옮기기 전에 옛 담당 자료를 확인하세요."
                End If
                ' The count includes rows the new owner already had. For example, 3 old rows plus
                ' 2 existing rows are reported as 5.
                Return 옮겨온.Count & "줄을 " & 새이름 & " 의 것으로 옮겼습니다." & vbCrLf & "옮기기 전 자료는 자동으로 보관해 둡니다."
            Catch ex As Exception
                Return "옮기다 문제가 생겼습니다: " & ex.Message
            End Try
        End Function

        ' ─────────────────────────────────────────────────────────────
        '  학급별 주당 시수 통계
        ' ─────────────────────────────────────────────────────────────
        Private Function RowHoursCache(row As DataRow) As Integer
            ' A SISU value is used only when it parses to a positive number; otherwise the START
            ' to END span is counted inclusively.
            Dim sisuText As String = row("SISU").ToString().Trim()
            If sisuText <> "" Then
                Dim v As Integer = ParsePeriod(sisuText)
                If v > 0 Then Return v
            End If
            ' Example: START 3 and END 5 give 3. START 4 with an END below 4 gives 1. A row with
            ' no valid START gives 0, and the statistics skip it.
            Dim s As Integer = ParsePeriod(row("START").ToString())
            Dim e As Integer = ParsePeriod(row("END").ToString())
            If s > 0 AndAlso e >= s Then Return e - s + 1
            If s > 0 Then Return 1
            Return 0
        End Function

        ' 비교과 수업을 통계용 유형으로 묶는다. 주체 이름이 없으면 "기타".
        Private Function BigyoTypeOf(owner As String, damdang As String) As String
            ' When OwnerName finds no subject, the row is grouped under "기타", which the type
            ' ordering below places last.
            Dim 주체 As String = OwnerName(owner, damdang)
            Return If(주체 = "", "기타", 주체)
        End Function

        ' [학급별 통계] 창 — 열은 학년·반, 행은 유형, 칸은 주당 시수.
        Private Sub OnShowClassStats(sender As Object, e As EventArgs)
            ' Any exception while building the statistics is reported through Notify instead of
            ' being raised.
            Try
                If allRows Is Nothing OrElse allRows.Rows.Count = 0 Then
                    Notify("등록된 비교과 수업이 없습니다.", "학급별 통계") : Return
                End If

                '  학년별 반 목록 — 명부의 반과 행에 적힌 반을 모은다.
                Dim 학급별학년 As New Dictionary(Of Integer, List(Of Integer))
                Dim 학년별반집합 As New Dictionary(Of Integer, HashSet(Of Integer))
                ' caddReal keeps each grade's classes in first-seen order, and the HashSet rejects
                ' repeats. Roster classes are therefore added first, then classes found only in
                ' the rows.
                Dim caddReal As Action(Of Integer, Integer) =
                    Sub(g As Integer, b As Integer)
                        If Not 학급별학년.ContainsKey(g) Then 학급별학년(g) = New List(Of Integer)
                        If Not 학년별반집합.ContainsKey(g) Then 학년별반집합(g) = New HashSet(Of Integer)
                        If 학년별반집합(g).Add(b) Then 학급별학년(g).Add(b)
                    End Sub
                For Each kv In classByGrade
                    For Each 반표시 As String In kv.Value
                        caddReal(kv.Key, BanInt(반표시))
                    Next
                Next
                ' Rows with a grade below 1 are ignored. Rows with a grade but no class number
                ' only mark that grade.
                Dim 빈학년들 As New HashSet(Of Integer)
                For Each row As DataRow In allRows.Rows
                    Dim g As Integer = GradeInt(row("GRADE").ToString())
                    Dim b As Integer = BanInt(row("BAN").ToString())
                    If g < 1 Then Continue For
                    If b >= 1 Then
                        caddReal(g, b)
                    Else
                        빈학년들.Add(g)
                    End If
                Next
                '  반 칸이 빈 행만 있는 학년에는 반번호 0 칸을 둔다.
                For Each gx As Integer In 빈학년들
                    ' A class-0 column is added only when the grade has no numbered class at all.
                    ' Otherwise, hours from blank-class rows are spread over the numbered classes.
                    If Not 학급별학년.ContainsKey(gx) Then 학급별학년(gx) = New List(Of Integer)
                    If 학급별학년(gx).Count = 0 AndAlso Not 학급별학년(gx).Contains(0) Then 학급별학년(gx).Add(0)
                Next

                Dim 나무항목들 As New List(Of Integer())
                For Each 학년 As Integer In New List(Of Integer)(학급별학년.Keys)
                    ' Mapping 0 to 9999 in the sort puts the class-0 column after all numbered
                    ' classes.
                    Dim 번호s As List(Of Integer) = 학급별학년(학년)
                    번호s.Sort(Function(a, b) If(a = 0, 9999, a).CompareTo(If(b = 0, 9999, b)))   '  빈 칸 섹션이 제일 오른쪽으로
                Next
                ' Only grades 1 to 6 become columns. Other grades may still have entries in 누적 but
                ' are not shown.
                For 학년 As Integer = 1 To 6
                    If Not 학급별학년.ContainsKey(학년) Then Continue For
                    For Each 반 As Integer In 학급별학년(학년)
                        나무항목들.Add(New Integer() {학년, 반})
                    Next
                Next
                If 나무항목들.Count = 0 Then Notify("표시할 학급이 없습니다.", "학급별 통계") : Return

                '  (학년,반) × 유형 → 시수 집계.
                '   반 칸이 빈 줄의 시수는 그 학년의 모든 칸에 더한다.
                Dim 유형들 As New HashSet(Of String)
                Dim 누적 As New Dictionary(Of String, Dictionary(Of String, Integer))
                ' Cell keys look like "2|3" for grade 2, class 3.
                Dim ckey = Function(g As Integer, b As Integer) g & "|" & b
                For Each row As DataRow In allRows.Rows
                    Dim g As Integer = GradeInt(row("GRADE").ToString())
                    If g < 1 Then Continue For
                    Dim hrs As Integer = RowHoursCache(row)
                    If hrs <= 0 Then Continue For
                    Dim 유형 As String = BigyoTypeOf(row("OWNER").ToString(), row("DAMDANG").ToString())
                    유형들.Add(유형)
                    Dim b As Integer = BanInt(row("BAN").ToString())
                    Dim 반들 As New List(Of Integer)
                    ' Example: if grade 2 has classes 1, 2 and 3, a blank-class row of 2 hours
                    ' adds 2 to "2|1", "2|2" and "2|3". A grade with only the class-0 column gets
                    ' it in "2|0".
                    If b >= 1 Then
                        반들.Add(b)
                    Else
                        If 학급별학년.ContainsKey(g) Then 반들.AddRange(학급별학년(g))
                    End If
                    For Each bb As Integer In 반들
                        Dim key As String = ckey(g, bb)
                        If Not 누적.ContainsKey(key) Then 누적(key) = New Dictionary(Of String, Integer)
                        If Not 누적(key).ContainsKey(유형) Then 누적(key)(유형) = 0
                        누적(key)(유형) += hrs
                    Next
                Next

                '  유형 목록 — 보건·영양·상담·사서가 먼저, 그 밖의 유형은 가나다순, "기타"는 맨 끝.
                Dim 앞자리 As String() = {"보건", "영양", "상담", "사서"}
                ' The four fixed types come first, in fixed order, and are removed from the set.
                ' The rest are sorted with "기타" taken out and then added at the end if present.
                ' For example, {기타, 행정, 보건} becomes 보건, 행정, 기타.
                Dim 유형목록A As New List(Of String)
                For Each a As String In 앞자리
                    If 유형들.Contains(a) Then 유형목록A.Add(a) : 유형들.Remove(a)
                Next
                Dim 나머지 As New List(Of String)(유형들)
                나머지.Remove("기타") : 나머지.Sort()
                유형목록A.AddRange(나머지)
                If 유형들.Contains("기타") Then 유형목록A.Add("기타")
                ' Even when no row had hours, the popup receives at least one type row.
                If 유형목록A.Count = 0 Then 유형목록A.Add("보건")

                ' 누적 maps each "grade|class" key to hours per type. Cells with no hours have no
                ' entry.
                ShowClassStatsPopup(나무항목들, 유형목록A, 누적)
            Catch ex As Exception
                Notify("통계를 만들지 못했습니다: " & ex.Message, "학급별 통계")
            End Try
        End Sub

    End Class
End Namespace

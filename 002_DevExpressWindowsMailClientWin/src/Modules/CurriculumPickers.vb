' Provides four modal helpers that fill cells of an FpSpread sheet for a weekly lesson plan: an
' achievement-standard picker, a picker of other schools' unit/topic/lesson examples, a
' related-area recommender, and a generator that turns one topic into a draft of lessons. Each
' helper requires EduApiClient.UseServerApi, fetches a DataTable from EduApiClient, and turns a
' failed or empty call into an information message and False. It then builds a Form in code, shows
' it modally and disposes it in Finally. List items are added in table order so the selected index
' points back to the source row, except in the related-area picker, which drops duplicates and
' keeps a parallel name list. Each helper returns a local flag set only inside its fill button
' handler, so True means that handler ran to completion, not merely that the dialog closed.
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules
''' <summary>
''' 교육 설계(주간학습안내) 전용 선택창 묶음.
''' 성취기준, 타 학교 편성 실사례, 범교과(관련영역) 추천 후보를
''' 목록으로 보여 주고, 사용자가 고르면 지정한 셀에 채워 준다.
''' 서버 실패 시 조용히 빈 값으로 처리하며, 도구는 선택 보조일 뿐이다.
''' </summary>
Module CurriculumPickers

    '' FpSpread 시트 열 번호를 사용하므로, 표 열 순서가 바뀌면 같이 바꾼다.
    Private Const COL_UNIT As Integer = 24  '단원
    Private Const COL_CHA As Integer = 27  '차시
    Private Const COL_TOPIC As Integer = 31  '학습주제
    Private Const COL_HAL As Integer = 34  '활동내용
    Private Const COL_HAEK As Integer = 39  '관련영역 라벨
    ''' <summary>
    ''' The order matters: the related-area fill tries 41, then 42, then 43 and writes to the first
    ''' empty one.
    ''' </summary>
    Private ReadOnly REL_COLS() As Integer = {41, 42, 43}  '관련영역 3칸

    ''' <summary>
    ''' Both the row and the column are checked against the sheet's current RowCount and ColumnCount
    ''' before reading. Callers can therefore probe a column the sheet may lack, such as one of
    ''' REL_COLS, and get "" instead of an exception.
    ''' </summary>
    Private Function SafeGet(ByVal s As SheetView, ByVal row As Integer, ByVal col As Integer) As String
        '' 셀 값을 안전하게 문자열로 읽는다(null/범위 밖이면 빈 문자열).
        If s IsNot Nothing AndAlso row >= 0 AndAlso row < s.RowCount AndAlso col >= 0 AndAlso col < s.ColumnCount Then
            Dim v = s.Cells(row, col).Value
            Return If(v Is Nothing, "", v.ToString())
        End If
        Return ""
    End Function

    ' ─────────────────────────────────────────────────────────
    '  1) 성취기준 선택
    ' ─────────────────────────────────────────────────────────

    ''' <summary>
    ''' 학년군·과목의 성취기준 후보를 보여 주고, 선택한 code·설명을 지정한 셀에 넣는다.
    ''' </summary>
    Public Function ShowSeongchwiPicker(ByVal owner As Form, ByVal sh As SheetView, ByVal row As Integer, ByVal col As Integer, ByVal subjCode As String, ByVal subjName As String, ByVal grade As Integer) As Boolean
        ' Set only by the OK handler below. The handler runs while ShowDialog blocks, so the value
        ' is final by the time the function returns it.
        Dim applied As Boolean = False
        If Not EduApiClient.UseServerApi() Then
            EduMsg.Show("성취기준 조회는 서버 연결이 필요합니다." & vbCrLf & "인터넷 연결을 확인해 주세요.", "성취기준 선택", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        ' Maps a grade to the even upper grade of its two-year band, using integer division: grade
        ' 1 or 2 gives 2, grade 5 or 6 gives 6. This y is what SeongchwiGet receives and what the
        ' header shows as the 학년군.
        Dim y = ((grade + 1) \ 2) * 2
        Dim dt As DataTable = Nothing
        ' Any exception from the server call leaves dt as Nothing, which the next check reports
        ' the same way as an empty result.
        Try
            dt = EduApiClient.SeongchwiGet(y, subjCode, "")
        Catch
        End Try
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            EduMsg.Show(String.Format("{0} {1}학년군 성취기준을 찾지 못했습니다.", subjName, y), "성취기준 선택", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        Dim dlg As New Form()
        Try
            dlg.Text = "성취기준 선택 - " & subjName
            dlg.Size = New Size(680, 480)
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.Font = New Font("맑은 고딕", 10)
            dlg.BackColor = Color.White
            dlg.FormBorderStyle = FormBorderStyle.Sizable
            dlg.MinimizeBox = False
            dlg.MaximizeBox = True

            Dim hdr As New Panel() With {.Dock = DockStyle.Top, .Height = 50, .BackColor = Color.FromArgb(47, 111, 180)}
            Dim hdrLbl = New Label With {.Text = String.Format("{0} 성취기준 ({1}학년군 · 2022 개정)", subjName, y), .Font = New Font("맑은 고딕", 12, FontStyle.Bold), .ForeColor = Color.White, .BackColor = Color.Transparent, .Location = New Point(15, 12), .AutoSize = True}
            hdr.Controls.Add(hdrLbl)
            dlg.Controls.Add(hdr)

            Dim lb As New ListBox() With {.Font = New Font("맑은 고딕", 10.5F), .Location = New Point(20, 62), .Size = New Size(636, 296), .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right, .IntegralHeight = False, .HorizontalScrollbar = True}
            ' Adds exactly one item per row with no filtering, so lb.SelectedIndex is also a valid
            ' index into dt.Rows. ShowLevel and the OK handler both rely on this.
            For Each dr As DataRow In dt.Rows
                lb.Items.Add(String.Format("[{0}] {1}", dr("code").ToString(), dr("statement").ToString()))
            Next
            ' This selection happens before the SelectedIndexChanged handler is attached, so it
            ' does not fire ShowLevel. The explicit call further down covers it.
            If lb.Items.Count > 0 Then lb.SelectedIndex = 0
            dlg.Controls.Add(lb)

            '' 선택된 성취기준의 '성취수준 A(상)' 한 줄을 참고로 보여 준다.
            Dim lvlLbl As New Label() With {.Location = New Point(20, 364), .Size = New Size(636, 40), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right, .ForeColor = Color.FromArgb(90, 90, 90), .Font = New Font("맑은 고딕", 8.5F)}
            dlg.Controls.Add(lvlLbl)
            ' Kept as a delegate so the same logic can run on every selection change and once at
            ' startup. It reads the levelA column of the matching dt row and clears the label when
            ' nothing is selected or the value is empty.
            Dim ShowLevel As New VoidAction(Sub()
                                                If lb.SelectedIndex < 0 Then
                                                    lvlLbl.Text = ""
                                                Else
                                                    Dim sel As DataRow = dt.Rows(lb.SelectedIndex)
                                                    Dim la = sel("levelA").ToString()
                                                    lvlLbl.Text = If(la = "", "", "성취수준 A(상): " & la)
                                                End If
                                            End Sub)
            AddHandler lb.SelectedIndexChanged, Sub() ShowLevel.Invoke()
            ' Fills the level label for the preselected first row, which would otherwise stay
            ' blank until the user changes the selection.
            ShowLevel.Invoke()

            Dim btnOk As New Button() With {.Text = "채우기", .Size = New Size(110, 38), .Location = New Point(426, 412), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(47, 111, 180), .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleCenter, .Cursor = Cursors.Hand}
            btnOk.FlatAppearance.BorderSize = 0
            AddHandler btnOk.Click, Sub()
                                        ' With no selection the click is ignored and the dialog
                                        ' stays open.
                                        If lb.SelectedIndex < 0 Then Exit Sub
                                        Dim sel As DataRow = dt.Rows(lb.SelectedIndex)
                                        ' The target (row, col) comes straight from the caller and
                                        ' is not bounds-checked here. If the write throws, applied
                                        ' stays False, but the dialog still closes.
                                        Try
                                            sh.Cells(row, col).Value = String.Format("[{0}] {1}", sel("code").ToString(), sel("statement").ToString())
                                            applied = True
                                        Catch
                                        End Try
                                        ' The dialog result is set, but the caller only sees
                                        ' applied, so a failed write still returns False.
                                        dlg.DialogResult = DialogResult.OK
                                        dlg.Close()
                                    End Sub
            dlg.Controls.Add(btnOk)

            Dim btnCancel As New Button() With {.Text = "취소", .Size = New Size(90, 38), .Location = New Point(546, 412), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(120, 130, 140), .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10), .TextAlign = ContentAlignment.MiddleCenter, .Cursor = Cursors.Hand}
            btnCancel.FlatAppearance.BorderSize = 0
            ' Closing without setting DialogResult leaves applied False, and that is what the
            ' function returns.
            AddHandler btnCancel.Click, Sub() dlg.Close()
            dlg.Controls.Add(btnCancel)

            dlg.ShowDialog(owner)
        Finally
            dlg.Dispose()
        End Try
        Return applied
    End Function

    ' ─────────────────────────────────────────────────────────
    '  2) 학습주제 → 편성 참고 (타 학교 편성 실사례)
    ' ─────────────────────────────────────────────────────────

    ''' <summary>
    ''' 같은 과목·학년·학기의 타 학교 '편성 실사례'(단원/학습주제/차시/편성유형)를 참고용으로 보여 준다.
    ''' 사용자가 고르면 현재 행의 '단원'·'학습주제'·'차시'를 채운다. 결정은 사용자가 한다.
    ''' </summary>
    Public Function ShowPyeongseongPicker(ByVal owner As Form, ByVal sh As SheetView, ByVal subjName As String, ByVal grade As Integer, ByVal hakki As String) As Boolean
        Dim applied As Boolean = False
        If sh Is Nothing Then Return False
        ' The active row is captured once, before the dialog opens, and the OK handler writes to
        ' this row. Row 0 is refused here, and the generator also never starts below row 1.
        Dim row As Integer = sh.ActiveRowIndex
        If row < 1 Then
            EduMsg.Show("먼저 채울 행을 선택(클릭)해 주세요.", "편성 참고", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        If Not EduApiClient.UseServerApi() Then
            EduMsg.Show("편성 참고 조회는 서버 연결이 필요합니다." & vbCrLf & "인터넷 연결을 확인해 주세요.", "편성 참고", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        '' 행의 관련영역 라벨에서 연도 표기를 잡아, 같은 학기의 타 학교 실사례를 조회한다.
        Dim hally As String = SafeGet(sh, row, COL_HAEK)
        Dim year As String = ""
        ' Takes the first match of: one digit, one to four Hangul syllables, two digits, a hyphen
        ' and two digits. With no match, year stays "" and the query and messages omit it.
        Dim mm As System.Text.RegularExpressions.Match = System.Text.RegularExpressions.Regex.Match(hally, "(\d[가-힣]{1,4}\d{2}-\d{2})")
        If mm.Success Then year = mm.Groups(1).Value
        ' The semester is 1 whenever the hakki text contains the character "1" anywhere, and 2
        ' otherwise. For example, "1학기" gives 1 and "2학기" gives 2.
        Dim sem As Integer = If(hakki.Contains("1"), 1, 2)
        Dim dt As DataTable = Nothing
        ' A thrown exception and an empty table are both reported by the same "not found" message
        ' below.
        Try
            dt = EduApiClient.PyeongseongGet(subjName, grade, sem, year, "")
        Catch
        End Try
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            ' The year appears in parentheses only when the regex found one, so the message reads
            ' naturally either way.
            EduMsg.Show(String.Format("{0} {1}학년 {2}학기{3} 다른 학교 자료를 찾지 못했습니다.",
                                      subjName, grade, sem, If(year = "", "", " (" & year & ")")), "편성 참고", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        Dim dlg As New Form()
        Try
            dlg.Text = "편성 참고 - " & subjName
            dlg.Size = New Size(780, 500)
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.Font = New Font("맑은 고딕", 10)
            dlg.BackColor = Color.White
            dlg.FormBorderStyle = FormBorderStyle.Sizable
            dlg.MinimizeBox = False
            dlg.MaximizeBox = True

            Dim hdr As New Panel() With {.Dock = DockStyle.Top, .Height = 50, .BackColor = Color.FromArgb(47, 111, 180)}
            Dim hdrLbl = New Label With {.Text = String.Format("{0} {1}학년 {2}학기 편성 실사례{3}", subjName, grade, sem, If(year = "", "", " · " & year)), .Font = New Font("맑은 고딕", 12, FontStyle.Bold), .ForeColor = Color.White, .BackColor = Color.Transparent, .Location = New Point(15, 12), .AutoSize = True}
            hdr.Controls.Add(hdrLbl)
            dlg.Controls.Add(hdr)

            Dim hint As New Label() With {.Text = "많이 쓴 순입니다. 고르고 [이 사례로 채우기]를 누르세요.", .Location = New Point(20, 58), .Size = New Size(736, 20), .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right, .ForeColor = Color.FromArgb(90, 90, 90), .Font = New Font("맑은 고딕", 8.5F)}
            dlg.Controls.Add(hint)

            Dim lb As New ListBox() With {.Font = New Font("맑은 고딕", 10), .Location = New Point(20, 82), .Size = New Size(736, 316), .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right, .IntegralHeight = False, .HorizontalScrollbar = True}
            ' Each item shows unit / topic, then the 차시 in parentheses when it is non-empty, then
            ' ptype after a dot. Items map one-to-one to dt.Rows, so the selected index can be
            ' used directly in the OK handler.
            For Each dr As DataRow In dt.Rows
                Dim cha = dr("cha").ToString()
                lb.Items.Add(String.Format("{0} / {1}{2}  · {3}",
                                            dr("unit").ToString(), dr("topic").ToString(),
                                            If(cha = "", "", " (" & cha & ")"), dr("ptype").ToString()))
            Next
            If lb.Items.Count > 0 Then lb.SelectedIndex = 0
            dlg.Controls.Add(lb)

            Dim btnOk As New Button() With {.Text = "이 사례로 채우기", .Size = New Size(150, 38), .Location = New Point(486, 430), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(47, 111, 180), .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleCenter, .Cursor = Cursors.Hand}
            btnOk.FlatAppearance.BorderSize = 0
            AddHandler btnOk.Click, Sub()
                                        If lb.SelectedIndex < 0 Then Exit Sub
                                        Dim dr As DataRow = dt.Rows(lb.SelectedIndex)
                                        Try
                                            '' 단원·학습주제, 차시(있으면)
                                            If COL_UNIT < sh.ColumnCount Then sh.Cells(row, COL_UNIT).Value = dr("unit").ToString()
                                            If COL_TOPIC < sh.ColumnCount Then sh.Cells(row, COL_TOPIC).Value = dr("topic").ToString()
                                            Dim cha = dr("cha").ToString()
                                            ' An empty cha leaves the row's existing 차시 cell
                                            ' untouched instead of blanking it.
                                            If cha <> "" AndAlso COL_CHA < sh.ColumnCount Then sh.Cells(row, COL_CHA).Value = cha
                                            ' Set only after all writes succeed. If any write
                                            ' throws, the catch leaves applied False, but the
                                            ' dialog still closes as OK.
                                            applied = True
                                        Catch
                                        End Try
                                        dlg.DialogResult = DialogResult.OK
                                        dlg.Close()
                                    End Sub
            dlg.Controls.Add(btnOk)

            Dim btnClose As New Button() With {.Text = "닫기", .Size = New Size(90, 38), .Location = New Point(646, 430), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(120, 130, 140), .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10), .TextAlign = ContentAlignment.MiddleCenter, .Cursor = Cursors.Hand}
            btnClose.FlatAppearance.BorderSize = 0
            AddHandler btnClose.Click, Sub() dlg.Close()
            dlg.Controls.Add(btnClose)

            dlg.ShowDialog(owner)
        Finally
            dlg.Dispose()
        End Try
        Return applied
    End Function

    ' ─────────────────────────────────────────────────────────
    '  3) 학습주제 → 범교과(관련영역) 추천
    ' ─────────────────────────────────────────────────────────

    ''' <summary>
    ''' 이 학년·과목에서 다른 학교가 배정한 범교과(관련영역)를 빈도순 목록으로 보여 주고,
    ''' 사용자가 고르면 빈 관련영역 칸에 채운다. 결정은 사용자가 한다.
    ''' </summary>
    Public Function ShowKanDictPicker(ByVal owner As Form, ByVal sh As SheetView, ByVal subjName As String, ByVal grade As Integer) As Boolean
        Dim applied As Boolean = False
        If sh Is Nothing Then Return False
        Dim row As Integer = sh.ActiveRowIndex
        If row < 1 Then
            EduMsg.Show("먼저 차시 행을 선택(클릭)해 주세요.", "관련영역 추천", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If
        If Not EduApiClient.UseServerApi() Then
            EduMsg.Show("관련영역 추천은 서버 연결이 필요합니다." & vbCrLf & "인터넷 연결을 확인해 주세요.", "관련영역 추천", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        ' The topic comes from this row's 학습주제 column and drives both the first query and the hint
        ' text.
        Dim topic As String = SafeGet(sh, row, COL_TOPIC).Trim()
        '' 과목·학년·주제 → 과목·학년 → 학년·주제 순으로 단계 폴백한다.
        Dim dt As DataTable = Nothing
        ' When the topic is blank, the first query is skipped and the last one asks by grade
        ' alone. An exception in any step abandons the whole chain with dt set to Nothing.
        Try
            If topic <> "" Then dt = EduApiClient.KanDictGet(grade, subjName, topic, "")
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then dt = EduApiClient.KanDictGet(grade, subjName, "", "")
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then dt = EduApiClient.KanDictGet(grade, "", topic, "")
        Catch
            dt = Nothing
        End Try
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            EduMsg.Show("추천할 관련영역 사전 자료를 찾지 못했습니다.", "관련영역 추천", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        '' 채울 때 영역명을 학교 항목으로 바꾸려면 gRelatedAreasWithCode가 필요하다. 아직 안 올라왔으면 지금 올려 둔다.
        If AppSettings.gRelatedAreasWithCode Is Nothing OrElse AppSettings.gRelatedAreasWithCode.Count = 0 Then
            Try
                AppSettings.LoadRelatedAreas()
            Catch
            End Try
        End If

        Dim dlg As New Form()
        Try
            dlg.Text = "관련영역 추천 - " & subjName
            dlg.Size = New Size(640, 460)
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.Font = New Font("맑은 고딕", 10)
            dlg.BackColor = Color.White
            dlg.FormBorderStyle = FormBorderStyle.Sizable
            dlg.MinimizeBox = False
            dlg.MaximizeBox = True

            Dim hdr As New Panel() With {.Dock = DockStyle.Top, .Height = 50, .BackColor = Color.FromArgb(47, 111, 180)}
            Dim hdrLbl = New Label With {.Text = "전국이 배정한 범교과(관련영역)", .Font = New Font("맑은 고딕", 12, FontStyle.Bold), .ForeColor = Color.White, .BackColor = Color.Transparent, .Location = New Point(15, 12), .AutoSize = True}
            hdr.Controls.Add(hdrLbl)
            dlg.Controls.Add(hdr)

            ' The topic is cut to 24 characters by Left so the one-line hint stays short. A blank
            ' topic switches to the grade-and-subject wording.
            Dim hint As New Label() With {.Text = If(topic = "", "이 학년·과목에 다른 학교가 자주 배정한 범교과 (많이 쓴 순).",
                                                     "학습주제 「" & Left(topic, 24) & "」에 다른 학교가 붙인 범교과 (많이 쓴 순). 고르면 빈 관련영역 칸에 들어갑니다."),
                                           .Location = New Point(20, 58), .Size = New Size(596, 20), .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right, .ForeColor = Color.FromArgb(90, 90, 90), .Font = New Font("맑은 고딕", 8.5F)}
            dlg.Controls.Add(hint)

            Dim lb As New ListBox() With {.Font = New Font("맑은 고딕", 10), .Location = New Point(20, 82), .Size = New Size(596, 296), .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right, .IntegralHeight = False, .HorizontalScrollbar = True}
            Dim seen As New HashSet(Of String)
            Dim areaNames As New List(Of String)   '' lb.Items와 같은 순서로 영역명을 보관
            ' Empty area names are dropped and later duplicates are skipped. The first occurrence
            ' keeps its position, so the server's row order is preserved in the list.
            For Each dr As DataRow In dt.Rows
                Dim areaName As String = dr("area").ToString()
                If areaName = "" OrElse seen.Contains(areaName) Then Continue For
                seen.Add(areaName)
                areaNames.Add(areaName)
                lb.Items.Add(areaName)
            Next
            If lb.Items.Count > 0 Then lb.SelectedIndex = 0
            dlg.Controls.Add(lb)

            Dim btnOk As New Button() With {.Text = "빈 칸에 채우기", .Size = New Size(140, 38), .Location = New Point(346, 410), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(47, 111, 180), .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleCenter, .Cursor = Cursors.Hand}
            btnOk.FlatAppearance.BorderSize = 0
            AddHandler btnOk.Click, Sub()
                                        ' Checked against areaNames as well as the list, because
                                        ' after de-duplication the list index no longer matches
                                        ' dt.Rows.
                                        If lb.SelectedIndex < 0 OrElse lb.SelectedIndex >= areaNames.Count Then Exit Sub
                                        '' 화면의 영역명을 학교 항목으로 바꿔 셀에 넣는다.
                                        Dim picked As String = areaNames(lb.SelectedIndex)
                                        Dim mapped As String = RelatedAreaService.MapDictAreaToSchoolItem(picked, AppSettings.gRelatedAreasWithCode)
                                        Try
                                            ' This scan covers all three cells before any write.
                                            ' So if 41 is empty but 42 already holds the mapped
                                            ' item, nothing is written. Columns the sheet lacks
                                            ' read as "" through SafeGet and never count as a
                                            ' match.
                                            Dim done As Boolean = Array.Exists(REL_COLS, Function(x) SafeGet(sh, row, x).Trim() = mapped)
                                            ' Columns are tried in REL_COLS order and at most one
                                            ' cell is written. The first empty cell takes the
                                            ' mapped name. If any cell already holds the mapped
                                            ' name, nothing is written, so that cell
                                            ' is not repeated. The comparison uses the mapped
                                            ' school item, not the name shown in the list.
                                            For Each c In REL_COLS
                                                If done Then Exit For
                                                ' A column the sheet lacks is skipped. If all three
                                                ' are skipped, done stays False and the user sees
                                                ' the "already full" message.
                                                If c >= sh.ColumnCount Then Continue For
                                                Dim v As String = SafeGet(sh, row, c).Trim()
                                                If v = "" Then
                                                    sh.Cells(row, c).Value = mapped
                                                    done = True
                                                    Exit For
                                                End If
                                                If v = mapped Then
                                                    done = True
                                                    Exit For
                                                End If
                                            Next
                                            ' Exit Sub here leaves the dialog open with applied
                                            ' unchanged, so the user can pick another area or
                                            ' press 닫기.
                                            If Not done Then
                                                EduMsg.Show("관련영역 3칸이 이미 차 있습니다.", "관련영역 추천", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                Exit Sub
                                            End If
                                            ' Reached both when a cell was written and when the
                                            ' item was already present, so True also covers the
                                            ' no-op case.
                                            applied = True
                                        Catch
                                        End Try
                                        dlg.DialogResult = DialogResult.OK
                                        dlg.Close()
                                    End Sub
            dlg.Controls.Add(btnOk)

            Dim btnClose As New Button() With {.Text = "닫기", .Size = New Size(90, 38), .Location = New Point(496, 410), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(120, 130, 140), .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10), .TextAlign = ContentAlignment.MiddleCenter, .Cursor = Cursors.Hand}
            btnClose.FlatAppearance.BorderSize = 0
            AddHandler btnClose.Click, Sub() dlg.Close()
            dlg.Controls.Add(btnClose)

            dlg.ShowDialog(owner)
        Finally
            dlg.Dispose()
        End Try
        Return applied
    End Function

    ' ─────────────────────────────────────────────────────────
    '  4) AI 교육과정 생성 (주제 한 줄 → 차시 초안)
    '     미리보기 → 검토 후 적용한다.
    ' ─────────────────────────────────────────────────────────

    ''' <summary>
    ''' '✨ 주제로 교육과정 만들기'. 주제와 차시수를 받은 뒤 생성·미리보기하고, 사용자가 적용하면
    ''' 현재 행(최소 첫 데이터 행)부터 채운다. 채울 칸은 단원·학습주제·차시·활동내용·관련영역.
    ''' 적용됐으면 True.
    ''' </summary>
    Public Function ShowCurriGenerator(ByVal owner As Form, ByVal sh As SheetView, ByVal fp As FpSpread, ByVal subjCode As String, ByVal subjName As String, ByVal grade As Integer, ByVal hakki As String) As Boolean
        Dim applied As Boolean = False
        If sh Is Nothing Then Return False
        If Not EduApiClient.UseServerApi() Then
            EduMsg.Show("AI 교육과정 생성은 서버 연결이 필요합니다.", "AI 생성", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        '' ─ 입력: 주제 + 차시수 ─
        Dim topic As String = ""
        ' Matches the NumericUpDown default. It is only replaced when 생성 is pressed.
        Dim cnt As Integer = 10

        Dim inp As New Form()
        Try
            inp.Text = "AI 교육과정 생성"
            inp.Size = New Size(440, 230)
            inp.StartPosition = FormStartPosition.CenterParent
            inp.Font = New Font("맑은 고딕", 10)
            inp.BackColor = Color.White
            inp.FormBorderStyle = FormBorderStyle.FixedDialog
            inp.MinimizeBox = False
            inp.MaximizeBox = False

            Dim hdr As New Panel() With {.Dock = DockStyle.Top, .Height = 46, .BackColor = Color.FromArgb(142, 68, 173)}
            Dim hdrLbl = New Label With {.Text = "✨ 주제로 교육과정 만들기", .ForeColor = Color.White, .BackColor = Color.Transparent, .Font = New Font("맑은 고딕", 12, FontStyle.Bold), .Location = New Point(15, 10), .AutoSize = True}
            hdr.Controls.Add(hdrLbl)
            inp.Controls.Add(hdr)

            Dim lbl1 = New Label With {.Text = "주제", .Location = New Point(24, 66), .AutoSize = True, .ForeColor = Color.FromArgb(80, 80, 80)}
            Dim tb As New TextBox() With {.Location = New Point(90, 62), .Size = New Size(310, 27), .BorderStyle = BorderStyle.FixedSingle, .Text = "우주탐사"}
            Dim lbl2 = New Label With {.Text = "차시수", .Location = New Point(24, 106), .AutoSize = True, .ForeColor = Color.FromArgb(80, 80, 80)}
            ' The count is limited to 1 through 40 by the control, so cnt passed to the server
            ' stays in that range.
            Dim nud As New NumericUpDown() With {.Location = New Point(90, 102), .Size = New Size(80, 27), .Minimum = 1, .Maximum = 40, .Value = 10, .BorderStyle = BorderStyle.FixedSingle}
            Dim lbl3 = New Label With {.Text = "차시 (" & subjName & " " & grade & "학년)", .Location = New Point(180, 106), .AutoSize = True, .ForeColor = Color.FromArgb(120, 120, 120)}

            Dim btnOk As New Button() With {.Text = "생성", .Location = New Point(210, 150), .Size = New Size(90, 36), .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(142, 68, 173), .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10, FontStyle.Bold), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
            btnOk.FlatAppearance.BorderSize = 0
            Dim btnCancel As New Button() With {.Text = "취소", .Location = New Point(310, 150), .Size = New Size(90, 36), .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(120, 130, 140), .ForeColor = Color.White, .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
            btnCancel.FlatAppearance.BorderSize = 0

            ' Copies the inputs into outer locals before closing, because the controls are
            ' disposed in Finally right after ShowDialog returns.
            AddHandler btnOk.Click, Sub()
                                        topic = tb.Text.Trim()
                                        cnt = Convert.ToInt32(nud.Value)
                                        inp.DialogResult = DialogResult.OK
                                        inp.Close()
                                    End Sub
            AddHandler btnCancel.Click, Sub() inp.Close()

            inp.Controls.AddRange(New Control() {lbl1, tb, lbl2, nud, lbl3, btnOk, btnCancel})
            ' Enter triggers 생성 and Esc triggers 취소, which closes without OK, so the function
            ' returns False.
            inp.AcceptButton = btnOk
            inp.CancelButton = btnCancel

            ' This Return inside Try still runs the Finally, so the input form is disposed on
            ' cancel too.
            If inp.ShowDialog(owner) <> DialogResult.OK Then Return False
        Finally
            inp.Dispose()
        End Try
        ' A blank or whitespace-only topic ends the flow here without any server call.
        If topic = "" Then Return False

        ' Same grade band as the achievement standard picker: ((grade + 1) \ 2) * 2, so grade 3
        ' gives 4.
        Dim y = ((grade + 1) \ 2) * 2
        Dim sem As Integer = If(hakki.Contains("1"), 1, 2)

        '' ─ 서버 호출 ─ (기다리는 동안 대기 커서)
        Dim result As Tuple(Of DataTable, String) = Nothing
        ' The wait cursor is restored in Finally, even if CurriGenerate throws. The call runs on
        ' the UI thread, so the window does not respond until the call returns.
        Dim oldCursor = Cursor.Current
        Cursor.Current = Cursors.WaitCursor
        Try
            ' Any exception is folded into a Nothing result, which is reported as a connection
            ' failure.
            Try
                result = EduApiClient.CurriGenerate(topic, cnt, grade, sem, y, subjCode, Nothing, Nothing, "")
            Catch
                result = Nothing
            End Try
        Finally
            Cursor.Current = oldCursor
        End Try

        If result Is Nothing Then
            EduMsg.Show("생성 서버에 연결하지 못했습니다.", "AI 생성", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        End If
        ' The table is read with the columns cha, de, ju, hal and haek, both in the preview and
        ' when filling.
        Dim dt As DataTable = result.Item1
        '' 서버가 함께 돌려주는 생성 모드 진단 한 줄.
        Dim mode As String = result.Item2
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then
            ' The mode line is appended so the user sees the server's explanation even when no
            ' rows came back.
            EduMsg.Show("생성 결과가 없습니다." & vbCrLf & mode, "AI 생성", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return False
        End If

        '' ─ 미리보기 → 검토 후 적용 ─
        '' 사용자가 [현재 행부터 채우기]를 눌러야 시트에 반영한다.
        Dim lf As New Form()
        Try
            lf.Text = "AI 생성 미리보기 - " & topic
            lf.Size = New Size(760, 500)
            lf.StartPosition = FormStartPosition.CenterParent
            lf.Font = New Font("맑은 고딕", 10)
            lf.BackColor = Color.White
            lf.FormBorderStyle = FormBorderStyle.Sizable
            lf.MinimizeBox = False
            lf.MaximizeBox = True

            Dim hdr As New Panel() With {.Dock = DockStyle.Top, .Height = 50, .BackColor = Color.FromArgb(142, 68, 173)}
            ' The header counts the rows actually returned, which can differ from the requested
            ' cnt, and the fill writes exactly that many rows.
            Dim hdrLbl = New Label With {.Text = String.Format("'{0}' {1}차시 초안", topic, dt.Rows.Count), .ForeColor = Color.White, .BackColor = Color.Transparent, .Font = New Font("맑은 고딕", 12, FontStyle.Bold), .Location = New Point(15, 12), .AutoSize = True}
            hdr.Controls.Add(hdrLbl)
            lf.Controls.Add(hdr)

            '' 생성 모드 진단 한 줄(빨간 계열).
            Dim modeLbl As New Label With {.Text = If(mode, ""), .Location = New Point(20, 58), .Size = New Size(716, 20), .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right, .ForeColor = Color.FromArgb(192, 57, 43), .Font = New Font("맑은 고딕", 8.5F)}
            lf.Controls.Add(modeLbl)

            '' 차시당 한 줄로 보여 준다.
            Dim lb As New ListBox() With {.Font = New Font("맑은 고딕", 10), .Location = New Point(20, 82), .Size = New Size(716, 316), .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right, .IntegralHeight = False, .HorizontalScrollbar = True}
            ' Each preview item shows the cha, de and ju values with haek after a dot. Selection
            ' is never read, because the fill writes every row.
            For Each dr As DataRow In dt.Rows
                lb.Items.Add(String.Format("[{0}] {1} / {2}  · {3}", dr("cha").ToString(), dr("de").ToString(), dr("ju").ToString(), dr("haek").ToString()))
            Next
            lf.Controls.Add(lb)

            Dim btnFill As New Button() With {.Text = "현재 행부터 채우기", .Size = New Size(160, 38), .Location = New Point(456, 430), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(142, 68, 173), .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10, FontStyle.Bold), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
            btnFill.FlatAppearance.BorderSize = 0
            AddHandler btnFill.Click,
                (Sub()
                    ' Filling starts at the active row, raised to 1 when the active row is 0. For
                    ' example, 10 rows from active row 5 need RowCount 15, covering indices 5
                    ' through 14.
                    Dim startRow As Integer = Math.Max(1, sh.ActiveRowIndex)
                    Dim needRows As Integer = startRow + dt.Rows.Count
                    Try
                        ' The sheet is only grown, never shrunk. If resizing throws, later writes
                        ' past the end fail inside the per-row Try and are skipped.
                        If sh.RowCount < needRows Then sh.RowCount = needRows
                    Catch
                    End Try
                    Dim r0 As Integer = startRow
                    For Each dr As DataRow In dt.Rows
                        ' Each row has its own Try, so one failing row does not stop the others,
                        ' and r0 still advances to keep the following rows aligned.
                        Try
                            ' Server fields map to sheet columns as follows: de to 단원, ju to 학습주제,
                            ' cha to 차시, hal to 활동내용 and haek to the related-area label. Any
                            ' column the sheet lacks is skipped.
                            If COL_UNIT < sh.ColumnCount Then sh.Cells(r0, COL_UNIT).Value = dr("de").ToString()
                            If COL_TOPIC < sh.ColumnCount Then sh.Cells(r0, COL_TOPIC).Value = dr("ju").ToString()
                            If COL_CHA < sh.ColumnCount Then sh.Cells(r0, COL_CHA).Value = dr("cha").ToString()
                            If COL_HAL < sh.ColumnCount Then sh.Cells(r0, COL_HAL).Value = dr("hal").ToString()
                            If COL_HAEK < sh.ColumnCount Then sh.Cells(r0, COL_HAEK).Value = dr("haek").ToString()
                        Catch
                        End Try
                        r0 += 1
                    Next
                    ' Set after the loop whether or not individual cell writes failed.
                    applied = True
                    lf.DialogResult = DialogResult.OK
                    lf.Close()
                    '' 시트에 채웠을 뿐 저장은 아니므로 검토·저장을 안내한다.
                    EduMsg.Show(dt.Rows.Count & "차시를 채웠습니다. 내용을 검토·수정 후 저장(적용)하세요.",
                                "AI 생성", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End Sub)
            lf.Controls.Add(btnFill)

            Dim btnClose As New Button() With {.Text = "닫기", .Size = New Size(90, 38), .Location = New Point(626, 430), .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right, .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(120, 130, 140), .ForeColor = Color.White, .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
            btnClose.FlatAppearance.BorderSize = 0
            ' Closing the preview without filling leaves the sheet untouched and returns False.
            AddHandler btnClose.Click, Sub() lf.Close()
            lf.Controls.Add(btnClose)

            lf.ShowDialog(owner)
        Finally
            lf.Dispose()
        End Try
        Return applied
    End Function

End Module
End Namespace

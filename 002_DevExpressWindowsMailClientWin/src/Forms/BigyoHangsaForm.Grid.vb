' Builds and fills the form's spreadsheet grid of rows, one per entry, from a shared DataTable.
' SetupGrid lays out a frozen header row and columns with per-column cell types, combos and locks.
' LoadData fills allRows from the web, or locally when that fails, and stamps each row with a
' sequential KEY. FillGrid then copies the rows that match currentFilter into the sheet from row 1
' down. The owner buttons built by RebuildOwnerButtons call SetOwnerFilter, which changes
' currentFilter, refills the grid and re-highlights the buttons.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Namespace Forms
Partial Public Class BigyoHangsaForm
    Inherits EduXtraForm

    Private Sub SetupGrid()
        ' Spread.Sheets.Count=0(완전 빈 통합문서)이면 빈 시트를 하나 만든다.
        If Spread.Sheets.Count = 0 Then
            Spread.Sheets.Add(New SheetView())
        End If
        Dim sh As SheetView = Spread.ActiveSheet
        sh.ColumnCount = TOTAL_COLS
        ' Row 0 is the header, so 61 rows give 60 empty data rows; FillGrid grows RowCount by 40
        ' whenever it runs past the end.
        sh.RowCount = 61
        ' Freezing one row and one column keeps the header labels and column 0 in view while
        ' scrolling.
        sh.FrozenRowCount = 1
        sh.FrozenColumnCount = 1

        ' Each header and selection setting has its own Try, so a failure on one property does not
        ' skip the rest of the setup.
        Try
            sh.RowHeader.Visible = True
        Catch
        End Try
        Try
            sh.ColumnHeader.Visible = True
        Catch
        End Try
        ' 행번호·열번호 영역은 글자 없이 흰 배경으로 둔다.
        Try
            sh.RowHeader.AutoText = HeaderAutoText.Blank
            sh.ColumnHeader.AutoText = HeaderAutoText.Blank
            sh.RowHeader.DefaultStyle.BackColor = Color.White
            sh.ColumnHeader.DefaultStyle.BackColor = Color.White
            sh.SheetCornerStyle.BackColor = Color.White
        Catch
        End Try

        ' 선택 영역: 여러 범위 선택, 선택 색 지정
        Try
            sh.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange
        Catch
        End Try
        Try
            sh.SelectionBackColor = Color.FromArgb(190, 216, 245)
        Catch
        End Try
        Try
            sh.SelectionForeColor = Color.Black
        Catch
        End Try

        sh.Rows.Default.Height = 36
        sh.DefaultStyle.Font = New Font("맑은 고딕", 11)
        sh.GrayAreaBackColor = Color.FromArgb(245, 248, 252)
        sh.HorizontalGridLine = New GridLine(GridLineType.Flat, gridLineColor)
        sh.VerticalGridLine = New GridLine(GridLineType.Flat, gridLineColor)

        ' Columns 0 to 9 are addressed by literal index while later ones use constants; the labels
        ' array below is written by position, so both must keep the same column order.
        sh.Columns(0).Width = 36   '순
        sh.Columns(1).Width = 84   '공유
        sh.Columns(2).Width = 120  '날짜
        sh.Columns(3).Width = 44  '요일
        ' 날짜·요일은 글꼴을 굵게 한다.
        sh.Columns(2).Font = New Font("맑은 고딕", 12, FontStyle.Bold)
        sh.Columns(3).Font = New Font("맑은 고딕", 12, FontStyle.Bold)
        sh.Columns(4).Width = 90   '담당
        sh.Columns(5).Width = 90  '대상학년
        sh.Columns(6).Width = 80   '대상반
        sh.Columns(7).Width = 200  '행사명
        sh.Columns(8).Width = 100  '적용과목
        sh.Columns(9).Width = 80   '시작
        sh.Columns(COL_END).Width = 80   '종료
        sh.Columns(COL_TOPIC).Width = 230  '학습주제(내용)
        sh.Columns(COL_REL1).Width = 160    '관련영역1
        sh.Columns(COL_REL2).Width = 160    '관련영역2
        sh.Columns(COL_REL3).Width = 160    '관련영역3
        sh.Columns(COL_SISU).Width = 70    '시수
        sh.Columns(COL_BIGO).Width = 120   '비고
        sh.Columns(COL_DAMDANG).Width = 90 '담당교사

        sh.Rows(0).Height = 36

        ' Each label goes into header cell (0, c) by its array position, and the cell is locked so
        ' the header text cannot be edited.
        Dim labels() As String = {"순", "공유", "날짜", "요일", "담당", "대상학년", "대상반", "행사명", "적용과목", "시작", "종료", "학습주제(내용)", "관련영역1", "관련영역2", "관련영역3", "시수", "비고", "담당교사"}
        For c As Integer = 0 To labels.Length - 1
            sh.Cells(0, c).Value = labels(c)
            sh.Cells(0, c).Font = fontHeader
            sh.Cells(0, c).ForeColor = headerFg
            sh.Cells(0, c).BackColor = headerBg
            sh.Cells(0, c).HorizontalAlignment = CellHorizontalAlignment.Center
            sh.Cells(0, c).VerticalAlignment = CellVerticalAlignment.Center
            sh.Cells(0, c).Locked = True
        Next

        ' Every column up to COL_DAMDANG is centred first, and the two left-aligned columns are
        ' set afterwards so their setting is not overwritten.
        For c As Integer = 0 To COL_DAMDANG
            sh.Columns(c).HorizontalAlignment = CellHorizontalAlignment.Center
            sh.Columns(c).VerticalAlignment = CellVerticalAlignment.Center
        Next
        ' 행사명·학습주제(내용)는 왼쪽 정렬
        sh.Columns(7).HorizontalAlignment = CellHorizontalAlignment.Left
        sh.Columns(COL_TOPIC).HorizontalAlignment = CellHorizontalAlignment.Left

        Dim dateText As TextCellType = New TextCellType()
        ' A date cell accepts at most 10 characters.
        dateText.MaxLength = 10
        sh.Columns(2).CellType = dateText   '날짜

        Dim cboGrade As ComboBoxCellType = New ComboBoxCellType()
        ' The grade list is fixed at six grades and does not depend on classByGrade.
        cboGrade.Items = {"1학년", "2학년", "3학년", "4학년", "5학년", "6학년"}
        cboGrade.Editable = False
        sh.Columns(5).CellType = cboGrade

        ' 대상반: 학년별 반 수 중 가장 큰 값(최소 8)까지의 반 + '전반'
        Dim banOptions As New List(Of String)()
        ' Example: if one grade in classByGrade has 10 classes and the rest have 7, maxBan becomes
        ' 10 and the list is 1반 to 10반 plus 전반. With no grade above 8, or an empty classByGrade,
        ' it stays 1반 to 8반.
        Dim maxBan As Integer = 8
        For Each kv In classByGrade
            If kv.Value.Count > maxBan Then
                maxBan = kv.Value.Count
            End If
        Next
        For k As Integer = 1 To maxBan
            banOptions.Add(k & "반")
        Next
        banOptions.Add("전반")
        Dim cboBan As New ComboBoxCellType()
        ' This column-wide list is only a default; FillGrid calls Apply반Combo on each filled row
        ' to give that row a list for its own grade.
        cboBan.Items = banOptions.ToArray()
        cboBan.Editable = False
        sh.Columns(6).CellType = cboBan

        Dim eventText As TextCellType = New TextCellType()
        eventText.MaxLength = 30
        sh.Columns(7).CellType = eventText

        ' 적용과목은 선택한 행 학년으로 목록을 만든다(초기는 공통 목록 0).
        Dim cboSubject As ComboBoxCellType = New ComboBoxCellType()
        cboSubject.Items = 과목목록(0)
        cboSubject.Editable = False
        cboSubject.MaxDrop = 18
        ' FillGrid replaces this per row through Apply과목Combo, using the row's grade and its
        ' stored subject.
        sh.Columns(8).CellType = cboSubject

        Dim cboTimeStart As ComboBoxCellType = New ComboBoxCellType()
        ' The leading empty item lets a period be cleared, and Editable = True lets the user type
        ' a value that is not in the list.
        cboTimeStart.Items = {"", "1교시", "2교시", "3교시", "4교시", "5교시", "6교시", "7교시", "8교시"}
        cboTimeStart.Editable = True
        cboTimeStart.MaxDrop = 10
        sh.Columns(9).CellType = cboTimeStart

        Dim cboTimeEnd As ComboBoxCellType = New ComboBoxCellType()
        cboTimeEnd.Items = {"", "1교시", "2교시", "3교시", "4교시", "5교시", "6교시", "7교시", "8교시"}
        cboTimeEnd.Editable = True
        cboTimeEnd.MaxDrop = 10
        sh.Columns(COL_END).CellType = cboTimeEnd

        Dim ht As TextCellType = New TextCellType()
        ht.MaxLength = 150
        sh.Columns(COL_TOPIC).CellType = ht

        ' 관련영역1~3 — 설정값으로 만든 콤보, 목록 외 직접 입력 가능(Editable=True).
        If AppSettings.gRelatedAreas.Count = 0 Then
            ' A failed load is ignored; the list then stays empty and the fixed list below is
            ' used.
            Try
                AppSettings.LoadRelatedAreas()
            Catch
            End Try
        End If
        Dim areaItems As New List(Of String)()
        areaItems.Add("") ' 빈 선택지
        If AppSettings.gRelatedAreas.Count > 0 Then
            areaItems.AddRange(AppSettings.gRelatedAreas)
        Else
            areaItems.AddRange(New String() {
                "보건교육", "감염병예방교육", "응급처치교육", "성교육", "성폭력예방교육",
                "약물오남용예방교육", "영양·식생활교육", "안전교육", "정보통신윤리교육", "독서교육"})
        End If
        ' Each of the three columns gets its own ComboBoxCellType with its own array built from
        ' the same items.
        For Each ci As Integer In {COL_REL1, COL_REL2, COL_REL3}
            Dim cbo As New ComboBoxCellType()
            cbo.Items = areaItems.ToArray()
            cbo.Editable = True
            cbo.MaxDrop = 20
            sh.Columns(ci).CellType = cbo
        Next

        Dim hh As TextCellType = New TextCellType()
        hh.MaxLength = 150
        sh.Columns(COL_BIGO).CellType = hh

        '시수' 열은 숫자가 아닌 문자열(예: "2+1")을 담을 수도 있으므로 숫자 셀이 아닌 TextCellType으로 둔다.
        '(숫자 셀로 두면 "2+1" 입력 시 셀이 텍스트를 거부하거나 값이 변환된다.)
        sh.Columns(COL_SISU).CellType = New TextCellType()

        '담당교사' 열도 숫자 셀 불사용.
        sh.Columns(COL_DAMDANG).CellType = New TextCellType()

        ' 시수·담당교사·담당·순 칸은 잠근다.
        For r As Integer = 1 To sh.RowCount - 1
            ' The loop starts at 1 to leave the header row alone, and locks the data cells of
            ' these columns in every row that exists at this point.
            sh.Cells(r, COL_SISU).Locked = True
            sh.Cells(r, COL_SISU).BackColor = Color.FromArgb(255, 255, 230)
            sh.Cells(r, COL_DAMDANG).Locked = True
            sh.Cells(r, 4).Locked = True
            sh.Cells(r, 0).Locked = True
        Next

        ' 헤더 행은 일반 텍스트 셀로 둔다.
        Dim plainTextType As New TextCellType()
        ' A cell-level type on row 0 overrides the column's combo or length-limited type, so
        ' header cells show plain text.
        For c As Integer = 0 To COL_DAMDANG
            sh.Cells(0, c).CellType = plainTextType
        Next
    End Sub

    Private Sub ApplyRole()
        Dim sh As SheetView = Spread.ActiveSheet
        ' Only the read-only branch changes OperationMode; when 편집가능 is true the sheet keeps
        ' whatever mode it already has.
        If 편집가능 Then
            lblRole.Text = "✏️ 내 자료만 편집할 수 있습니다"
            headerLabel.Text = "비교과 수업현황"
        Else
            sh.OperationMode = OperationMode.ReadOnly
            lblRole.Text = "🔒 조회 전용 — 비교과 담당자만 입력할 수 있습니다"
            headerLabel.Text = "비교과 수업현황  (조회 전용)"
        End If
        UpdateEditButtons()
    End Sub

    Private Sub LoadData()
        ' isLoading stays True for the whole load and fill, and Finally resets it even when an
        ' exception escapes.
        isLoading = True
        Try
            allRows = NewCacheTable()
            Dim fromWeb As Boolean = LoadFromWeb()
            ' The local source is read only when LoadFromWeb returns False, and MarkLoad records
            ' which source was used.
            If Not fromWeb Then
                LoadFromLocal()
            End If
            MarkLoad(If(fromWeb, "자료읽기(서버)", "자료읽기(로컬폴백)"))
            ' KEYs follow table order after loading, so the third row gets "s3". FillGrid stores
            ' this in the sheet row's Tag to link the row back to allRows.
            Dim s As Integer = 0
            For Each rw As DataRow In allRows.Rows
                s += 1
                rw("KEY") = "s" & s
            Next

            PopulateOwnerFilter()
            MarkLoad("담당자목록(명부)")
            FillGrid(currentFilter)
            MarkLoad("그리드채움")
        Catch ex As Exception
            ' On failure the grid is still drawn from whatever allRows holds by then, and a second
            ' failure is ignored.
            Try
                FillGrid(currentFilter)
            Catch
            End Try
        Finally
            isLoading = False
        End Try

        ' These steps run after the Try, once isLoading is False. SetDirty(False) comes last so
        ' that the load itself does not leave the form marked as changed.
        RenumberAndLock()
        CaptureServerBaseline()
        RefreshShareUI()
        UpdateInfo()
        UpdateEditButtons()
        Try : RefreshCalendarEvents() : Catch : End Try
        Try : Apply중복힌트() : Catch : End Try
        SetDirty(False)

        ' ── 비교과 시간 겹침 진단 ──
        ' 환경변수 EASYEDU_BIGYODUP=1 이면 겹침 검사 결과를 bigyodup.log 에 남긴다.
        If System.Environment.GetEnvironmentVariable("EASYEDU_BIGYODUP") = "1" Then
            Try
                Dim dshA As SheetView = Spread.ActiveSheet
                Dim lstIn As New List(Of String)()
                Dim lstWait As New List(Of String)()
                Dim marked As New HashSet(Of Integer)()
                시간중복줄(lstIn, lstWait, marked)
                Dim lg As New System.Text.StringBuilder
                lg.AppendLine("=== 비교과 시간 겹침 검사 " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")
                lg.AppendLine("내 줄끼리 겹침 " & lstIn.Count & "건 / 남의 담당과 " & lstWait.Count & "건 · 표시 줄 " & marked.Count)
                lg.AppendLine("(지금 신분 myId=" & myId & " — 담당자 본인이 열면 그 줄들은 [차단] 쪽이 된다)")
                ' Lines in lstWait that contain "같은 담당" are counted separately as overlaps between
                ' rows of the same owner.
                Dim sameOwner As Integer = 0
                For Each line As String In lstWait
                    If line.Contains("같은 담당") Then sameOwner += 1
                Next
                lg.AppendLine("같은 담당끼리 겹침(그 담당자에게는 차단) " & sameOwner & "건")
                For Each line As String In lstIn
                    lg.AppendLine("[차단] " & line)
                Next
                For Each line As String In lstWait
                    lg.AppendLine("[안내] " & line)
                Next
                ' Exit For stops after the first element, so the start-cell background of only one
                ' marked row is logged.
                For Each rr In marked
                    lg.AppendLine("  r" & rr & " 시작칸 배경=" & dshA.Cells(rr, 9).BackColor.ToString())
                    Exit For
                Next
                ' UTF8Encoding(True) writes a byte-order mark, and each run overwrites the file in
                ' the startup folder.
                System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "bigyodup.log"), lg.ToString(), New System.Text.UTF8Encoding(True))
            Catch ex As Exception
                ' When the check fails, the log file holds the exception text instead of the
                ' results.
                Try : System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "bigyodup.log"), ex.ToString(), New System.Text.UTF8Encoding(True)) : Catch : End Try
            End Try
        End If
        ' ── 진단 끝 ──
    End Sub

    Private Function NewCacheTable() As DataTable
        ' Columns are added by name only, so each holds String values; KEY is left empty here and
        ' filled by LoadData.
        Dim dt As New DataTable()
        Dim cols() As String = {"OWNER", "DATE", "DAY", "GRADE", "BAN", "EVENT", "SUBJECT", "START", "END", "TOPIC", "REL1", "REL2", "REL3", "SISU", "BIGO", "DAMDANG", "KEY"}
        For Each col In cols
            dt.Columns.Add(col)
        Next
        Return dt
    End Function

    ''' <summary>
    ''' An empty filterId shows every row. Otherwise only rows whose OWNER equals filterId are
    ''' copied, and they are packed from row 1 with no gaps.
    ''' </summary>
    Private Sub FillGrid(ByVal filterId As String)
        Dim sh As SheetView = Spread.ActiveSheet
        ClearDataRows()
        If allRows Is Nothing Then Exit Sub

        Dim row As Integer = 1
        For Each rw As DataRow In allRows.Rows
            Dim an As String = rw("OWNER").ToString()
            If filterId <> "" AndAlso an <> filterId Then Continue For
            ' Example: when row reaches 61 on a 61-row sheet, RowCount becomes 101.
            If row >= sh.RowCount Then
                sh.RowCount = row + 40
            End If
            sh.Cells(row, 4).Value = an
            sh.Cells(row, 2).Value = rw("DATE").ToString()
            sh.Cells(row, 3).Value = rw("DAY").ToString()
            sh.Cells(row, 5).Value = rw("GRADE").ToString()
            ' The row's combos are rebuilt for its grade before the class and subject values are
            ' written, so those values are set against the row's own lists.
            Apply반Combo(sh, row, GradeInt(rw("GRADE").ToString()))      '이 행 학년에 맞춰 대상반 콤보 구성
            Apply과목Combo(sh, row, GradeInt(rw("GRADE").ToString()), rw("SUBJECT").ToString()) '이 행 학년에 맞춰 적용과목 콤보 구성
            sh.Cells(row, 6).Value = rw("BAN").ToString()
            sh.Cells(row, 7).Value = rw("EVENT").ToString()
            sh.Cells(row, 8).Value = rw("SUBJECT").ToString()
            sh.Cells(row, 9).Value = rw("START").ToString()
            sh.Cells(row, COL_END).Value = rw("END").ToString()
            sh.Cells(row, COL_TOPIC).Value = rw("TOPIC").ToString()
            sh.Cells(row, COL_REL1).Value = rw("REL1").ToString()
            sh.Cells(row, COL_REL2).Value = rw("REL2").ToString()
            sh.Cells(row, COL_REL3).Value = rw("REL3").ToString()
            sh.Cells(row, COL_SISU).Value = rw("SISU").ToString()
            sh.Cells(row, COL_BIGO).Value = rw("BIGO").ToString()
            sh.Cells(row, COL_DAMDANG).Value = rw("DAMDANG").ToString()
            Try
                ' The Tag carries the allRows KEY, which links this sheet row to its source
                ' DataRow.
                sh.Rows(row).Tag = rw("KEY").ToString()
            Catch
            End Try
            Try
                ' UpdateSiSu runs for each filled row once all of its cells are set; its errors
                ' are ignored row by row.
                UpdateSiSu(sh, row)
            Catch
            End Try
            row += 1
        Next
    End Sub


    '담당자 버튼 줄 — 클릭 시 즉시 필터 적용한다.

    Private Shared Function OwnerName(ByVal owner As String, ByVal fallback As String) As String
        ' A null owner counts as "". Example: "비-X" returns "X", while "비-" alone, being only two
        ' characters, falls through to the trimmed fallback.
        Dim o As String = If(owner, "").Trim()
        If o.StartsWith("비-") AndAlso o.Length > 2 Then
            Return o.Substring(2)
        End If
        Return If(fallback, "").Trim()
    End Function

    Private Sub RebuildOwnerButtons(ByVal owners As List(Of Tuple(Of String, String)))
        Try
            ' The first call creates the panel where the combo sits, then hides the combo and its
            ' label so the buttons take their place.
            If ownerBtnPanel Is Nothing Then
                ownerBtnPanel = New FlowLayoutPanel() With {
                    .Location = cboOwnerFilter.Location,
                    .Height = 40,
                    .AutoSize = True,
                    .WrapContents = False,
                    .BackColor = Color.Transparent
                }
                cboOwnerFilter.Parent.Controls.Add(ownerBtnPanel)
                ownerBtnPanel.BringToFront()
                cboOwnerFilter.Visible = False
                Try : lblFilter.Visible = False : Catch : End Try
            End If

            ' 버튼 줄의 위치는 매번 다시 맞춘다.
            Try
                ' Example: with the combo's left edge at 300 and btnSave ending at 420 in the same
                ' parent, the panel moves to 436, 16 pixels right of the rightmost of these
                ' buttons.
                Dim lx As Integer = cboOwnerFilter.Left
                For Each bb As Button In {btnAddRow, btnDelRow, btnSave, btnShareLive}
                    If bb IsNot Nothing AndAlso bb.Parent Is ownerBtnPanel.Parent Then
                        lx = Math.Max(lx, bb.Right + 16)
                    End If
                Next
                ownerBtnPanel.Left = lx
                ownerBtnPanel.Top = Math.Max(4, cboOwnerFilter.Top - 4)
            Catch
            End Try

            ' Old buttons are removed from last to first. Each one's font is disposed as well,
            ' because every button is created with its own Font, but never the panel's shared
            ' font.
            For i As Integer = ownerBtnPanel.Controls.Count - 1 To 0 Step -1
                Dim oc As Control = ownerBtnPanel.Controls(i)
                Dim oldFont As Font = oc.Font
                oc.Dispose()
                If oldFont IsNot ownerBtnPanel.Font Then oldFont.Dispose()
            Next
            ownerBtnPanel.Controls.Clear()
            Dim entries As New List(Of Tuple(Of String, String))(owners)
            ' The extra entry has an empty id, which SetOwnerFilter treats as no filter, so this
            ' button shows all rows.
            entries.Add(Tuple.Create("", "전체 보기"))

            For Each ent In entries
                Dim oid As String = ent.Item1
                ' The id itself is the caption; the tuple's second item is used only when the id
                ' is empty, and the user's own id gets " (나)".
                Dim caption As String = If(oid <> "", oid, ent.Item2)
                If oid <> "" AndAlso oid = myId Then
                    caption &= " (나)"
                End If
                Dim b As New Button() With {
                    .Text = caption,
                    .Tag = oid,
                    .AutoSize = True,
                    .Height = 34,
                    .Font = New Font("맑은 고딕", 10, FontStyle.Bold),
                    .FlatStyle = FlatStyle.Flat,
                    .Cursor = Cursors.Hand,
                    .TextAlign = ContentAlignment.MiddleCenter,
                    .Padding = New Padding(10, 2, 10, 2),
                    .Margin = New Padding(0, 3, 8, 3)
                }
                b.FlatAppearance.BorderSize = 1
                ' The click reads the id back from Tag, and a missing Tag becomes "" so the filter
                ' falls back to showing all rows.
                AddHandler b.Click, Sub(sd, ev) SetOwnerFilter(If(TryCast(DirectCast(sd, Button).Tag, String), ""))
                ownerBtnPanel.Controls.Add(b)
            Next
            HighlightOwnerButtons()
        Catch
        End Try
    End Sub

    Private Sub HighlightOwnerButtons()
        If ownerBtnPanel Is Nothing Then Exit Sub
        For Each c As Control In ownerBtnPanel.Controls
            Dim b As Button = TryCast(c, Button)
            If b Is Nothing Then Continue For
            ' A button is highlighted when its Tag equals currentFilter; the "전체 보기" button's
            ' empty Tag matches the empty filter.
            Dim sel As Boolean = (If(TryCast(b.Tag, String), "")) = currentFilter
            b.BackColor = If(sel, Color.FromArgb(47, 111, 180), Color.White)
            b.ForeColor = If(sel, Color.White, Color.FromArgb(45, 55, 72))
            b.FlatAppearance.BorderColor = If(sel, Color.FromArgb(31, 100, 150), Color.FromArgb(180, 190, 200))
        Next
    End Sub

    ''' <summary>
    ''' Runs part of LoadData's post-fill sequence. It does not reload data, capture a baseline or
    ''' reset the dirty flag, so unsaved edits still count after filtering.
    ''' </summary>
    Private Sub SetOwnerFilter(ByVal id As String)
        currentFilter = id
        FillGrid(currentFilter)
        RenumberAndLock()
        UpdateInfo()
        UpdateEditButtons()
        Try : RefreshCalendarEvents() : Catch : End Try
        HighlightOwnerButtons()
    End Sub

End Class
End Namespace

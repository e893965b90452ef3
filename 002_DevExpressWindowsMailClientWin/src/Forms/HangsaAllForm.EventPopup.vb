' Provides the event grid's in-form dropdown popup, cleanup of old subject and related-activity
' values, a last-year import that moves dates forward one year, and suggestions of commonly held
' events. Show행사팝업 builds a Panel of buttons from 팝업항목 for one cell, attaches it to the form
' itself and registers a message filter that calls back into 팝업바깥이면닫기 and 팝업닫기공개. Hide행사팝업
' reverses that and sets _hsPopupRow and _hsPopupCol to -1. LoadLastYearEvents backs up the grid,
' reads rows from the server API or falls back to a direct DB query, rewrites the sheet, then runs
' sort, dedup, merge and renumber before passing the imported event names to
' SuggestNationalEvents. isDirty, isLoading and the counters _legacyRelFixed and
' _normalizedOldSubj are shared with the rest of the form.
Imports DevExpress.Utils
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Namespace Forms
    Partial Public Class HangsaAllForm
        Inherits EduXtraForm

#Region "상수 / 변수"

#End Region

        ' ============================================================
        ' ★ 행사 셀 팝업 — 그리드에 잘리지 않고 보이는 드롭다운
        '   팝업은 폼의 최상단 자식 Panel 로 띄운다. 그리드 자식으로 두면
        '   경계에 잘린다. 보이는 Panel + Button 구성.
        ' ============================================================

        ''' <summary>행사 팝업을 닫는다. (셀 값은 건드리지 않음)</summary>
        Private Sub Hide행사팝업()
            ' The filter is removed first so pointer messages stop reaching 팝업바깥이면닫기. The empty
            ' Catch makes closing a silent no-op on failure, so callers may call this whether or
            ' not a popup is open.
            Try
                If _hsFilter IsNot Nothing Then Application.RemoveMessageFilter(_hsFilter)
                If _hsPopup IsNot Nothing Then
                    Me.Controls.Remove(_hsPopup)        ' 폼에서 떼어냄
                    ' Disposing the panel also disposes its child buttons and raises the Disposed
                    ' handler added in Show행사팝업, which frees the shared font.
                    _hsPopup.Dispose()                 ' 팝업+버튼 해제
                    _hsPopup = Nothing
                End If
                ' -1 in both fields marks that no cell currently owns a popup.
                _hsPopupRow = -1
                _hsPopupCol = -1
            Catch
            End Try
        End Sub

        ''' <summary>메시지 필터에서 부르는 팝업 닫기.</summary>
        Friend Sub 팝업닫기공개()
            ' Friend wrapper so the filter object, which only holds a reference to this form, can
            ' close the popup without reaching the private Hide행사팝업.
            Hide행사팝업()
        End Sub

        ''' <summary>팝업이 열린 상태에서 포인터가 팝업 밖이면 닫는다.</summary>
        Friend Sub 팝업바깥이면닫기()
            ' Returns early after the popup is closed, so filter calls made later do nothing.
            If _hsPopup Is Nothing Then Return
            Try
                ' The client rectangle is converted to screen coordinates because Cursor.Position
                ' is in screen coordinates. A press on one of the popup's own buttons falls
                ' inside, so the popup stays open until that button's Click runs.
                Dim r As Rectangle = _hsPopup.RectangleToScreen(_hsPopup.ClientRectangle)
                If Not r.Contains(Cursor.Position) Then Hide행사팝업()
            Catch
            End Try
        End Sub

        ''' <summary>행사 팝업을 드롭다운처럼 띄운다.</summary>
        Private Function Show행사팝업(row As Integer, col As Integer) As Boolean
            Try
                ' Only rows 1 to RowCount-1 get a popup; row 0 or a row past the sheet returns
                ' False so the caller can handle the click another way.
                If SpreadGrid.Sheets.Count = 0 Then Return False
                Dim s As SheetView = SpreadGrid.ActiveSheet
                If row < 1 OrElse row >= s.RowCount Then Return False
                Try
                    ' A locked cell never gets a popup; if reading Locked throws, the check is
                    ' skipped and opening continues.
                    If s.Cells(row, col).Locked Then Return False
                Catch
                End Try

                ' An empty list (for example COL_AREA, COL_TOPIC, or a start/end cell whose
                ' subject begins with "행") returns False and leaves any open popup as it is.
                Dim items As List(Of String) = 팝업항목(s, row, col)
                If items Is Nothing OrElse items.Count = 0 Then Return False

                ' The earlier popup is closed only once there are items to show, so a failed open
                ' keeps the previous one.
                Hide행사팝업()

                ' 빈 항목을 정리하고 "(지우기)"를 목록 뒤에 한 번만 붙인다.
                Dim hasBlank As Boolean = items.Any(Function(x) x.Trim() = "")
                ' Example: {"", "1교시", "1교시", "2교시"} becomes {"1교시", "2교시", "(지우기)"}. Blanks are
                ' dropped, duplicates collapse in first-seen order, and one clear entry goes last
                ' because a blank was present.
                items = items.Where(Function(x) x.Trim() <> "").Distinct().ToList()
                If hasBlank Then items.Add("(지우기)")
                If items.Count = 0 Then Return False

                ' 긴 항목에 맞게 팝업 너비, 항목 수에 맞게 높이(넘치면 스크롤).
                Dim fnt As New Font("맑은 고딕", 9.5!)
                ' Width starts at 120 and grows to the widest measured text plus 30; for example,
                ' text measuring 150 px gives w = 180. A failed measurement keeps the current
                ' width.
                Dim w As Integer = 120
                For Each txt In items
                    Try
                        Dim sz As Size = TextRenderer.MeasureText(txt, fnt)
                        If sz.Width + 30 > w Then w = sz.Width + 30
                    Catch
                    End Try
                Next
                ' Related-activity columns get left-aligned text with 8 px left padding; every
                ' other column is centered.
                Dim useLeft As Boolean =
                    (col = COL_REL1) OrElse (col = COL_REL2) OrElse (col = COL_REL3)   ' 관련활동 = 왼쪽 정렬
                ' 팝업 높이는 폼 높이 안으로 제한하고, 넘치면 스크롤한다.
                Dim maxPopH As Integer = Math.Max(300, Me.ClientSize.Height - 20)
                ' Each button takes 34 px (30 height plus a 4 px gap), plus 10 px of margin, so 5
                ' items need 180 px. The height is capped at maxPopH, which is at least 300 even
                ' on a short form, and scrolling turns on only when the natural height is over the
                ' cap.
                _hsPopup = New Panel With {
                    .BorderStyle = BorderStyle.FixedSingle,
                    .BackColor = Color.White,
                    .Size = New Size(w + 12, Math.Min(items.Count * 34 + 10, maxPopH)),
                    .AutoScroll = (items.Count * 34 + 10) > maxPopH
                }
                ' All buttons share one font, so it is disposed once, together with the panel,
                ' rather than once per button.
                AddHandler _hsPopup.Disposed, Sub() fnt.Dispose()

                Dim y As Integer = 5
                For Each item As String In items
                    ' cap is a fresh variable on each pass, so each Click lambda captures its own
                    ' caption.
                    Dim cap As String = item
                    Dim btn As New Button With {
                        .Text = cap,
                        .Size = New Size(w, 30),
                        .Location = New Point(5, y),
                        .FlatStyle = FlatStyle.Flat,
                        .Cursor = Cursors.Hand,
                        .Font = fnt,
                        .TextAlign = If(useLeft, ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter),
                        .Padding = If(useLeft, New Padding(8, 0, 0, 0), Padding.Empty),
                        .BackColor = If(cap = "(지우기)", Color.FromArgb(245, 245, 245), Color.FromArgb(232, 244, 253)),
                        .ForeColor = Color.FromArgb(40, 60, 90)
                    }
                    ' 평면 버튼의 테두리를 없앤다.
                    btn.FlatAppearance.BorderSize = 0
                    AddHandler btn.Click, Sub(sender As Object, e As EventArgs)
                                              ' "(지우기)" writes an empty string. s, row and col are
                                              ' captured when the popup opens, so the value always
                                              ' goes to the cell that opened it. Hide then
                                              ' disposes the clicked button from inside its own
                                              ' handler.
                                              s.Cells(row, col).Value = If(cap = "(지우기)", "", cap)
                                              Hide행사팝업()
                                              isDirty = True
                                          End Sub
                    _hsPopup.Controls.Add(btn)
                    y += 34
                Next

                ' 팝업은 셀 오른쪽에, 그리드 경계에 잘리지 않도록 폼(Me)에 직접 붙인다.
                Dim r As Rectangle = SpreadGrid.GetCellRectangle(0, 0, row, col)
                ' GetCellRectangle gives grid-client coordinates; going through screen coordinates
                ' into form coordinates lines the panel, a child of the form, up with the cell's
                ' right edge.
                Dim pt As Point = SpreadGrid.PointToScreen(New Point(r.Right, r.Top))
                pt = Me.PointToClient(pt)                 ' 폼 기준 좌표로
                ' 폼 클라이언트 영역 안으로 클램프(오른쪽/아래를 넘지 않게)
                pt.X = Math.Min(pt.X, Me.ClientSize.Width - _hsPopup.Width - 8)
                ' Only the right and bottom edges are clamped, with an 8 px margin; for a form 800
                ' wide and a popup 200 wide, X is at most 592. Left and top are not clamped.
                pt.Y = Math.Min(pt.Y, Me.ClientSize.Height - _hsPopup.Height - 8)
                _hsPopup.Location = pt
                Me.Controls.Add(_hsPopup)

                ' Raising the panel above the grid and the form's other children in z-order keeps
                ' it from being covered.
                _hsPopup.BringToFront()
                ' Records which cell the open popup belongs to.
                _hsPopupRow = row
                _hsPopupCol = col

                ' The filter object is created once and reused. Hide removes it, so every open
                ' registers it again.
                If _hsFilter Is Nothing Then _hsFilter = New 팝업닫기필터(Me)
                Application.AddMessageFilter(_hsFilter)
                Return True
            Catch
            End Try
            ' Any exception while building the popup ends in False.
            Return False
        End Function

        ''' <summary>맨 윗줄(1행) 날짜 칸만 약식 날짜 셀로 두고,
        ''' 나머지 행에 남은 약식 날짜 셀은 보통 칸으로 되돌린다.</summary>
        Private Sub Apply약식맨윗줄()
            ' Rows 2 onward lose the short-date cell type only when it is a 날짜약식Text with 항상연도
            ' set; other cell types in column 1 are left alone. Row 1 then always receives a new
            ' instance, so repeated calls keep the 항상연도 type on row 1 only.
            Try
                If SpreadGrid.Sheets.Count = 0 Then Return
                Dim s As SheetView = SpreadGrid.ActiveSheet
                ' 2행~마지막 행: 약식 날짜 셀이면 보통 칸으로 되돌린다.
                Dim r As Integer
                ' Starts at row 2 because row 1 is reassigned below; row 0 is never touched.
                For r = 2 To s.RowCount - 1
                    Dim ct = TryCast(s.Cells(r, 1).CellType, 날짜약식Text)
                    If ct IsNot Nothing AndAlso ct.항상연도 Then
                        s.Cells(r, 1).ResetCellType()
                    End If
                Next
                ' 1행(날짜칸): 약식 날짜 셀
                s.Cells(1, 1).CellType = New 날짜약식Text() With {.항상연도 = True}
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Returns exactly three values: blanks are dropped, values that match a block name once
        ''' spaces are removed are stripped, and the rest shift left and are padded with "".
        ''' Example: ("동아리 활동", "", "독서") gives {"독서", "", ""} and adds one to _legacyRelFixed.
        ''' </summary>
        Private Function 관련영역창체이름빼기(a As String, b As String, c As String) As String()
            Dim 블록이름() As String = {"자율자치활동", "자율·자치활동", "자율활동", "동아리활동", "진로활동", "봉사활동"}
            Dim out As New List(Of String)
            Dim strip As Boolean = False
            For Each raw As String In {If(a, "").Trim(), If(b, "").Trim(), If(c, "").Trim()}
                If raw = "" Then Continue For
                If Array.IndexOf(블록이름, raw.Replace(" ", "")) >= 0 Then
                    strip = True
                Else
                    out.Add(raw)
                End If
            Next
            Do While out.Count < 3
                out.Add("")
            Loop
            ' 블록명을 뗐거나 칸 위치가 바뀐 행만 "고쳐 준 행"으로 센다.
            If strip OrElse out(0) <> If(a, "").Trim() OrElse out(1) <> If(b, "").Trim() OrElse out(2) <> If(c, "").Trim() Then
                _legacyRelFixed += 1
            End If
            Return out.ToArray()
        End Function

        ' === 교과 통일 — 과목 칸에 남은 옛 과목명을 과목 목록 안의 이름으로 바꾼다.
        ' 목록에 없는 옛 입력값은 로드 시 빈칸으로 보이므로 여기서 바로잡는다.

        ''' <summary>행 과목 칸의 옛 입력값을 과목 목록 안의
        ''' 이름으로 정리한다. 영역 칸은 그대로 둔다.</summary>
        Private Function Normalize옛과목값(subj As String, area As String) As String
            ' Returns the trimmed subject when it is blank, already in subjectItemsAll, or not a
            ' creative-activity area according to ChangcheRule.영역판정. Only when the area cell is
            ' filled and its display name is itself in the list is that name returned and
            ' _normalizedOldSubj incremented. An exception returns the original untrimmed subj.
            Try
                Dim s As String = If(subj, "").Trim()
                If s = "" Then Return s
                If Array.IndexOf(subjectItemsAll, s) >= 0 Then Return s   ' 이미 통일됨

                ' 창체 영역명으로 판정되는 옛 값 → 영역 칸 기준의 표시 이름으로
                Dim 영 = ChangcheRule.영역판정(s)
                If 영 = 창체영역.아님 Then Return s
                Dim 영역 As String = If(area, "").Trim()
                If 영역 = "" Then Return s
                Dim 표 As String = ChangcheRule.표시이름(영역)
                ' Guarantees the replacement is a name the subject list can display; otherwise the
                ' old value is kept.
                If 표 = "" OrElse Array.IndexOf(subjectItemsAll, 표) < 0 Then Return s
                _normalizedOldSubj += 1
                Return 표     ' 영역 칸값 기준의 통일 이름으로
            Catch
            End Try
            Return subj
        End Function

        ''' <summary>전국에서 많이 하는 행사 중 목록에 없는 것을 제안하고,
        ''' 받아들이면 빈 행에 담는다.</summary>
        Private Sub SuggestNationalEvents(have As HashSet(Of String))
            Dim sh As SheetView
            ' These standard calendar events are never suggested. Names are compared ordinally
            ' with spaces removed, the same form the caller uses to build have.
            Dim 기본행사 As New HashSet(Of String)(StringComparer.Ordinal) From {
                "시업식", "입학식", "여름방학식", "여름개학식", "겨울방학식", "겨울개학식", "졸업식", "종업식",
                "1학기종료일", "2학기시작일", "개학식", "방학식", "재량휴업일"}
            ' Item1 is used as the divisor for each entry's Item2, and each entry in Item3 gives a
            ' name (Item1) and a month (Item3).
            Dim stat = EasyEduWebApi.Load학교행사인기통계(AppSettings.gYear, "", 0, 0)
            If stat Is Nothing OrElse stat.Item3 Is Nothing OrElse stat.Item3.Count = 0 Then Return

            Dim picks As New List(Of Tuple(Of String, Integer))
            For Each it In stat.Item3
                Dim key As String = it.Item1.Replace(" ", "").Trim()
                If key = "" OrElse 기본행사.Contains(key) OrElse have.Contains(key) Then Continue For
                ' Example: if stat.Item1 is 200 and an entry's Item2 is 40, pct is 20 and the
                ' entry qualifies; 25 would give 12.5 and be skipped. Entries are taken in the
                ' order returned, up to 8.
                Dim pct As Double = If(stat.Item1 > 0, it.Item2 / stat.Item1 * 100.0, 0.0)
                If pct < 15.0 Then Continue For
                ' Keeps the original name, spaces included, together with its month.
                picks.Add(Tuple.Create(it.Item1, it.Item3))
                If picks.Count >= 8 Then Exit For
            Next
            If picks.Count = 0 Then Return

            Dim lines As New List(Of String)
            For Each pk In picks
                ' The month text is shown only when the month is positive.
                lines.Add("· " & pk.Item1 & If(pk.Item2 > 0, " (많이 하는 달: " & pk.Item2 & "월)", ""))
            Next
            If DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("전국에서 많이 하는 행사 " & picks.Count & "건을 목록에 담을까요?" & vbCrLf & String.Join(vbCrLf, lines), "전국 참고 제안", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return

            sh = SpreadGrid.ActiveSheet
            Dim 읽기 = Function(rr As Integer, cc As Integer) If(sh.Cells(rr, cc).Text, "").Trim()
            Dim added As Integer = 0
            For Each pk In picks
                Dim target As Integer = -1
                ' The search restarts from row 1 for each pick. A row that was just filled now has
                ' column 3 set, so the next pick goes to the next row whose columns 1 and 3 are
                ' both empty.
                For z As Integer = 1 To sh.RowCount - 1
                    If 읽기(z, 3) = "" AndAlso 읽기(z, 1) = "" Then
                        target = z
                        Exit For
                    End If
                Next
                ' When no empty row is left, the remaining picks are dropped; this method does not
                ' grow the sheet.
                If target < 0 Then Exit For
                sh.Cells(target, 3).Value = pk.Item1
                ' The detail column is tagged with a marker and, when known, the month.
                sh.Cells(target, COL_DETAIL).Value = "전국참고" & If(pk.Item2 > 0, "(" & pk.Item2 & "월)", "")
                added += 1
            Next
            If added > 0 Then
                isDirty = True
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(added & "건을 담았습니다. 날짜를 정한 뒤 [저장] 하세요.", "전국 참고 제안", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        ' === 작년자료 가져오기 ===

        Private Sub LoadLastYearEvents()
            ' With unsaved edits, Cancel aborts, and No continues and overwrites them. Yes saves
            ' first and aborts if isDirty is still set after SaveData.
            If isDirty Then
                Dim r = DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("저장되지 않은 변경사항이 있습니다." & vbCrLf & "먼저 저장하시겠습니까?", "작년자료 가져오기", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If r = DialogResult.Cancel Then Return
                If r = DialogResult.Yes Then SaveData() : If isDirty Then Return
            End If

            Dim city As String = If(AppSettings.gCity, "")
            Dim school As String = If(AppSettings.gSchool, "")
            ' The school name is made to end in "초등학교". An empty name stays empty and, like a bare
            ' "초등학교", is rejected below.
            If school <> "" AndAlso Not school.EndsWith("초등학교") Then school &= "초등학교"
            If city = "" OrElse school = "" OrElse school = "초등학교" Then
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("학교 정보(시도/학교명)가 설정되지 않아 작년 자료를 가져올 수 없습니다.", "안내", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            Dim gYearNum As Integer = AppSettings.gYearInt
            ' Uses gYear when it parses as a number; otherwise gYearInt.
            If Not Integer.TryParse(AppSettings.gYear, gYearNum) Then gYearNum = AppSettings.gYearInt
            Dim lastYear As Integer = gYearNum - 1
            If DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("작년(" & lastYear & "학년도) 행사를 올해 학년도로 바꿔 넣습니다. 계속할까요?", "작년자료 가져오기", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return

            ' 작년 행사를 덮어쓰기 전에 지금 화면을 먼저 백업
            Try
                ' The backup is written before any cell changes. Failures are ignored, so the
                ' import goes on without a backup. The name has minute precision, so two imports
                ' in the same minute share one file.
                Dim m_bakdir = IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "백업", "학교행사")
                IO.Directory.CreateDirectory(m_bakdir)
                Dim m_bakfile = IO.Path.Combine(m_bakdir, "작년다운전_" & DateTime.Now.ToString("yyyyMMdd_HHmm") & ".ss9")
                SpreadGrid.Save(m_bakfile, False)
            Catch
            End Try

            Me.Cursor = Cursors.WaitCursor
            ' isLoading stays set while cells are written in bulk. Every early return resets it
            ' and the cursor, and the Finally block resets them again.
            isLoading = True
            Try
                Dim rows As List(Of Dictionary(Of String, String)) = Nothing
                ' The server API is tried first when enabled. Only a Nothing result falls back to
                ' the DB; an empty but non-null list skips the DB and is reported as no data.
                If EduApiClient.UseServerApi() Then rows = EduApiClient.LoadHangsa(city, school, lastYear.ToString())

                If rows Is Nothing Then
                    Dim d As New Connector3.MariaDB() With {.DBConnect = LegacyWebDb.Conn}
                    If Not d.Connect() Then
                        Me.Cursor = Cursors.Default : isLoading = False
                        DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("웹 DB 연결에 실패했습니다.", "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Return
                    End If
                    Try

                    ' Rows are ordered by x2, the value later shifted as the event date.
                    Dim sSql As String = String.Format("Select x1, x2, x3, x4, x5, x7, x8, x9, x10, x11, x12, x15, x16, x17, x18, x19, x20, x21, x22, x24, x25 From TB_Hangsa Where xSido='{0}' And xSchool='{1}' And xYear='{2}' order by x2",
                        EscSql(city), EscSql(school), lastYear)

                    rows = New List(Of Dictionary(Of String, String))
                    If d.ExecuteRead(sSql) Then
                        Do While d.ReadNext()
                            Dim row As New Dictionary(Of String, String)
                            ' Read indexes follow positions in the SELECT list; for example,
                            ' Read(5) to Read(10) fill x7 to x12. A null becomes "" so later
                            ' lookups never see Nothing.
                            row("x2") = If(d.Read(1), "") : row("x4") = If(d.Read(3), "") : row("x5") = If(d.Read(4), "")
                            For j As Integer = 0 To 5 : row("x" & (7 + j)) = If(d.Read(5 + j), "") : Next
                            row("x15") = If(d.Read(11), "") : row("x16") = If(d.Read(12), "") : row("x17") = If(d.Read(13), "") : row("x18") = If(d.Read(14), "")
                            row("x19") = If(d.Read(15), "") : row("x20") = If(d.Read(16), "") : row("x21") = If(d.Read(17), "") : row("x22") = If(d.Read(18), "")
                            row("x24") = If(d.Read(19), "") : row("x25") = If(d.Read(20), "")
                            rows.Add(row)
                        Loop
                    End If
                    Finally
                        ' Runs even when the read throws, so the DB object is always closed.
                        d.Close() : d.Exit()
                    End Try
                End If

                If rows Is Nothing OrElse rows.Count = 0 Then
                    Me.Cursor = Cursors.Default : isLoading = False
                    DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(lastYear & "학년도 " & school & " 행사 자료가 등록되어 있지 않습니다." & vbCrLf & vbCrLf & "(웹 DB의 TB_Hangsa에 해당 연도 데이터 없음)", "작년 자료 없음", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If

                Dim s As SheetView = SpreadGrid.ActiveSheet
                ' Clears rows 1 to the end, columns 1 to COL_SISU. Grade columns become False so
                ' they show as unchecked, and the rest become Nothing.
                For rr As Integer = 1 To s.RowCount - 1
                    For c As Integer = 1 To COL_SISU
                        Try
                            ' Grade columns COL_GRADE1 to COL_GRADE6 are reset to False and the other
                            ' columns to Nothing. Column 0 is recolored but not cleared.
                            If c >= COL_GRADE1 AndAlso c <= COL_GRADE6 Then s.Cells(rr, c).Value = False Else s.Cells(rr, c).Value = Nothing
                        Catch
                        End Try
                    Next
                    ' Resets the text color of every column, column 0 included, before
                    ' ApplyDayColors recolors the rows.
                    For c As Integer = 0 To COL_SISU : s.Cells(rr, c).ForeColor = Color.Black : Next
                Next

                Dim r As Integer = 1, cnt As Integer = 0, snapped As Integer = 0, moved As Integer = 0
                For Each row As Dictionary(Of String, String) In rows
                    ' When the next target row does not exist, the sheet grows by
                    ' INITIAL_DATA_ROWS and each new row is given height 30 and row formatting.
                    If r >= s.RowCount Then
                        s.RowCount = r + INITIAL_DATA_ROWS
                        For i As Integer = r To s.RowCount - 1
                            s.Rows(i).Height = 30
                            ApplyRowFormatting(s, i)
                        Next
                    End If
                    Dim oldDate As String = row("x2")
                    Dim newDate As Date? = ShiftDateOneYearMinusOneDay(oldDate)
                    ' A date that cannot be shifted skips the row without advancing r, so no blank
                    ' row is left behind.
                    If Not newDate.HasValue Then snapped += 1 : Continue For
                    ' moved counts dates that AvoidHolidayAndWeekend changed.
                    Dim fixedDate As Date = AvoidHolidayAndWeekend(newDate.Value)
                    If fixedDate.Date <> newDate.Value.Date Then moved += 1

                    s.Cells(r, 0).Value = r
                    s.Cells(r, 1).Value = fixedDate.ToString("yyyy.MM.dd")
                    s.Cells(r, 2).Value = WeekdayKor(fixedDate)
                    s.Cells(r, 3).Value = row("x4")
                    s.Cells(r, 4).Value = row("x5")
                    ' Six values, x7 to x12, go into columns 5 to 10. Each is True only for "1",
                    ' "True" or "○".
                    For j As Integer = 0 To 5 : Dim v As String = row("x" & (7 + j)) : s.Cells(r, 5 + j).Value = (v = "1" OrElse v = "True" OrElse v = "○") : Next
                    s.Cells(r, COL_START).Value = row("x15") : s.Cells(r, COL_END).Value = row("x16")
                    s.Cells(r, COL_SUBJECT).Value = row("x17") : s.Cells(r, COL_AREA).Value = row("x18") : s.Cells(r, COL_TOPIC).Value = row("x19")
                    s.Cells(r, COL_REL1).Value = row("x20") : s.Cells(r, COL_REL2).Value = row("x21") : s.Cells(r, COL_REL3).Value = row("x22")
                    s.Cells(r, COL_DETAIL).Value = row("x24") : s.Cells(r, COL_DEPT).Value = row("x25")
                    r += 1
                    cnt += 1
                Next

                ' The order is colors, sort, dedup, merge, renumber. Dedup and merge failures are
                ' swallowed so the import still completes, and renumbering comes last so column 0
                ' matches the final rows.
                ApplyDayColors()
                SortDataRows()
                Try
                    DedupExactRows()
                Catch
                End Try
                Try
                    MergeSameEventDifferentGrade()
                Catch
                End Try
                RenumberRows()
                ' cnt is the number of rows written, not the number left after dedup and merge.
                UpdateInfoLabel(cnt)
                isDirty = True
                lblRestoreCount.Text = "작년" & cnt.ToString()

                Me.Cursor = Cursors.Default : isLoading = False
                Dim msg As String = "작년 행사 " & cnt & "건을 가져왔습니다." & vbCrLf & "[저장]을 눌러야 남습니다."
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(msg, "작년자료 가져오기 완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' The snapshot is taken after the user has seen the completion message.
                TakeSnapshot()
                ' 가져온 행사에 없는, 전국에서 많이 하는 행사를 목록으로 보여 주며 묻는다.
                Try
                    ' Uses the same space-stripped, ordinal form as SuggestNationalEvents, so an
                    ' imported event is never suggested. Every source row counts, including those
                    ' skipped for an unshiftable date.
                    Dim haveY As New HashSet(Of String)(StringComparer.Ordinal)
                    For Each rw In rows
                        Dim ky As String = If(rw("x4"), "").Replace(" ", "").Trim()
                        If ky <> "" Then haveY.Add(ky)
                    Next
                    SuggestNationalEvents(haveY)
                Catch
                End Try

            Catch ex As Exception
                ' Any other failure in the import is shown with its message and stack trace.
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("작년자료 가져오기 오류: " & ex.Message & vbCrLf & ex.StackTrace, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Me.Cursor = Cursors.Default : isLoading = False
            End Try
        End Sub

#Region "행사 셀 팝업 구성 — 과목은 과목 팝업 파일에 위임"
        ''' <summary>열 종류에 맞는 팝업 항목.
        '''   시작/종료    → 교시 목록
        '''   과목         → 과목팝업항목(행)
        '''   관련활동1~3  → 관련활동 목록
        '''   E열          → 학년 목록</summary>
        Private Function 팝업항목(s As SheetView, row As Integer, col As Integer) As List(Of String)
            팝업항목 = New List(Of String)
            ' The function-name variable always holds a list; columns not matched below return it
            ' empty.
            Select Case col
                Case COL_START, COL_END
                    ' A subject starting with "행" gives no period items, so Show행사팝업 opens nothing
                    ' for that cell.
                    If SafeGetText(s, row, COL_SUBJECT).Trim().StartsWith("행") Then Return 팝업항목
                    Dim sMin As Integer = 1
                    ' The end-column list starts at the start period: if ParseTimeNumber returns 3
                    ' for the start cell, the list is 3교시 to 8교시. A result below 1 keeps 1, and a
                    ' start above 8 leaves only the blank entry.
                    If col = COL_END Then
                        Dim sv As Integer = ParseTimeNumber(SafeGetText(s, row, COL_START))
                        If sv >= 1 Then sMin = sv
                    End If
                    팝업항목.Add("")                   ' 들어 있는 내용 지움(지우기)
                    For p As Integer = sMin To 8
                        팝업항목.Add(p & "교시")
                    Next
                Case COL_SUBJECT
                    ' 선정된 교과 목록. "(지우기)"는 Show행사팝업에서 마지막에 한 번만 붙인다.
                    팝업항목.AddRange(과목팝업항목(s, row))
                Case COL_REL1, COL_REL2, COL_REL3
                    If relatedAreaItems IsNot Nothing Then 팝업항목.AddRange(relatedAreaItems)
                ' Column 4 uses a fixed grade list; its leading "" becomes "(지우기)" in Show행사팝업.
                Case 4
                    ' E열: 학년 드롭다운 목록
                    팝업항목.AddRange(New String() {"", "전학년", "1학년", "2학년", "3학년",
                                                    "4학년", "5학년", "6학년", "1,2학년", "1,2,3학년",
                                                    "3,4학년", "3,4,5학년", "3,4,5,6학년", "4,5학년",
                                                    "4,5,6학년", "5,6학년", "1,2,3,4,5,6학년", "2,3,5,6학년"})
                ' No items are added here, so the popup does not open for these two columns.
                Case COL_AREA, COL_TOPIC
                    ' ★ 관련영역•활동주제는 팝업 항목 없음
            End Select
        End Function
#End Region

    End Class
End Namespace

' Manages the footer of the weekly plan sheet and two per-week text boxes next to it.
' LoadFooterData fills each two-row footer slot from the week's stored info row, or falls back to
' rotating content looked up by category and week. It then fills the anniversary row, the
' home-notice rows and the hours table. ApplyViewToggles reads the show/hide choices and sets row
' heights, where height 0 hides a row, passing slot rows to SetSlotVisible and home-notice rows to
' AdjustGajeongRows. The book-of-the-week and pledge texts are kept in per-user registry values
' keyed by year, term, grade and week, so each week reloads its own text.
Imports Microsoft.Win32
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly

Namespace Forms
    Partial Public Class WeeklyPlanForm
        Inherits EduXtraForm


        ' 하단 칸5 DB 저장 컬럼 (칸1~칸5)

        ' ═══════════════════════════════════════════════════════════════
        '  하단 칸 관리
        '
        '  뷰 계산값 (SlotCount / FOOT_ANNIV / ... / FOOTER_ROWS) 은
        '  Logic 파일에 모아두고, 여기서는 런타임 상태만 보관한다.
        ' ═══════════════════════════════════════════════════════════════

        ' 사용자가 선택한 하단 칸 슬롯

        ''' <summary>
        ''' 슬롯 카테고리(footerSlots 문자열)를 칸번호(0~4) 로 변환한다.
        ''' 사용자가 순서를 바꾸면 같은 카테고리라도 칸번호가 달라지므로
        ''' 값을 하드코딩 대신 이 헬퍼로 찾아준다. 못 찾으면 fallback.
        ''' </summary>
        Private Function SlotIndexOf(cat As String, fallback As Integer) As Integer
            ' The scan returns the first matching position, so if a category appears twice the
            ' earlier slot wins; with footerSlots {"명언","속담",...}, SlotIndexOf("속담", -1) returns
            ' 1.
            For i As Integer = 0 To footerSlots.Length - 1
                If footerSlots(i) = cat Then Return i
            Next
            ' The fallback is returned whenever no slot holds the category, including when
            ' footerSlots is empty.
            Return fallback
        End Function

        ''' <summary>지정 칸(slotIndex, 0~4) 한 줄의 행 높이만 보이기/숨기기</summary>
        Private Sub SetSlotVisible(s As SheetView, footerStart As Integer,
                                   slotIndex As Integer, show As Boolean)
            ' Out-of-range indexes are ignored, so passing a fallback such as -1 from SlotIndexOf
            ' leaves the sheet unchanged.
            If slotIndex < 0 OrElse slotIndex >= SlotCount Then Return
            ' Each slot takes two consecutive rows from footerStart + slotIndex*2: a content row
            ' of height 30 and a source row of height 26. With footerStart 40, slot 2 uses rows 44
            ' and 45.
            s.Rows(footerStart + slotIndex * 2).Height = If(show, 30, 0)
            s.Rows(footerStart + slotIndex * 2 + 1).Height = If(show, 26, 0)
        End Sub

        ' ═══════════════════════════════════════════════════════════════
        '  주기 적용 행사일 표시
        ' ═══════════════════════════════════════════════════════════════

        ' 현재 주에 해당하는 행사일 요일 인덱스 (0=월~4=금)

        ''' <summary>
        ''' 주기 적용 행사일: 요일 칼럼의 차시 셀을 비우고 잠근 뒤 행사명 라벨을 표시한다.
        ''' </summary>
        Private Sub Apply행사일세로(s As FarPoint.Win.Spread.SheetView)
            ' Clearing first means an empty or failed lookup leaves no weekday marked from a
            ' previously shown week.
            _행사일요일.Clear()
            Try
                Dim dt = EasyEduDb.Get학년행사(thak)
                If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return
                ' Without the 적용과목 column no row can be classed as an event day, so the sheet is
                ' left as it is.
                If Not dt.Columns.Contains("적용과목") Then Return

                ' Keys are normalized dates and values are event names; a later row with the same
                ' date overwrites the earlier name.
                Dim 행사맵 As New Dictionary(Of String, String)
                For Each r As DataRow In dt.Rows
                    If r("적용과목").ToString().Trim() <> "행사일" Then Continue For
                    Dim kn As String = r("행사명").ToString().Trim()
                    ' Rows with a blank event name are skipped, so an empty label is never drawn.
                    If kn = "" Then Continue For
                    행사맵(WeeklyHangsaHelper.NormDate(r("날짜").ToString())) = kn
                Next
                If 행사맵.Count = 0 Then Return

                ' d covers the five weekdays. ComputeCellDate must return dates in the same form
                ' NormDate produces, or ContainsKey never matches.
                For d As Integer = 0 To 4
                    Dim dayDate As String = ComputeCellDate(d)
                    If dayDate = "" OrElse Not 행사맵.ContainsKey(dayDate) Then Continue For
                    _행사일요일.Add(d)
                    Dim col As Integer = DayCol(d)
                    For p As Integer = 1 To periodsPerDay
                        Dim top As Integer = PeriodTop(p)
                        ' Each period block spans three rows from PeriodTop(p). All three are
                        ' emptied and locked so lesson entries cannot be typed into an event day.
                        For r As Integer = top To top + 2
                            s.Cells(r, col).Value = Nothing
                            s.Cells(r, col).Locked = True
                            s.Cells(r, col).BackColor = Color.FromArgb(243, 248, 255)
                        Next
                    Next
                    ' The label goes into the second row of the first period, inside the block
                    ' just cleared, replacing the Nothing written there.
                    Dim startRow As Integer = PeriodTop(1) + 1
                    s.Cells(startRow, col).Value = "★ " & 행사맵(dayDate) & " (행사일)"
                    s.Cells(startRow, col).ForeColor = Color.FromArgb(0, 90, 200)
                    s.Cells(startRow, col).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                Next
            Catch ex As Exception
                ' Failures only reach debug output. Cells changed before the exception stay
                ' changed, and _행사일요일 keeps the days already added.
                Debug.WriteLine("Apply행사일세로 오류: " & ex.Message)
            End Try
        End Sub

        ' ═══════════════════════════════════════════════════════════════
        '  보기/숨기기 – 체크 상태에 따라 행 높이 조절
        ' ═══════════════════════════════════════════════════════════════

        ''' <summary>
        ''' 모든 보기 토글 항목의 체크 상태를 읽어 시트 행 높이를 맞춘다.
        ''' 행 높이 0 = 숨김, 양수 = 표시.
        ''' </summary>
        Private Sub ApplyViewToggles(s As FarPoint.Win.Spread.SheetView)
            Try
                If s Is Nothing Then Return
                ' Computed once because every footer row below is an offset from this start row.
                Dim fs As Integer = FooterStartRow()

                '── 1행: 날짜+행사 행 ──
                s.Rows(1).Height = If(IsShown("행사"), 30, 0)
                '── 각 교시의 차시 행(top+2) ──
                For p As Integer = 1 To periodsPerDay
                    ' PeriodTop(p)+2 is the third row of each period block, so the 차시 row is
                    ' hidden on its own while the other period rows keep their height.
                    s.Rows(PeriodTop(p) + 2).Height = If(IsShown("차시"), 20, 0)
                Next
                '── 준비물참고 ──
                s.Rows(MaterialRefRow()).Height = If(IsShown("준비물참고"), 104, 0)

                '── 하단 칸 (슬롯 단위 2줄: 내용 30px + 출처 26px) ──
                For slot As Integer = 0 To footerSlots.Length - 1
                    ' A Nothing slot counts as empty. Empty and "없음" slots are skipped and keep
                    ' whatever height they already have.
                    Dim cat As String = If(footerSlots(slot), "").Trim()
                    If cat = "" OrElse cat = "없음" Then Continue For
                    ' The toggle key is the display label with spaces removed, e.g. "지혜의글" → "지혜의
                    ' 글" → "지혜의글". "안전인성" becomes "안전·인성", which keeps its middle dot.
                    SetSlotVisible(s, fs, slot, IsShown(FooterLabelOf(cat).Replace(" ", "")))
                Next
                '── 기념일 ──
                s.Rows(fs + FOOT_ANNIV).Height = If(IsShown("기념일"), 26, 0)
                '── 가정통신 줄 ──
                If IsShown("가정통신") Then
                    Dim 가정통신 As String = ""
                    Dim _rawLines As New List(Of String)
                    For i As Integer = 0 To GAJEONG_ROWS - 1
                        ' Text is read back from the sheet, not the database, so unsaved edits
                        ' count. CRLF is turned into LF inside each cell so AdjustGajeongRows
                        ' treats those breaks as wrapped lines within one row.
                        _rawLines.Add(SafeCellText(s, fs + FOOT_GAJEONG + i, 1).Replace(vbCrLf, vbLf))
                    Next
                    ' 뒤쪽 빈 줄 제거
                    Do While _rawLines.Count > 0 AndAlso _rawLines(_rawLines.Count - 1).Trim() = ""
                        ' Trailing blank rows are dropped; rows "a", "", "b", "", "" become "a",
                        ' "", "b".
                        _rawLines.RemoveAt(_rawLines.Count - 1)
                    Loop
                    가정통신 = String.Join(vbCrLf, _rawLines)
                    ' Rows are joined with CRLF so AdjustGajeongRows can split them back into one
                    ' entry per sheet row.
                    AdjustGajeongRows(s, fs, 가정통신)
                Else
                    For i As Integer = 0 To GAJEONG_ROWS - 1
                        s.Rows(fs + FOOT_GAJEONG + i).Height = 0
                    Next
                End If
                'FOOT_SISU~FOOT_SISU+4: 시수계 고정 5줄 (가정에서 끝나도 행 위치 유지)
                For i As Integer = 0 To 4
                    ' The five hours-table rows always sit at FOOT_SISU..FOOT_SISU+4 from the
                    ' footer start and share one toggle.
                    s.Rows(fs + FOOT_SISU + i).Height = If(IsShown("시수계"), 30, 0)
                Next

            Catch ex As Exception
                Debug.WriteLine("ApplyViewToggles 오류: " & ex.Message)
            End Try
        End Sub

        ' ── 확장형 출력 토글 ──────────────────────────────────────────

        Private Sub On출력형식Toggle(sender As Object, e As EventArgs)
            ' The state is flipped first, then the button and the footer label are refreshed from
            ' it so all three agree.
            _확장형출력 = Not _확장형출력
            Update출력형식Button()
            footerLabel.Text = If(_확장형출력,
                "  ✓ 확장형 출력 — 한글변환 시 확장형 양식(주간세로확장형)으로 출력합니다",
                "  기본형 출력 — 한글변환 시 기본형 양식(주간세로)으로 출력합니다")
        End Sub

        Private Sub Update출력형식Button()
            ' Returns quietly when the button has not been created yet.
            If btnOutputFormat Is Nothing Then Return
            If _확장형출력 Then
                btnOutputFormat.Text = "한글출력: 확장형(단원분리)"
                btnOutputFormat.BackColor = Color.FromArgb(47, 111, 180)
                btnOutputFormat.ForeColor = Color.White
            Else
                btnOutputFormat.Text = "한글출력: 기본형"
                btnOutputFormat.BackColor = Color.White
                btnOutputFormat.ForeColor = Color.FromArgb(47, 111, 180)
            End If
        End Sub

        Private Sub SaveBookOfWeek()
            Try
                ' The key combines tyear, hakki, thak and currentWeek, so each week of each term
                ' and grade keeps its own value.
                Dim 레지스트리경로 = $"Software\MibeVia\EasyeduTogether\주안책\{tyear}_{hakki}_{thak}_{currentWeek}"
                ' A Nothing text is stored as an empty string. Any registry error is swallowed, so
                ' leaving the box never raises.
                Registry.SetValue("HKEY_CURRENT_USER\" & 레지스트리경로, "책", If(txtBookOfWeek.Text, ""))
            Catch
            End Try
        End Sub
        Private Sub LoadBookOfWeek()
            Try
                Dim 레지스트리경로 = $"Software\MibeVia\EasyeduTogether\주안책\{tyear}_{hakki}_{thak}_{currentWeek}"
                ' GetValue gives the default "" when the value is missing and Nothing when the key
                ' itself is missing; both end up as an empty box.
                Dim 책 = Registry.GetValue("HKEY_CURRENT_USER\" & 레지스트리경로, "책", "")
                txtBookOfWeek.Text = If(책 IsNot Nothing, 책.ToString(), "")
            Catch
                txtBookOfWeek.Text = ""
            End Try
        End Sub

        Private Sub SaveDajim()
            Try
                ' Same pattern as the book text, under a separate key branch with the value name
                ' 다짐.
                Dim 레지스트리경로 = $"Software\MibeVia\EasyeduTogether\주안다짐\{tyear}_{hakki}_{thak}_{currentWeek}"
                Registry.SetValue("HKEY_CURRENT_USER\" & 레지스트리경로, "다짐", If(PledgeTextBox.Text, ""))
            Catch
            End Try
        End Sub
        Private Sub LoadDajim()
            Try
                Dim 레지스트리경로 = $"Software\MibeVia\EasyeduTogether\주안다짐\{tyear}_{hakki}_{thak}_{currentWeek}"
                Dim 책 = Registry.GetValue("HKEY_CURRENT_USER\" & 레지스트리경로, "다짐", "")
                ' A missing key returns Nothing, which clears the box instead of keeping the
                ' previous week's pledge.
                PledgeTextBox.Text = If(책 IsNot Nothing, 책.ToString(), "")
            Catch
                PledgeTextBox.Text = ""
            End Try
        End Sub
        Private Sub txtBookOfWeek_Leave(sender As Object, e As EventArgs) Handles txtBookOfWeek.Leave
            ' Runs on focus loss with whatever currentWeek holds at that moment, so the text is
            ' stored under the week current then.
            SaveBookOfWeek()
        End Sub

        Private Sub txtDajim_Leave(sender As Object, e As EventArgs) Handles PledgeTextBox.Leave
            SaveDajim()
        End Sub

        ' ---------------------------------------------------------
        '  하단 테이블 로드 (전용 컬럼 우선, 없으면 콘텐츠 순환)
        ' ---------------------------------------------------------
        Private Sub LoadFooterData(s As SheetView)
            Dim fs As Integer = FooterStartRow()
            ' If the sheet has fewer rows than the full footer block needs, nothing is written.
            If fs + FOOTER_ROWS > s.RowCount Then Return

            Dim row As DataRow = Nothing
            Try
                ' A failed lookup leaves row as Nothing, so every slot uses rotating content and
                ' the home notice stays empty.
                row = EasyEduDb.Get주간정보(thak, tban, hakki, tyear, currentWeek)
            Catch ex As Exception
                Debug.WriteLine("Get주간정보 오류: " & ex.Message)
            End Try

            ' ── 동적 하단 칸 5슬롯 로드 (DB 전용 컬럼 칸1~칸5 우선) ─────────
            For i As Integer = 0 To SlotCount - 1
                ' Same two-row slot layout that SetSlotVisible and CombineSlot use.
                Dim r As Integer = fs + i * 2
                Dim colVal As String = ""

                ' Slots beyond 칸저장컬럼's length, and columns missing from the row, yield an empty
                ' value and fall through to rotating content.
                If row IsNot Nothing AndAlso i < 칸저장컬럼.Length Then
                    Try
                        colVal = If(row(칸저장컬럼(i)), "").ToString()
                    Catch
                    End Try
                End If

                If colVal <> "" Then
                    ' DB 전용 컬럼(칸1~칸5): 첫 줄=내용, 나머지=출처
                    Dim lines() As String = colVal.Replace(vbCrLf, vbLf).Split(vbLf(0))
                    Dim sl1 As String = lines(0)
                    Dim sl2 As String = If(lines.Length > 1, String.Join(" ", lines, 1, lines.Length - 1), "")
                    s.Cells(r, 1).Value = sl1
                    s.Cells(r + 1, 1).Value = sl2
                Else
                    ' 폴백: 콘텐츠 순환(주간부록순환) — 카테고리는 사용자 선택 슬롯 사용
                    ' 기존 콘텐츠 순환 방식으로 출력 ( 2줄 )
                    Dim result = FormatFooterContent2(footerSlots(i), currentWeek)
                    s.Cells(r, 1).Value = result.Item1
                    s.Cells(r + 1, 1).Value = result.Item2
                End If
            Next
            ' 기념일 (슬롯 순서와 무관, FOOT_ANNIV 전용 행)
            s.Cells(fs + FOOT_ANNIV, 1).Value = GetAnniversaryForWeek()
            ' 가정통신 
            Dim 가정통신텍스트 As String = ""
            ' The stored home notice is only read when the week row exists; a missing column is
            ' treated as empty.
            If row IsNot Nothing Then
                Try
                    가정통신텍스트 = If(row("가정통신"), "").ToString()
                Catch
                End Try
            End If
            ' vbCrLf 줄단위로 분할하여 GAJEONG 행에 매핑
            Dim gajeongLines() As String = 가정통신텍스트.Split(New String() {vbCrLf}, StringSplitOptions.None)
            For i As Integer = 0 To GAJEONG_ROWS - 1
                s.Cells(fs + FOOT_GAJEONG + i, 1).Value = If(i < gajeongLines.Length, gajeongLines(i), "")
            Next
            ' 가정통신 높이 조절 (가정통신 표시 중일 때만)
            If IsShown("가정통신") Then AdjustGajeongRows(s, fs, 가정통신텍스트)
            ' 시수계 채우기
            FillSisuTable(s, fs + FOOT_SISU)
        End Sub

        ' ------------------------------------------------------------------
        '  가정통신 행 동적 높이 조절
        ' ------------------------------------------------------------------
        '  목적: 실제로 쓰인 줄 수에 맞게 GAJEONG 행 높이 조정 (위에 빈공간 방지)
        '  - 가장 아래쪽 비어있지 않은 줄 +1 줄까지 보여준다
        '    (뒤쪽 빈 줄은 숨김 — 최소 4줄은 보존)
        '  - 안전을 위해 배열 인덱스 범위 체크
        ' ------------------------------------------------------------------
        Private Sub AdjustGajeongRows(s As SheetView, footerStart As Integer, 가정통신 As String)
            Dim targetCount As Integer = 1
            Try
                Dim lines() As String = If(가정통신, "").Split(New String() {vbCrLf}, StringSplitOptions.None)
                ' 뒤쪽 빈 줄 제외
                Dim lastNonEmpty As Integer = -1
                ' Only the first GAJEONG_ROWS lines are considered, matching the number of sheet
                ' rows.
                For i As Integer = 0 To Math.Min(lines.Length, GAJEONG_ROWS) - 1
                    If lines(i).Trim() <> "" Then lastNonEmpty = i
                Next
                ' 빈 줄이 아닌 마지막 줄 다음 줄까지 보여줌 (최소 4줄)
                targetCount = Math.Max(GAJEONG_MIN_ROWS, Math.Min(GAJEONG_ROWS, lastNonEmpty + 2))

                For i As Integer = 0 To GAJEONG_ROWS - 1
                    Dim r As Integer = footerStart + FOOT_GAJEONG + i
                    If i < targetCount Then
                        s.Rows(r).Visible = True
                        Dim lineCnt As Integer = 1
                        If i < lines.Length AndAlso lines(i) <> "" Then
                            ' Each LF inside a line adds a wrapped line, and the height is 22 per
                            ' line plus 8, never below 28. Three inner lines give 3*22+8 = 74.
                            lineCnt = lines(i).Split(vbLf(0)).Length
                        End If
                        s.Rows(r).Height = Math.Max(28, lineCnt * 22 + 8)
                    Else
                        ' Rows past the target are hidden only by height 0; Visible is not set
                        ' back to False here.
                        s.Rows(r).Height = 0
                    End If
                Next
            Catch ex As Exception
                Debug.WriteLine("AdjustGajeongRows(170): " & ex.Message)
            End Try
        End Sub

        Private Function FooterLabelOf(cat As String) As String
            ' Maps category codes to their display labels, and ApplyViewToggles derives its toggle
            ' keys from these labels. Unknown codes are returned unchanged.
            Select Case cat
                Case "지혜의글" : Return "지혜의 글"
                Case "명언" : Return "명 언"
                Case "한자" : Return "한 자"
                Case "속담" : Return "속 담"
                Case "안전인성" : Return "안전·인성"
                Case "수수께끼" : Return "수수께끼"
                Case "세계인사말" : Return "세계 인사말"
                Case "오늘의미션" : Return "오늘의 미션"
                Case "사자성어퀴즈" : Return "사자성어 퀴즈"
                Case "상식" : Return "상식"
                Case "순우리말" : Return "순우리말"
                Case "바른말고운말" : Return "바른말 고운말"
                Case Else : Return cat
            End Select
        End Function

        ' ---------------------------------------------------------
        '  주간부록순환 에서 데이터 읽어 셀 텍스트 반환
        ' ---------------------------------------------------------
        Private Function FormatFooterContent(cat As String, week As Integer) As String
            Try
                ' Looks up one category for the given week with no offset, and returns the result
                ' as a single cell string.
                Dim row = EasyEduDb.Get주간부록순환(cat, week)
                If row Is Nothing Then Return ""
                Dim content = Convert.ToString(row("내용"))
                Dim source = Convert.ToString(row("출처"))
                Select Case cat
                    Case "명언"
                        ' The source comes first, on its own line above the quote, when present.
                        Return If(source <> "", source & vbCrLf & content, content)
                    Case "지혜의글"
                        ' 내용 컬럼에 "저자|내용" 형태로 저장된 경우 → 한 줄로 이어 표시
                        Dim parts = content
                        Dim pipeIdx = content.IndexOf("|"c)
                        ' Only the first pipe splits the text; "A|B" becomes "A - B".
                        If pipeIdx >= 0 Then parts = content.Substring(0, pipeIdx) & " - " & content.Substring(pipeIdx + 1)
                        Return parts & If(source <> "", "  (" & source & ")", "")
                    Case "사자성어", "생활영어", "세계인사말"
                        Return If(source <> "", content & vbCrLf & source, content)
                    Case "수수께끼", "사자성어퀴즈"
                        ' The answer is appended in parentheses on the same line as the question.
                        Return content & If(source <> "", "   (정답: " & source & ")", "")
                    Case Else
                        Return content
                End Select
            Catch
                Return ""
            End Try
        End Function
        Private Function FormatFooterContent2(cat As String, week As Integer) As Tuple(Of String, String)
            ' (텍스트, 출처) 튜플로 반환 → LoadFooterData 에서 2줄로 row+1 에 배치.
            Try
                ' 카테고리별 오프셋을 더한 주차로 조회
                Dim effWeek As Integer = week + GetFooterOffset(cat)
                ' The lookup uses the group from FooterCategory.속한카테고리 plus the category's week
                ' offset, so the row may belong to another category in that group. The row's own
                ' 카테고리 therefore picks the format below.
                Dim row = EasyEduDb.Get주간부록순환묶음(FooterCategory.속한카테고리(cat), effWeek)
                If row Is Nothing Then Return Tuple.Create("", "")
                Dim content = Convert.ToString(row("내용"))
                Dim source = Convert.ToString(row("출처"))
                Dim actualCat = cat
                ' If the row has no 카테고리 column, the requested category is kept.
                Try
                    actualCat = Convert.ToString(row("카테고리"))
                Catch
                End Try

                Select Case actualCat
                    Case "명언"
                        Return Tuple.Create(content, If(source <> "", "- " & source, ""))
                    Case "지혜의글"
                        Dim body = content, author = ""
                        Dim idx = content.IndexOf("|"c)
                        ' The text before the first pipe is the body and the text after it is the
                        ' author. Content "X|Y" with source "Z" gives ("X", "Y  (Z)").
                        If idx >= 0 Then body = content.Substring(0, idx) : author = content.Substring(idx + 1)
                        Return Tuple.Create(body, author & If(source <> "", "  (" & source & ")", ""))
                    Case "수수께끼", "사자성어퀴즈"
                        Dim qLine = RiddleLine(row)
                        ' The first line is this week's row and the second comes from the next
                        ' week's row in the same group; a missing next row gives an empty second
                        ' line.
                        Dim aLine = RiddleLine(EasyEduDb.Get주간부록순환묶음(FooterCategory.속한카테고리(cat), effWeek + 1))
                        Return Tuple.Create(qLine, aLine)
                    Case Else
                        ' Any other category passes content and source through unchanged as the
                        ' two lines.
                        Return Tuple.Create(content, source)   ' 방어용
                End Select
            Catch
                Return Tuple.Create("", "")
            End Try
        End Function
        Private Function RiddleLine(r As DataRow) As String
            If r Is Nothing Then Return ""
            Dim content = Convert.ToString(r("내용"))
            Dim source = Convert.ToString(r("출처"))
            ' Content "Q" with source "A" gives "Q (A)"; a row that is Nothing gives an empty
            ' line.
            Return content & If(source <> "", " (" & source & ")", "")
        End Function
        Private Function CombineSlot(s As SheetView, footerStart As Integer, i As Integer) As String
            ' Reverses the two-row slot layout, joining the content and source rows with CRLF and
            ' leaving out the source when it is empty.
            Dim sl1 = SafeCellText(s, footerStart + i * 2, 1)
            Dim sl2 = SafeCellText(s, footerStart + i * 2 + 1, 1)
            Return If(sl2 = "", sl1, sl1 & vbCrLf & sl2)
        End Function
    End Class
End Namespace

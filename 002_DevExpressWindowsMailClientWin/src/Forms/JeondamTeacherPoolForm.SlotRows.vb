' Lays out the teacher pool sheet slot by slot. Each of up to 20 subject slots owns four rows, and
' the code decides how many of them to show from the teacher names in columns 6–10 or the comma
' list in column 5. It fills each grade and class cell from the _subjHours and _banHours
' dictionaries and then draws the slot borders. 모든슬롯줄맞추기 drives the order: row layout for every
' slot, then 학년칸채우기 and 합줄채우기, then 교사경계선긋기, then a repaint. The _슬롯줄수 cache written by the layout
' step is read by every later step, so the layout must run first. 반칸고침 handles a single class-cell
' edit, stores it, and reruns that whole sequence.
Imports DevExpress.XtraEditors
Imports System.IO
Imports System.Web
Imports System.Drawing.Drawing2D
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam

Namespace Forms

    Partial Public Class JeondamTeacherPoolForm
        Inherits EduXtraForm

        ' ═══════════════════════════════════════════════════════════════
        '  JeondamTeacherPoolForm — Part6
        '  슬롯줄맞추기 / 반칸고침 / 줄높이맞추기
        '  모든슬롯줄맞추기 / 교사경계선긋기 / 학년칸채우기
        ' ═══════════════════════════════════════════════════════════════

        '' 열 구분선
        '' 연한 구분선

        '' 반별 시간 맵
        '' 슬롯 → 교사 → 학년 → 반 → 시간

        '' 교사별 강의실 배정
        '' key: "슬롯-교사" & Chr(2) & 교사명 → 강의실

        '' 각 슬롯의 실제 줄 수 캐시 (0~4)

        '' 교사 줄 번갈아 배경

        '' 순번칸 배경

        '' 채우기 중에는 아래요약채우기 호출 억제

        '' 슬롯 → 교사 → 학년 → 시간

        '' 학년 → 반 수

        ' ═══════════════════════════════════════════
        '  통합 슬롯 줄맞추기
        '  슬롯에 속한 교사행의 표시/병합을 교사 수에 맞게 관리
        '  실제 줄 수는 _슬롯줄수(슬롯) 캐시에 저장
        ' ═══════════════════════════════════════════
        Private Sub 슬롯줄맞추기(s As FarPoint.Win.Spread.SheetView, slot As Integer)
            '' s     = 대상 시트
            '' slot  = 1~20
            If slot < 1 OrElse slot > 20 Then Return

            ' All four reserved rows must exist. If the last one falls past RowCount, the method
            ' returns without touching the sheet, and the slot's _슬롯줄수 entry keeps whatever value
            ' it had before.
            Dim 첫행 As Integer = 슬롯첫행(slot)
            If 첫행 + 4 - 1 >= s.RowCount Then Return

            '' ── 1단계: 6~10열의 교사 목록 수집 ──
            Dim teachers As New List(Of String)
            ' Teacher names are read only from the slot's first row, across five columns, so at
            ' most five names come from this source.
            For col As Integer = 6 To 10
                Dim 이름 As String = If(s.Cells(첫행, col).Value, "").ToString().Trim()
                If 이름 <> "" Then teachers.Add(이름)
            Next

            '' ── 2단계: 5열의 쉼표 구분 교사 이름 수집 ──
            '' 5열 쪽이 더 많으면 그 목록을 쓰고 6~10열에 다시 적음
            Dim 교사0열교사들 As New List(Of String)
            ' Column 5 may hold a comma list such as "A, B, C". If column 6 holds only "A", the
            ' three-name list wins and is copied back into columns 6–8. Blank pieces such as those
            ' from "A,,B" are dropped.
            Dim 순번칸값 As String = If(s.Cells(첫행, 5).Value, "").ToString()
            For Each t As String In 순번칸값.Split(","c)
                Dim tt As String = t.Trim()
                If tt <> "" Then 교사0열교사들.Add(tt)
            Next
            If 교사0열교사들.Count > teachers.Count Then
                teachers = 교사0열교사들
                ' Only the first five names are written back, because 6 + 4 is the last teacher
                ' column.
                For i As Integer = 0 To Math.Min(teachers.Count - 1, 4)
                    Try
                        s.Cells(첫행, 6 + i).Value = teachers(i)
                    Catch
                    End Try
                Next
            End If

            '' ── 3단계: 실제 교사 수 결정 ──
            Dim 과목명 As String = (If(s.Cells(첫행, 2).Value, "")).ToString().Trim()

            '' 빈 슬롯 처리
            If 과목명 = "" Then
                ' A blank subject in column 2 marks an empty slot. A count of 0 makes 학년칸채우기 loop
                ' zero times and 교사경계선긋기 skip the slot.
                _슬롯줄수(slot) = 0
                '' 빈 슬롯 → 4줄 숨기기
                For r As Integer = 0 To 3
                    Try
                        s.SetRowVisible(첫행 + r, False)
                    Catch
                    End Try
                Next
                Return
            End If

            '' 저학년 순서 정렬
            If teachers.Count > 1 Then
                Try
                    ' The key letter comes from the slot number: slot 1 gives "A-교사" and slot 3
                    ' gives "C-교사". Each teacher is ranked by the smallest grade key stored under
                    ' that key. For example, grades {3,5} rank as 3 and {1} ranks as 1, so the
                    ' second teacher moves ahead.
                    Dim 정렬키 As String = Chr(AscW("A"c) + slot - 1) & "-교사"
                    Dim 정렬임시리스트 As New List(Of Tuple(Of Integer, Integer, String))
                    For i As Integer = 0 To teachers.Count - 1
                        ' A teacher with no grade entries gets 99, so they sort after every
                        ' teacher who has one.
                        Dim 최소학년 As Integer = 99
                        If _subjHours IsNot Nothing AndAlso _subjHours.ContainsKey(정렬키) AndAlso _subjHours(정렬키) IsNot Nothing AndAlso _subjHours(정렬키).ContainsKey(teachers(i)) AndAlso _subjHours(정렬키)(teachers(i)) IsNot Nothing AndAlso _subjHours(정렬키)(teachers(i)).Count > 0 Then
                            최소학년 = _subjHours(정렬키)(teachers(i)).Keys.Min()
                        End If
                        정렬임시리스트.Add(Tuple.Create(최소학년, i, teachers(i)))
                    Next
                    정렬임시리스트.Sort(Function(x, y)
                                            ' Equal lowest grades fall back to the original list
                                            ' index, which keeps the earlier order between ties.
                                            If x.Item1 <> y.Item1 Then Return x.Item1.CompareTo(y.Item1)
                                            Return x.Item2.CompareTo(y.Item2)
                                        End Function)
                    teachers = 정렬임시리스트.Select(Function(x) x.Item3).ToList()

                    ' All five teacher columns are rewritten. Columns past the sorted list are set
                    ' to Nothing, which clears names left over from a previous, longer list.
                    For i As Integer = 0 To 4
                        Dim 교사명 As String = Nothing
                        If i < teachers.Count Then 교사명 = teachers(i)
                        s.Cells(첫행, 6 + i).Value = 교사명
                    Next
                Catch ex As Exception
                    줄로그("저학년정렬 오류(무시하고 계속): " & ex.ToString())
                End Try
            End If

            '' 교사 수 = teachers 수, 최소 1 최대 4
            Dim 실제줄수 As Integer = Math.Max(1, Math.Min(4, teachers.Count))
            ' The visible row count is clamped to 1..4. Six teachers still give 4 rows, and a slot
            ' with a subject but no teachers still gets 1 row.
            _슬롯줄수(slot) = 실제줄수

            '' ── 교사별 담당 학년 문자열 ("1,3학년") ──
            Dim 교사학년맵 As New Dictionary(Of String, String)
            Try
                Dim 슬롯키 As String = SlotName(slot - 1)

                If _subjHours.ContainsKey(슬롯키) Then
                    For Each 교사항목 As KeyValuePair(Of String, Dictionary(Of Integer, Integer)) In _subjHours(슬롯키)

                        '' hours > 0인 학년 번호 리스트
                        Dim 학년리스트 As _
                            List(Of Integer) = 교사항목.Value _
                                               .Where(Function(x) x.Value > 0) _
                                               .Select(Function(x) x.Key) _
                                               .OrderBy(Function(x) x) _
                                               .ToList()

                        If 학년리스트.Count > 0 Then
                            교사학년맵(교사항목.Key) = String.Join(",", 학년리스트) & "학년"
                        End If
                    Next

                End If
            Catch
            End Try

            '' 이전에 수행된 병합 제거
            Dim 병합열 As Integer() = New Integer() {0, 1, 2, 3, COL_BASIS, COL_TIME, COL_DIFF, COL_DESC, COL_GRAND, 81, COL_AVG}
            ' Spans anchored at the first row are removed before the row count changes. Without
            ' this, an old three-row merge would stay over rows that are about to be hidden or
            ' reused. Failures on columns that had no span are ignored.
            For idx As Integer = 0 To 병합열.Length - 1
                Dim 열 As Integer = 병합열(idx)
                Try
                    s.RemoveSpanCell(첫행, 열)
                Catch
                End Try
            Next

            '' ── 교사행 0~3 표시/숨김 + 순번칸 + 강의실 ──
            For r As Integer = 0 To 3

                Dim tRow As Integer = 첫행 + r
                ' Rows at or beyond the clamped count are hidden. Their teacher, room and sum
                ' cells are emptied so stale values don't feed later totals.
                Dim 보임 As Boolean = r < 실제줄수
                Try : s.SetRowVisible(tRow, 보임) : Catch : End Try

                If Not 보임 Then
                    '' 숨기는 행은 값 비우기
                    s.Cells(tRow, 5).Value = ""
                    s.Cells(tRow, COL_ROOM).Value = ""
                    s.Cells(tRow, COL_SUM_OTHER).Value = ""
                    s.Cells(tRow, COL_ALLOC_SUM).Value = ""
                    s.Cells(tRow, COL_AVG).Value = ""
                    Continue For
                End If

                '' ● 순번칸에 교사명
                s.Cells(tRow, 5).Value = If(r < teachers.Count, teachers(r), "")

                '' ● 2~COL_DESC열 배경색 (슬롯 교번)
                Dim 교번 As Boolean = (slot Mod 2 = 0)
                ' Slot parity picks the background for columns 2 through COL_DESC. Even slots use
                ' clrAltRow and odd slots stay white, which stripes neighbouring slots.
                For c As Integer = 2 To COL_DESC
                    s.Cells(tRow, c).BackColor = If(교번, clrAltRow, Color.White)
                Next

                ' Column 5 of each visible row is restyled and locked, so the teacher name there
                ' can only change through this method.
                s.Cells(tRow, 5).BackColor = clrSeqBg
                s.Cells(tRow, 5).ForeColor = Color.FromArgb(33, 97, 140)

                s.Cells(tRow, 5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center

                s.Cells(tRow, 5).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                s.Cells(tRow, 5).Locked = True

                '' ── 강의실 ComboBox ──
                Try
                    ' A fresh non-editable combo cell type is built for each visible row, with
                    ' items from 방목록207().
                    Dim 강의실콤보 As New FarPoint.Win.Spread.CellType.ComboBoxCellType() With {.Editable = False, .Items = 방목록207(), .MaxDrop = 20}
                    s.Cells(tRow, COL_ROOM).CellType = 강의실콤보
                    s.Cells(tRow, COL_ROOM).Locked = False
                    s.Cells(tRow, COL_ROOM).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    s.Cells(tRow, COL_ROOM).BackColor = Color.White
                    ' The room lookup key is the slot letter plus "-교사", Chr(2), and the teacher
                    ' name, for example "B-교사" + Chr(2) + name for slot 2. A missing key shows an
                    ' empty room.
                    Dim 슬롯키_강의실 As String = Chr(AscW("A"c) + slot - 1) & "-교사"
                    Dim 교사키_강의실 As String = 슬롯키_강의실 & ChrW(2) & (If(r < teachers.Count, teachers(r), ""))
                    s.Cells(tRow, COL_ROOM).Value = If(_방배정.ContainsKey(교사키_강의실), _방배정(교사키_강의실), "")
                Catch
                End Try

            Next

            '' ── 공통 열을 교사 수만큼 세로 병합 ──
            If 실제줄수 > 1 Then
                ' The shared columns are merged down over exactly the visible teacher rows,
                ' starting at the first row. A one-teacher slot gets no span.
                For Each 열 As Integer In 병합열
                    Try
                        s.AddSpanCell(첫행, 열, 실제줄수, 1)
                    Catch
                    End Try
                Next
            End If

        End Sub

        ''' <summary>
        ''' Applies an edited grade/class cell: row is a teacher row, g the grade and b the class
        ''' number. The value goes into _banHours, and the rounded class average goes into
        ''' _subjHours. Unless 재계산 is False, the whole sheet is then rebuilt from those
        ''' dictionaries.
        ''' </summary>
        Private Sub 반칸고침(s As FarPoint.Win.Spread.SheetView, row As Integer, g As Integer, b As Integer, Optional 재계산 As Boolean = True)

            Try
                '' ── 슬롯/교사 식별 ──
                Dim 슬롯 As Integer = 행슬롯(row)
                ' 행슬롯 maps the row to its slot. Values below 1 mean the row belongs to no slot,
                ' and rows without a teacher name in column 5 are ignored too.
                If 슬롯 < 1 Then Exit Sub
                Dim 슬롯키 As String = SlotName(슬롯 - 1)
                Dim 현재교사 As String = If(s.Cells(row, 5).Value, "").ToString().Trim()
                If 현재교사 = "" Then Exit Sub

                '' ── 클릭한 칸 값 읽기 ──
                Dim 클릭값 As Integer = 0
                ' Text that doesn't parse leaves 0, and negative input is raised to 0, so stored
                ' hours are never negative.
                Integer.TryParse((If(s.Cells(row, 학년반열(g, b)).Text, "")).Trim(), 클릭값)
                If 클릭값 < 0 Then 클릭값 = 0

                '' ── _banHours 준비 ──
                If Not _banHours.ContainsKey(슬롯키) Then _
                    _banHours(슬롯키) = New Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, Integer)))
                If Not _banHours(슬롯키).ContainsKey(현재교사) Then _
                    _banHours(슬롯키)(현재교사) = New Dictionary(Of Integer, Dictionary(Of Integer, Integer))
                ' The nested dictionaries are created on demand for slot, then teacher, then
                ' grade, so the index writes below can't fail on a missing key.
                If Not _banHours(슬롯키)(현재교사).ContainsKey(g) Then _
                    _banHours(슬롯키)(현재교사)(g) = New Dictionary(Of Integer, Integer)

                '' ── 반별 값 저장 ──
                '' 반 수는 학년별 학급 수 기준 (최대 8)
                '' 클릭한 칸은 반영하고, 캐시에 없는 칸은 시트에서 읽기
                Dim 반수 As Integer = 1
                ' The class count for the grade comes from _classMapCache, defaulting to 1 and
                ' capped at 8. It matches the eight class columns per grade used by 학년칸채우기.
                If _classMapCache IsNot Nothing Then
                    If _classMapCache.ContainsKey(g) Then 반수 = Math.Max(1, _classMapCache(g))
                End If
                반수 = Math.Min(반수, 8)
                ' Only the edited class is always overwritten. Other classes are read from the
                ' sheet only when the cache has no value yet, so once stored, a class value wins
                ' over the cell text.
                For k As Integer = 1 To 반수
                    If k = b Then
                        _banHours(슬롯키)(현재교사)(g)(k) = 클릭값
                    ElseIf Not _banHours(슬롯키)(현재교사)(g).ContainsKey(k) Then
                        Dim 읽은값 As Integer = 0
                        Integer.TryParse((If(s.Cells(row, 학년반열(g, k)).Text, "")).Trim(), 읽은값)
                        _banHours(슬롯키)(현재교사)(g)(k) = Math.Max(0, 읽은값)
                    End If
                Next

                '' ── 반별 합계 → 평균을 _subjHours에 반영 ──
                Dim 합계 As Integer = 0
                ' After the loop above, every class from 1 to 반수 has an entry, so the sum adds one
                ' stored value per class.
                For i As Integer = 1 To 반수
                    Dim 반소진 As Integer = 클릭값
                    If _banHours(슬롯키)(현재교사)(g).ContainsKey(i) Then 반소진 = _banHours(슬롯키)(현재교사)(g)(i)
                    합계 += 반소진
                Next

                If Not _subjHours.ContainsKey(슬롯키) Then _
                    _subjHours(슬롯키) = New Dictionary(Of String, Dictionary(Of Integer, Integer))
                If Not _subjHours(슬롯키).ContainsKey(현재교사) Then _
                    _subjHours(슬롯키)(현재교사) = New Dictionary(Of Integer, Integer)
                ' "/" here is floating division and CInt rounds half to even. Classes 2,3,3 give
                ' 8/3 ≈ 2.67, stored as 3. Classes 3,2 give 2.5, stored as 2.
                _subjHours(슬롯키)(현재교사)(g) = CInt(합계 / 반수)

                ' With 재계산 False only the dictionaries change, and the sheet shows the new value
                ' only after a later rebuild.
                If Not 재계산 Then Exit Sub

                ' ── 전체 슬롯 재계산 ──
                _suppressGrid = True
                모든슬롯줄맞추기()
                ' The rebuild and RecalcTeacherTime run while _suppressGrid is True, and the flag
                ' is lowered before the status and result panels are refreshed.
                RecalcTeacherTime(s, 슬롯첫행(슬롯))
                _suppressGrid = False
                UpdateBalanceStatus(s)
                UpdateResultPanel()
                Try : 아래요약채우기() : Catch : End Try

            Catch
                ' Any failure clears _suppressGrid so the grid isn't left suppressed, and the
                ' error itself is dropped.
                _suppressGrid = False
            End Try
        End Sub

        ' ═══════════════════════════════════════════
        '  행높이 조정
        '  교사행 높이: 34px
        ' ═══════════════════════════════════════════
        Private Sub 줄높이맞추기()
            ' Rows 0 and 1 are never resized. Hidden rows keep their height, and only visible rows
            ' not already at 34 are written.
            Try
                Dim s As FarPoint.Win.Spread.SheetView = fpTeacher.ActiveSheet
                If s Is Nothing Then Return

                For r As Integer = 2 To s.RowCount - 1
                    If Not s.GetRowVisible(r) Then Continue For
                    If s.Rows(r).Height = 34 Then Continue For
                    s.Rows(r).Height = 34
                Next
            Catch
            End Try
        End Sub

        '' 합계 줄의 행 위치

        ' ═══════════════════════════════════════════
        '  모든 슬롯 줄맞추기 + 강의실 경고 갱신
        ' ═══════════════════════════════════════════
        Private Sub 모든슬롯줄맞추기()
            모든슬롯줄맞추기핵심()
            방경고칠()
        End Sub

        ''' <summary>
        ''' The order is fixed: per-slot layout fills _슬롯줄수 and the teacher names, the grade cells
        ''' read both, the sum row runs after the grade cells, borders need the final spans and
        ''' visibility, and the repaint comes last.
        ''' </summary>
        Private Sub 모든슬롯줄맞추기핵심()
            Try
                Dim s As FarPoint.Win.Spread.SheetView = fpTeacher.ActiveSheet
                If s Is Nothing Then Return

                '' 1단계: 슬롯별 줄수 정리
                For slot As Integer = 1 To SLOT_COUNT
                    슬롯줄맞추기(s, slot)
                Next

                '' 2단계: 학년칸 채우기 후 합계 줄 채우기
                Try : 학년칸채우기(s) : Catch : End Try

                ' Each fill step has its own Try, so a failure in one still lets the borders and
                ' repaint run.
                Try : 합줄채우기(s) : Catch : End Try

                '' 3단계: 교사 경계선 긋기
                교사경계선긋기(s)

                '' 4단계: 다시 그리기
                Try
                    ' Invalidate marks the control dirty and Update forces the paint right away
                    ' instead of waiting for the message loop.
                    fpTeacher.Invalidate()
                    fpTeacher.Update()
                Catch
                End Try
            Catch ex12 As Exception
                줄로그("모든슬롯줄맞추기 오류: " & ex12.ToString())
            End Try
        End Sub

        ' ═══════════════════════════════════════════
        '  교사행 테두리 및 슬롯 경계선 긋기
        ' ═══════════════════════════════════════════
        Private Sub 교사경계선긋기(s As FarPoint.Win.Spread.SheetView)

            ' Heights are reset and every border is cleared on each call before the new lines are
            ' drawn, so lines from an earlier layout with more rows don't linger.
            If s Is Nothing Then Return

            '' ── 보이는 행 높이 기본값(34) 복구 ──
            For r As Integer = 2 To s.RowCount - 1
                Try
                    If s.GetRowVisible(r) Then
                        s.Rows(r).Height = 34
                    End If
                Catch
                End Try
            Next

            '' ── 모든 칸의 아래 테두리 초기화 ──
            For r As Integer = 2 To s.RowCount - 1
                ' Every cell from row 2 down is visited, so this pass costs rows × columns calls
                ' to 면얹기.
                For c As Integer = 0 To s.ColumnCount - 1
                    면얹기(s, r, c, Nothing, Nothing, Nothing, FarPoint.Win.ComplexBorderSide.Empty)
                Next
            Next

            '' ── 슬롯 경계선 긋기 ──
            For slot As Integer = 1 To SLOT_COUNT
                ' Slots with a cached count of 0 draw no line because they are empty or hidden.
                Dim 실제줄수 As Integer = _슬롯줄수(slot)
                If 실제줄수 < 1 Then Continue For

                '' 슬롯의 마지막 행 인덱스
                Dim 마지막행 As Integer = 슬롯첫행(slot) + 실제줄수 - 1
                ' The last row is the first row plus the count minus 1. A slot starting at row 10
                ' with three teachers ends at row 12.
                If 마지막행 >= s.RowCount Then Continue For

                '' 병합된 칸은 병합 시작 행에 선을 그림
                For c As Integer = 0 To s.ColumnCount - 1
                    ' For a merged column, the line is drawn on the span's anchor row instead. In
                    ' the example above, the span covering rows 10–12 is handled at row 10.
                    Dim 그릴행 As Integer = 마지막행
                    Try
                        Dim 병합범위 As FarPoint.Win.Spread.Model.CellRange = s.GetSpanCell(마지막행, c)
                        If 병합범위 IsNot Nothing Then
                            그릴행 = 병합범위.Row
                        End If
                    Catch
                    End Try

                    면얹기(s, 그릴행, c,
                            If(학년시작열인가(c),
                               New FarPoint.Win.ComplexBorderSide(clr구분선, 2), Nothing),
                            Nothing, Nothing,
                            New FarPoint.Win.ComplexBorderSide(clr구분선, 2))
                Next

            Next

            '' ── 합계 줄 테두리 ──
            If _합줄자리 >= 0 AndAlso _합줄자리 < s.RowCount Then
                ' The row stored in _합줄자리 is drawn only when it lies inside the sheet. It is made
                ' 40 pixels tall and gets an extra clr연구분선 line on the second side argument.
                Try
                    s.Rows(_합줄자리).Height = 40
                Catch
                End Try

                For c As Integer = 0 To s.ColumnCount - 1
                    면얹기(s, _합줄자리, c,
                               If(학년시작열인가(c),
                                  New FarPoint.Win.ComplexBorderSide(clr구분선, 2), Nothing),
                               New FarPoint.Win.ComplexBorderSide(clr연구분선, 2),
                               Nothing,
                               New FarPoint.Win.ComplexBorderSide(clr구분선, 2))
                Next
            End If

        End Sub

        ' ═══════════════════════════════════════════
        '  학년칸 채우기 (값 + 배경색 + locked)
        '  _subjHours / _banHours 캐시 기반으로 각 학년·반 칸에 시간 표시
        ' ═══════════════════════════════════════════
        Private Sub 학년칸채우기(s As FarPoint.Win.Spread.SheetView)

            ' Fills every visible teacher row's grade/class cells, the per-grade summaries, the
            ' grade list, the row total, and each slot's total and difference against its target.
            If s Is Nothing Then Return
            '' _classMapCache 미존재 시 학급수맵 초기화
            If _classMapCache Is Nothing Then
                ' The class map is loaded lazily. If loading fails it stays Nothing, and every
                ' grade is then treated as having one class.
                Try : _classMapCache = JeondamHoursCalc.학급수맵() : Catch : End Try
            End If

            ' ── 글꼴 미리 생성 ──
            Dim 이탤릭 As New Font("맑은 고딕", 10, FontStyle.Italic)
            ' The two fonts are created once and shared by the cells written in this pass.
            Dim 굵음 As New Font("맑은 고딕", 10, FontStyle.Bold)

            For slot As Integer = 1 To SLOT_COUNT
                Dim 첫행 As Integer = 슬롯첫행(slot)
                Dim 슬롯키 As String = SlotName(slot - 1)

                Dim 슬롯시간합계 As Integer = 0

                Dim 과목맵 As _
                    Dictionary(Of String, Dictionary(Of Integer, Integer)) = If(_subjHours.ContainsKey(슬롯키), _subjHours(슬롯키), Nothing)

                '' 실제줄수 0이면 빈 슬롯
                For 줄 As Integer = 0 To _슬롯줄수(slot) - 1
                    Dim 행 As Integer = 첫행 + 줄
                    Dim 선생님명 As String = If(s.Cells(행, 5).Value, "").ToString().Trim()

                    Dim 행시간합계 As Integer = 0

                    For 학년 As Integer = 1 To 6
                        ' The class count per grade is clamped to 1..8, the same rule 반칸고침 uses,
                        ' so both agree on which columns are live.
                        Dim 반수 As Integer = 1
                        If _classMapCache IsNot Nothing Then
                            If _classMapCache.ContainsKey(학년) Then 반수 = Math.Max(1, _classMapCache(학년))
                        End If
                        반수 = Math.Min(반수, 8)
                        Dim hours As Integer = 0
                        ' The grade-level hours from _subjHours are the default value for every
                        ' class of that grade.
                        If 과목맵 IsNot Nothing AndAlso 선생님명 <> "" AndAlso 과목맵.ContainsKey(선생님명) AndAlso 과목맵(선생님명).ContainsKey(학년) Then
                            hours = 과목맵(선생님명)(학년)
                        End If
                        '' 반별 시간이 있으면 그 값을 우선 사용
                        Dim 교사별_반소진 As Dictionary(Of Integer, Integer) = Nothing
                        If _banHours.ContainsKey(슬롯키) AndAlso 선생님명 <> "" AndAlso _banHours(슬롯키).ContainsKey(선생님명) AndAlso _banHours(슬롯키)(선생님명).ContainsKey(학년) Then
                            교사별_반소진 = _banHours(슬롯키)(선생님명)(학년)
                        End If
                        Dim 반별시간목록 As New List(Of Integer)
                        For c As Integer = 1 To 8
                            Dim 열위치 As Integer = 학년반열(학년, c)
                            ' Class columns past the grade's class count are emptied and hidden
                            ' for the whole sheet, not only for this row.
                            If c > 반수 Then
                                '' 학급 수를 넘는 반 칸은 비우고 열 숨기기
                                s.Cells(행, 열위치).Value = ""
                                Try : s.Columns(열위치).Visible = False : Catch : End Try
                                Continue For
                            End If

                            ' A stored per-class value from _banHours replaces the grade default
                            ' for that class only.
                            Dim 이슬롯해당 As Boolean = (교사별_반소진 IsNot Nothing AndAlso 교사별_반소진.ContainsKey(c))
                            Dim 반소진 As Integer = hours
                            If 이슬롯해당 Then 반소진 = 교사별_반소진(c)
                            '' ✅ 값 표시
                            s.Cells(행, 열위치).Value = If(반소진 > 0, 반소진.ToString(), "")
                            s.Cells(행, 열위치).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                            s.Cells(행, 열위치).Font = 굵음
                            반별시간목록.Add(반소진)

                            '' 담당 학년이면 편집 가능, 아니면 회색으로 잠금
                            Dim 담당 As Boolean = 과목맵 IsNot Nothing AndAlso 선생님명 <> "" AndAlso 과목맵.ContainsKey(선생님명) AndAlso 과목맵(선생님명).ContainsKey(학년)
                            s.Cells(행, 열위치).BackColor = If(담당, Color.FromArgb(255, 253, 235), Color.FromArgb(228, 231, 235))
                            s.Cells(행, 열위치).ForeColor = If(담당, Color.Black, Color.FromArgb(150, 156, 164))
                            s.Cells(행, 열위치).Locked = Not 담당
                            If 학년시작열인가(열위치) Then 면얹기(s, 행, 열위치, New FarPoint.Win.ComplexBorderSide(clr구분선, 2), Nothing, Nothing, Nothing)
                        Next

                        '' ── 학년 요약칸: 평균 (합계) ──
                        Dim 요약열 As Integer = 학년요약열(학년)
                        ' When per-class values differ, the summary shows an average to one
                        ' decimal in italics. For 2,2,3 that is 7/3 → "2.3 (7)". For 2,2,2 it
                        ' shows "2 (6)" in bold.
                        Dim 학년합 As Integer = 반별시간목록.Sum()
                        행시간합계 += 학년합

                        If 학년합 = 0 Then
                            s.Cells(행, 요약열).Value = ""
                        Else
                            Dim 반별다름 As Boolean = 반별시간목록.Distinct().Count() > 1
                            Dim 평균 As Double = 학년합 / Math.Max(1, 반별시간목록.Count)
                            s.Cells(행, 요약열).Value = $"{If(반별다름, 평균.ToString("0.#"), CInt(평균).ToString())} ({학년합})"
                            s.Cells(행, 요약열).Font = If(반별다름, 이탤릭, 굵음)
                            s.Cells(행, 요약열).ForeColor = If(반별다름, Color.FromArgb(120, 130, 140), Color.FromArgb(33, 97, 140))
                        End If
                        s.Cells(행, 요약열).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                        s.Cells(행, 요약열).Locked = True
                    Next

                    ' ── 담당 학년 표시 ──
                    Dim 담당학년 As New List(Of Integer)
                    For 학년 As Integer = 1 To 6
                        If 과목맵 IsNot Nothing AndAlso 선생님명 <> "" AndAlso 과목맵.ContainsKey(선생님명) AndAlso 과목맵(선생님명).ContainsKey(학년) AndAlso 과목맵(선생님명)(학년) > 0 Then
                            담당학년.Add(학년)
                        End If
                    Next

                    ' Lists grades with positive hours, for example "1,3학년", or leaves the cell
                    ' blank.
                    s.Cells(행, COL_GRADESEL).Value = If(담당학년.Count > 0, String.Join(",", 담당학년) & "학년", "")

                    s.Cells(행, COL_GRADESEL).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    s.Cells(행, COL_GRADESEL).Font = New Font("맑은 고딕", 10, FontStyle.Bold)

                    s.Cells(행, COL_GRADESEL).ForeColor = Color.FromArgb(33, 97, 140)

                    s.Cells(행, COL_GRADESEL).Locked = True
                    ' The row total adds the grade sums across all six grades. 타열() only gets its
                    ' font set here.
                    s.Cells(행, 현열()).Value = If(행시간합계 > 0, 행시간합계.ToString(), "")

                    s.Cells(행, 현열()).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center

                    s.Cells(행, 현열()).Font = New Font(굵음, FontStyle.Bold)
                    s.Cells(행, 현열()).ForeColor = Color.FromArgb(20, 60, 120)
                    s.Cells(행, 현열()).Locked = True

                    s.Cells(행, 타열()).Font = 굵음

                    슬롯시간합계 += 행시간합계

                Next

                '' ── 슬롯 합계와 기준 시간 비교 ──
                If _슬롯줄수(slot) > 0 Then
                    ' Slot totals are written on the first row, where the merged COL_TIME and
                    ' COL_GRAND spans are anchored. JeondamRule.판정색 picks the total's color from
                    ' the total.
                    s.Cells(첫행, COL_TIME).Value = If(슬롯시간합계 > 0, CStr(슬롯시간합계) & "시간", "")

                    s.Cells(첫행, COL_GRAND).Value = If(슬롯시간합계 > 0, CStr(슬롯시간합계) & "시간", "")

                    s.Cells(첫행, COL_GRAND).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    s.Cells(첫행, COL_GRAND).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                    s.Cells(첫행, COL_GRAND).Font = 굵음
                    s.Cells(첫행, COL_GRAND).BackColor = clrSeqBg
                    s.Cells(첫행, COL_GRAND).ForeColor = JeondamRule.판정색(슬롯시간합계)
                    Try : s.Cells(첫행, COL_GRAND).Font = New Font(굵음, FontStyle.Bold) : Catch : End Try
                    s.Cells(첫행, COL_GRAND).Locked = True

                    '' 기준 시간(3열)과의 차이
                    Dim 기준시간 As Integer = 20
                    ' Column 3 text like "18시간" has the suffix stripped; an empty cell or text
                    ' that doesn't parse falls back to 20.
                    If Not Integer.TryParse(If(s.Cells(첫행, 3).Text, "").Replace("시간", "").Trim(), 기준시간) Then 기준시간 = 20
                    ' The difference is measured against the target in column 3. A total of 22
                    ' against 20 shows "+2", 18 shows "-2", and exactly 20 shows "딱맞음". Each case
                    ' gets its own color.
                    Dim 차이 As Integer = 슬롯시간합계 - 기준시간
                    s.Cells(첫행, COL_DIFF).Value = If(차이 = 0, "딱맞음", If(차이 > 0, "+" & CStr(차이), 차이.ToString()))

                    s.Cells(첫행, COL_DIFF).ForeColor = If(차이 = 0, Color.FromArgb(21, 115, 71), If(차이 > 0, Color.FromArgb(192, 57, 43), Color.FromArgb(47, 111, 180)))
                End If

            Next

        End Sub

    End Class

End Namespace

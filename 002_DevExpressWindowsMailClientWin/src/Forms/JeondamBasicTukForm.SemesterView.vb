Imports System.IO
Imports FarPoint.Win.Spread
Imports Microsoft.Win32
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Namespace Forms
    Partial Public Class JeondamBasicTukForm
        Inherits EduXtraForm

        ' 학기별 숨은 칸

        ' 접어둔 2학기 — 레지스트리로 기억한다

        ' ── 학기 요약 캐시: 선생님별 (1학기, 2학기) 요약 ──
        ' 학기로 덮기 전 미니표 줄의 원본 값들(줄 번호 → 51칸)

        Private Sub 덮기로그(ByVal msg As String)
            ' Logging runs only when the EASYEDU_088SEMPROBE environment variable is exactly "1".
            ' Otherwise every call returns at once.
            If Environment.GetEnvironmentVariable("EASYEDU_088SEMPROBE") <> "1" Then Return
            ' Each message is appended with a time-of-day stamp to semprobe_deep.log beside the
            ' executable. File errors are swallowed so logging never breaks the caller.
            Try : File.AppendAllText(Path.Combine(Application.StartupPath, "semprobe_deep.log"), DateTime.Now.ToString("HH:mm:ss.fff ") & msg & vbCrLf) : Catch : End Try
        End Sub
        ''' <summary>
        ''' Overlays the current teacher's mini-table rows with the selected semester's lines, after
        ''' first undoing the previous overlay kept in _미니표원본. Each saved array holds 51 texts:
        ''' index 0 is column 2, 1 is column 3, 2 is LC_SUM, and 3–50 are the 6 grades × 8 class
        ''' columns in 반열 order, so the save and restore loops must walk the same order.
        ''' </summary>
        Private Sub 미니표학기덮기()
            Try
                덮기로그("덮기 진입 hakki=" & hakki & " curIdx=" & CStr(curIdx))
                Dim sp As SheetView = fpList.ActiveSheet : If sp Is Nothing Then Return
                ' 1) 지금 묶음을 원본 그대로 복원 (줄 수가 달라졌어도 안전)
                For Each kv In _미니표원본
                    ' Saved rows that no longer exist after the sheet shrank are skipped instead
                    ' of written.
                    Dim r = kv.Key : If r >= sp.RowCount Then Continue For
                    sp.Cells(r, 2).Text = kv.Value(0) : sp.Cells(r, 3).Text = kv.Value(1)
                    sp.Cells(r, LC_SUM).Text = kv.Value(2)
                    Dim i = 3
                    For d = 1 To 6
                        For yi = 1 To 8 : sp.Cells(r, 반열(d, yi)).Text = kv.Value(i) : i += 1 : Next
                    Next
                Next
                If _미니표원본.Count > 0 Then
                    Try
                        ' The teacher total is rebuilt from the restored LC_SUM cells and written
                        ' on the lowest saved row. It shows only when the block has more than one
                        ' row and the sum is above zero.
                        Dim firstR = _미니표원본.Keys.Min()
                        Dim orig = 0
                        ' Val reads the leading number, so "12시간" adds 12. A Nothing text counts
                        ' as "0".
                        For Each kv In _미니표원본 : orig += CInt(Val(If(sp.Cells(kv.Key, LC_SUM).Text, "0"))) : Next
                        sp.Cells(firstR, LC_GRAND).Text = If(orig > 0 AndAlso _미니표원본.Count > 1, orig & "시간", "")
                    Catch
                    End Try
                End If
                ' Clearing here means any early return below leaves the table restored and not
                ' overlaid.
                _미니표원본.Clear()
                ' 2) 지금 과목의 해당 학기 줄들로 덮기(뒷줄은 비움, 더 많으면 첫 줄+외N과목)
                If curIdx < 0 OrElse curIdx >= teachers.Count Then 덮기로그("빠짐: curIdx") : Return
                Dim id As String = (teachers(curIdx).Id & "").Trim()
                ' When both semesters summarise the same, no overlay is made and the restored
                ' values stay.
                If 학기배당요약(id, "1학기") = 학기배당요약(id, "2학기") Then 덮기로그("빠짐: 두 학기 같음") : Return
                Dim 줄들 = 학기정본줄들(id, hakki) : 덮기로그("줄들=" & 줄들.Count & If(줄들.Count > 0, " 첫과목=" & 줄들(0).Item1, ""))
                ' The block is the run of consecutive rows that share the teacher's Id, starting
                ' at 교사첫줄. One teacher's rows must sit next to each other for this count to be
                ' right.
                Dim first = 교사첫줄(curIdx) : Dim 묶음 = 0
                For r = first To teachers.Count - 1
                    If teachers(r).Id <> id Then Exit For
                    묶음 += 1
                Next
                For i = 0 To 묶음 - 1
                    Dim row = first + i
                    ' Each row's originals are saved before it is overwritten, so the next call
                    ' can put them back.
                    Dim orig() As String = New String(50) {}
                    orig(0) = sp.Cells(row, 2).Text & "" : orig(1) = sp.Cells(row, 3).Text & ""
                    orig(2) = sp.Cells(row, LC_SUM).Text & ""
                    Dim k = 3
                    For d = 1 To 6
                        For yi = 1 To 8 : orig(k) = sp.Cells(row, 반열(d, yi)).Text & "" : k += 1 : Next
                    Next
                    _미니표원본(row) = orig
                    If i < 줄들.Count Then
                        Dim w = 줄들(i)
                        sp.Cells(row, 2).Text = w.Item1 & If(줄들.Count > 묶음 AndAlso i = 묶음 - 1, " 외 " & (줄들.Count - 묶음) & "과목", "")
                        sp.Cells(row, 3).Text = w.Item2
                        For d = 1 To 6
                            ' Grades missing from _반목록 have no classes, so all their cells are
                            ' blanked.
                            Dim classCount = If(_반목록.ContainsKey(d), _반목록(d).Count, 0)
                            For yi = 1 To 8
                                Dim v As String = ""
                                If yi <= classCount Then
                                    ' Item3 keeps 15 slots per grade while the sheet shows at most
                                    ' 8. Grade 2 class 3 therefore reads slot (2−1)×15+(3−1)=17.
                                    Dim u As Integer = (d - 1) * 15 + (yi - 1)
                                    v = w.Item3(u)
                                End If
                                sp.Cells(row, 반열(d, yi)).Text = v
                            Next
                        Next
                        sp.Cells(row, LC_SUM).Text = w.Item4 & "시간"
                    Else
                        ' Block rows beyond the number of semester lines are emptied so they don't
                        ' keep the other semester's values.
                        sp.Cells(row, 2).Text = "" : sp.Cells(row, 3).Text = ""
                        For d = 1 To 6
                            For yi = 1 To 8 : sp.Cells(row, 반열(d, yi)).Text = "" : Next
                        Next
                        sp.Cells(row, LC_SUM).Text = ""
                    End If
                Next
                Try
                    Dim s = 0
                    ' The block total is recomputed from the new LC_SUM texts. For example, "3시간"
                    ' and "2시간" give "5시간" on the first row.
                    For i = 0 To 묶음 - 1 : s += CInt(Val(If(sp.Cells(first + i, LC_SUM).Text, "0"))) : Next
                    sp.Cells(first, LC_GRAND).Text = If(s > 0 AndAlso 묶음 > 1, s & "시간", "")
                Catch
                End Try
                덮기로그("덮기 끝")
            Catch ex As Exception
                덮기로그("덮기 EX " & ex.Message)
            End Try
        End Sub
        ''' <summary>
        ''' Computes the teacher's two semester summaries once per Id and caches them in _학기요약캐시. It
        ''' then rewrites the captions and the mini-table overlay.
        ''' </summary>
        Private Sub 학기요약갱신()
            Try
                If curIdx < 0 OrElse curIdx >= teachers.Count Then Return
                Dim id As String = (teachers(curIdx).Id & "").Trim()
                Dim p As Tuple(Of String, String) = Nothing
                If Not _학기요약캐시.TryGetValue(id, p) Then
                    p = Tuple.Create(학기배당요약(id, "1학기"), 학기배당요약(id, "2학기"))
                    _학기요약캐시(id) = p
                End If
                _sem1요약 = p.Item1 : _sem2요약 = p.Item2
                학기캡션쓰기()
                미니표학기덮기()
            Catch
            End Try
        End Sub
        Private Sub 학기캡션쓰기()
            Try
                ' Each caption marks the grid held in _activeGrid as the one being edited, and
                ' appends that semester's summary when the summary is not empty.
                lblSem1.Text = "1학기" & If(_activeGrid Is fpGrid, "  ◀ 지금 편집", "") & If(_sem1요약 <> "", "   —   " & _sem1요약, "")
                lblSem2.Text = "2학기" & If(_activeGrid Is fpGrid2, "  ◀ 지금 편집", "") & If(_sem2요약 <> "", "   —   " & _sem2요약, "")
                ' 눈에 잘 띄는 학기 배지 — 지금 편집 중인 학기
                Dim ha As String = If(_activeGrid Is fpGrid2, "2학기", "1학기")
                ' Any active grid other than fpGrid2 counts as 1학기. The badge is orange for 2학기
                ' and blue otherwise.
                lblHakkiNow.Text = "지금 편집  " & ha
                lblHakkiNow.BackColor = If(ha = "2학기", Color.FromArgb(214, 96, 24), Color.FromArgb(31, 110, 165))
                lblTitle.Text = "전담 기본시간표 작성 (" & ha & ")"
                연도칸자리()
            Catch
            End Try
        End Sub
        Private Sub Sem2접기토글()
            ' Only flips the checkbox. Setting Checked to a new value raises its CheckedChanged
            ' event, and any folding is left to that event's handlers.
            Try : chkShowSem2.Checked = Not chkShowSem2.Checked : Catch : End Try
        End Sub
        Private Sub 학기보임바뀜(ByVal sender As Object, ByVal e As EventArgs)
            ' _학기보임갱신중 is set while this code re-checks a box itself, so a nested call caused by
            ' that change returns at once.
            If _학기보임갱신중 Then Return
            ' 둘 다 끄면 막는다 — 보이는 학기가 0이면 편집·배당이 막힌다.
            If Not chkShowSem1.Checked AndAlso Not chkShowSem2.Checked Then
                _학기보임갱신중 = True
                ' At least one semester stays visible. Unchecking 1학기 while 2학기 is already off
                ' turns 2학기 back on, and the reverse also holds.
                If sender Is chkShowSem1 Then chkShowSem2.Checked = True Else chkShowSem1.Checked = True
                _학기보임갱신중 = False
            End If
            ' The fold flag follows the 2학기 box only.
            _sem2접힘 = Not chkShowSem2.Checked
            ' 숨긴 쪽이 활성 학기면 보이는 쪽으로 자동 전환 — 편집은 보이는 표에서만
            Try
                ' When the active semester is hidden, editing moves to the grid that is still
                ' shown.
                If Not chkShowSem1.Checked AndAlso _activeGrid Is fpGrid Then 활성학기바꿈(fpGrid2)
                If Not chkShowSem2.Checked AndAlso _activeGrid Is fpGrid2 Then 활성학기바꿈(fpGrid)
            Catch
            End Try
            ' 학기별 표시 여부 기억
            Try
                ' Each box is saved under HKCU as "1" when hidden and "0" when shown. Registry
                ' failures are ignored.
                Using k As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\EasyEdu2026\전담기본")
                    k.SetValue("Sem1Hidden", If(chkShowSem1.Checked, "0", "1"))
                    k.SetValue("Sem2Folded", If(chkShowSem2.Checked, "0", "1"))
                End Using
            Catch
            End Try
            Grid레이아웃()
        End Sub
        Private Sub Sem2접힘반영()
            Try
                ' A folded 2학기 grid is hidden, its caption becomes "▸ 2학기", and editing moves back
                ' to fpGrid.
                fpGrid2.Visible = Not _sem2접힘
                If _sem2접힘 Then
                    lblSem2.Text = "▸ 2학기"
                    If _activeGrid Is fpGrid2 Then 활성학기바꿈(fpGrid)
                Else
                    lblSem2.Text = "2학기" & If(_activeGrid Is fpGrid2, "  ◀ 지금 편집", "")
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Builds one side-list entry per teacher block and records each block's first teacher row
        ''' in _sideMap, so list index si maps to row _sideMap(si). _sideUpdating is held during the
        ''' rebuild so selection events are ignored.
        ''' </summary>
        Private Sub 사이드목록채우기()
            Try
                _sideUpdating = True
                lstTeachers.Items.Clear() : _sideMap.Clear()
                Dim i = 0
                ' Blocks are runs of consecutive rows with the same Id. i then jumps to j, the
                ' first row of the next block.
                While i < teachers.Count
                    Dim id = teachers(i).Id
                    Dim s As New List(Of String)
                    Dim j = i
                    While j < teachers.Count AndAlso teachers(j).Id = id
                        Dim sj As String = (teachers(j).Subject & "").Trim()
                        ' Subject falls back to Subjects, and repeated names are dropped.
                        If sj = "" Then sj = (teachers(j).Subjects & "").Trim()
                        If sj <> "" AndAlso Not s.Contains(sj) Then s.Add(sj)
                        j += 1
                    End While

                    ' 학기별 과목과 총 시간
                    Dim 총시간 = 0
                    Try
                        Dim 안내 As New List(Of String)
                        Dim 본 As New HashSet(Of String)
                        For Each hk In {"1학기", "2학기"}
                            For Each w In 학기정본줄들(id, hk)
                                If w.Item1 = "" Then Continue For
                                Dim final As String = (w.Item2 & "").Replace(" ", "")
                                ' Spaces are removed and "학년," becomes ",", so "3학년, 4학년" shows as
                                ' "3,4학년".
                                If final.Contains(",") Then final = final.Replace("학년,", ",")
                                Dim lbl As String = w.Item1 & If(final <> "", "(" & final & ")", "")
                                If Not 안내.Contains(lbl) Then 안내.Add(lbl)
                                ' Hours count once per label and hour value across both semesters.
                                ' 2 hours in both semesters gives 2, while 2 and 3 give 5.
                                Dim key As String = lbl & "|" & w.Item4
                                If Not 본.Contains(key) Then 본.Add(key) : 총시간 += w.Item4
                            Next
                        Next
                        ' When semester lines exist, they replace the subject list gathered from
                        ' the rows.
                        If 안내.Count > 0 Then s = 안내
                    Catch
                    End Try

                    Dim title As String = JeondamGridStyle.표시아이디(teachers(i).Name) _
                                          & If(총시간 > 0, " (" & 총시간 & "시간)", "")
                    ' The fields id, title and subjects are joined with ChrW(2), and 사이드줄그리기
                    ' splits them apart again.
                    lstTeachers.Items.Add(id & ChrW(2) & title & ChrW(2) & String.Join(", ", s))
                    _sideMap.Add(i)
                    i = j
                End While
            Catch
            Finally
                _sideUpdating = False
            End Try
        End Sub

        ''' <summary>
        ''' Owner-draws one side-list entry: the background and a left bar depend on the selection
        ''' state, then a separator line, the bold title and a smaller subject line below it.
        ''' </summary>
        Private Sub 사이드줄그리기(ByVal sender As Object, ByVal e As DrawItemEventArgs)
            Try
                If e.Index < 0 OrElse e.Index >= lstTeachers.Items.Count Then Return
                Dim parts() As String = CStr(lstTeachers.Items(e.Index)).Split(ChrW(2))
                Dim sel As Boolean = (e.State And DrawItemState.Selected) = DrawItemState.Selected
                Dim g As Graphics = e.Graphics
                g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
                ' 배경
                Using br As New SolidBrush(If(sel, Color.FromArgb(46, 79, 133), Color.FromArgb(30, 58, 102)))
                    g.FillRectangle(br, e.Bounds)
                End Using
                ' 선택 표시 막대
                If sel Then
                    Using br As New SolidBrush(Color.FromArgb(94, 161, 230))
                        g.FillRectangle(br, New Rectangle(e.Bounds.X, e.Bounds.Y + 2, 4, e.Bounds.Height - 4))
                    End Using
                End If
                ' 아래 구분선
                Using pn As New Pen(Color.FromArgb(44, 74, 118))
                    g.DrawLine(pn, e.Bounds.X + 10, e.Bounds.Bottom - 1, e.Bounds.Right - 10, e.Bounds.Bottom - 1)
                End Using
                ' An empty title falls back to the Id in the first field.
                Dim wideTitle As String = If(parts.Length > 1 AndAlso parts(1) <> "", parts(1), parts(0))

                ' 1줄 — 선생님 이름
                Using f As New Font("맑은 고딕", 11.0F, FontStyle.Bold)
                    Using br As New SolidBrush(If(sel, Color.White, Color.FromArgb(195, 214, 238)))
                        g.DrawString(wideTitle, f, br, e.Bounds.X + 16, e.Bounds.Y + 13)
                    End Using
                End Using
                ' 2줄 — 이 선생님 배당 과목 (본문보다 한 칸 작게·빛바래게)
                If parts.Length > 2 AndAlso parts(2) <> "" Then
                    Using f As New Font("맑은 고딕", 8.75F)
                        Using br As New SolidBrush(If(sel, Color.FromArgb(220, 233, 250), Color.FromArgb(150, 172, 205)))
                            g.DrawString(parts(2), f, br, e.Bounds.X + 16, e.Bounds.Y + 35)
                        End Using
                    End Using
                End If
            Catch
            End Try
        End Sub

        Private Sub 사이드선택바뀜(ByVal sender As Object, ByVal e As EventArgs)
            If _sideUpdating Then Return
            Dim si = lstTeachers.SelectedIndex
            ' Ignored during rebuilds and programmatic selection. The list index is mapped back to
            ' the block's first teacher row, and SelectTeacher runs only when that row differs
            ' from curIdx.
            If si < 0 OrElse si >= _sideMap.Count Then Return
            Dim tIdx As Integer = _sideMap(si)
            If tIdx <> curIdx Then SelectTeacher(tIdx)
        End Sub

        Private Sub 사이드선택표시(ByVal rowIdx As Integer)
            Try
                ' Builds the list if it is empty, then selects the entry whose block has the same
                ' Id as rowIdx. The guard keeps that selection from calling SelectTeacher again.
                If _sideMap.Count = 0 Then 사이드목록채우기()
                Dim id = teachers(rowIdx).Id
                For si = 0 To _sideMap.Count - 1
                    If teachers(_sideMap(si)).Id = id Then
                        _sideUpdating = True
                        lstTeachers.SelectedIndex = si
                        _sideUpdating = False
                        Exit For
                    End If
                Next
            Catch
                ' The guard is reset if anything throws, so later clicks are not ignored.
                _sideUpdating = False
            End Try
        End Sub

        ' curIdx가 속한 선생님 뭉치의 줄 묶음을 보이고, 나머지는 숨긴다 (배당 펼침 중이면 전부 보임)
        Private Sub 미니표반영()
            Try
                Dim sp As SheetView = fpList.ActiveSheet
                If sp Is Nothing OrElse teachers.Count = 0 Then Return
                Dim ti = teachers.Count
                Dim first = If(curIdx >= 0, 교사첫줄(curIdx), 0)
                Dim shown = 0
                For r = 0 To sp.RowCount - 1
                    Dim v As Boolean
                    ' Row teachers.Count is the class sum row, and it stays hidden in every mode.
                    If r = ti Then
                        v = False
                    ElseIf _배당펼침 Then
                        ' In expanded allocation mode every row is shown and the panel height is
                        ' fixed at 340.
                        v = True
                    ElseIf r < teachers.Count Then
                        ' Otherwise only rows with the current teacher's Id are shown. With no
                        ' selection, no row is shown.
                        v = (curIdx >= 0 AndAlso teachers(r).Id = teachers(curIdx).Id)
                    Else
                        v = False
                    End If
                    Try : sp.Rows(r).Visible = v : Catch : End Try
                    ' Visible row heights are summed to size the panel. Two 34-high rows give
                    ' 68+96=164, and the result is kept within 130–260.
                    If v AndAlso Not _배당펼침 Then shown += CInt(sp.Rows(r).Height)
                Next
                ' 보이는 줄 높이로 판 높이를 자동 조절
                If _배당펼침 Then listPanel.Height = 340 Else listPanel.Height = Math.Max(130, Math.Min(260, shown + 96))
            Catch
            End Try
        End Sub

        ' 고른 선생님 줄의 정보 띠를 갱신한다
        Private Sub 정보띠갱신(ByVal rowIdx As Integer)
            Try
                If rowIdx < 0 OrElse rowIdx >= teachers.Count Then lblInfoMain.Text = "" : Return
                Dim id = teachers(rowIdx).Id
                Dim names As New List(Of String)
                Dim total = 0 : Dim mk As String = "" : Dim mt As String = ""
                For Each w In teachers
                    If w.Id <> id Then Continue For
                    Dim sj As String = If((w.Subject & "").Trim() <> "", w.Subject.Trim(), (w.Subjects & "").Trim())
                    Dim gr As String = (w.Grades & "").Trim()
                    If sj <> "" Then names.Add(sj & If(gr <> "", "(" & gr & ")", ""))
                    Dim t = 0 : Integer.TryParse(If(w.TimeNum, "0"), t) : total += t
                    ' The last non-empty MakeName and MakeTime in the block are the ones shown.
                    If (w.MakeName & "") <> "" Then mk = w.MakeName
                    If (w.MakeTime & "") <> "" Then mt = w.MakeTime
                Next
                ' 두 학기가 다르면 알린다
                Dim 해 As String = 학기토막(teachers(rowIdx), "1학기")
                Dim 하 As String = 학기토막(teachers(rowIdx), "2학기")
                ' The warning appears only when both semester pieces exist and differ. Otherwise
                ' the strip shows the prompt and the saved maker and time.
                If 해 <> "" AndAlso 하 <> "" AndAlso 해 <> 하 Then
                    lblInfoMain.Text = "🔶 1·2학기 시간표 다름 — 1학기 " & 해 & " · 2학기 " & 하
                    lblInfoMain.ForeColor = Color.FromArgb(170, 90, 20)
                Else
                    lblInfoMain.Text = "과목 줄을 고르세요." & If(mk <> "", "   (저장 " & mk & " " & mt & ")", "")
                    lblInfoMain.ForeColor = Color.FromArgb(120, 132, 148)
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Writes a text report to logPath as UTF-8 with a byte-order mark. It covers the teacher
        ''' count, the selection, filled slots and hidden columns per semester, the captions and the
        ''' visible mini-table rows. A write failure is swallowed.
        ''' </summary>
        Friend Sub RunDualProbe(ByVal logPath As String)
            Dim sb As New System.Text.StringBuilder()
            Try
                sb.AppendLine("교사수=" & teachers.Count & " · 고른줄=" & curIdx & If(curIdx >= 0, " (" & teachers(curIdx).Name & ")", ""))
                sb.AppendLine("1학기 칸수=" & 그리드칸수(fpGrid) & " · 숨은칸=" & hiddenSem("1학기").Count)
                sb.AppendLine("2학기 칸수=" & 그리드칸수(fpGrid2) & " · 숨은칸=" & hiddenSem("2학기").Count)
                sb.AppendLine("발 안내: " & (footerLabel.Text & "").Trim())
                sb.AppendLine("활성학기=" & GridHakki(활성그리드()) & " · 캡션1=" & lblSem1.Text & " · 캡션2=" & lblSem2.Text)
                Try
                    Dim vis = 0
                    For ri = 0 To teachers.Count - 1
                        ' Only teacher rows are counted, so the hidden sum row is never included.
                        If fpList.ActiveSheet.Rows(ri).Visible Then vis += 1
                    Next
                    sb.AppendLine("미니표 보이는 줄=" & vis & " · 겨냥 과목=" & If(curIdx < 0, "-", If(teachers(curIdx).Subject, teachers(curIdx).Subjects)))
                Catch
                End Try
                ' 듀얼 자체 로드 통과 판정 — 1학기 칸이 있으면 자동 로드됐다
                Dim ok As Boolean = 그리드칸수(fpGrid) > 0
                ' The verdict passes when the 1학기 grid has at least one filled slot.
                sb.AppendLine(If(ok, "판정: 듀얼 로드 ✓", "판정: 🔴1학기 칸이 없습니다"))
            Catch ex As Exception
                ' An exception ends the report early and records its full text.
                sb.AppendLine("오류: " & ex.ToString())
            End Try
            Try : File.WriteAllText(logPath, sb.ToString(), New System.Text.UTF8Encoding(True)) : Catch : End Try
        End Sub

        ''' <summary>
        ''' Counts filled slots in rows 0–5 across 5 groups of 4 columns. A slot counts when the
        ''' first three columns of its group are all non-empty; for example, group 3 checks columns
        ''' 12–14. The result ranges from 0 to 30.
        ''' </summary>
        Private Function 그리드칸수(ByVal g As FpSpread) As Integer
            Dim n = 0 : Dim sp = g.ActiveSheet
            For r = 0 To 5
                For d = 0 To 4
                    Dim t = d * 4
                    If sp.Cells(r, t).Text & "" <> "" AndAlso sp.Cells(r, t + 1).Text & "" <> "" AndAlso sp.Cells(r, t + 2).Text & "" <> "" Then n += 1
                Next
            Next
            Return n
        End Function
    End Class
End Namespace

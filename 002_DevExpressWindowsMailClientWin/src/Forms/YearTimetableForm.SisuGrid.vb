' Hosts the fpHoursSummary spread grid in a floating SisuPreviewForm, and builds and styles that
' grid's summary sheet. EnsureSisuFormVisible counts the open SisuPreviewForm instances. It tears
' down extras through CloseStraySisuForms, then either creates a new floating form or re-shows the
' existing one, and refreshes the summary. ToggleSisuForm flips visibility and stores the choice
' in _sisuWanted and in a per-user registry flag that SisuFormClosedPref reads back.
' SetupHoursSummaryGrid replaces the grid's sheets with a fresh 11-row sheet whose subject columns
' depend on thak; ApplySisuGridTweaks then relabels, locks, sizes and colours it, so it must run
' after each setup.
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm


    ''' <summary>
    ''' Disposes every SisuPreviewForm, both top-level ones in Application.OpenForms and any hosted
    ''' directly in this form's Controls, then clears sisuForm. Both loops walk backwards because
    ''' closing or removing an item shrinks the collection being indexed; a forward loop would skip
    ''' entries or index past the end.
    ''' </summary>
    Private Sub CloseStraySisuForms()
        Try
            Dim openForms = Application.OpenForms
            For i As Integer = openForms.Count - 1 To 0 Step -1
                Dim f = openForms(i)

                If TypeOf f Is SisuPreviewForm Then
                    Try
                        ' 혹시 fpHoursSummary 가 다른 컨테이너로 이동돼 있으면
                        ' 부모를 이 폼으로 되돌려 둔다 (있을 경우)
                        If fpHoursSummary IsNot Nothing AndAlso
                       Not fpHoursSummary.IsDisposed AndAlso
                       f.Contains(fpHoursSummary) Then

                            ' Reparenting must happen before Close and Dispose: disposing a form
                            ' also disposes its child controls, so leaving the grid inside would
                            ' destroy fpHoursSummary along with the preview form.
                            fpHoursSummary.Parent = Me
                            fpHoursSummary.Visible = False
                        End If
                    Catch
                    End Try

                    Try
                        ' The grid rescue, Close and Dispose each have their own Try, so a failure
                        ' in one still lets the later steps run for the same form.
                        f.Close()
                    Catch
                    End Try

                    Try
                        f.Dispose()
                    Catch
                    End Try
                End If
            Next
        Catch
            ' 정리 실패해도 앱 죽이지 말자
        End Try

        ' 혹시 이 폼 쪽에 SisuPreviewForm을 자식으로 둔 채로 떠 있는 경우 정리
        Try
            For i As Integer = Me.Controls.Count - 1 To 0 Step -1
                Dim ctrl = Me.Controls(i)
                If TypeOf ctrl Is SisuPreviewForm Then
                    Try
                        If fpHoursSummary IsNot Nothing AndAlso
                       Not fpHoursSummary.IsDisposed AndAlso
                       ctrl.Contains(fpHoursSummary) Then
                            fpHoursSummary.Parent = Me
                            fpHoursSummary.Visible = False
                        End If
                    Catch
                    End Try

                    ' Removing by index before disposing keeps the collection change inside the
                    ' loop, so the next lower index is still the next control to check.
                    Me.Controls.RemoveAt(i)
                    Try
                        ctrl.Dispose()
                    Catch
                    End Try
                End If
            Next
        Catch
        End Try

        ' ★ 내부 참조는 끊어주되, 열린 폼은 더 이상 추적하지 않음
        sisuForm = Nothing
    End Sub

    ''' <summary>
    ''' Shows the floating summary form and creates it if needed. If more than one SisuPreviewForm
    ''' is open, all of them are closed, which also sets sisuForm to Nothing, so the next branch
    ''' builds a single fresh form. Example: two stray forms open, so CloseStraySisuForms runs,
    ''' sisuForm becomes Nothing and CreateSisuFloatingForm is called. If the grid itself is gone,
    ''' no form can be hosted and only the final summary refresh is attempted.
    ''' </summary>
    Private Sub EnsureSisuFormVisible()
        Try
            ' 0) 혹시 남아있는 이상한 시수표 폼들 싹 정리
            Dim openSisuCount = 0
            For Each f As Form In Application.OpenForms
                If TypeOf f Is SisuPreviewForm Then openSisuCount += 1
            Next

            If openSisuCount > 1 Then
                ' 이미 여러 개가 떠 있는 상태면 전부 날려버리고 최신 상태를 새로 그린다
                CloseStraySisuForms()
            End If
            ' 1) 떠 있는 게 전혀 없으면 → 새로 하나 생성
            If sisuForm Is Nothing OrElse sisuForm.IsDisposed Then
                ' 시수표 뷰 자체가 사라진 상태면 복구 못 함
                If fpHoursSummary Is Nothing OrElse fpHoursSummary.IsDisposed Then Exit Try

                CreateSisuFloatingForm()
                ' Exit Try skips the re-show steps but still falls through to UpdateHoursSummary
                ' after the block.
                Exit Try
            End If

            ' 2) 이미 떠 있는 경우 → 다시 보이게 + 앞으로
            ' ▶ 이건 온전히 이벤트 호출(또는 Win 단축키)로만 발생하므로
            '    여기서 _sisuWanted 는 건드리지 않는다.
            sisuForm.Visible = True
            Try
                ' TopMost has its own Try, so a failure there does not stop BringToFront and the
                ' toolbar clamp.
                sisuForm.TopMost = True
            Catch
            End Try
            sisuForm.BringToFront()
            ClampSisuBelowToolbar()    ' ★초기 띄울 때 toolbar 가림 방지
        Catch
        End Try
        ' The refresh runs on every path, including when no form could be created, and any failure
        ' in it is swallowed.
        Try : UpdateHoursSummary(False) : Catch : End Try
    End Sub

    ''' <summary>
    ''' Only the tracked sisuForm is toggled. After CloseStraySisuForms clears it, this does nothing
    ''' until EnsureSisuFormVisible creates a new one.
    ''' </summary>
    Private Sub ToggleSisuForm()


        If sisuForm Is Nothing Then Exit Sub

        sisuForm.Visible = Not sisuForm.Visible
        If sisuForm.Visible Then
            sisuForm.BringToFront()
        End If

        ' The in-memory flag follows the new visibility; the registry stores "closed", which is
        ' the inverse of visible.
        _sisuWanted = sisuForm.Visible
        SetSisuFormClosedPref(Not sisuForm.Visible)
    End Sub

    ''' <summary>
    ''' Reads the per-user flag under HKCU\AppSettings.RegRoot\FormSettings. A missing value returns
    ''' the default 0, and a missing key returns Nothing, which CInt turns into 0; both give False.
    ''' Only exactly 1 reads as True, so a stored 2 also gives False.
    ''' </summary>
    Private Function SisuFormClosedPref() As Boolean
        Try
            Return CInt(My.Computer.Registry.GetValue("HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings",
                                                      "SiganpyoSisuFormClosed", 0)) = 1
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Writes 1 or 0 to the value that SisuFormClosedPref reads. First it appends a timestamp, the
    ''' flag, the process id and the current stack trace to a log file; the file name is relative,
    ''' so it lands in the process's current directory. The log write and the registry write are
    ''' guarded separately, so a failed log still lets the setting be saved.
    ''' </summary>
    Private Sub SetSisuFormClosedPref(ByVal closed As Boolean)
        Try
            ' ▼ 디버그 로그 남기기 (파일 경로는 마음대로 변경 가능)
            System.IO.File.AppendAllText(
            "sisu_pref_dbg.log",
            DateTime.Now.ToString("HH:mm:ss.fff") & " closed=" & closed.ToString() & " pid=" &
            Process.GetCurrentProcess().Id & vbCrLf &
            Environment.StackTrace & vbCrLf & "────" & vbCrLf
        )
        Catch
        End Try

        Try
            My.Computer.Registry.SetValue("HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings",
                                          "SiganpyoSisuFormClosed", If(closed, 1, 0))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Forces row 0 of an existing summary sheet into the subject order chosen by thak, adding
    ''' columns if there are too few. Column 0 holds labels, so subject c goes to column c+1.
    ''' Example: thak = 3 selects ORDER6 with 13 names, so the sheet needs at least 14 columns.
    ''' Columns 1–13 get the names and are shown, and columns 14 and up are emptied in every row and
    ''' hidden. The 창체 header here is "창체(자/동/진)"; later checks match it by prefix.
    ''' </summary>
    Private Sub EnsureSummaryHeaderOrder(ByVal s As FarPoint.Win.Spread.SheetView)
        Dim ORDER3() As String = New String() {"국어", "수학", "바생", "슬생", "즐생", "학자", "창체(자/동/진)", "통합", "총계"}   ' 1~3학년
        Dim ORDER6() As String = New String() {"국어", "사회", "도덕", "수학", "과학", "체육", "음악", "미술", "영어", "학자", "창체(자/동/진)", "통합", "총계"}   ' 4~6학년
        Dim ORDER29() As String =
        New String() {"국어", "사회", "도덕", "수학", "과학", "실과", "체육", "음악", "미술", "영어", "학자", "창체(자/동/진)", "통합", "총계"}                   ' 9도 같은 순서

        Dim order() As String
        ' Selection: thak of 2 or less uses ORDER3, 3–4 uses ORDER6, and anything above 4 uses
        ' ORDER29.
        If thak <= 2 Then
            order = ORDER3
        ElseIf thak <= 4 Then
            order = ORDER6
        Else
            order = ORDER29
        End If

        '───────── 순서 셋업 (0=라벨, 1~=과목, 마지막=총계) ─────────
        If s.ColumnCount < order.Length + 1 Then s.ColumnCount = order.Length + 1

        ' 1) 과목 이름 덮어쓰기(항상 고정 매핑) + 보이기
        For c As Integer = 0 To order.Length - 1
            ' A Nothing value reads as an empty string, and a header is written only when it
            ' differs, so matching cells are left untouched.
            Dim name = If(s.Cells(0, c + 1).Value, "").ToString()
            If name <> order(c) Then s.Cells(0, c + 1).Value = order(c)
            Try : s.Columns(c + 1).Visible = True : Catch : End Try
        Next

        '───────── 남는 데이터 열(꼬리) 숨기기 ─────────
        For c As Integer = order.Length + 1 To s.ColumnCount - 1
            ' Each tail column is cleared and hidden inside its own Try, so one failing column
            ' does not stop the rest.
            Try
                ' 값도 클리어하면 깔끔
                For r As Integer = 0 To s.RowCount - 1 : s.Cells(r, c).Value = Nothing : Next
                s.Columns(c).Visible = False
            Catch : End Try
        Next
    End Sub

    ''' <summary>
    ''' Builds a new summary sheet and makes it the grid's only sheet. Row 0 holds "연간기준" and the
    ''' subject headers, and rows 1–10 take their labels from item; item's index 0 is never used.
    ''' Rows 2, 5 and 8 have blank labels and bold, centred value cells. Example: thak = 1 selects
    ''' ORDER3 with 9 names, so COL_COUNT is 10 and the sheet is 10 × 11.
    ''' </summary>
    Private Sub SetupHoursSummaryGrid()

        Dim ORDER3() As String = New String() {"국어", "수학", "바생", "슬생", "즐생", "학자", "창체", "통합", "총계"}   ' 1~3학년
        Dim ORDER6() As String = New String() {"국어", "사회", "도덕", "수학", "과학", "체육", "음악", "미술", "영어", "학자", "창체", "통합", "총계"}   ' 4~6학년
        Dim ORDER29() As String =
        New String() {"국어", "사회", "도덕", "수학", "과학", "실과", "체육", "음악", "미술", "영어", "학자", "창체", "통합", "총계"}                   ' 9도 같은 순서

        Dim order() As String
        If thak <= 2 Then
            order = ORDER3
        ElseIf thak <= 4 Then
            order = ORDER6
        Else
            order = ORDER29
        End If

        ' 1) 열: 라벨 + 과목(총계 포함)
        Dim COL_COUNT As Integer = order.Length + 1
        ' This must stay at 11: item has 11 entries and the locking below addresses row 10
        ' directly.
        Dim ROW_COUNT As Integer = 11

        Dim s As New FarPoint.Win.Spread.SheetView
        s.SheetName = "시수보기"
        s.ColumnCount = COL_COUNT
        s.RowCount = ROW_COUNT
        s.ColumnHeaderVisible = False
        s.RowHeaderVisible = False

        ' 제목
        s.Cells(0, 0).Value = "연간기준"

        ' 헤더
        For c As Integer = 0 To order.Length - 1
            s.Cells(0, c + 1).Value = order(c)
        Next

        ' 항목 라벨
        Dim item() As String = New String() {"", "1학기시간수", "", "보고기준", "2학기시간수", "", "보고기준", "1,2학기합계", "", "보고기준", "증감입력"}
        For i As Integer = 1 To ROW_COUNT - 1
            s.Cells(i, 0).Value = item(i)
        Next

        ' 편집성: 10행(증감입력)의 값 열만 편집 가능
        s.OperationMode = OperationMode.Normal
        ' Cell Locked flags only take effect while Protect is True. Until ApplySisuGridTweaks
        ' changes the locks, row 10's value cells are the only editable ones.
        s.Protect = True
        For r As Integer = 0 To 9
            For c As Integer = 0 To COL_COUNT - 1
                s.Cells(r, c).Locked = True
            Next
        Next
        s.Cells(10, 0).Locked = True
        For c As Integer = 1 To COL_COUNT - 1
            s.Cells(10, c).Locked = False
        Next

        ' 2,5,8행 값을 볼드
        Dim bigFont As New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Dim boldRows() As Integer = New Integer() {2, 5, 8}
        For Each r As Integer In boldRows
            For c As Integer = 1 To COL_COUNT - 1
                s.Cells(r, c).HorizontalAlignment = CellHorizontalAlignment.Center
                s.Cells(r, c).Font = bigFont
            Next
        Next

        Try
            For r As Integer = 0 To ROW_COUNT - 1
                s.Rows(r).Height = 26.0!  ' 원하는 크기
                For c As Integer = 0 To COL_COUNT - 1
                    s.Cells(r, c).VerticalAlignment = CellVerticalAlignment.Center
                Next
            Next
        Catch ex As Exception

        End Try
        ' Clearing the sheets discards any earlier styling, so ApplySisuGridTweaks has to be
        ' applied again after this.
        fpHoursSummary.Sheets.Clear()
        fpHoursSummary.Sheets.Add(s)
        ' Removing before adding leaves exactly one Change subscription; RemoveHandler does
        ' nothing when no handler is attached.
        RemoveHandler fpHoursSummary.Change, AddressOf fpHoursSummary_Change
        AddHandler fpHoursSummary.Change, AddressOf fpHoursSummary_Change

    End Sub

    ''' <summary>
    ''' Gives every column whose header starts with "학자" or "융통" the most common width among visible
    ''' ordinary subject columns. Headers that are empty or start with 학자, 융통, 창체 or 총계 are not
    ''' counted, nor are widths of zero or less. Example: widths 60, 60, 60, 72 give counts {60:3,
    ''' 72:1}, so 학자 becomes 60. Because OrderByDescending is stable, a tie goes to the width seen
    ''' first from the left.
    ''' </summary>
    Private Sub 학자열폭맞추기()
        Try
            If fpHoursSummary Is Nothing OrElse fpHoursSummary.Sheets.Count = 0 Then Exit Sub
            Dim u = fpHoursSummary.ActiveSheet
            If u Is Nothing Then Exit Sub

            ' 가장 흔한 열 폭 찾기
            Dim widthCount As New Dictionary(Of Integer, Integer)
            Dim dominantWidth As Integer
            For c As Integer = 1 To u.ColumnCount - 1
                If Not u.Columns(c).Visible Then Continue For
                Dim headerText As String = ""
                Try
                    headerText = CStr(If(u.Cells(0, c).Value, "")).Trim
                Catch
                End Try
                Dim isSpecialCell = (headerText = "") OrElse
                  (headerText.StartsWith("학자")) OrElse
                  (headerText.StartsWith("융통")) OrElse
                    (headerText.StartsWith("창체"))
                If isSpecialCell OrElse headerText.StartsWith("총계") Then
                    Continue For
                End If
                ' CInt rounds the Single width, so 59.6 and 60.4 both count as 60.
                Dim w As Integer = CInt(u.Columns(c).Width)
                If w <= 0 Then Continue For
                If Not widthCount.ContainsKey(w) Then widthCount(w) = 0
                widthCount(w) += 1
            Next

            ' When nothing was counted, the width stays -1 and the resize loop below is skipped.
            dominantWidth = -1
            If widthCount.Count > 0 Then
                dominantWidth = widthCount.OrderByDescending(Function(kv) kv.Value).First().Key
            End If

            ' 학자 열을 대표 폭으로
            Dim hAutoWidth As Integer = dominantWidth
            If hAutoWidth > 0 Then
                For c As Integer = 1 To u.ColumnCount - 1
                    Dim h As String = ""
                    Try
                        h = CStr(If(u.Cells(0, c).Value, "")).Trim
                    Catch
                    End Try
                    If (h.StartsWith("학자") OrElse h.StartsWith("융통")) AndAlso u.Columns(c).Width <> hAutoWidth Then
                        u.Columns(c).Width = hAutoWidth
                    End If
                Next
            End If
            ' Only when the environment variable EASYEDU_SISUCOL is exactly "1" does this append
            ' thak, tban, the time, the dominant width and each visible column's header and width
            ' to sisucol.log beside the executable. The file is written as UTF-8 with a byte-order
            ' mark.
            If Environment.GetEnvironmentVariable("EASYEDU_SISUCOL") = "1" Then
                Try
                    Dim sb As New System.Text.StringBuilder
                    sb.AppendLine($"=== 시수표 열 폭 {thak}학년 {tban}반 · {DateTime.Now:HH:mm:ss} ===")
                    sb.AppendLine($"기준폭(가장 흔한 과목 열) = {dominantWidth}")
                    For c As Integer = 0 To u.ColumnCount - 1
                        If Not u.Columns(c).Visible Then Continue For
                        Dim h As String = ""
                        Try
                            h = CStr(If(u.Cells(0, c).Value, "")).Trim
                        Catch
                        End Try
                        sb.AppendLine($"  c{c} [{h}] 폭={u.Columns(c).Width}")
                    Next
                    System.IO.File.AppendAllText(
                    System.IO.Path.Combine(Application.StartupPath, "sisucol.log"),
                    sb.ToString & vbCrLf, New System.Text.UTF8Encoding(True))
                Catch
                End Try
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Relabels, locks, sizes and colours the active summary sheet built by SetupHoursSummaryGrid,
    ''' so it must run after that method. Most steps have their own Try, so one failing style does
    ''' not stop the others.
    ''' </summary>
    Private Sub ApplySisuGridTweaks()
        Try
            If fpHoursSummary Is Nothing OrElse fpHoursSummary.Sheets.Count = 0 Then Exit Sub
            Dim s = fpHoursSummary.ActiveSheet

            ' ── 학자 열 폭을 가장 흔한 과목 열 폭에 맞춘다 ──
            학자열폭맞추기()

            ' ⚠️ SetupHoursSummaryGrid 후에 매번 핸들 붙여야 시트 리셋에도 안 끊김
            RemoveHandler fpHoursSummary.Change, AddressOf fpHoursSummary_Change
            ' Resubscribing here keeps the Change handler attached after a sheet reset, and the
            ' remove-then-add pair stops it from firing twice.
            AddHandler fpHoursSummary.Change, AddressOf fpHoursSummary_Change

            ' "융통" 라벨 통일
            For c As Integer = 0 To s.ColumnCount - 1
                Dim h = s.Cells(0, c).Value
                ' This renaming runs after 학자열폭맞추기, which already matched both "융통" and "학자시간" by
                ' prefix.
                If h IsNot Nothing AndAlso (h.ToString = "융통" OrElse h.ToString = "학자시간") Then
                    s.Cells(0, c).Value = "학자"
                End If
            Next

            ' ── 데이터/라벨 행 세로 가운데 ──
            For r As Integer = 0 To s.RowCount - 1
                Try : s.Rows(r).VerticalAlignment = CellVerticalAlignment.Center : Catch : End Try
            Next

            ' ── '총계' 열 동적 탐색 후 3·6·10행은 해당 열만 잠금 ──
            Try
                ' The 총계 column is found by header text because its index depends on thak; with
                ' ORDER3 it is column 9. Rows 3, 6 and 10 are then unlocked in every value column
                ' except 총계. If no 총계 header exists, totalCol stays -1 and all of those cells
                ' become editable.
                Dim totalCol As Integer = -1
                For c As Integer = 1 To s.ColumnCount - 1
                    Dim h = s.Cells(0, c).Value
                    If h IsNot Nothing AndAlso h.ToString = "총계" Then totalCol = c : Exit For
                Next
                For c As Integer = 1 To s.ColumnCount - 1
                    Dim isTotal = (c = totalCol)
                    ' 3행(보고기준 시수) / 6행(보고기준 시수)
                    s.Cells(3, c).Locked = isTotal
                    s.Cells(6, c).Locked = isTotal
                    ' 10행(증감입력)
                    s.Cells(10, c).Locked = isTotal
                Next
            Catch
            End Try

            ' ── 본문 폰트 기준 ──
            Dim contentFont As System.Drawing.Font = Nothing
            Try
                ' DefaultStyle is cast to BaseStyleInfo to read its Font. When that font is
                ' Nothing, the grid control's own font is used.
                contentFont = If(CType(s.DefaultStyle, GrapeCity.Spreadsheet.Win.BaseStyleInfo).Font, fpHoursSummary.Font)
            Catch
            End Try

            ' Rows 1–10, capped by RowCount, get a font one point smaller than the row's or the
            ' base font, but never below 6 pt.
            For r As Integer = 1 To Math.Min(10, s.RowCount - 1)
                ' 본문 폰트: 기준 폰트 -1pt (행 지정 폰트가 없으면 기준 폰트 사용)
                Try
                    Dim baseFont As System.Drawing.Font = If(s.Rows(r).Font, contentFont)
                    If Not (baseFont Is Nothing) Then
                        s.Rows(r).Font = New System.Drawing.Font(baseFont.FontFamily,
                                                              Math.Max(6.0F, baseFont.Size - 1.0F),
                                                              baseFont.Style)
                    End If
                Catch
                End Try

                ' 행 높이
                Dim factor As Single = If(r = 2 OrElse r = 5 OrElse r = 8, 1.0F, 0.7F)
                Try
                    ' Rows other than 2, 5 and 8 shrink to 70% of their current height, so 26
                    ' becomes 18.2. Rows 2, 5 and 8 keep at least 26, and row 10 is raised back to
                    ' at least 30.
                    s.Rows(r).Height = (s.Rows(r).Height * factor)

                    If r = 2 OrElse r = 5 OrElse r = 8 Then
                        s.Rows(r).Height = Math.Max(s.Rows(r).Height, 26.0!)
                    End If

                    ' ▼ 최하단 증감 행은 조금 더 크게
                    If r = 10 Then
                        s.Rows(r).Height = Math.Max(s.Rows(r).Height, 30.0!) ' 여기서 값 ↑ = 더 큼
                    End If
                Catch
                End Try

            Next
            ' 0행 별도 높이 조정 (A1 텍스트 잘림 방지)
            Try : s.Rows(0).Height = s.Rows(0).Height * 0.85F * 1.2F : Catch : End Try
            ' ── retro 구분선/배경 ──
            Try
                s.VerticalGridLine = New GridLine(GridLineType.None)
                s.HorizontalGridLine = New GridLine(GridLineType.Flat, Color.FromArgb(231, 237, 244))
            Catch
            End Try
            Try
                s.GrayAreaBackColor = Color.FromArgb(18, 60, 102)
            Catch
            End Try
            ' 총계 열 위치 계산
            Dim totalColForHead As Integer = -1
            ' The 총계 column is searched for again because the earlier totalCol exists only inside
            ' the preceding Try block.
            For c As Integer = 1 To s.ColumnCount - 1
                Dim h2 = s.Cells(0, c).Value
                If h2 IsNot Nothing AndAlso h2.ToString = "총계" Then totalColForHead = c : Exit For
            Next
            ' ── 과목 헤더 행(0행): 네이비 배경 + 흰 글씨 ──
            For c As Integer = 0 To s.ColumnCount - 1
                Try
                    s.Cells(0, c).BackColor = Color.FromArgb(18, 60, 102)
                    s.Cells(0, c).ForeColor = Color.White
                Catch
                End Try
            Next
            ' 총계 머리칸: gold 악센트
            If totalColForHead >= 0 Then
                Try
                    s.Cells(0, totalColForHead).BackColor = Color.FromArgb(11, 43, 77)
                    s.Cells(0, totalColForHead).ForeColor = Color.FromArgb(255, 215, 110)
                Catch
                End Try
            End If
            ' 보고기준 행(3·6): 연노란(#fffade) 배경 — 9행, 라벨 열, 총계 열 제외
            For Each r In {3, 6, 9}
                If r > s.RowCount - 1 Then Continue For
                For c As Integer = 0 To s.ColumnCount - 1
                    Try
                        Dim isBody = (r <> 9 AndAlso c >= 1 AndAlso c <> totalColForHead)
                        s.Cells(r, c).BackColor = If(isBody, Color.FromArgb(255, 250, 222), Color.White)
                        ' 글자는 옅은 그레이
                        s.Cells(r, c).ForeColor = Color.FromArgb(107, 122, 141)
                    Catch
                    End Try
                Next
            Next
            ' '1','4','7' (시간수) 행: 짙은 남색 굵은 텍스트
            For Each r In {1, 4, 7}
                If r > s.RowCount - 1 Then Continue For
                For c As Integer = 0 To s.ColumnCount - 1
                    Try
                        s.Cells(r, c).ForeColor = Color.FromArgb(28, 43, 58)
                        ' The font falls back from cell to row to the sheet's default style. A new
                        ' bold font is made only when the one found is not already bold.
                        Dim f2 = If(s.Cells(r, c).Font, If(s.Rows(r).Font, CType(s.DefaultStyle, GrapeCity.Spreadsheet.Win.BaseStyleInfo).Font))
                        If f2 IsNot Nothing AndAlso Not f2.Bold Then
                            s.Cells(r, c).Font = New System.Drawing.Font(f2, FontStyle.Bold)
                        End If
                    Catch
                    End Try
                Next
            Next
            If totalColForHead >= 0 Then
                ' 총계 열 폭은 표준 폭보다 넓게 적용 (최초 1회만 — 매번 증분 시 쌓이는 버그 방지)
                If Not _sisuTotalColWidened Then
                    Try
                        s.Columns(totalColForHead).Width = s.Columns(totalColForHead).Width + 14.0F
                        _sisuTotalColWidened = True
                    Catch
                    End Try
                End If
                ' 총계 열 본문 배경색 (연한 하늘색)
                For r As Integer = 1 To Math.Min(9, s.RowCount - 1)
                    Try
                        s.Cells(r, totalColForHead).BackColor = Color.FromArgb(234, 242, 251)
                    Catch
                    End Try
                Next
            End If
            ' 증감행(r=10) 배경 + 색상
            If s.RowCount > 10 Then
                For c As Integer = 0 To s.ColumnCount - 1
                    Try
                        s.Cells(10, c).BackColor = Color.FromArgb(223, 240, 251)
                        If c >= 1 Then
                            Color증감셀(s, c)
                        End If
                    Catch
                    End Try
                Next
                Try
                    s.Cells(10, 0).ForeColor = Color.FromArgb(15, 92, 142)
                Catch
                End Try
            End If
            ' 행라벨 색: 1·4·7행은 진하게, 나머지는 그레이
            For r As Integer = 1 To s.RowCount - 1
                Try
                    Dim cell0 = s.Cells(r, 0)
                    Dim foreColor = If((r = 1 OrElse r = 4 OrElse r = 7), Color.FromArgb(53, 80, 110), Color.FromArgb(107, 122, 141))
                    cell0.ForeColor = foreColor
                Catch
                End Try
            Next
            ' 증감행(r=10) 라벨 색 다시 지정
            If s.RowCount > 10 Then
                Try
                    s.Cells(10, 0).ForeColor = Color.FromArgb(15, 92, 142)
                Catch
                End Try
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Colours a row-10 cell by the sign of its integer text, removing plus signs before parsing.
    ''' "+3" shows red and "-2" shows blue. "0", empty text, "1.5" or "abc" either parse to 0 or
    ''' fail, and TryParse then leaves delta at 0, so they show black.
    ''' </summary>
    Private Shared Sub Color증감셀(ByVal s As FarPoint.Win.Spread.SheetView, ByVal col As Integer)
        Try
            Dim txt As String = If(s.Cells(10, col).Value?.ToString(), "").Trim()
            Dim delta As Integer = 0
            Integer.TryParse(txt.Replace("+", ""), delta)
            If delta > 0 Then
                s.Cells(10, col).ForeColor = Color.Red
            ElseIf delta < 0 Then
                s.Cells(10, col).ForeColor = Color.Blue
            Else
                s.Cells(10, col).ForeColor = Color.Black
            End If
        Catch
        End Try
    End Sub
End Class
End Namespace

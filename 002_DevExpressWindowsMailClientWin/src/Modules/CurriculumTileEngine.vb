' Manages up to four EduCurriculumEditForm windows as numbered slots and tiles them across the
' primary screen's working area. slotMap gives each open form a slot; AddOneWith pulls untracked
' open forms into slots, gives the new form the first free slot, labels it L1 to L4 in Tag and
' caption, shows it and re-tiles. OnFormClosed and Rearrange compact the surviving forms into the
' front slots, relabel them and re-tile. The count picks the layout: two side by side, three as
' two on top with one full-width below, four as a 2x2 grid.
Imports System.Linq
Imports System.Drawing
Imports System.Windows.Forms
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Modules
Public Module CurriculumTileEngine

    ''' <summary>
    ''' Sizes slotMap and caps how many forms AddOneWith allows at once.
    ''' </summary>
    Public Const MAX_INSTANCES As Integer = 4   ' 최대 4개 동시 편집

    ' slot(0~3) -> form 매핑 (위치 유지용)
    Private slotMap(MAX_INSTANCES - 1) As EduCurriculumEditForm

    Public Sub OpenN(n As Integer)
        ' Clamps the request, so OpenN(0) opens one form and OpenN(9) opens four.
        n = Math.Min(Math.Max(n, 1), MAX_INSTANCES)

        Dim seeds As String()()
        seeds = New String()() {
            New String() {"1학기", "국"},
            New String() {"2학기", "국"},
            New String() {"1학기", "수"},
            New String() {"2학기", "수"}
        }

        ' Opens the first n seed pairs in order; any AddOneWith call can return Nothing at the
        ' cap, so fewer forms may open.
        For i As Integer = 0 To n - 1
            AddOneWith(seeds(i)(0), seeds(i)(1))
        Next
    End Sub

    Public Function AddOne() As EduCurriculumEditForm
        Dim seeds As String()()
        seeds = New String()() {
            New String() {"1학기", "국"},
            New String() {"2학기", "국"},
            New String() {"1학기", "수"},
            New String() {"2학기", "수"}
        }

        ' Picks the first seed pair (semester, subject) not already held by a live open form; if
        ' all four are open, a default form is requested instead.
        For Each s In seeds
            Dim semester = s(0)
            Dim subj = s(1)
            Dim exists = EduCurriculumEditForm.OpenInstances.Any(
                Function(f) Not f.IsDisposed AndAlso f.Semester = semester AndAlso f.SubjectCode = subj)
            If Not exists Then
                Return AddOneWith(semester, subj)
            End If
        Next

        ' 4개 다 있으면 기본값으로 추가
        Return AddOneWith("", "")
    End Function

    Public Function AddOneWith(initialHakki As String,
                               initialSubject As String) As EduCurriculumEditForm

        ' 용량 관리
        If EduCurriculumEditForm.OpenInstances.Count >= MAX_INSTANCES Then
            ' The cap is checked against OpenInstances, so forms opened outside this module count
            ' too; at the cap a message is shown and Nothing returned.
            EduMsg.Show(String.Format("최대 {0}개까지 동시 편집 가능합니다.", MAX_INSTANCES),
                            "듀얼 편집",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
            Return Nothing
        End If

        ' 작은 리셋 경로 지원: AddOneWith("","")
        SyncSlotsFromOpenInstances()
        ' Syncing first lets forms opened elsewhere claim their slots before a free one is chosen;
        ' -1 means all four slots are taken.
        Dim idx As Integer = FindFirstEmptySlot()
        If idx < 0 Then Return Nothing

        Dim f As EduCurriculumEditForm
        ' Two empty arguments select the parameterless constructor instead of a seeded one.
        If initialHakki = "" AndAlso initialSubject = "" Then
            f = New EduCurriculumEditForm()
        Else
            f = New EduCurriculumEditForm(initialHakki, initialSubject)
        End If

        ' The tag is the 1-based slot number, e.g. slot index 2 gives "L3".
        f.Tag = String.Format("L{0}", idx + 1)
        slotMap(idx) = f

        ' 제목 세팅(없으면 생략)
        Try
            ' Any exception while building the caption is swallowed and the title is left as it
            ' was.
            f.Text = String.Format("교육과정 [{0}] {1}학년 {2} {3}",
                                   f.Tag, f.GradeLevel, f.Semester, f.SubjectCode)
        Catch
        End Try

        ' Manual start position so the bounds set by the tiling code apply instead of default
        ' placement.
        f.StartPosition = FormStartPosition.Manual
        f.Show()
        ' Pending window messages are processed before the layout pass moves the form.
        Application.DoEvents()

        ' With a single open form ApplyLayoutForCount moves nothing, so the first form keeps its
        ' own bounds.
        ApplyLayoutForCount(EduCurriculumEditForm.OpenInstances.Count)

        Return f
    End Function

    Public Sub OnFormClosed(f As EduCurriculumEditForm)
        ' 1) 슬롯 즉시 제거
        For i = 0 To MAX_INSTANCES - 1
            ' Frees the closing form's slot before the survivors are gathered.
            If slotMap(i) Is f Then slotMap(i) = Nothing
        Next

        ' 2) 살아있는 창을 새로 모은다
        ' 과거 슬롯부터 유지
        Dim alive = slotMap.
            Where(Function(x) x IsNot Nothing AndAlso Not x.IsDisposed).
            ToList()

        ' 과거 슬롯에 빠진 창(드문 케이스 방어)
        For Each inst In EduCurriculumEditForm.OpenInstances.ToList()
            ' Adds live forms that hold no slot, excluding the closing form even if OpenInstances
            ' still lists it.
            If inst IsNot Nothing AndAlso inst IsNot f AndAlso Not inst.IsDisposed Then
                If Not alive.Contains(inst) Then alive.Add(inst)
            End If
        Next

        ' 3) 0~3 슬롯 앞자리로 재배치
        Array.Clear(slotMap, 0, MAX_INSTANCES)
        ' Compacts survivors into the front slots, e.g. with L1, L2, L3 open and L2 closed, the
        ' old L3 moves to slot 1 and is relabelled "L2".
        For i = 0 To alive.Count - 1
            slotMap(i) = alive(i)
            alive(i).Tag = String.Format("L{0}", i + 1)
            Try
                alive(i).Text = String.Format("교육과정 [{0}] {1}학년 {2} {3}",
                                        alive(i).Tag,
                                        alive(i).GradeLevel,
                                        alive(i).Semester,
                                        alive(i).SubjectCode)
            Catch
            End Try
        Next

        ' 4) 빈 자리 채우기 필요 없음!

        ' 5) 레이아웃
        ' 닫힌 뒤 남아있는 창(alive.Count)에 맞춰 배치 (4->3 진입도 즉시 반영)
        Select Case alive.Count
            Case 0
            ' Unlike ApplyLayoutForCount, a single remaining form is stretched over the whole
            ' working area.
            Case 1
                Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
                SetSlotBounds(0, area.X, area.Y, area.Width, area.Height)
            Case Else
                ApplyLayoutForCount(alive.Count)
        End Select
    End Sub

    ''' <summary>
    ''' Compacts and relabels like OnFormClosed but looks only at slotMap, so untracked forms are
    ''' not picked up, and a single form is not resized.
    ''' </summary>
    Public Sub Rearrange()
        ' slotMap에서 null 제외한 경량 리스트 후 앞칸 채우기
        Dim alive = slotMap.Where(Function(x) x IsNot Nothing AndAlso Not x.IsDisposed).ToList()
        Array.Clear(slotMap, 0, MAX_INSTANCES)
        For i = 0 To alive.Count - 1
            slotMap(i) = alive(i)
            alive(i).Tag = String.Format("L{0}", i + 1)
            Try
                alive(i).Text = String.Format("교육과정 [{0}] {1}학년 {2} {3}",
                                        alive(i).Tag,
                                        alive(i).GradeLevel,
                                        alive(i).Semester,
                                        alive(i).SubjectCode)
            Catch
            End Try
        Next
        ApplyLayoutForCount(alive.Count)
    End Sub

    Private Sub ApplyLayoutForCount(n As Integer)
        Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
        Select Case n
            ' One form, or any other count, leaves the windows where they are.
            Case 1
            Case 2 : Tile2H(area)              ' 좌우 2분할
            Case 3 : Tile2Plus1Wide(area)      ' 상단 2칸 / 하단 1칸
            Case 4 : Tile2x2(area)             ' 2x2 고정
        End Select
    End Sub

    ' ---------- 타일 배치 구현 ----------
    Private Sub Tile2H(wa As Rectangle)
        ' Integer division, so an odd width such as 1921 gives two 960-pixel halves and leaves the
        ' last pixel column unused.
        Dim w = wa.Width \ 2
        SetSlotBounds(0, wa.X, wa.Y, w, wa.Height)
        SetSlotBounds(1, wa.X + w, wa.Y, w, wa.Height)
    End Sub

    Private Sub Tile2Plus1Wide(wa As Rectangle)
        ' 상단 두 칸, 하단 한 칸
        Dim w = wa.Width \ 2
        Dim h = wa.Height \ 2
        SetSlotBounds(0, wa.X, wa.Y, w, h)
        SetSlotBounds(1, wa.X + w, wa.Y, w, h)
        ' The third slot spans the full width of the lower half.
        SetSlotBounds(2, wa.X, wa.Y + h, wa.Width, h)
        ' 4번째 슬롯 없음
    End Sub

    Private Sub Tile2x2(wa As Rectangle)
        Dim w = wa.Width \ 2
        Dim h = wa.Height \ 2
        SetSlotBounds(0, wa.X, wa.Y, w, h)
        SetSlotBounds(1, wa.X + w, wa.Y, w, h)
        SetSlotBounds(2, wa.X, wa.Y + h, w, h)
        SetSlotBounds(3, wa.X + w, wa.Y + h, w, h)
    End Sub

    Private Sub SetSlotBounds(slot As Integer, x As Integer, y As Integer, w As Integer, h As Integer)
        Dim f = slotMap(slot)
        ' Empty or disposed slots are skipped, so a layout can safely name more slots than are
        ' filled.
        If f Is Nothing OrElse f.IsDisposed Then Return

        ' MinimumSize 제한 완화
        Try
            ' Lowers MinimumSize toward the tile size, but never below 400x300, so SetBounds can
            ' shrink the form. E.g. minimum 800x600 and a 960x540 tile give 800x540; a 300-wide
            ' tile gives a 400 minimum width, so that form stays wider than its tile.
            If f.MinimumSize.Width > 0 AndAlso f.MinimumSize.Height > 0 Then
                Dim minW = Math.Min(f.MinimumSize.Width, Math.Max(400, w))
                Dim minH = Math.Min(f.MinimumSize.Height, Math.Max(300, h))
                f.MinimumSize = New Size(minW, minH)
            End If
        Catch
        End Try

        ' 창 상태 정상화 후 크기/위치 설정
        Try
            ' A maximized or minimized form is restored first so the new bounds take visible
            ' effect.
            If f.WindowState <> FormWindowState.Normal Then f.WindowState = FormWindowState.Normal
            f.SetBounds(x, y, w, h)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Gives every live open form that has no slot the first free slot and its "L" tag; its caption
    ''' is not updated, and forms beyond four stay without a slot.
    ''' </summary>
    Private Sub SyncSlotsFromOpenInstances()
        For Each inst In EduCurriculumEditForm.OpenInstances.ToList()
            If inst Is Nothing OrElse inst.IsDisposed Then Continue For
            Dim exists As Boolean = False
            For i As Integer = 0 To MAX_INSTANCES - 1
                If slotMap(i) Is inst Then
                    exists = True
                    Exit For
                End If
            Next
            If Not exists Then
                Dim empty As Integer = FindFirstEmptySlot()
                If empty >= 0 Then
                    slotMap(empty) = inst
                    inst.Tag = String.Format("L{0}", empty + 1)
                End If
            End If
        Next
    End Sub

    Private Function FindFirstEmptySlot() As Integer
        For i As Integer = 0 To MAX_INSTANCES - 1
            If slotMap(i) Is Nothing Then Return i
        Next
        ' -1 signals that all slots are filled.
        Return -1
    End Function

End Module
End Namespace

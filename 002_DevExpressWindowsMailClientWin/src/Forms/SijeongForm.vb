' Loads one 학급시정 record per class from SijeongStore, keeps the index of the selected record and a
' changed flag, and lays out a scrollable grid with one column per class, or one per grade, and
' period rows that include a taller lunch block. Loading runs first: it fetches, fills _줄, picks
' the selected record and derives the minute axis. Only after that does the Load handler rearrange
' header and footer controls and fill the day and room lists. Edits write back into the selected
' record and repaint. Environment variables choose what runs when the form is first shown.
Imports System.Runtime.InteropServices
Imports DevExpress.WindowsMailClient.Win.Modules.Sijeong

Namespace Forms
Partial Public Class SijeongForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Holds records in the order SijeongStore.학급목록 returns them; _고른 indexes into this list and
    ''' stays -1 while it is empty, and _바뀜 is set only by 값바뀜.
    ''' </summary>
    Private ReadOnly _줄 As New List(Of 학급시정)()
    Private _고른 As Integer = -1
    Private _바뀜 As Boolean = False

    Private Const 이름폭 As Integer = 86
    Private 줄높이 As Integer = 26
    Private 줄새 As Integer = 3
    Private 머리높이 As Integer = 26
    Private 무리새 As Integer = 10
    Private Const 왼여백 As Integer = 14
    Private Const 위여백 As Integer = 10
    ''' <summary>
    ''' Axis bounds in minutes of the day; the defaults equal the fallback used by 시간축맞추기.
    ''' </summary>
    Private _시작분 As Integer = 520
    Private _끝분 As Integer = 900

    Private ReadOnly clr수업 As Color = Color.FromArgb(91, 155, 213)
    Private ReadOnly clr수업2 As Color = Color.FromArgb(119, 174, 222)
    Private ReadOnly clr급식 As Color = Color.FromArgb(224, 138, 60)
    Private ReadOnly clr쉬는 As Color = Color.FromArgb(232, 238, 245)
    Private ReadOnly clr하교 As Color = Color.FromArgb(244, 247, 250)
    Private ReadOnly clr방씀 As Color = Color.FromArgb(232, 185, 106)
    Private ReadOnly clr방빔 As Color = Color.FromArgb(238, 246, 239)
    Private ReadOnly clr선 As Color = Color.FromArgb(207, 220, 234)
    Private ReadOnly clr이름 As Color = Color.FromArgb(234, 241, 249)
    Private ReadOnly clr이름내 As Color = Color.FromArgb(228, 183, 105)
    Private ReadOnly clr무리 As Color = Color.FromArgb(205, 220, 236)

    ''' <summary>
    ''' Column width, row height and label-column width; 자맞추기 recomputes the first two from the
    ''' panel size.
    ''' </summary>
    Private _열폭 As Integer = 96
    Private _행높이 As Integer = 24
    Private _구분폭 As Integer = 66
    Private _전학년첫교시 As Boolean = False
    Private _옛흠 As List(Of SijeongOld.흠) = Nothing

    Private Const COL몇 As Integer = 106
    Private Const COL시작 As Integer = 200
    Private Const COL분 As Integer = 352
    Private Const COL오 As Integer = 490

    Private components As System.ComponentModel.IContainer = Nothing

    Friend WithEvents numSuup As NumericUpDown
    Friend WithEvents lblSwim As Label
    Friend WithEvents numSwim As NumericUpDown
    Friend WithEvents lblNoli As Label
    Friend WithEvents numNoli As NumericUpDown
    Friend WithEvents rdoByGrade As RadioButton
    Friend WithEvents rdoByClass As RadioButton
    Friend WithEvents btnSame As Button
    Friend WithEvents btnLunch As Button
    Friend WithEvents btnBulk As Button
    Friend WithEvents btnCopyUp As Button
    Friend WithEvents btnFillGrade As Button
    Friend WithEvents btnStd As Button
    Friend WithEvents lblDay As Label
    Friend WithEvents cboDay As ComboBox
    Friend WithEvents chkSimple As CheckBox
    Friend WithEvents cboRoom As ComboBox
    Friend WithEvents pnlGrid As Panel
    Friend WithEvents pnlWarn As Panel
    Friend WithEvents lblWarn As Label
    Friend WithEvents btnFixOld As Button
    Friend WithEvents btnWarnClose As Button
    Friend WithEvents pnlSide As Panel
    Friend WithEvents lblMine As Label
    Friend WithEvents lblInfo As Label
    Friend WithEvents pnlFooter As Panel
    Friend WithEvents lblFoot As Label
    Friend WithEvents btnToRoom As Button
    Friend WithEvents btnHwp As Button
    Friend WithEvents btnClose As Button

    <DllImport("user32.dll", EntryPoint:="PrintWindow")>
    Private Shared Function PrintWindow(hwnd As IntPtr, hdc As IntPtr, flags As UInteger) As Boolean
    End Function

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' If setup fails here, the panel keeps its default buffering and scrolling instead of
        ' stopping the constructor.
        Try
            DoubleBuffered반영(pnlGrid)
            pnlGrid.AutoScroll = True
        Catch
        End Try
        AddHandler pnlGrid.Paint, AddressOf pnlGrid_Paint
        AddHandler pnlGrid.MouseClick, AddressOf pnlGrid_MouseClick
        AddHandler pnlGrid.MouseDoubleClick, AddressOf pnlGrid_MouseDoubleClick
    End Sub

    ''' <summary>
    ''' DoubleBuffered is a protected property of Control, so reflection with NonPublic is the only
    ''' way to set it from outside; any failure is ignored.
    ''' </summary>
    Private Shared Sub DoubleBuffered반영(c As Control)
        Try
            Dim p = GetType(Control).GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
            p.SetValue(c, True, Nothing)
        Catch
        End Try
    End Sub

    Private Sub SijeongForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        불러오기()

        ' The numeric inputs stay hidden but are still filled by 도구줄값넣기.
        lblSuup.Visible = False
        numSuup.Visible = False
        lblSwim.Visible = False
        numSwim.Visible = False
        lblNoli.Visible = False
        numNoli.Visible = False
        btnSame.Visible = False
        btnCopyUp.Visible = False
        btnLunch.Visible = False

        btnBulk.Location = New Point(rdoByClass.Right + 24, btnBulk.Top)
        btnStd.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        btnStd.Location = New Point(btnBulk.Right + 10, btnBulk.Top)

        ' Moves btnSave into the footer left of btnClose with a 10-pixel gap, then puts btnToRoom
        ' left of btnSave.
        pnlHeader.Controls.Remove(btnSave)
        pnlFooter.Controls.Add(btnSave)
        btnSave.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnSave.Size = New Size(100, btnClose.Height)
        btnSave.Location = New Point(btnClose.Left - btnSave.Width - 10, btnClose.Top)
        btnToRoom.Location = New Point(btnSave.Left - btnToRoom.Width - 10, btnToRoom.Top)
        lblFoot.Visible = False

        EasyEduDesign.ApplyHwpButton(btnHwp, Nothing)
        btnHwp.Location = New Point(pnlHeader.Width - btnHwp.Width - 16, 4)

        ' _줄 is already loaded at this point, so the count shown is the number of classes read.
        lblSchool.Text = If(AppSettings.gSchool, "우리 학교") & "  " & _줄.Count & "학급"

        cboDay.Items.AddRange(New Object() {"월요일", "화요일", "수요일", "목요일", "금요일"})
        cboDay.SelectedIndex = 0

        cboRoom.Items.Add("모든 방")
        For Each 방이름 As String In SijeongRoom.방이름들()
            cboRoom.Items.Add(방이름)
        Next
        ' Preselects the first real room when one exists, otherwise "모든 방".
        cboRoom.SelectedIndex = If(cboRoom.Items.Count > 1, 1, 0)

        도구줄값넣기()
        옆칸갱신()
        옛자료검사()

        ' When the log variable is "1", only the verify-and-close run is hooked and the other
        ' Shown actions are skipped.
        If System.Environment.GetEnvironmentVariable("EASYEDU_SIJEONGLOG") = "1" Then
            AddHandler Me.Shown, Sub() RunVerifyAndClose()
        Else
            If System.Environment.GetEnvironmentVariable("EASYEDU_024TIMECAP") = "1" AndAlso _줄.Count > 0 Then
                AddHandler Me.Shown, Sub() FixFirstPeriodTime()
            End If

            ' The Count check matters because All returns True on an empty list; bulk entry opens
            ' when forced or when no record has a lunch start that 학급시정.분 turns into a
            ' non-negative value.
            Dim bulkOpen = _줄.Count > 0 AndAlso (System.Environment.GetEnvironmentVariable("EASYEDU_BULKOPEN") = "1" OrElse _줄.All(Function(v) 학급시정.분(v.급식시작) < 0))
            If bulkOpen Then
                AddHandler Me.Shown, Sub() BulkInsertAll()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Server errors are swallowed so the local store is still read.
    ''' </summary>
    Private Sub 불러오기()
        Try
            SijeongStore.서버에서받기("")
        Catch
        End Try

        _줄.Clear()
        For Each 열쇠 As Tuple(Of Integer, Integer) In SijeongStore.학급목록()
            _줄.Add(SijeongStore.읽기(열쇠.Item1, 열쇠.Item2, ""))
        Next
        ' With no classes, _고른 stays -1 and the axis keeps its current bounds.
        If _줄.Count = 0 Then Return
        ' Selects the class matching AppSettings grade and class, or the first record when none
        ' matches.
        Dim 고른번 = _줄.FindIndex(Function(v) v.학년 = AppSettings.gHaknyun AndAlso v.반 = AppSettings.gBan)
        _고른 = If(고른번 >= 0, 고른번, 0)
        시간축맞추기()
    End Sub

    ''' <summary>
    ''' Takes the earliest first-entry start and the latest last-entry start across every class's 하루
    ''' list; it uses First and Last, so it relies on each list being in time order.
    ''' </summary>
    Private Sub 시간축맞추기()
        Dim 앞 As Integer = 1440
        Dim 뒤 As Integer = 0
        For Each v In _줄
            Dim 줄도 = v.하루()
            If 줄도.Count = 0 Then Continue For
            앞 = Math.Min(앞, 줄도.First.시작)
            뒤 = Math.Max(뒤, 줄도.Last.시작)
        Next
        ' Covers no entries at all and a span of zero or less.
        If 앞 >= 뒤 Then
            앞 = 520
            뒤 = 900
        End If
        ' The axis is rounded to 10-minute steps. Example: 앞 520 gives 500, and 뒤 900 gives 930.
        ' 뒤 is the start of the last entry, so the +39 leaves room for its length.
        _시작분 = (앞 - 20) \ 10 * 10
        _끝분 = (뒤 + 39) \ 10 * 10
    End Sub

    ''' <summary>
    ''' Handlers are detached so loading values does not fire 값바뀜 and mark the form changed. Each
    ''' value is clamped because NumericUpDown throws when Value is outside Minimum..Maximum.
    ''' </summary>
    Private Sub 도구줄값넣기()
        If _고른 < 0 OrElse _고른 >= _줄.Count Then Return
        Dim v = _줄(_고른)
        RemoveHandler numSuup.ValueChanged, AddressOf 값바뀜
        RemoveHandler numSwim.ValueChanged, AddressOf 값바뀜
        RemoveHandler numNoli.ValueChanged, AddressOf 값바뀜
        numSuup.Value = Math.Max(numSuup.Minimum, Math.Min(numSuup.Maximum, CDec(v.수업분)))
        numSwim.Value = Math.Max(numSwim.Minimum, Math.Min(numSwim.Maximum, CDec(v.쉬는분)))
        numNoli.Value = Math.Max(numNoli.Minimum, Math.Min(numNoli.Maximum, CDec(v.중간놀이분)))
        AddHandler numSuup.ValueChanged, AddressOf 값바뀜
        AddHandler numSwim.ValueChanged, AddressOf 값바뀜
        AddHandler numNoli.ValueChanged, AddressOf 값바뀜
    End Sub

    Private Sub cboRoom_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboRoom.SelectedIndexChanged
        pnlGrid.Invalidate()
        옆칸갱신()
    End Sub

    Private Sub chkSimple_CheckedChanged(sender As Object, e As EventArgs) Handles chkSimple.CheckedChanged
        pnlGrid.Invalidate()
    End Sub

    Private Sub cboDay_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboDay.SelectedIndexChanged
        ' The room cache is cleared before repainting so the newly chosen day is drawn.
        SijeongRoom.캐시비우기()
        pnlGrid.Invalidate()
        옆칸갱신()
    End Sub

    ''' <summary>
    ''' Copies all three inputs into the selected record, clears 물려받음, and recomputes the axis,
    ''' because the lengths change the times.
    ''' </summary>
    Private Sub 값바뀜(sender As Object, e As EventArgs)
        If _고른 < 0 OrElse _고른 >= _줄.Count Then Return
        Dim v = _줄(_고른)
        v.수업분 = Convert.ToInt32(numSuup.Value)
        v.쉬는분 = Convert.ToInt32(numSwim.Value)
        v.중간놀이분 = Convert.ToInt32(numNoli.Value)
        v.물려받음 = False
        _바뀜 = True
        시간축맞추기()
        pnlGrid.Invalidate()
        옆칸갱신()
    End Sub

    ''' <summary>
    ''' Clamps 급식앞교시 to 3..5, adds one, then caps it at 최대교시 (at least 1). Example: 급식앞교시 4 and 최대교시
    ''' 6 give 5; 급식앞교시 7 and 최대교시 4 give 4.
    ''' </summary>
    Private Shared Function 뒤첫교시(v As 학급시정) As Integer
        Return Math.Min(Math.Max(1, v.최대교시), Math.Min(5, Math.Max(3, v.급식앞교시)) + 1)
    End Function

    ''' <summary>
    ''' Example with _행높이 24 (tall height CInt(69.6) = 70), 최대교시 6 and 급식앞교시 4: periods 1–4 at y 58,
    ''' 82, 106, 130; lunch at 154; period 5 at 224 with height 70; period 6 at 294, ending at 318.
    ''' </summary>
    Private Function 열조각(v As 학급시정) As List(Of 조각)
        Dim 기본 = _행높이
        Dim 기본높이 As Integer = CInt(_행높이 * 2.9)

        Dim 전체 = Math.Max(2, v.최대교시)
        ' Capping at 전체-1 keeps at least one period after lunch, and 전체 is at least 2.
        Dim 급식앞 = Math.Min(Math.Min(5, Math.Max(3, v.급식앞교시)), 전체 - 1)
        Dim y = 위여백 + _행높이 * 2

        Dim 줄들 As New List(Of 조각)
        For t = 1 To 급식앞
            줄들.Add(New 조각 With {.구분 = CStr(t) & "교시", .Row = y, .높이 = 기본})
            y += 기본
        Next
        줄들.Add(New 조각 With {.구분 = "급 식", .Row = y, .높이 = 기본높이})
        y += 기본높이
        줄들.Add(New 조각 With {.구분 = CStr(급식앞 + 1) & "교시", .Row = y, .높이 = 기본높이})
        y += 기본높이
        For t = 급식앞 + 2 To 전체
            줄들.Add(New 조각 With {.구분 = CStr(t) & "교시", .Row = y, .높이 = 기본})
            y += 기본
        Next
        Return 줄들
    End Function

    ''' <summary>
    ''' In grade view, keeps the first record of each run of equal 학년, so a grade split into
    ''' non-adjacent runs appears more than once.
    ''' </summary>
    Private Function 보일줄() As List(Of 학급시정)
        If rdoByClass IsNot Nothing AndAlso rdoByClass.Checked Then
            Return _줄
        End If
        Dim 학년대표 As New List(Of 학급시정)
        For Each v In _줄
            If 학년대표.Count = 0 OrElse 학년대표(학년대표.Count - 1).학년 <> v.학년 Then
                학년대표.Add(v)
            End If
        Next
        Return 학년대표
    End Function

    Private Sub rdo보기바뀜(sender As Object, e As EventArgs) Handles rdoByGrade.CheckedChanged, rdoByClass.CheckedChanged
        자맞추기()
        pnlGrid.Invalidate()
    End Sub

    ''' <summary>
    ''' Scans every record, not only the visible columns, and never returns less than the bottom of
    ''' the two header rows.
    ''' </summary>
    Private Function 하교Y() As Integer
        Dim y = 위여백 + _행높이 * 2
        For Each v In _줄
            Dim 조각들 = 열조각(v)
            If 조각들.Count > 0 Then
                y = Math.Max(y, 조각들(조각들.Count - 1).Row + 조각들(조각들.Count - 1).높이)
            End If
        Next
        Return y
    End Function

    ''' <summary>
    ''' Example: client width 900 leaves 900-66-46 = 788, so 10 columns get 78 each, within 56..110.
    ''' Client height 600 gives (600-10-30-250)/13.8 ≈ 22.5, rounded by CInt to 22, within 18..28.
    ''' </summary>
    Private Sub 자맞추기()
        Try
            Dim 보이는수 = Math.Max(1, 보일줄().Count)
            Dim 가용폭 = pnlGrid.ClientSize.Width - _구분폭 - 28 - 18
            _열폭 = Math.Max(56, Math.Min(110, 가용폭 \ 보이는수))
            Dim 가용높이 = pnlGrid.ClientSize.Height - 위여백 - 30
            Dim 나눔수 As Integer = CInt((가용높이 - 250) / 13.8)
            _행높이 = Math.Max(18, Math.Min(28, 나눔수))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Adds one more row and 8 pixels below the lowest column.
    ''' </summary>
    Private Function 표높이() As Integer
        Return 하교Y() + _행높이 + 8
    End Function

End Class

End Namespace

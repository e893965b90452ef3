Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class JeondamWeeklyAllocForm
    Inherits EduXtraForm

    ''' <summary>계산 줄 머리(0~10열을 한 칸으로) — 글, 바탕색, 글꼴. 값 칸은 잠근다.</summary>
    Friend NotInheritable Class RowBannerWriter
        ''' <summary>
        ''' The form that owns the sheet; WriteBanner reads only the sheet, but RowBorderWriter
        ''' takes its group-separator colour through this reference.
        ''' </summary>
        Public Owner As JeondamWeeklyAllocForm
        Public Sheet As SheetView

        Public Sub New(other As RowBannerWriter)
            If other IsNot Nothing Then Owner = other.Owner : Sheet = other.Sheet
        End Sub

        ''' <summary>
        ''' Writes the text into column 0, styles and locks columns 0 through COL_GUBUN, and locks
        ''' and centres every data column from COL_DATA1 on. It then merges columns 0..COL_GUBUN
        ''' into one cell. Rows outside the sheet are ignored.
        ''' </summary>
        Friend Sub WriteBanner(row As Integer, text As String, back As Color, font As Font)
            If row < 0 OrElse row >= Sheet.RowCount Then Return
            ' Any existing merge starting at column 0 is removed first, so the later AddSpanCell
            ' starts from an unmerged row; a failure here is swallowed.
            Try : Sheet.RemoveSpanCell(row, 0) : Catch : End Try
            Sheet.Cells(row, 0).Value = text
            For c As Integer = 0 To COL_GUBUN
                Sheet.Cells(row, c).BackColor = back
                Sheet.Cells(row, c).Font = font
                Sheet.Cells(row, c).HorizontalAlignment = CellHorizontalAlignment.Center
                Sheet.Cells(row, c).VerticalAlignment = CellVerticalAlignment.Center
                Sheet.Cells(row, c).Locked = True
            Next
            For c As Integer = COL_DATA1 To Sheet.ColumnCount - 1
                Sheet.Cells(row, c).HorizontalAlignment = CellHorizontalAlignment.Center
                Sheet.Cells(row, c).Locked = True
            Next
            ' Spans one row and COL_GUBUN + 1 columns. A failure to merge is swallowed, leaving
            ' the styled cells unmerged.
            Try : Sheet.AddSpanCell(row, 0, 1, COL_GUBUN + 1) : Catch : End Try
        End Sub
    End Class

    ''' <summary>계산 줄 묶음의 테두리 — 나눔 열엔 왼쪽 진한 선, 묶음 첫 줄 위·끝 줄 아래 선.</summary>
    Friend NotInheritable Class RowBorderWriter
        Public Banner As RowBannerWriter
        Public SeparatorColumns As HashSet(Of Integer)

        Public Sub New(other As RowBorderWriter)
            If other IsNot Nothing Then Banner = other.Banner : SeparatorColumns = other.SeparatorColumns
        End Sub

        ''' <summary>굵게면 위·아래 선을 2, 아니면 1 두께로.</summary>
        Friend Sub ApplyRowBorders(firstRow As Integer, lastRow As Integer, 굵게 As Boolean)
            Dim s = Banner.Sheet
            Dim 선색 = Banner.Owner.clrGroupSep
            For r As Integer = firstRow To Math.Min(lastRow, s.RowCount - 1)
                For c As Integer = 0 To s.ColumnCount - 1
                    Dim 왼 = SeparatorColumns.Contains(c)
                    Dim 위 = (r = firstRow), 아래 = (r = lastRow)
                    If Not (왼 OrElse 위 OrElse 아래) Then Continue For
                    ' LineBorder arguments: colour, width, left, top, right, bottom. Separator
                    ' columns always get width 2, and the right edge is never drawn.
                    s.Cells(r, c).Border = New FarPoint.Win.LineBorder(선색, If(굵게 OrElse 왼, 2, 1), 왼, 위, False, 아래)
                Next
            Next
        End Sub
    End Class

    Friend NotInheritable Class SheetHolder
        Public Owner As JeondamWeeklyAllocForm
        Public Sheet As SheetView

        Public Sub New(other As SheetHolder)
            If other IsNot Nothing Then Owner = other.Owner : Sheet = other.Sheet
        End Sub
    End Class

    ''' <summary>한 줄 아래에 진한 가름선(사람 블록 끝). 나눔 열은 왼쪽 선도 남긴다.</summary>
    Friend NotInheritable Class SpanBorderWriter
        Public Context As SheetHolder
        Public Columns As HashSet(Of Integer)

        Public Sub New(other As SpanBorderWriter)
            If other IsNot Nothing Then Context = other.Context : Columns = other.Columns
        End Sub

        ''' <summary>
        ''' Column 0 is skipped. Each other cell's border is replaced, so any top line set earlier
        ''' on these cells is overwritten by this bottom-plus-separator border.
        ''' </summary>
        Friend Sub ApplySpanBorders(row As Integer)
            Dim s = Context.Sheet
            If row < 0 OrElse row >= s.RowCount Then Return
            For c As Integer = 1 To s.ColumnCount - 1
                s.Cells(row, c).Border = New FarPoint.Win.LineBorder(Context.Owner.clrGroupSep, 2, Columns.Contains(c), False, False, True)
            Next
        End Sub
    End Class

    ''' <summary>학반 목록으로 학년별 반 수를 세고 1행(반 머리)에 반 번호를 쓰며 그 열을 보인다.</summary>
    Friend NotInheritable Class ClassHeaderState
        Public Owner As JeondamWeeklyAllocForm
        Public Sheet As SheetView
        ''' <summary>
        ''' Indexed by grade − 1; each entry counts the class columns already filled for that grade
        ''' and is the offset of the next one.
        ''' </summary>
        Public GradeCounts As Integer()
        ''' <summary>학년 하나에 반이 하나뿐인 학년 수(CountGrade가 끝날 때마다 다시 센다).</summary>
        Public SingleGradeCount As Integer

        Public Sub New(other As ClassHeaderState)
            If other IsNot Nothing Then
                Owner = other.Owner : Sheet = other.Sheet : GradeCounts = other.GradeCounts : SingleGradeCount = other.SingleGradeCount
            End If
        End Sub

        ''' <summary>
        ''' Called once per class-list entry. Grade "3학년" parses to 3. Class "3-2반" keeps the text
        ''' after the last dash, "2", then drops 반. For n = GradeCounts(2) = 1, this writes "2반"
        ''' into column gradeStartCol(2) + 1. Grades outside 1–6 and blank class names are skipped.
        ''' </summary>
        Friend Sub CountGrade(grade As String, cls As String)
            Dim g = 0
            Integer.TryParse(If(grade, "").Replace("학년", "").Trim(), g)
            If g < 1 OrElse g > 6 Then Return
            Dim b = If(cls, "").Trim()
            If b.Contains("-") Then b = b.Substring(b.LastIndexOf("-"c) + 1)
            b = b.Replace("반", "").Trim()
            If b = "" Then Return
            Dim n = GradeCounts(g - 1)
            ' 한 학년에 15반까지만 칸이 있다.
            If n >= 15 Then Return
            Dim col = Owner.gradeStartCol(g - 1) + n
            Sheet.Cells(ROW_BAN, col).Value = b & "반"
            Sheet.Cells(ROW_BAN, col).BackColor = Owner.clrHeaderBg
            Sheet.Cells(ROW_BAN, col).ForeColor = Owner.clrHeaderFg
            Sheet.Cells(ROW_BAN, col).HorizontalAlignment = CellHorizontalAlignment.Center
            Sheet.SetColumnVisible(col, True)
            GradeCounts(g - 1) = n + 1
            ' Recounted from the whole array after every placement, so it always matches
            ' GradeCounts.
            SingleGradeCount = GradeCounts.Where(Function(x) x = 1).Count()
        End Sub
    End Class

    ''' <summary>
    ''' 명부 → 선생님×과목 줄(계획·실시 두 행). 명부에 이름이 있는 선생님(MarkUsedSlot)만, 명부 차례대로
    ''' 한 선생님의 과목 줄을 잇달아 편다(JeondamAutoPlan.줄배정과 같은 차례, 최대과목줄까지).
    ''' </summary>
    Friend NotInheritable Class RosterBuilder
        Public Owner As JeondamWeeklyAllocForm
        ''' <summary>이름이 있는 선생님의 아이디 자리(A-교사 → 0 …).</summary>
        Public UsedSlots As HashSet(Of Integer)
        ''' <summary>
        ''' Collects "name subject" texts for subject rows that found no free slot.
        ''' </summary>
        Public Unplaced As List(Of String)
        ''' <summary>
        ''' Supplies the next slot number; a negative result means no slot is left. PlaceAction
        ''' receives the arguments in FillRow's order.
        ''' </summary>
        Public NextSlot As ResultFactory(Of Integer)
        Public SlotCounter As Integer
        Public PlaceAction As SlotRecordAction(Of Integer, String, String, String, String, String, String)

        Public Sub New(other As RosterBuilder)
            If other IsNot Nothing Then
                Owner = other.Owner : UsedSlots = other.UsedSlots : Unplaced = other.Unplaced
                NextSlot = other.NextSlot : SlotCounter = other.SlotCounter : PlaceAction = other.PlaceAction
            End If
        End Sub

        ''' <summary>
        ''' Teachers with a blank name never get their slot marked, so AddSubjectRows later ignores
        ''' them.
        ''' </summary>
        Friend Sub MarkUsedSlot(id As String, name As String)
            If If(name, "").Trim() <> "" Then UsedSlots.Add(JeondamAutoPlan.아이디자리(id))
        End Sub

        ''' <summary>
        ''' Hands out 0, 1, 2 … in call order, so row placement follows the order of the calls. Once
        ''' 최대과목줄 slots are taken, it returns −1 on every later call.
        ''' </summary>
        Friend Function AllocateSlot() As Integer
            If SlotCounter >= 최대과목줄 Then Return -1
            SlotCounter += 1
            Return SlotCounter - 1
        End Function

        ''' <summary>
        ''' Each subject of a marked teacher takes the next slot. Rooms split on '|' are matched to
        ''' subjects by position, so rooms "A|B" with three subjects give the third subject an empty
        ''' room.
        ''' </summary>
        Friend Sub AddSubjectRows(id As String, name As String, subjects As String, gCount As String, room As String, desc As String)
            If If(id, "").Trim() = "" OrElse Not UsedSlots.Contains(JeondamAutoPlan.아이디자리(id)) Then Return
            Dim 과목들 = JeondamAutoPlan.과목쪼개기(subjects)
            Dim 방들 = If(room, "").Split("|"c)
            For j As Integer = 0 To 과목들.Count - 1
                Dim 자 = NextSlot.Invoke()
                If 자 < 0 Then
                    Unplaced.Add(If(name, "").Trim() & " " & 과목들(j))
                    Continue For
                End If
                PlaceAction.Invoke(자, id.Trim(), If(name, "").Trim(), 과목들(j), If(gCount, ""), If(j < 방들.Length, 방들(j).Trim(), ""), If(desc, ""))
            Next
        End Sub

        ''' <summary>자리 slot(0~) = 계획행 3+slot*2. 두 시트에 같이 쓰고, 맡은 학년 칸만 입력 칸으로 연다.</summary>
        Friend Sub FillRow(slot As Integer, id As String, name As String, subject As String, grade As String, room As String, desc As String)
            ' Slot 2 maps to row ROW_T_FIRST + 4; that row is the plan row and the row after it is
            ' the paired row, and both are made visible.
            Dim f = Owner
            Dim row = ROW_T_FIRST + slot * 2
            Dim 학년들 As New HashSet(Of Integer)
            ' Every digit 1–6 in the grade text counts as a taught grade, so "1,3학년" yields {1,
            ' 3}.
            For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(If(grade, ""), "[1-6]")
                학년들.Add(CInt(m.Value))
            Next
            ' The visible and hidden sheets get identical content. A sheet is skipped if it is
            ' missing or too short to hold both rows.
            For Each s As SheetView In New SheetView() {f.fpAlloc.ActiveSheet, f.fpHidden.ActiveSheet}
                If s Is Nothing OrElse row + 1 >= s.RowCount Then Continue For
                s.Cells(row, COL_SLOT).Value = id
                s.Cells(row, COL_NAME).Value = JeondamGridStyle.표시아이디(name)
                s.Cells(row, COL_SUBJ).Value = subject
                s.Cells(row, COL_GRADE).Value = grade
                s.Cells(row, COL_ROOM).Value = room
                s.Cells(row, COL_DESC).Value = desc
                ' Each grade has 15 class columns, the same limit CountGrade uses. Only taught
                ' grades are unlocked with the input colours; the rest are locked and greyed.
                For gi As Integer = 0 To 5
                    Dim 맡음 = 학년들.Contains(gi + 1)
                    For p As Integer = 0 To 14
                        Dim c = f.gradeStartCol(gi) + p
                        s.Cells(row, c).BackColor = If(맡음, f.clrInputBg, f.clrDisabledBg)
                        s.Cells(row, c).ForeColor = If(맡음, Color.Black, f.clrDisabledFg)
                        s.Cells(row, c).Locked = Not 맡음
                    Next
                Next
                s.SetRowVisible(row, True)
                s.SetRowVisible(row + 1, True)
            Next
            ' Within this method the row number serves as its own number in both lookup tables.
            f._행toNum(row) = row
            f._numTo행(row) = row
            ' Gathers every plan row belonging to one teacher id, in the order the rows were
            ' filled.
            If Not f._사람줄.ContainsKey(id) Then f._사람줄(id) = New List(Of Integer)
            f._사람줄(id).Add(row)
            f.편줄기록.Add(String.Format("행{0} {1} {2} 「{3}」 {4}", row, id, name, subject, grade))
        End Sub
    End Class

    ''' <summary>208 표 한 줄(num, sisu …)을 화면 행에 얹는다. 화면에 없는 번호는 저장 때 그대로 다시 쓰도록 보관.</summary>
    Friend NotInheritable Class ContentLoadState
        Public Owner As JeondamWeeklyAllocForm
        Public Sheet As SheetView
        Public ShowStatus As Boolean

        Public Sub New(other As ContentLoadState)
            If other IsNot Nothing Then Owner = other.Owner : Sheet = other.Sheet : ShowStatus = other.ShowStatus
        End Sub

        ''' <summary>
        ''' The server number is mapped to a screen row. An unmapped number from the visible sheet
        ''' keeps its raw sisu in _화면밖sisu, so it can be written again later.
        ''' </summary>
        Friend Sub ApplyRosterRow(numText As String, sisu As String, makeName As String, makeTime As String)
            Dim num = 0
            If Not Integer.TryParse(If(numText, "").Trim(), num) Then Return
            Dim row = Owner.서버numTo화면행(num)
            If row < 0 OrElse row >= Sheet.RowCount Then
                If Sheet Is Owner.fpAlloc.ActiveSheet Then Owner._화면밖sisu(num) = If(sisu, "")
                Return
            End If
            ' Values are separated by character code 2 and written from COL_DATA1 on; extras
            ' beyond COL_DATA_LAST are dropped. Blank values leave the cell's existing text
            ' untouched.
            Dim 칸들 = If(sisu, "").Split(ChrW(2))
            For i As Integer = 0 To Math.Min(칸들.Length, COL_DATA_LAST - COL_DATA1 + 1) - 1
                Dim v = 칸들(i).Trim()
                If v = "" Then Continue For
                Sheet.Cells(row, COL_DATA1 + i).Text = v
            Next
            If ShowStatus AndAlso If(makeName, "").Trim() <> "" Then
                Try : Owner.lblStatus.Text = "마지막 저장: " & makeName.Trim() & " " & If(makeTime, "").Trim() : Catch : End Try
            End If
        End Sub
    End Class

    ''' <summary>검증용 — 보이는 사람 줄마다 아이디·과목·학년·계획 시수를 한 줄 글로.</summary>
    Friend NotInheritable Class SheetContext
        Public Sheet As SheetView

        Public Sub New(other As SheetContext)
            If other IsNot Nothing Then Sheet = other.Sheet
        End Sub

        ''' <summary>
        ''' Walks only the plan rows (step 2) that are visible. Each non-empty cell other than "."
        ''' is labelled by its grade and class header text, e.g. a grade header plus "2반" followed
        ''' by "=3".
        ''' </summary>
        Friend Function BuildVisibleRowDetails(prefix As String) As List(Of String)
            Dim out As New List(Of String)
            For r As Integer = ROW_T_FIRST To ROW_T_LAST Step 2
                If Not Sheet.GetRowVisible(r) Then Continue For
                Dim 값들 As New List(Of String)
                For c As Integer = COL_DATA1 To COL_DATA_LAST
                    Dim v = If(Sheet.Cells(r, c).Text, "").Trim()
                    If v <> "" AndAlso v <> "." Then 값들.Add(If(Sheet.Cells(ROW_GRADE, c).Text, "") & If(Sheet.Cells(ROW_BAN, c).Text, "") & "=" & v)
                Next
                out.Add(String.Format("{0}행{1} {2} [{3}] 학년「{4}」 소계 {5} : {6}", If(prefix, ""), r, Sheet.Cells(r, COL_SLOT).Text,
                                      Sheet.Cells(r, COL_SUBJ).Text, Sheet.Cells(r, COL_GRADE).Text, Sheet.Cells(r, COL_SUM).Text, String.Join(" ", 값들)))
            Next
            Return out
        End Function
    End Class

    ''' <summary>제목 옆 [1학기]/[2학기] 단추 — 그 학기로 바꾸면 cboHakki 가 다시 읽는다.</summary>
    Friend NotInheritable Class HakkiSelectionAction
        Public Owner As JeondamWeeklyAllocForm
        ''' <summary>
        ''' The copy constructor copies only Owner, so HakkiIndex must be set separately.
        ''' </summary>
        Public HakkiIndex As Integer

        Public Sub New(other As HakkiSelectionAction)
            If other IsNot Nothing Then Owner = other.Owner
        End Sub

        Friend Sub OnSelectHakki(sender As Object, e As EventArgs)
            ' When the index is already selected nothing is assigned, so the combo box does not
            ' reload the same term.
            If Owner.cboHakki.SelectedIndex = HakkiIndex Then Return
            Owner.cboHakki.SelectedIndex = HakkiIndex
        End Sub
    End Class

    ''' <summary>
    ''' 점검창의 [이 자리 시간표 비우기] — 그 자리(slot) 선생님 시간표에서 명부의 과목·학년과 어긋난 칸만 지우고
    ''' 나머지는 그대로 다시 저장한다. 저장되면 True.
    ''' </summary>
    Private Function 어긋난자리비우기Check(slot As String) As Boolean
        ' Subjects and grades are gathered from every plan row whose slot cell matches. An empty
        ' set means no filter on that field. Plan entries with no valid grade or no subject are
        ' always kept. If nothing would be removed, it returns True without saving. It returns
        ' False when loading fails, and otherwise reports whether the save returned a non-negative
        ' result.
        Dim s = fpAlloc.ActiveSheet
        Dim 과목들 As New HashSet(Of String)(StringComparer.Ordinal)
        Dim 학년들 As New HashSet(Of Integer)
        Dim 이름 As String = ""
        For r As Integer = ROW_T_FIRST To ROW_T_LAST Step 2
            If If(s.Cells(r, COL_SLOT).Text, "").Trim() <> slot Then Continue For
            이름 = JeondamGridStyle.이름만(If(s.Cells(r, COL_NAME).Text, ""))
            For Each u As String In If(s.Cells(r, COL_SUBJ).Text, "").Replace(" ", "").Split(","c)
                If u <> "" Then 과목들.Add(u)
            Next
            For Each g In If(s.Cells(r, COL_GRADE).Text, "").Replace(" ", "").Split(","c)
                Dim gi As Integer
                If Integer.TryParse(g.Replace("학년", ""), gi) Then 학년들.Add(gi)
            Next
        Next
        Dim plan = EduApiClient.TukPlanLoad(sido, schoolFull, tyear, hakki, slot)
        If plan Is Nothing Then Return False
        Dim 남길 As New List(Of Dictionary(Of String, String))
        For Each en In plan
            Dim g = 0 : Integer.TryParse(If(en.ContainsKey("grade"), en("grade"), "").Replace("학년", "").Trim(), g)
            Dim sj = If(en.ContainsKey("subject"), en("subject"), "").Trim()
            Dim 학년틀림 = 학년들.Count > 0 AndAlso g >= 1 AndAlso Not 학년들.Contains(g)
            Dim 과목틀림 = 과목들.Count > 0 AndAlso sj <> "" AndAlso Not 과목들.Contains(sj)
            If Not 학년틀림 AndAlso Not 과목틀림 Then 남길.Add(en)
        Next
        If 남길.Count = plan.Count Then Return True
        Return EduApiClient.TukPlanSave(sido, schoolFull, tyear, hakki, slot, 이름, MakerId(), DateTime.Now.ToString("yyyy-MM-dd HH:mm"), 남길) >= 0
    End Function

End Class
End Namespace

' Builds a read-only preview grid that compares, for each subject and each semester, the expected
' count against the target count, and adds a totals column and a one-line summary before anything
' is applied. Setup lays out the sheet and fills it, and it hands every difference cell to 차이칸,
' which writes the sign and picks the colour. 표준안모드 only shows the retry button and changes the
' title. 간단모드 hides the grid and summary and shrinks the window so that only the title and buttons
' remain.
Namespace Forms
Public Class BasicFitPreviewForm

#Region "색"
    ''' <summary>
    ''' 차이칸 uses these three colours: positive differences (expected above target), negative
    ''' differences, and zero differences.
    ''' </summary>
    Private ReadOnly clrOver As Color = Color.FromArgb(198, 40, 40)     '초과 (붉은)
    Private ReadOnly clrUnder As Color = Color.FromArgb(21, 101, 192)   '부족 (파란)
    Private ReadOnly clrOk As Color = Color.FromArgb(21, 115, 71)       '정확 (녹색)
    Private ReadOnly clrHead As Color = Color.FromArgb(47, 111, 180)
    Private ReadOnly clrRowHead As Color = Color.FromArgb(240, 245, 252)
#End Region

    ''' <summary>
    ''' 표1=1학기, 표2=2학기. (과목, 예상주, 목표주) 튜플.
    ''' 적용 전에 결과를 미리 보여 주는 자리.
    ''' </summary>
    Public Sub Setup(표1 As List(Of Tuple(Of String, Integer, Integer)),
                           표2 As List(Of Tuple(Of String, Integer, Integer)),
                           채움1 As Integer, 등교1 As Integer, 오차1 As Integer,
                           채움2 As Integer, 등교2 As Integer, 오차2 As Integer)
        ' The Catch is empty, so any exception stops the build silently. For example, ToDictionary
        ' throws if one semester's list has the same subject twice. The sheet is then left
        ' part-filled and the window size is not changed.
        Try
            '과목 열 합집합 (1·2학기 같이 보이게 — 둘 다 0인 교과도 행은 살린다)
            Dim 과목들 As New List(Of String)
            ' The union keeps first-seen order: semester-1 subjects come first, then subjects that
            ' appear only in semester 2 are appended.
            For Each t In 표1
                If Not 과목들.Contains(t.Item1) Then 과목들.Add(t.Item1)
            Next
            For Each t In 표2
                If Not 과목들.Contains(t.Item1) Then 과목들.Add(t.Item1)
            Next

            ' These are lookups by subject. A subject that is missing from one semester reads as 0
            ' expected and 0 target in that semester's rows.
            Dim m1 = 표1.ToDictionary(Function(t) t.Item1, Function(t) t)
            Dim m2 = 표2.ToDictionary(Function(t) t.Item1, Function(t) t)

            With fpPrev_Sheet1
                ' Reset clears earlier cells and styles, so calling Setup again rebuilds the grid
                ' from scratch.
                .Reset()
                ' With 5 subjects there are 6 columns, and index 5 holds the totals.
                .ColumnCount = 과목들.Count + 1   '마지막 = 합계
                .RowCount = 6                     '1학기 예상/목표/차이, 2학기 예상/목표/차이

                .ColumnHeader.RowCount = 1
                .RowHeader.ColumnCount = 1
                .RowHeader.Columns(0).Width = 110.0F

                For c As Integer = 0 To 과목들.Count - 1
                    .ColumnHeader.Cells(0, c).Text = 과목들(c)
                    .Columns(c).Width = 66.0F
                Next
                .ColumnHeader.Cells(0, 과목들.Count).Text = "합계"
                .Columns(과목들.Count).Width = 78.0F

                '열 머리글 짙은 파랑
                For c As Integer = 0 To .ColumnCount - 1
                    .ColumnHeader.Cells(0, c).BackColor = clrHead
                    .ColumnHeader.Cells(0, c).ForeColor = Color.White
                    .ColumnHeader.Cells(0, c).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                    .ColumnHeader.Cells(0, c).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                Next

                '행 머리글 (1학기 블록 / 2학기 블록)
                Dim 행이름(5) As String
                행이름(0) = "1학기 예상" : 행이름(1) = "1학기 목표" : 행이름(2) = "차이"
                행이름(3) = "2학기 예상" : 행이름(4) = "2학기 목표" : 행이름(5) = "차이"
                ' Every data cell is locked, so the preview cannot be edited.
                For r As Integer = 0 To 5
                    .RowHeader.Cells(r, 0).Text = 행이름(r)
                    .RowHeader.Cells(r, 0).BackColor = clrRowHead
                    .RowHeader.Cells(r, 0).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                    .RowHeader.Cells(r, 0).ForeColor = Color.FromArgb(44, 62, 80)
                    .RowHeader.Cells(r, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    .Rows(r).Height = 30.0F
                    For c As Integer = 0 To .ColumnCount - 1
                        .Cells(r, c).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                        .Cells(r, c).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                        .Cells(r, c).Font = New Font("맑은 고딕", 10.0F)
                        .Cells(r, c).Locked = True
                    Next
                Next
                For c As Integer = 0 To .ColumnCount - 1
                    .Cells(2, c).BackColor = Color.FromArgb(250, 252, 255)
                    .Cells(5, c).BackColor = Color.FromArgb(250, 252, 255)
                Next

                ' The slots match the row indexes, and slots 2 and 5 stay unused. The total
                ' difference comes from the summed columns. For example, expected 3 and 4 against
                ' targets 2 and 6 gives +1 and -2 per subject, and the total cell shows 7 - 8 =
                ' -1.
                Dim 합1g(5) As Integer
                For i As Integer = 0 To 과목들.Count - 1
                    Dim gk = 과목들(i)
                    Dim p1 As Integer = 0, t1 As Integer = 0, p2 As Integer = 0, t2 As Integer = 0
                    ' On a single-line If, both colon-separated assignments run only when the key
                    ' exists.
                    If m1.ContainsKey(gk) Then p1 = m1(gk).Item2 : t1 = m1(gk).Item3
                    If m2.ContainsKey(gk) Then p2 = m2(gk).Item2 : t2 = m2(gk).Item3

                    '1학기 예상/목표/차이
                    .Cells(0, i).Text = p1.ToString()
                    .Cells(1, i).Text = t1.ToString()
                    차이칸(fpPrev_Sheet1, 2, i, p1 - t1)
                    '2학기
                    .Cells(3, i).Text = p2.ToString()
                    .Cells(4, i).Text = t2.ToString()
                    차이칸(fpPrev_Sheet1, 5, i, p2 - t2)

                    합1g(0) += p1 : 합1g(1) += t1 : 합1g(3) += p2 : 합1g(4) += t2
                Next

                Dim 합열 = 과목들.Count   '합계 열
                .Cells(0, 합열).Text = 합1g(0).ToString()
                .Cells(1, 합열).Text = 합1g(1).ToString()
                차이칸(fpPrev_Sheet1, 2, 합열, 합1g(0) - 합1g(1))
                .Cells(3, 합열).Text = 합1g(3).ToString()
                .Cells(4, 합열).Text = 합1g(4).ToString()
                차이칸(fpPrev_Sheet1, 5, 합열, 합1g(3) - 합1g(4))

                ' This runs after 차이칸, so the totals column ends up bold in every row, including a
                ' zero shown as ✓.
                For r As Integer = 0 To 5
                    .Cells(r, 합열).Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
                Next
            End With

            '윗머리글 요약 (아직 저장 전)
            Dim 오차합 = 오차1 + 오차2
            ' Only a positive 오차합 gets the remaining-error wording. Zero or a negative value shows
            ' the exact-match message.
            lblSummary.Text = $"1학기 채움 {채움1}칸(등교일 {등교1}일) · 2학기 채움 {채움2}칸(등교일 {등교2}일)" &
              If(오차합 > 0, $"    남은 오차 ±{오차합} — 연간시간표 [AI 시수맞춤] 한 번이면 0이 됩니다",
                                  "    이 시간표대로면 연간 시수가 딱 맞습니다 ✓")

            'ClientSize 크기 — 과목 열 수 따라
            Dim 가로값 = 110 + 과목들.Count * 66 + 78 + 40
            ' The width is clamped between 760 and 1500. For example, 3 subjects gives 426, which
            ' becomes 760; 10 gives 888, which is kept; 25 gives 1878, which becomes 1500. The
            ' height is fixed at 342.
            ClientSize = New Size(Math.Max(760, Math.Min(1500, 가로값)), 342)   ' 가로
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' 표준안 모드 — 다른 안 보기 단추를 보이고 제목에 안 번호를 붙인다.
    ''' </summary>
    Public Sub 표준안모드(표준있음 As Boolean, seed As Integer)
        Try
            btnRetry.Visible = True   '다른 안 보기 단추
            ' When 표준있음 is False, seed 1 or lower gives the plain title and seed 3 gives "안 #3".
            lblTitle.Text = If(표준있음, $"자동 만들기 — 전국 표준안 #{seed}",
                                           If(seed > 1, $"자동 만들기 — 안 #{seed}", "자동 만들기"))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' ★v2단순화 — 짧은 창.
    ''' 표·요약줄 없이 제목과 버튼만 남긴다.
    ''' </summary>
    Public Sub 간단모드()
        Try
            Text = "자동 만들기"
            fpPrev.Visible = False
            lblSummary.Visible = False
            lblTitle.Font = New Font("맑은 고딕", 11.0F, FontStyle.Bold)
            lblTitle.Location = New Point(16, 11)
            lblTitle.Text = "자동 만들기"
            headerPanel.Height = 42
            ' The buttons are placed right to left from this width. Cancel starts at 454, apply at
            ' 336 and retry at 178, all 10 from the top.
            ClientSize = New Size(560, 96)   '창 크기
            btnCancel.SetBounds(ClientSize.Width - 16 - 90, 10, 90, 34)   '취소
            btnApply.Text = "적용"
            btnApply.SetBounds(btnCancel.Left - 8 - 110, 10, 110, 34)
            btnRetry.SetBounds(btnApply.Left - 8 - 150, 10, 150, 34)      '다른 안
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' A positive diff is written as "+n" and a negative one keeps its own minus sign, both in
    ''' bold. Zero becomes ✓ and keeps the font the cell already had.
    ''' </summary>
    Private Sub 차이칸(s As FarPoint.Win.Spread.SheetView, r As Int32, c As Int32, diff As Int32)
        If diff = 0 Then
            s.Cells(r, c).Text = "✓"
            s.Cells(r, c).ForeColor = clrOk
        Else
            s.Cells(r, c).Text = If(diff > 0, "+" & diff, diff.ToString())
            s.Cells(r, c).ForeColor = If(diff > 0, clrOver, clrUnder)
            s.Cells(r, c).Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
        End If
    End Sub
End Class
End Namespace

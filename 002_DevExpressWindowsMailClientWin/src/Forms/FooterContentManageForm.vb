' Edits the ordered list of weekly footer entries for one category in a spreadsheet grid and
' writes the whole list back on save. The constructor builds the grid, fills the category combo
' box and wires events. Each category change and each save goes through LoadCategory, which
' relabels the second text column, reads the stored rows and appends five blank rows.
' RenumberAndFit rewrites the row numbers in column 0 and sizes rows to their text, so it runs
' after every load, add, delete, resize and first show. ApplyColumnFill splits the free grid width
' between the two text columns.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Runtime.InteropServices
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
    ''' <summary>
    ''' 주간학습안내 하단(WeeklyFooterBar)에 매주 순서대로 표시되는 특별콘텐츠 전용 관리 화면.
    ''' 테이블 주간부록(분류: 지혜의글/명언/사자성어/한자/속담/수수께끼)에 .
    ''' 행 순서대로 매주 1개씩 표시된다. 행 추가/삭제 = 순서가 하나씩 앞으로 당겨지거나 새로 추가됨.
    ''' </summary>
    Partial Public Class FooterContentManageForm
        Inherits EduXtraForm

        ''' <summary>
        ''' The value is passed ByRef with a size of 4 bytes to match an Integer attribute; the
        ''' returned result code is ignored by the callers.
        ''' </summary>
        <DllImport("dwmapi.dll")>
        Private Shared Function DwmSetWindowAttribute(hwnd As IntPtr, attr As Integer, ByRef attrValue As Integer, attrSize As Integer) As Integer
        End Function

        ''' <summary>
        ''' The array order is the combo box order, and index 0 is the fallback category when no
        ''' start category is given or nothing is selected.
        ''' </summary>
        Private ReadOnly 카테고리목록() As String = {
            "지혜의글", "명언", "사자성어", "한자", "한자 8급", "한자 7급", "속담", "수수께끼", "생활영어", "세계인사말", "상식", "오늘의미션",
            "사자성어퀴즈", "기념일", "안전인성", "순우리말", "바른말고운말"}

        ' 기본 진입 분류 ('' = 목록 첫 번째)
        Private _시작분류 As String = ""

        Public Sub New()
            Me.New("")
        End Sub

        ''' <summary>
        ''' 시작분류 예: "사자성어" → 진입 시 해당 분류로 바로 선택.
        ''' '' 면 목록 첫 번째 항목.
        ''' </summary>
        Public Sub New(시작분류 As String)
            ' If the designer setup fails, the constructor returns right away, so no grid setup,
            ' event wiring or loading happens.
            Try
                InitializeComponent()
            Catch ex As Exception
                EduMsg.Show("InitializeComponent error: " & ex.Message)
                Return
            End Try
            _시작분류 = 시작분류

            Try
                ' EasyEdu 아이콘을 폼 좌상단에 표시
                Try
                    ' The first embedded resource whose name ends with EasyEdu.ico becomes the
                    ' form icon; any failure is swallowed and the default icon stays.
                    Dim asm = System.Reflection.Assembly.GetExecutingAssembly()
                    For Each rn In asm.GetManifestResourceNames()
                        If rn.EndsWith("EasyEdu.ico") Then
                            Using s = asm.GetManifestResourceStream(rn)
                                Me.Icon = New System.Drawing.Icon(s)
                            End Using
                            Exit For
                        End If
                    Next
                Catch
                End Try
                ' Win11: OS 캡션 색/글자 - 다른 자식창과 완전 통일 (파랑 캡션 + 흰 글자)
                Try
                    ' Attributes 35 and 36 set the caption and caption text colours; errors are
                    ' ignored, so systems without these attributes keep the normal caption.
                    DwmSetWindowAttribute(Me.Handle, 35, EasyEduColors.HeaderCaptionRef, 4)  ' DWMWA_CAPTION_COLOR
                    Dim attrWhite As Integer = &HFFFFFF
                    DwmSetWindowAttribute(Me.Handle, 36, attrWhite, 4) ' DWMWA_TEXT_COLOR
                Catch
                End Try

                SetupGrid()
                ApplyColumnFill()
                ' Resizing changes the free width, so the columns are split again and then row
                ' heights are re-measured against the new content width.
                AddHandler Me.Resize, Sub()
                                          ApplyColumnFill()
                                          RenumberAndFit()
                                      End Sub
                AddHandler Me.Shown, Sub()
                                         ApplyColumnFill()
                                         RenumberAndFit()
                                     End Sub

                cmbCategory.Items.Clear()
                cmbCategory.Items.AddRange(카테고리목록)
                ' The index is set before SelectedIndexChanged is wired, so it loads nothing; the
                ' single initial load happens explicitly further down.
                cmbCategory.SelectedIndex = 0
                If _시작분류 <> "" Then
                    ' An unknown start category leaves the selection on the first item.
                    Dim 시작Idx = Array.IndexOf(카테고리목록, _시작분류)
                    If 시작Idx >= 0 Then cmbCategory.SelectedIndex = 시작Idx
                End If
                AddHandler cmbCategory.SelectedIndexChanged, AddressOf OnCategoryChanged
                AddHandler btnAddRow.Click, AddressOf OnAddRow
                AddHandler btnDelRow.Click, AddressOf OnDelRow
                AddHandler btnSave.Click, AddressOf OnSave

                LoadCategory(CurrentCategory())
            Catch ex As Exception
                EduMsg.Show("Constructor error: " & ex.Message)
            End Try
        End Sub

        Private Function CurrentCategory() As String
            ' Falls back to the first category when the combo box has no selection.
            If cmbCategory.SelectedItem Is Nothing Then Return 카테고리목록(0)
            Return cmbCategory.SelectedItem.ToString
        End Function

        Private Sub SetupGrid()
            With fpGrid_Sheet1
                Dim txt As New TextCellType
                txt.WordWrap = True
                txt.Multiline = True
                ' Column 1 wraps multi-line text, which RenumberAndFit relies on when it measures
                ' row heights.
                .Columns(1).CellType = txt
                .Columns(1).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(2).HorizontalAlignment = CellHorizontalAlignment.Left
                .Columns(2).VerticalAlignment = CellVerticalAlignment.Center
                .Columns(0).BackColor = Color.FromArgb(235, 240, 248)
            End With
        End Sub

        Private Sub ApplyColumnFill()
            Try
                With fpGrid_Sheet1
                    ' Starts from the DPI ratio, then prefers the ratio of the rendered width of
                    ' cell (0,0) to column 0's logical width when that can be read.
                    Dim scale As Double = DeviceDpi / 96.0
                    Try
                        Dim part = fpGrid.GetCellRectangle(0, 0, 0, 0)
                        If part.Width > 0 AndAlso .Columns(0).Width > 0 Then
                            scale = CDbl(part.Width) / CDbl(.Columns(0).Width)
                        End If
                    Catch
                    End Try
                    ' An implausible scale below 0.5 is replaced by 1.0.
                    If scale < 0.5 Then scale = 1.0
                    ' Subtracts the scaled number column and a 30-pixel margin. Example: client
                    ' 930, column 0 width 40, scale 1.5 gives 930 - 60 - 30 = 840 px, so logicalW
                    ' = 560 and each text column gets 280; for 561 the split is 280 and 281.
                    Dim fieldPx = CDbl(fpGrid.ClientSize.Width) - (CDbl(.Columns(0).Width) * scale) - 30.0
                    Dim logicalW = CInt(fieldPx / scale)
                    ' Below 300 logical units the current widths are kept, which avoids squeezing
                    ' columns while the form is tiny.
                    If logicalW < 300 Then Exit Sub
                    .Columns(1).Width = CSng(logicalW \ 2)
                    .Columns(2).Width = CSng(logicalW - (logicalW \ 2))
                End With
            Catch
            End Try
        End Sub

        Private Sub LoadCategory(cat As String)
            With fpGrid_Sheet1
                Select Case cat
                    ' Only the caption of column 2 changes per category; the data is always read
                    ' from 내용 into column 1 and from 출처 into column 2. Categories without a case,
                    ' such as 속담, get the default caption.
                    Case "명언"
                        .Columns(2).Label = "제목(인물)"
                    Case "수수께끼"
                        .Columns(2).Label = "정답"
                    Case "한자", "한자 8급", "한자 7급"
                        .Columns(2).Label = "뜻풀이(선택)"
                    Case "지혜의글"
                        .Columns(2).Label = "장:절 (내용=주제|말씀)"
                    Case "사자성어"
                        .Columns(2).Label = "뜻"
                    Case "생활영어"
                        .Columns(2).Label = "해석"
                    Case "세계인사말"
                        .Columns(2).Label = "나라·뜻"
                    Case "순우리말"
                        .Columns(2).Label = "뜻"
                    Case "바른말고운말"
                        .Columns(2).Label = "설명"
                    Case "사자성어퀴즈"
                        .Columns(2).Label = "정답"
                    Case "기념일", "안전인성", "상식", "오늘의미션"
                        .Columns(2).Label = "비고(선택)"
                    Case Else
                        .Columns(2).Label = "출처(선택)"
                End Select

                ' Clearing to zero rows first drops the previous category's cells before the new
                ' rows are written.
                .RowCount = 0
                Dim tb = EasyEduDb.Get주간부록(cat, "A")
                Dim n As Integer = If(tb Is Nothing, 0, tb.Rows.Count)
                ' Five empty rows follow the stored ones for new entries; a Nothing table gives
                ' just the five blanks.
                .RowCount = n + 5
                For i As Integer = 0 To n - 1
                    .Cells(i, 1).Value = Convert.ToString(tb.Rows(i)("내용"))
                    .Cells(i, 2).Value = Convert.ToString(tb.Rows(i)("출처"))
                Next
                RenumberAndFit()
                lblStatus.Text = cat & " : " & n & "개 (매주 순서대로 1개씩 표시)"
            End With
        End Sub

        Private Sub RenumberAndFit()
            With fpGrid_Sheet1
                ' 14 px are kept for cell padding; a width under 60 px falls back to a measuring
                ' width of 400.
                Dim contentWpx As Integer = CInt(.Columns(1).Width) - 14
                If contentWpx < 60 Then contentWpx = 400
                '측정 폰트 = 그리드 본문 DefaultStyle.Font
                Dim gridFont As Font = .DefaultStyle.Font
                If gridFont Is Nothing Then gridFont = New Font("맑은 고딕", 10.0F)
                For r As Integer = 0 To .RowCount - 1
                    ' Numbers are 1-based display positions and are rewritten on every call, so
                    ' they stay in sequence after inserts and deletes.
                    .Cells(r, 0).Value = (r + 1).ToString()
                    Dim txt As String = Convert.ToString(.Cells(r, 1).Value)
                    Dim rowH As Integer = 26
                    If Not String.IsNullOrEmpty(txt) Then
                        Dim sz As Size = TextRenderer.MeasureText(txt, gridFont,
                            New Size(contentWpx, 0),
                            TextFormatFlags.WordBreak Or TextFormatFlags.TextBoxControl)
                        ' Height is the measured wrapped text plus 10 px, at least 26 and capped
                        ' at 90 below. Example: text measuring 40 px high gives 50; text measuring
                        ' 120 px high is cut to 90.
                        rowH = Math.Max(26, sz.Height + 10)
                    End If
                    If rowH > 90 Then rowH = 90
                    .Rows(r).Height = rowH
                Next
            End With
        End Sub

        Private Sub OnCategoryChanged(sender As Object, e As EventArgs)
            LoadCategory(CurrentCategory())
        End Sub

        Private Sub OnAddRow(sender As Object, e As EventArgs)
            With fpGrid_Sheet1
                ' The new blank row is appended at the end; the new cell is activated and scrolled
                ' into view, with any failure ignored.
                .RowCount += 1
                RenumberAndFit()
                Try
                    .SetActiveCell(.RowCount - 1, 1)
                    fpGrid.ShowActiveCell(VerticalPosition.Bottom, HorizontalPosition.Left)
                Catch
                End Try
            End With
        End Sub

        Private Sub OnDelRow(sender As Object, e As EventArgs)
            With fpGrid_Sheet1
                ' ActiveRowIndex is checked against RowCount, and a status message replaces the
                ' delete when it is out of range.
                Dim idx As Integer = fpGrid.ActiveSheet.ActiveRowIndex
                If idx < 0 OrElse idx >= .RowCount Then
                    lblStatus.Text = "삭제할 행을 먼저 선택하세요."
                    Exit Sub
                End If
                ' Later rows move up by one, so the renumbering that follows shifts their
                ' displayed positions.
                .RemoveRows(idx, 1)
                RenumberAndFit()
            End With
        End Sub

        Private Sub OnSave(sender As Object, e As EventArgs)
            Try
                Dim cat As String = CurrentCategory()
                With fpGrid_Sheet1
                    Dim 내용목록 As New List(Of String)
                    Dim 출처목록 As New List(Of String)
                    ' Every grid row is sent in display order, blank rows included, as two
                    ' parallel lists of equal length.
                    For r As Integer = 0 To .RowCount - 1
                        내용목록.Add(Convert.ToString(.Cells(r, 1).Value))
                        출처목록.Add(Convert.ToString(.Cells(r, 2).Value))
                    Next
                    EasyEduDb.Replace주간부록(cat, 내용목록, 출처목록)
                End With
                ' Reloading shows what was stored and restores the five trailing blank rows; if
                ' the save throws, the reload is skipped and the edits stay in the grid.
                LoadCategory(cat)
                lblStatus.Text = cat & " 저장 완료"
            Catch ex As Exception
                EduMsg.Show("저장 오류: " & ex.Message, "저장", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error)
            End Try
        End Sub

    End Class
End Namespace

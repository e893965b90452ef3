' Builds a per-grade table of annual instructional hours from a hidden spreadsheet. The
' spreadsheet is loaded from a file, stamped with fixed standard hours, adjusted from database
' records, merged, and then split into first- and second-semester hours. All of this runs once in
' the constructor, in a fixed order: school days are counted from the schedule and holiday tables
' before the source sheet is processed, because the split divides by them. Grade buttons only
' re-render from the already computed sheet. Every source-sheet access goes through 1-based row
' and column helpers, so each row number in the mappings is one more than the spreadsheet's own
' index.
Imports System.IO
Imports System.Runtime.InteropServices
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win
Imports DevExpress.WindowsMailClient.Win.Data
Namespace Forms
''' <summary>
''' 연간교육과정 운영시간수 — 1~6학년, 학교자율시간배당 머지 + 보고서 보정 + 학기배분 자동계산
''' </summary>
Partial Public Class AnnualHoursForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Native window-attribute call used only in the constructor; its returned result code is never
    ''' checked.
    ''' </summary>
    <DllImport("dwmapi.dll", EntryPoint:="DwmSetWindowAttribute")>
    Private Shared Function DwmSetWindowAttribute(ByVal hwnd As IntPtr, ByVal attr As Integer,
                                                   ByRef attrValue As Integer, ByVal attrSize As Integer) As Integer
    End Function

    ''' <summary>
    ''' Grade taken from application settings in the constructor; it picks the first grade shown and
    ''' is clamped to 1 through 6.
    ''' </summary>
    Dim thak As Integer = 1
    ''' <summary>
    ''' School year, refreshed from settings in the constructor; it filters the adjustment query and
    ''' appears in the footer text.
    ''' </summary>
    Dim tyear As String = AppSettings.gYear
    ReadOnly basePath As String = AppSettings.GetBasePath()
    ''' <summary>
    ''' Grade currently shown; it indexes gradeButtons as currentGrade - 1 and keys gradeRowMaps, so
    ''' it must stay between 1 and 6.
    ''' </summary>
    Dim currentGrade As Integer = 1
    ''' <summary>
    ''' Set to True only while the constructor shows the first grade.
    ''' </summary>
    Dim isLoading As Boolean = False

    ''' <summary>
    ''' Weekday counts per semester produced by LoadSchoolDays. They stay 0 when the schedule is
    ''' missing or incomplete, and a zero total makes CalcBySchoolDays write nothing.
    ''' </summary>
    Dim sem1SchoolDays As Integer = 0
    Dim sem2SchoolDays As Integer = 0
    Dim totalSchoolDays As Integer = 0
    Dim ratioMode As String = "수업일수"
    ''' <summary>
    ''' Week weights for the week-based split: the second semester gets ratio2 / (ratio1 + ratio2)
    ''' of the annual hours, which with 18 and 16 is 16/34.
    ''' </summary>
    Dim ratio1 As Integer = 18
    Dim ratio2 As Integer = 16
    ''' <summary>
    ''' Selects the school-day split or the week split in CalcSemesterSplit, and the matching footer
    ''' text in ShowGrade.
    ''' </summary>
    Dim ratioUseSchoolDays As Boolean = True

    Private gradeButtons As New List(Of Button)()
    Private activeGradeBtn As Button = Nothing

    ReadOnly clrBlue As Color = Color.FromArgb(41, 171, 226)
    ReadOnly clrFormBg As Color = Color.FromArgb(234, 234, 234)
    ReadOnly clrYellow As Color = Color.FromArgb(255, 255, 200)
    ReadOnly clrLightBlue As Color = Color.FromArgb(230, 245, 255)
    ReadOnly fontHeader As Font = New Font("맑은 고딕", 10, FontStyle.Bold)
    ReadOnly fontData As Font = New Font("맑은 고딕", 10)
    ReadOnly fontDataBold As Font = New Font("맑은 고딕", 10, FontStyle.Bold)

    ''' <summary>
    ''' Hidden spreadsheet holding the rows of all six grades; it is computed during construction,
    ''' and ShowGrade only reads from it.
    ''' </summary>
    Private fpSource As FarPoint.Win.Spread.FpSpread = Nothing

    ' 보고서 행 매핑
    Private Class GradeRowMap
        ''' <summary>
        ''' Row and column numbers of one grade's block in the source sheet, all 1-based as GV and
        ''' SV expect. The standard, merged and adjustment rows are consecutive, which CalcSingleRow
        ''' relies on when it reads two rows above the adjustment row.
        ''' </summary>
        Public KijunRow As Integer
        Public PyeonseongRow As Integer
        Public JeunggamRow As Integer
        Public Sem1Row As Integer
        Public Sem2Row As Integer
        Public AnnualRow As Integer
        Public ColStart As Integer
        Public ColEnd As Integer
        Public SumCol As Integer
    End Class

    ''' <summary>
    ''' Grades 1 and 2 use columns 6 to 12 with the total in column 13; grades 3 to 6 use columns 6
    ''' to 17 with the total in 18. For grade 1, standard hours are in row 4, merged hours in row 5
    ''' and adjustments in row 6, with semester rows 54 and 55 followed by the annual row 56.
    ''' </summary>
    Private ReadOnly gradeRowMaps As New Dictionary(Of Integer, GradeRowMap) From {
        {1, New GradeRowMap With {.KijunRow = 4, .PyeonseongRow = 5, .JeunggamRow = 6, .Sem1Row = 54, .Sem2Row = 55, .AnnualRow = 56, .ColStart = 6, .ColEnd = 12, .SumCol = 13}},
        {2, New GradeRowMap With {.KijunRow = 9, .PyeonseongRow = 10, .JeunggamRow = 11, .Sem1Row = 59, .Sem2Row = 60, .AnnualRow = 61, .ColStart = 6, .ColEnd = 12, .SumCol = 13}},
        {3, New GradeRowMap With {.KijunRow = 15, .PyeonseongRow = 16, .JeunggamRow = 17, .Sem1Row = 65, .Sem2Row = 66, .AnnualRow = 67, .ColStart = 6, .ColEnd = 17, .SumCol = 18}},
        {4, New GradeRowMap With {.KijunRow = 20, .PyeonseongRow = 21, .JeunggamRow = 22, .Sem1Row = 70, .Sem2Row = 71, .AnnualRow = 72, .ColStart = 6, .ColEnd = 17, .SumCol = 18}},
        {5, New GradeRowMap With {.KijunRow = 26, .PyeonseongRow = 27, .JeunggamRow = 28, .Sem1Row = 76, .Sem2Row = 77, .AnnualRow = 78, .ColStart = 6, .ColEnd = 17, .SumCol = 18}},
        {6, New GradeRowMap With {.KijunRow = 31, .PyeonseongRow = 32, .JeunggamRow = 33, .Sem1Row = 81, .Sem2Row = 82, .AnnualRow = 83, .ColStart = 6, .ColEnd = 17, .SumCol = 18}}
    }

    Public Sub New()
        InitializeComponent()
        ' Takes the first embedded resource whose name ends with the icon file name; any failure
        ' leaves the default icon.
        Try
            Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            For Each rn As String In asm.GetManifestResourceNames()
                If rn.EndsWith("EasyEdu.ico") Then
                    Using stream As System.IO.Stream = asm.GetManifestResourceStream(rn)
                        Me.Icon = New System.Drawing.Icon(stream)
                    End Using
                    Exit For
                End If
            Next
        Catch
        End Try
        ' Both window-attribute calls share one Try, so an exception from the first skips the
        ' second, and any exception such as a missing DLL is swallowed.
        Try
            Dim captionColor As Integer = EasyEduColors.HeaderCaptionRef
            DwmSetWindowAttribute(Me.Handle, 35, captionColor, 4)
            Dim textColor As Integer = &HFFFFFF
            DwmSetWindowAttribute(Me.Handle, 36, textColor, 4)
        Catch
        End Try

        ' Guarantees an active sheet before the header settings below and before ShowGrade uses
        ' fpSpread1.ActiveSheet.
        If fpSpread1.Sheets.Count = 0 Then fpSpread1.Sheets.Add(New SheetView())
        fpSpread1.ActiveSheet.ColumnHeader.Visible = False
        fpSpread1.ActiveSheet.RowHeader.Visible = False

        thak = AppSettings.gHaknyun
        tyear = AppSettings.gYear

        CreateGradeButtons()

        ' A failed initialization is ignored; each later database read has its own Try, so the
        ' form still opens with whatever the file supplies.
        Try : EasyEduDb.Initialize(basePath) : Catch : End Try

        ' 학사일정에서 학기별 수업일수 산출
        LoadSchoolDays()

        ' The day counts must already be loaded here, because LoadSourceData ends with the
        ' semester split that divides by them.
        fpSource = New FarPoint.Win.Spread.FpSpread()
        fpSource.Visible = False
        LoadSourceData()

        isLoading = True

        currentGrade = thak
        ' An out-of-range setting falls back to grade 1, which keeps the button index and map
        ' lookup below valid.
        If currentGrade < 1 OrElse currentGrade > 6 Then currentGrade = 1

        SetBtnActive(gradeButtons(currentGrade - 1))
        ShowGrade(currentGrade)

        isLoading = False

        ' Resize is hooked only after the first ShowGrade, which already sets the row heights
        ' itself.
        AddHandler Me.Resize, AddressOf OnFormResize
    End Sub

    Private Sub OnFormResize(sender As Object, e As EventArgs)
        AdjustGridRowHeights()
    End Sub

    Private Sub AdjustGridRowHeights()
        If fpSpread1 Is Nothing OrElse fpSpread1.Sheets.Count = 0 Then Return
        Dim sheet As SheetView = fpSpread1.ActiveSheet
        If sheet.RowCount = 0 Then Return

        ' Skips resizing when fewer than 100 usable pixels remain, keeping the previous heights.
        Dim availableH As Integer = fpSpread1.Height - 10
        If availableH < 100 Then Return

        Dim totalRows As Integer = sheet.RowCount
        ' The header row gets 13% of the usable height, at least 36, and the other rows share the
        ' rest equally, at least 32 each. With a 510-pixel grid: 500 usable, header 65, data rows
        ' CInt(435 / 8) = CInt(54.375) = 54.
        Dim headerH As Integer = Math.Max(36, CInt(availableH * 0.13))
        Dim dataH As Integer = Math.Max(32, CInt((availableH - headerH) / (totalRows - 1)))

        sheet.Rows(0).Height = headerH
        For r As Integer = 1 To totalRows - 1
            sheet.Rows(r).Height = dataH
        Next
    End Sub

    Private Sub CreateGradeButtons()
        ' Buttons are created in grade order, so gradeButtons(g - 1) belongs to grade g; Tag
        ' carries the grade number read back by OnGradeButtonClick.
        For g As Integer = 1 To 6
            Dim btn As New Button()
            btn.Text = g & "학년"
            btn.Tag = g
            btn.FlatStyle = FlatStyle.Flat
            btn.FlatAppearance.BorderColor = clrBlue
            btn.FlatAppearance.BorderSize = 1
            btn.Font = New Font("맑은 고딕", 9.5, FontStyle.Bold)
            btn.Size = New Size(80, 32)
            btn.Margin = New Padding(3, 0, 3, 0)
            btn.BackColor = Color.White
            btn.ForeColor = clrBlue
            btn.Cursor = Cursors.Hand
            AddHandler btn.Click, AddressOf OnGradeButtonClick
            gradeButtonPanel.Controls.Add(btn)
            gradeButtons.Add(btn)
        Next
    End Sub

    ''' <summary>
    ''' Keeps a single highlighted button by restoring the previous one to white-on-blue before
    ''' inverting the new one.
    ''' </summary>
    Private Sub SetBtnActive(btn As Button)
        If activeGradeBtn IsNot Nothing Then
            activeGradeBtn.BackColor = Color.White
            activeGradeBtn.ForeColor = clrBlue
        End If
        activeGradeBtn = btn
        btn.BackColor = clrBlue
        btn.ForeColor = Color.White
    End Sub

    ''' <summary>
    ''' Only re-renders from the precomputed source sheet; a grade change triggers no recalculation
    ''' or database read.
    ''' </summary>
    Private Sub OnGradeButtonClick(sender As Object, e As EventArgs)
        Dim btn As Button = CType(sender, Button)
        Dim grade As Integer = CInt(btn.Tag)
        SetBtnActive(btn)
        currentGrade = grade
        ShowGrade(grade)
    End Sub

    Private Sub LoadSourceData()
        ' Pipeline order: optional template file, fixed standard hours, database adjustments,
        ' merged totals, then the semester split. Each later step returns early when the
        ' spreadsheet has no sheet. SV drops writes outside the sheet's size, so a small sheet
        ' loses values silently.
        Dim srcFile As String = Path.Combine(basePath, "프로그램자료", "전학년시간배당학교자율.ss8")
        If File.Exists(srcFile) Then
            Try : fpSource.Open(srcFile) : Catch : End Try
        End If

        ' The first two steps are guarded separately, so an exception stops only that step and the
        ' calculations still run on whatever the sheet holds.
        Try : FillBaseHoursSrc() : Catch : End Try

        Try : ApplyDbAdjustments() : Catch : End Try

        CalcAllGradeAdjustments()
        CalcSemesterSplit()
    End Sub

    Private Sub FillBaseHoursSrc()
        ' Overwrites each grade's standard row with fixed values, including its total column, and
        ' puts '.' in the last subject column. These writes land only where the loaded sheet is
        ' large enough.
        If fpSource.Sheets.Count = 0 Then Return
        Dim src As SheetView = fpSource.ActiveSheet

        ' 1~2학년 기준시수
        SV(src, 4, 6, "244") : SV(src, 4, 7, "120") : SV(src, 4, 8, "68") : SV(src, 4, 9, "106") : SV(src, 4, 10, "188")
        SV(src, 4, 11, "138") : SV(src, 4, 12, ".") : SV(src, 4, 13, "864")

        SV(src, 9, 6, "238") : SV(src, 9, 7, "136") : SV(src, 9, 8, "76") : SV(src, 9, 9, "118") : SV(src, 9, 10, "212")
        SV(src, 9, 11, "100") : SV(src, 9, 12, ".") : SV(src, 9, 13, "880")

        ' 3~6학년 기준시수
        SV(src, 15, 6, "204") : SV(src, 15, 7, "102") : SV(src, 15, 8, "34") : SV(src, 15, 9, "136") : SV(src, 15, 10, "102")
        ' Column 11 is written as 0 for grades 3 and 4; GetSubjectCols leaves that column out for
        ' those grades, so it is never displayed.
        SV(src, 15, 11, "0") : SV(src, 15, 12, "102") : SV(src, 15, 13, "68") : SV(src, 15, 14, "68") : SV(src, 15, 15, "68")
        SV(src, 15, 16, "102") : SV(src, 15, 17, ".") : SV(src, 15, 18, "986")

        SV(src, 20, 6, "204") : SV(src, 20, 7, "102") : SV(src, 20, 8, "34") : SV(src, 20, 9, "136") : SV(src, 20, 10, "102")
        SV(src, 20, 11, "0") : SV(src, 20, 12, "102") : SV(src, 20, 13, "68") : SV(src, 20, 14, "68") : SV(src, 20, 15, "68")
        SV(src, 20, 16, "102") : SV(src, 20, 17, ".") : SV(src, 20, 18, "986")

        SV(src, 26, 6, "204") : SV(src, 26, 7, "102") : SV(src, 26, 8, "34") : SV(src, 26, 9, "136") : SV(src, 26, 10, "102")
        SV(src, 26, 11, "68") : SV(src, 26, 12, "102") : SV(src, 26, 13, "68") : SV(src, 26, 14, "68") : SV(src, 26, 15, "102")
        SV(src, 26, 16, "102") : SV(src, 26, 17, ".") : SV(src, 26, 18, "1088")

        SV(src, 31, 6, "204") : SV(src, 31, 7, "102") : SV(src, 31, 8, "34") : SV(src, 31, 9, "136") : SV(src, 31, 10, "102")
        SV(src, 31, 11, "68") : SV(src, 31, 12, "102") : SV(src, 31, 13, "68") : SV(src, 31, 14, "68") : SV(src, 31, 15, "102")
        SV(src, 31, 16, "102") : SV(src, 31, 17, ".") : SV(src, 31, 18, "1088")
    End Sub

    Private Sub ApplyDbAdjustments()
        ' Writes database adjustments into each grade's adjustment row. Only records whose
        ' semester-type field equals the odd or even label for the grade's parity are used, and a
        ' grade with no records at all borrows its pair's records (1 with 2, 3 with 4, 5 with 6).
        If fpSource.Sheets.Count = 0 Then Return
        Dim src As SheetView = fpSource.ActiveSheet
        Dim baseRows() As Integer = {6, 11, 17, 22, 28, 33}

        For grade As Integer = 1 To 6
            Dim semType As String = If(grade Mod 2 = 1, "홀수학년", "짝수학년")
            Dim dt As DataTable = Nothing
            Try : dt = EasyEduDb.Get시수조정(grade, tyear) : Catch : End Try

            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                ' Example: grade 3 with no records queries grade 4. A failed query leaves dt
                ' unchanged, so two misses end in Continue For.
                Dim oppositeGrade As Integer = If(grade Mod 2 = 1, grade + 1, grade - 1)
                Try : dt = EasyEduDb.Get시수조정(oppositeGrade, tyear) : Catch : End Try
            End If

            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                Continue For
            End If

            ' Inverts the column-to-name map so record names can be looked up; a name must match
            ' exactly, including the longer names used for grades 1 and 2.
            Dim subjectToCol As New Dictionary(Of String, Integer)
            For Each kvp In GetSubjectColMap(grade)
                subjectToCol(kvp.Value) = kvp.Key
            Next

            Dim annualRow As Integer = baseRows(grade - 1)

            For Each dr As DataRow In dt.Rows
                Dim drSem As String = dr("학기구분").ToString()
                If drSem <> semType Then Continue For
                Dim subName As String = dr("교과명").ToString()
                If Not subjectToCol.ContainsKey(subName) Then Continue For
                Dim colIdx As Integer = subjectToCol(subName)
                ' A zero adjustment writes nothing, so the cell keeps its existing content. A
                ' DBNull or non-numeric value is skipped like a zero adjustment.
                If Not IsNumeric(dr("증감시수")) Then Continue For
                Dim zoomsi As Integer = Convert.ToInt32(dr("증감시수"))
                ' Positive values get an explicit '+', matching what CalcSingleRow adds to
                ' unsigned values. Example: 4 is stored as '+4' and -2 as '-2'.
                If zoomsi > 0 Then SV(src, annualRow, colIdx, "+" & zoomsi)
                If zoomsi < 0 Then SV(src, annualRow, colIdx, zoomsi.ToString())
            Next
        Next
    End Sub

    Private Function GetSubjectColMap(grade As Integer) As Dictionary(Of Integer, String)
        ' Column numbers here must agree with GetSubjectCols and the standard rows. Grades 3 and 4
        ' have no entry for column 11, so no adjustment can reach that column.
        Dim map As New Dictionary(Of Integer, String)

        If grade <= 2 Then
            map.Add(6, "국어") : map.Add(7, "수학") : map.Add(8, "바른생활") : map.Add(9, "슬기로운생활")
            map.Add(10, "즐거운생활") : map.Add(11, "창의적체험활동") : map.Add(12, "학교자율시간")
        ElseIf grade <= 4 Then
            map.Add(6, "국어") : map.Add(7, "사회") : map.Add(8, "도덕") : map.Add(9, "수학")
            map.Add(10, "과학") : map.Add(12, "체육") : map.Add(13, "음악") : map.Add(14, "미술")
            map.Add(15, "영어") : map.Add(16, "창체") : map.Add(17, "학교자율")
        Else
            map.Add(6, "국어") : map.Add(7, "사회") : map.Add(8, "도덕") : map.Add(9, "수학")
            map.Add(10, "과학") : map.Add(11, "실과") : map.Add(12, "체육") : map.Add(13, "음악")
            map.Add(14, "미술") : map.Add(15, "영어") : map.Add(16, "창체") : map.Add(17, "학교자율")
        End If

        Return map
    End Function

    ' [보고서 보정 로직]

    Private Sub CalcAllGradeAdjustments()
        ' Recomputes the merged rows for all six grades by passing each adjustment row. The
        ' literal rows and column ranges repeat those in gradeRowMaps, so the two must be changed
        ' together.
        If fpSource.Sheets.Count = 0 Then Return
        CalcSingleRow(fpSource, 6, 6, 12, 13)
        CalcSingleRow(fpSource, 11, 6, 12, 13)
        CalcSingleRow(fpSource, 17, 6, 17, 18)
        CalcSingleRow(fpSource, 22, 6, 17, 18)
        CalcSingleRow(fpSource, 28, 6, 17, 18)
        CalcSingleRow(fpSource, 33, 6, 17, 18)
    End Sub

    ''' <summary>
    ''' 학기배분 — 소스그리드의 학년총시수행 → 연간 행 → 1학기/2학기 행
    ''' </summary>
    Private Sub CalcSemesterSplit()
        ' Copying must come before the split, because the split functions read only the annual
        ' rows.
        If fpSource.Sheets.Count = 0 Then Return
        Dim src As SheetView = fpSource.ActiveSheet

        ' 학년총시수행 → 연간 행에 먼저 복사
        CopyAnnualToLower(src, 5, 56, 6, 13)    ' 1학년
        CopyAnnualToLower(src, 10, 61, 6, 13)   ' 2학년
        CopyAnnualToLower(src, 16, 67, 6, 18)   ' 3학년
        CopyAnnualToLower(src, 21, 72, 6, 18)   ' 4학년
        CopyAnnualToLower(src, 27, 78, 6, 18)   ' 5학년
        CopyAnnualToLower(src, 32, 83, 6, 18)   ' 6학년

        ' 수업일수 비례 또는 주수 비례 배분
        If ratioUseSchoolDays Then
            CalcBySchoolDays(src)
        Else
            CalcByWeeks(src)
        End If
    End Sub

    Private Sub CopyAnnualToLower(s As SheetView, srcRow As Integer, destRow As Integer,
                                   colStart As Integer, colEnd As Integer)
        For ci As Integer = colStart To colEnd
            SV(s, destRow, ci, GV(s, srcRow, ci))
        Next
    End Sub

    Private Sub CalcByWeeks(s As SheetView)
        Dim r2 As Integer = ratio2
        Dim r12 As Integer = ratio1 + ratio2

        ' Grade 1 passes 11 as the column whose first 80 hours go to the first semester; grades 3
        ' and 4 pass 11 as the column left untouched.
        SplitGradeByWeeks(s, 56, 54, 55, 6, 12, 13, r2, r12, 11, -1)   ' 1학년(창체 배분)
        SplitGradeByWeeks(s, 61, 59, 60, 6, 12, 13, r2, r12, -1, -1)   ' 2학년
        SplitGradeByWeeks(s, 67, 65, 66, 6, 17, 18, r2, r12, -1, 11)   ' 3학년(11열 스킵)
        SplitGradeByWeeks(s, 72, 70, 71, 6, 17, 18, r2, r12, -1, 11)   ' 4학년(11열 스킵)
        SplitGradeByWeeks(s, 78, 76, 77, 6, 17, 18, r2, r12, -1, -1)   ' 5학년
        SplitGradeByWeeks(s, 83, 81, 82, 6, 17, 18, r2, r12, -1, -1)   ' 6학년
    End Sub

    Private Sub CalcBySchoolDays(s As SheetView)
        ' With no counted school days nothing is written, so the semester rows keep whatever the
        ' template file contained.
        If totalSchoolDays <= 0 Then Return

        ' 1학년: 수업일수 30/34 환산 방식
        SplitGradeByDays_Grade1(s, 56, 54, 55, 6, 12, 13)

        ' 2~6학년: 일(수업일수) 방식
        SplitGradeByDays(s, 61, 59, 60, 6, 12, 13)  ' 2학년: 창체 비례 배분 (특별처리 없음)
        ' The optional last argument is the skipped column, which stays as it is in both semester
        ' rows rather than being set to '.'.
        SplitGradeByDays(s, 67, 65, 66, 6, 17, 18, 11)  ' 3학년: 11열 스킵
        SplitGradeByDays(s, 72, 70, 71, 6, 17, 18, 11)  ' 4학년: 동일
        SplitGradeByDays(s, 78, 76, 77, 6, 17, 18)  ' 5학년: 비례 배분
        SplitGradeByDays(s, 83, 81, 82, 6, 17, 18)  ' 6학년
    End Sub

    ''' <summary>
    ''' 1학년 학기배분: 수업일수를 30/34로 환산한 기준, 창체(11열)는 80시간을 1학기에 우선 배정
    ''' </summary>
    Private Sub SplitGradeByDays_Grade1(s As SheetView, annualRow As Integer, sem1Row As Integer, sem2Row As Integer, colStart As Integer, colEnd As Integer, sumCol As Integer)
        ' Scales the year's school days by 30/34 before dividing, which raises the second
        ' semester's share. Example: 95 and 90 days give a total of 185 and total1Year of about
        ' 163.24, a ratio of about 0.5513, so an annual 100 gives s2 = 55 and s1 = 45.
        Dim total1Year As Double = totalSchoolDays * 30.0 / 34.0

        Dim sum1 As Integer = 0
        Dim sum2 As Integer = 0

        For ci As Integer = colStart To colEnd
            Dim valStr As String = GV(s, annualRow, ci)
            Dim annualVal As Integer = CInt(Val(valStr))
            ' Zero, blank and '.' annual cells mark both semesters with '.' and add nothing to the
            ' sums; Val('.') is 0, so the annualVal test already covers '.'.
            If annualVal = 0 OrElse valStr = "." OrElse valStr = "" Then
                SV(s, sem1Row, ci, ".")
                SV(s, sem2Row, ci, ".")
                Continue For
            End If

            Dim changchaePart As Integer = 0
            ' Column 11 keeps 80 hours out of the split and adds them back to the first semester,
            ' so an annual 100 splits only 20. Below 80, annualVal goes negative, s2 clamps to 0,
            ' and s1 returns to the annual value.
            If ci = 11 Then
                changchaePart = 80
                annualVal -= changchaePart
            End If

            Dim s2raw As Double = annualVal * (sem2SchoolDays / total1Year)
            ' Subtracting 0.5 and then rounding half away from zero gives the floor for values of
            ' 0.5 and up: 55.13 gives 55 and 55.0 also gives 55. Smaller values give 0 or -1, and
            ' the next line clamps -1 to 0.
            Dim s2 As Integer = CInt(Math.Round(s2raw - 0.5, MidpointRounding.AwayFromZero))
            If s2 < 0 Then s2 = 0
            ' The first semester takes the remainder, so s1 + s2 equals the column's annual value.
            Dim s1 As Integer = annualVal - s2

            If ci = 11 Then s1 += changchaePart

            SV(s, sem1Row, ci, s1.ToString())
            SV(s, sem2Row, ci, s2.ToString())
            sum1 += s1 : sum2 += s2
        Next

        ' Semester totals are sums of the written cells rather than a split of the annual total,
        ' so they match the column values exactly.
        SV(s, sem1Row, sumCol, sum1.ToString())
        SV(s, sem2Row, sumCol, sum2.ToString())
    End Sub

    Private Sub SplitGradeByWeeks(s As SheetView, annualRow As Integer, sem1Row As Integer, sem2Row As Integer, colStart As Integer, colEnd As Integer, sumCol As Integer, sem2Weeks As Integer, totalWeeks As Integer, Optional changchaeCol As Integer = -1, Optional skipCol As Integer = -1)
        Dim sum1 As Integer = 0
        Dim sum2 As Integer = 0

        For ci As Integer = colStart To colEnd
            ' The skipped column is neither read nor written and adds nothing to the sums.
            If ci = skipCol Then Continue For
            Dim valStr As String = GV(s, annualRow, ci)
            Dim annualVal As Integer = CInt(Val(valStr))

            If annualVal = 0 OrElse valStr = "." OrElse valStr = "" Then
                SV(s, sem1Row, ci, ".")
                SV(s, sem2Row, ci, ".")
                Continue For
            End If

            Dim changchaePart As Integer = 0
            If ci = changchaeCol Then
                changchaePart = 80
                annualVal -= changchaePart
            End If

            ' '/' returns a Double, so the fraction survives until the rounding line. Example with
            ' weights 18 and 16: annual 100 gives 100 * 16 / 34, about 47.06, so 47 for the second
            ' semester and 53 for the first.
            Dim s2raw As Double = annualVal * sem2Weeks / totalWeeks
            ' Same floor-style rounding as the grade 1 split, with the same clamp of -1 to 0.
            Dim s2 As Integer = CInt(Math.Round(s2raw - 0.5, MidpointRounding.AwayFromZero))
            If s2 < 0 Then s2 = 0
            Dim s1 As Integer = annualVal - s2

            If ci = changchaeCol Then s1 += changchaePart

            SV(s, sem1Row, ci, s1.ToString())
            SV(s, sem2Row, ci, s2.ToString())
            sum1 += s1 : sum2 += s2
        Next

        SV(s, sem1Row, sumCol, sum1.ToString())
        SV(s, sem2Row, sumCol, sum2.ToString())
    End Sub

    Private Sub SplitGradeByDays(s As SheetView, annualRow As Integer, sem1Row As Integer, sem2Row As Integer,
                                  colStart As Integer, colEnd As Integer, sumCol As Integer,
                                  Optional skipCol As Integer = -1)
        Dim sum1 As Integer = 0
        Dim sum2 As Integer = 0

        For ci As Integer = colStart To colEnd
            If ci = skipCol Then Continue For
            Dim valStr As String = GV(s, annualRow, ci)
            Dim annualVal As Integer = CInt(Val(valStr))
            If annualVal = 0 OrElse valStr = "." OrElse valStr = "" Then
                SV(s, sem1Row, ci, ".")
                SV(s, sem2Row, ci, ".")
                Continue For
            End If

            ' Proportional share by school days. Adding 0.2 before rounding half away from zero
            ' rounds up whenever the fractional part is 0.3 or more. Example: 100 hours with 95 of
            ' 185 days gives 51.35 + 0.2 = 51.55, so 52, leaving 48 for the second semester.
            Dim s1raw As Double = annualVal * sem1SchoolDays / totalSchoolDays
            Dim s1 As Integer = CInt(Math.Round(s1raw + 0.2, MidpointRounding.AwayFromZero))
            If s1 < 0 Then s1 = 0
            ' The clamp keeps s1 within 0 to annualVal, so s2 cannot be negative for a positive
            ' annual value.
            If s1 > annualVal Then s1 = annualVal
            Dim s2 As Integer = annualVal - s1

            SV(s, sem1Row, ci, s1.ToString())
            SV(s, sem2Row, ci, s2.ToString())
            sum1 += s1 : sum2 += s2
        Next

        SV(s, sem1Row, sumCol, sum1.ToString())
        SV(s, sem2Row, sumCol, sum2.ToString())
    End Sub

    ' 화면 출력

    Private Sub ShowGrade(grade As Integer)
        ' Returns without touching the grid when the source sheet is absent, so the previous
        ' display stays on screen.
        If fpSource Is Nothing OrElse fpSource.Sheets.Count = 0 Then
            Return
        End If

        Dim src As SheetView = fpSource.ActiveSheet
        Dim mp As GradeRowMap = gradeRowMaps(grade)

        ' Names and columns are parallel lists: display column si + 1 shows source column
        ' srcCols(si), so both lists must keep the same length and order.
        Dim srcSubjects As List(Of String) = GetSubjectNames(grade)
        Dim srcCols As List(Of Integer) = GetSubjectCols(grade)

        ' Example: grade 1 has 7 subjects, giving 9 columns: the label column, 7 subjects and the
        ' total.
        Dim totalColData As Integer = srcSubjects.Count + 2 ' 항목열 + 교과수 + 계
        Dim totalRowData As Integer = 9  ' 교과명 + 8개 data

        If fpSpread1.Sheets.Count = 0 Then fpSpread1.Sheets.Add(New SheetView())
        Dim sheet As SheetView = fpSpread1.ActiveSheet

        sheet.RowCount = totalRowData
        sheet.ColumnCount = totalColData

        sheet.Columns(0).Width = 120
        For c As Integer = 1 To totalColData - 1
            sheet.Columns(c).Width = 76
        Next

        sheet.DefaultStyle.Font = fontData
        sheet.DefaultStyle.VerticalAlignment = CellVerticalAlignment.Center

        ' Called after RowCount is set, because the heights depend on the new row count.
        AdjustGridRowHeights()

        Dim hdrColor As Color = Color.FromArgb(41, 171, 226)
        Dim hdrFore As Color = Color.White

        sheet.Cells(0, 0).Value = grade & "학년"
        sheet.Cells(0, 0).Font = fontDataBold
        sheet.Cells(0, 0).BackColor = hdrColor
        sheet.Cells(0, 0).ForeColor = hdrFore
        sheet.Cells(0, 0).HorizontalAlignment = CellHorizontalAlignment.Center

        For si As Integer = 0 To srcSubjects.Count - 1
            sheet.Cells(0, si + 1).Value = srcSubjects(si)
            sheet.Cells(0, si + 1).Font = fontDataBold
            sheet.Cells(0, si + 1).BackColor = hdrColor
            sheet.Cells(0, si + 1).ForeColor = hdrFore
            sheet.Cells(0, si + 1).HorizontalAlignment = CellHorizontalAlignment.Center
        Next

        sheet.Cells(0, totalColData - 1).Value = "계"
        sheet.Cells(0, totalColData - 1).Font = fontDataBold
        sheet.Cells(0, totalColData - 1).BackColor = hdrColor
        sheet.Cells(0, totalColData - 1).ForeColor = hdrFore
        sheet.Cells(0, totalColData - 1).HorizontalAlignment = CellHorizontalAlignment.Center

        ' Index 0 is blank because row 0 holds the header; rows 2, 4 and 6 repeat source values
        ' and are shaded yellow.
        Dim rowLabels() As String = {"", "1학기시간수", "본교기준", "2학기시간수", "본교기준", "1,2학기합계", "본교기준", "증감시간입력", "교과부기준"}
        For r As Integer = 1 To 8
            sheet.Cells(r, 0).Value = rowLabels(r)
            sheet.Cells(r, 0).Font = fontDataBold
            sheet.Cells(r, 0).HorizontalAlignment = CellHorizontalAlignment.Center
        Next

        For si As Integer = 0 To srcCols.Count - 1
            Dim srcCol As Integer = srcCols(si)
            Dim ni As Integer = si + 1

            ' Rows 1 and 2 show the same first-semester value, as rows 3 and 4 do for the second
            ' semester.
            Dim s1Val As String = GVSrc(src, mp.Sem1Row, srcCol)
            sheet.Cells(1, ni).Value = s1Val
            sheet.Cells(1, ni).HorizontalAlignment = CellHorizontalAlignment.Center

            sheet.Cells(2, ni).Value = s1Val
            sheet.Cells(2, ni).BackColor = clrYellow
            sheet.Cells(2, ni).HorizontalAlignment = CellHorizontalAlignment.Center

            Dim s2Val As String = GVSrc(src, mp.Sem2Row, srcCol)
            sheet.Cells(3, ni).Value = s2Val
            sheet.Cells(3, ni).HorizontalAlignment = CellHorizontalAlignment.Center

            sheet.Cells(4, ni).Value = s2Val
            sheet.Cells(4, ni).BackColor = clrYellow
            sheet.Cells(4, ni).HorizontalAlignment = CellHorizontalAlignment.Center

            Dim annualVal As String = GVSrc(src, mp.AnnualRow, srcCol)
            sheet.Cells(5, ni).Value = annualVal
            sheet.Cells(5, ni).HorizontalAlignment = CellHorizontalAlignment.Center

            Dim pyeonseongVal As String = GVSrc(src, mp.PyeonseongRow, srcCol)
            sheet.Cells(6, ni).Value = pyeonseongVal
            sheet.Cells(6, ni).BackColor = clrYellow
            sheet.Cells(6, ni).HorizontalAlignment = CellHorizontalAlignment.Center

            Dim jeunggamVal As String = GVSrc(src, mp.JeunggamRow, srcCol)
            sheet.Cells(7, ni).Value = jeunggamVal
            sheet.Cells(7, ni).BackColor = clrLightBlue
            sheet.Cells(7, ni).HorizontalAlignment = CellHorizontalAlignment.Center
            ' Val reads the leading sign, so '+4' shows red, '-2' blue, and '.', blank or 0 black.
            If Val(jeunggamVal) > 0 Then
                sheet.Cells(7, ni).ForeColor = Color.Red
            ElseIf Val(jeunggamVal) < 0 Then
                sheet.Cells(7, ni).ForeColor = Color.Blue
            Else
                sheet.Cells(7, ni).ForeColor = Color.Black
            End If

            Dim kijunVal As String = GVSrc(src, mp.KijunRow, srcCol)
            sheet.Cells(8, ni).Value = kijunVal
            sheet.Cells(8, ni).HorizontalAlignment = CellHorizontalAlignment.Center
        Next

        Dim sumColIdx As Integer = totalColData - 1
        Dim srcSumCol As Integer = mp.SumCol

        ' The total column reads the grade's SumCol from the same source rows as the subject
        ' cells.
        Dim sumS1 As String = GVSrc(src, mp.Sem1Row, srcSumCol)
        sheet.Cells(1, sumColIdx).Value = sumS1
        sheet.Cells(1, sumColIdx).HorizontalAlignment = CellHorizontalAlignment.Center
        sheet.Cells(2, sumColIdx).Value = sumS1
        sheet.Cells(2, sumColIdx).BackColor = clrYellow
        sheet.Cells(2, sumColIdx).HorizontalAlignment = CellHorizontalAlignment.Center

        Dim sumS2 As String = GVSrc(src, mp.Sem2Row, srcSumCol)
        sheet.Cells(3, sumColIdx).Value = sumS2
        sheet.Cells(3, sumColIdx).HorizontalAlignment = CellHorizontalAlignment.Center
        sheet.Cells(4, sumColIdx).Value = sumS2
        sheet.Cells(4, sumColIdx).BackColor = clrYellow
        sheet.Cells(4, sumColIdx).HorizontalAlignment = CellHorizontalAlignment.Center

        Dim sumAnnual As String = GVSrc(src, mp.AnnualRow, srcSumCol)
        sheet.Cells(5, sumColIdx).Value = sumAnnual
        sheet.Cells(5, sumColIdx).HorizontalAlignment = CellHorizontalAlignment.Center

        Dim sumPyeon As String = GVSrc(src, mp.PyeonseongRow, srcSumCol)
        sheet.Cells(6, sumColIdx).Value = sumPyeon
        sheet.Cells(6, sumColIdx).BackColor = clrYellow
        sheet.Cells(6, sumColIdx).HorizontalAlignment = CellHorizontalAlignment.Center

        Dim sumJeung As String = GVSrc(src, mp.JeunggamRow, srcSumCol)
        sheet.Cells(7, sumColIdx).Value = sumJeung
        sheet.Cells(7, sumColIdx).BackColor = clrLightBlue
        sheet.Cells(7, sumColIdx).HorizontalAlignment = CellHorizontalAlignment.Center
        If Val(sumJeung) > 0 Then sheet.Cells(7, sumColIdx).ForeColor = Color.Red
        If Val(sumJeung) < 0 Then sheet.Cells(7, sumColIdx).ForeColor = Color.Blue
        If Val(sumJeung) = 0 Then sheet.Cells(7, sumColIdx).ForeColor = Color.Black

        Dim sumKijun As String = GVSrc(src, mp.KijunRow, srcSumCol)
        sheet.Cells(8, sumColIdx).Value = sumKijun
        sheet.Cells(8, sumColIdx).HorizontalAlignment = CellHorizontalAlignment.Center

        ' Row shading is reapplied across every column, including the label column, after the
        ' per-cell colors above.
        For ci As Integer = 0 To totalColData - 1
            sheet.Cells(2, ci).BackColor = clrYellow
            sheet.Cells(4, ci).BackColor = clrYellow
            sheet.Cells(6, ci).BackColor = clrYellow
        Next
        For ci As Integer = 0 To totalColData - 1
            sheet.Cells(7, ci).BackColor = clrLightBlue
        Next

        For r As Integer = 1 To totalRowData - 1
            sheet.Cells(r, sumColIdx).Font = fontDataBold
        Next
        For ci As Integer = 0 To totalColData - 1
            sheet.Cells(5, ci).Font = fontDataBold
        Next

        sheet.OperationMode = OperationMode.ReadOnly

        Dim ratioText As String
        If ratioUseSchoolDays Then
            ' CInt rounds a .5 to the nearest even number; 95 of 185 days shows 51:49. With no
            ' counted days, the first share shows 52.
            Dim cal1RatioShow As Integer = If(totalSchoolDays > 0, CInt(sem1SchoolDays / totalSchoolDays * 100), 52)
            ratioText = "수업일수비례 (" & cal1RatioShow & ":" & (100 - cal1RatioShow) & ") - " & sem1SchoolDays & "일:" & sem2SchoolDays & "일"
        Else
            ratioText = "주수비례 (" & ratio1 & "/" & ratio2 & ")"
        End If
        footerInfoLabel.Text = grade & "학년 " & tyear & "년도 | " & ratioText
    End Sub

    Private Function GetSubjectNames(grade As Integer) As List(Of String)
        Dim names As New List(Of String)
        If grade <= 2 Then
            names.AddRange(New String() {"국어", "수학", "바른생활", "슬기로운생활", "즐거운생활", "창체", "학교자율"})
        ElseIf grade <= 4 Then
            names.AddRange(New String() {"국어", "사회", "도덕", "수학", "과학", "체육", "음악", "미술", "영어", "창체", "학교자율"})
        Else
            names.AddRange(New String() {"국어", "사회", "도덕", "수학", "과학", "실과", "체육", "음악", "미술", "영어", "창체", "학교자율"})
        End If
        Return names
    End Function

    Private Function GetSubjectCols(grade As Integer) As List(Of Integer)
        Dim cols As New List(Of Integer)
        If grade <= 2 Then
            cols.AddRange(New Integer() {6, 7, 8, 9, 10, 11, 12})
        ElseIf grade <= 4 Then
            cols.AddRange(New Integer() {6, 7, 8, 9, 10, 12, 13, 14, 15, 16, 17})
        Else
            cols.AddRange(New Integer() {6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17})
        End If
        Return cols
    End Function

    ' 행 합계 (계행 + 합계열)

    Private Sub CalcSingleRow(fp As FarPoint.Win.Spread.FpSpread, NRow As Integer, startCol As Integer, endCol As Integer, sumCol As Integer)
        ' Treats NRow as the adjustment row and NRow - 2 as the standard row, and writes their
        ' per-column sum into NRow - 1. Blank adjustments are stored as '0', and unsigned non-zero
        ' ones gain a '+', so every non-zero adjustment displays a sign.
        If fp.Sheets.Count = 0 Then Return
        Dim s As SheetView = fp.ActiveSheet

        Dim sum As Integer = 0
        Dim joongangsum As Integer = 0

        For c As Integer = startCol To endCol
            Dim cellVal As String = GV(s, NRow, c)
            If String.IsNullOrWhiteSpace(cellVal) Then
                SV(s, NRow, c, "0")
                cellVal = "0"
            End If
            If Val(cellVal) <> 0 AndAlso cellVal.TrimStart().StartsWith("+") = False AndAlso cellVal.TrimStart().StartsWith("-") = False Then
                SV(s, NRow, c, "+" & cellVal)
                cellVal = "+" & cellVal
            End If

            ' Example: standard 244 with adjustment '+10' gives 254; standard '.' with adjustment
            ' '0' gives 0, which is written as '.'.
            Dim jungang As String = GV(s, NRow - 2, c)
            Dim total As Integer = CInt(Val(jungang)) + CInt(Val(cellVal))
            If total = 0 Then
                SV(s, NRow - 1, c, ".")
            Else
                SV(s, NRow - 1, c, total.ToString())
            End If

            sum += CInt(Val(cellVal))
            joongangsum += total
        Next

        ' The merged total goes to NRow - 1, and the adjustment total, with '+' when positive,
        ' goes to NRow; the standard row's own total cell is not read. Example: adjustments +10
        ' and -4 give '+6'.
        SV(s, NRow - 1, sumCol, joongangsum.ToString())
        SV(s, NRow, sumCol, If(sum > 0, "+" & sum.ToString(), sum.ToString()))
    End Sub

    ' 학사일정 기반 수업일수 산출

    Private Sub LoadSchoolDays()
        Try

            ' Needs at least four schedule rows; otherwise both day counts stay 0 and the
            ' school-day split writes nothing.
            Dim schedData As DataTable = EasyEduDb.Get학사일정(1)
            If schedData Is Nothing OrElse schedData.Rows.Count < 4 Then
                Return
            End If

            Dim schedDict As New Dictionary(Of String, DateTime)
            ' A later row with the same item name replaces an earlier one, and rows whose dates
            ' fail to parse are dropped.
            For Each dr As DataRow In schedData.Rows
                Dim itemName As String = dr("항목명").ToString().Trim()
                Dim dateStr As String = dr("날짜").ToString().Trim()
                If dateStr = "" Then Continue For
                Dim dt As DateTime
                If TryParseFlexDate(dateStr, dt) Then
                    schedDict(itemName) = dt
                End If
            Next

            ' 공휴일 로드
            Dim holidayData As DataTable = EasyEduDb.Get공휴일(1)
            ' Holidays are stored as dates without time, so lookups in CountSchoolDays match by
            ' day.
            Dim holidays As New HashSet(Of DateTime)
            If holidayData IsNot Nothing Then
                For Each dr As DataRow In holidayData.Rows
                    Dim dateStr As String = dr("날짜").ToString().Trim()
                    Dim dt As DateTime
                    If TryParseFlexDate(dateStr, dt) Then
                        holidays.Add(dt.Date)
                    End If
                Next
            End If

            ' 1학기: 시업식 ~ 여름방학식(전날)
            sem1SchoolDays = 0
            If schedDict.ContainsKey("시업식") AndAlso schedDict.ContainsKey("여름방학식") Then
                Dim s1Start As DateTime = schedDict("시업식")
                ' The end is the day before the second item, because CountSchoolDays counts both
                ' endpoints.
                Dim s1End As DateTime = schedDict("여름방학식").AddDays(-1)
                sem1SchoolDays = CountSchoolDays(s1Start, s1End, holidays)
            End If

            ' 2학기: 여름개학식 ~ 종업식
            sem2SchoolDays = 0
            If schedDict.ContainsKey("여름개학식") AndAlso schedDict.ContainsKey("종업식") Then
                Dim s2Start As DateTime = schedDict("여름개학식")
                ' Here both given dates are counted, the end date included.
                Dim s2End As DateTime = schedDict("종업식")
                sem2SchoolDays = CountSchoolDays(s2Start, s2End, holidays)
            End If

            ' The total is set only here; the Catch below swallows any failure, leaving the counts
            ' as last assigned.
            totalSchoolDays = sem1SchoolDays + sem2SchoolDays
        Catch

        End Try
    End Sub

    ''' <summary>
    ''' 다양한 날짜 형식 파싱 (2026.3.5, 2026-3-5, 2026/3/5 등)
    ''' </summary>
    Private Function TryParseFlexDate(dateStr As String, ByRef result As DateTime) As Boolean
        ' Accepts year-first dates with '.', '-' or '/' separators and ignores parts after the
        ' third. A month of 13 makes the DateTime constructor throw, so the result is False with
        ' MinValue.
        result = DateTime.MinValue
        If String.IsNullOrWhiteSpace(dateStr) Then Return False

        dateStr = dateStr.Trim().Replace("-", ".").Replace("/", ".")

        ' A trailing period adds an empty fourth part, which is ignored; text after the day, such
        ' as a weekday in parentheses, makes the day fail TryParse.
        Dim parts() As String = dateStr.Split(New Char() {"."c})
        If parts.Length < 3 Then
            Return False
        End If

        Dim y As Integer, m As Integer, d As Integer
        If Integer.TryParse(parts(0), y) AndAlso Integer.TryParse(parts(1), m) AndAlso Integer.TryParse(parts(2), d) Then
            Try
                result = New DateTime(y, m, d)
                Return True
            Catch
                Return False
            End Try
        End If

        Return False
    End Function

    ''' <summary>
    ''' 주어진 기간의 평일 수 계산 (토/일 및 공휴일 제외)
    ''' </summary>
    Private Function CountSchoolDays(startDate As DateTime, endDate As DateTime, holidays As HashSet(Of DateTime)) As Integer
        ' Walks day by day from start to end, both included, counting Monday-to-Friday dates not
        ' in the holiday set; an end before the start gives 0. Example: one full school week with
        ' one holiday counts 4.
        Dim count As Integer = 0
        Dim d As DateTime = startDate
        While d <= endDate
            If d.DayOfWeek <> DayOfWeek.Saturday AndAlso d.DayOfWeek <> DayOfWeek.Sunday Then
                If Not holidays.Contains(d.Date) Then
                    count += 1
                End If
            End If
            d = d.AddDays(1)
        End While
        Return count
    End Function

    ' 셀 읽기/쓰기 헬퍼 함수

    Private Function GV(s As SheetView, row As Integer, col As Integer) As String
        ' Rows and columns are 1-based, so GV(s, 4, 6) reads cell (3, 5). Out-of-range positions
        ' read as an empty string, and SV below drops writes to them without an error.
        Dim ri As Integer = row - 1
        Dim ci As Integer = col - 1
        If ri < 0 OrElse ri >= s.RowCount OrElse ci < 0 OrElse ci >= s.ColumnCount Then Return ""
        Dim cellValue As Object = s.Cells(ri, ci).Value
        Return If(cellValue Is Nothing, "", cellValue.ToString())
    End Function

    Private Sub SV(s As SheetView, row As Integer, col As Integer, value As String)
        Dim ri As Integer = row - 1
        Dim ci As Integer = col - 1
        If ri < 0 OrElse ri >= s.RowCount OrElse ci < 0 OrElse ci >= s.ColumnCount Then Return
        s.Cells(ri, ci).Value = value
    End Sub

    ''' <summary>
    ''' Plain alias of GV, used by ShowGrade for reads from the source sheet.
    ''' </summary>
    Private Function GVSrc(src As SheetView, row As Integer, col As Integer) As String
        Return GV(src, row, col)
    End Function

End Class
End Namespace

' Runs the window for entering and editing the holidays of one school year and grade on a FarPoint
' spread. The constructor sets the icon, opens the database, styles the buttons and builds the
' header row. It then fills the grid from the database, falling back to the default holiday list
' when nothing is stored. Row 0 is always the header, so every scan of the data starts at
' DATA_START. A summary of weekday holidays per semester is recomputed from the grid contents, and
' default holidays can be saved to or loaded from the web service.
Imports System.Drawing.Drawing2D
Imports System.Reflection
Imports System.Text
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread.CellType

Namespace Forms
Partial Public Class GonghyuForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Grade number; this starting value is replaced by the application setting in the constructor
    ''' before anything reads it.
    ''' </summary>
    Private thak As Integer = 1
    Private tyear As String = AppSettings.gYear
    ''' <summary>
    ''' Set while the grid is rebuilt in bulk, and cleared only after the sort, renumber and
    ''' minimum-row steps have finished.
    ''' </summary>
    Private suppressEvents As Boolean = False
    Private Const ROW_HEIGHT As Integer = 36
    ''' <summary>
    ''' Row 0 holds the header cells written by WriteGridHeader, so data rows begin at 1.
    ''' </summary>
    Private Const DATA_START As Integer = 1

    ''' <summary>
    ''' Required designer variable.
    ''' </summary>
    Private components As System.ComponentModel.IContainer = Nothing

    ''' <summary>
    ''' The order matters: InitGrid must create the header row and column types before LoadFromDb
    ''' adds rows. RestoreFormBounds runs last, so the saved size is applied to the finished layout.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        thak = AppSettings.gHaknyun
        tyear = AppSettings.gYear

        Me.Text = AppSettings.gSchool & " " & tyear & "학년도 공휴일등록수정"
        lblSchool.Text = AppSettings.gSchool & " " & CStr(thak) & "학년"

        '창 아이콘 - 리소스에서 로드 (DB 연결과 독립)
        Try
            ' Takes the first embedded resource whose name ends with the icon file name. If there
            ' is no match, the default icon stays, and any load error is swallowed.
            Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            For Each resName As String In asm.GetManifestResourceNames()
                If resName.EndsWith("EasyEdu.ico") Then
                    Using stm As System.IO.Stream = asm.GetManifestResourceStream(resName)
                        Me.Icon = New System.Drawing.Icon(stm)
                    End Using
                    Exit For
                End If
            Next
        Catch
        End Try

        'DB 초기화 (연결 실패해도 창은 정상 표시)
        Try
            Dim gdbPath As String = AppSettings.GetBasePath()
            EasyEduDb.Initialize(gdbPath)
        Catch
        End Try

        '한글 부름 버튼
        EasyEduDesign.ApplyHwpButton(btnHwp, Nothing)

        '버튼 스타일
        For Each ctrl As Control In New Control() {
            btnDefault, btnApplyVac, btnDelete, btnInsert, btnSave, btnShareLive, btnClose
        }
            ' A radius of 8 gives 16-pixel corner arcs. The region is cut from the control's size
            ' at this moment, so a later resize does not reshape it.
            RoundControl(ctrl, 8) : ctrl.Cursor = Cursors.Hand
        Next

        InitGrid()
        LoadFromDb()
        '창 위치/크기 복원
        RestoreFormBounds()
    End Sub

    ''' <summary>
    ''' Clips the control to a rounded rectangle by joining four quarter arcs, clockwise from the
    ''' top-left corner. Any failure leaves the control rectangular.
    ''' </summary>
    Private Sub RoundControl(c As Control, radius As Integer)
        Try
            Dim d As Integer = radius * 2
            Dim p As New GraphicsPath()
            p.AddArc(0, 0, d, d, 180, 90)
            p.AddArc(c.Width - d, 0, d, d, 270, 90)
            p.AddArc(c.Width - d, c.Height - d, d, d, 0, 90)
            p.AddArc(0, c.Height - d, d, d, 90, 90) : p.CloseFigure()
            c.Region = New Region(p)
        Catch
        End Try
    End Sub

    Private Sub headerPanel_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles headerPanel.Paint
        Dim r As Rectangle = headerPanel.ClientRectangle
        ' A gradient brush cannot be built on an empty rectangle, so painting stops while the
        ' panel has no area.
        If r.Width <= 0 OrElse r.Height <= 0 Then Return
        Using br As New System.Drawing.Drawing2D.LinearGradientBrush(
                r, Color.FromArgb(54, 142, 206), Color.FromArgb(28, 104, 170),
                System.Drawing.Drawing2D.LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(br, r)
        End Using
        Using pen As New Pen(Color.FromArgb(96, 176, 230))
            e.Graphics.DrawLine(pen, 0, 0, r.Width, 0)
        End Using
    End Sub

    Protected Overrides Sub OnLoad(e As System.EventArgs)
        MyBase.OnLoad(e)
    End Sub

    Protected Overrides Sub OnShown(e As System.EventArgs)
        MyBase.OnShown(e)
        ' 개발중 자동화용 훅 (프로덕션 영향 없음)
        If System.Environment.GetEnvironmentVariable("EASYEDU_GONGLOAD") = "1" Then
            ' BeginInvoke queues the check until after the current Shown handling, so the grid is
            ' already filled when the import runs.
            BeginInvoke(New Action(Sub() 자가검증가져오기()))
        End If
        ' 개발중 사용자 조작용: 6초 뒤 캡처
        If System.Environment.GetEnvironmentVariable("EASYEDU_GONGCALCAP") = "1" Then
            Dim t As New System.Windows.Forms.Timer() With {.Interval = 6000}
            AddHandler t.Tick,
                Sub()
                    ' Stopping on the first tick makes the capture happen only once, 6000 ms after
                    ' the window appears.
                    t.Stop()
                    CaptureForm(Me, "cal6")
                End Sub
            t.Start()
        End If
    End Sub

    ''' <summary>
    ''' Imports the default holidays from the web and then writes every row that has a date or a
    ''' column-3 value to gongload.log. The run counts as PASS only when no row has text in column
    ''' 4. Any exception is written to the same file instead.
    ''' </summary>
    Private Sub 자가검증가져오기()
        Try
            LoadDefaultHolidaysFromWeb(True)
            Dim shv = fpGonghyu.ActiveSheet
            Dim sb As New System.Text.StringBuilder()
            sb.AppendLine("=== 020 기본공휴일 가져오기 자가검증 === " & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & "  연도=" & tyear)
            Dim filled As Integer = 0
            Dim rowsChecked As Integer = 0
            ' Starts at row 1 and skips the header row.
            For r = 1 To shv.RowCount - 1
                Dim dtv As String = SafeStr(shv.Cells(r, 1).Value)
                Dim nv As String = SafeStr(shv.Cells(r, 3).Value)
                Dim bv As String = SafeStr(shv.Cells(r, 4).Value)
                If dtv = "" AndAlso nv = "" Then Continue For
                rowsChecked += 1
                If bv <> "" Then filled += 1
                sb.AppendLine(dtv & " | " & nv & " | " & bv)
            Next
            sb.AppendLine("행=" & CStr(rowsChecked) & "  비고 채워진 행=" & CStr(filled) & "  → " & If(filled = 0, "PASS", "FAIL"))
            System.IO.File.WriteAllText(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "gongload.log"), sb.ToString(), System.Text.Encoding.UTF8)
        Catch ex As System.Exception
            Try
                System.IO.File.WriteAllText(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "gongload.log"),
                    "오류: " & ex.ToString(), System.Text.Encoding.UTF8)
            Catch
            End Try
        End Try
    End Sub

    Private Shared Function SafeStr(v As Object) As String
        ' Null becomes the empty string and other values are trimmed, so cells holding only spaces
        ' count as empty.
        Return If(v Is Nothing, "", v.ToString().Trim())
    End Function

    ''' <summary>
    ''' Counts holidays that fall on weekdays. Months 3 to 8 go to semester 1 and all other months
    ''' go to semester 2. For example, 2024-05-06 (Monday) adds to sem1 and 2024-10-03 (Thursday)
    ''' adds to sem2, while a Saturday entry is not counted. Rows missing a date or column 3 are
    ''' skipped, as are rows whose date does not parse.
    ''' </summary>
    Private Sub UpdateHolidaySummary()
        Dim shv = fpGonghyu.ActiveSheet
        Dim sem1 As Integer = 0, sem2 As Integer = 0
        Dim d As System.DateTime

        For r = DATA_START To shv.RowCount - 1
            Dim dtv As String = SafeGet(shv, r, 1)
            Dim nv As String = SafeGet(shv, r, 3)
            If dtv = "" OrElse nv = "" Then Continue For
            If Not TryParseDate(dtv, d) Then Continue For
            If d.DayOfWeek = DayOfWeek.Saturday OrElse d.DayOfWeek = DayOfWeek.Sunday Then Continue For
            If d.Month >= 3 AndAlso d.Month <= 8 Then
                sem1 += 1
            Else
                sem2 += 1
            End If
        Next

        lblSem1Count.Text = sem1.ToString()
        lblSem2Count.Text = sem2.ToString()
        lblTotalCount.Text = (sem1 + sem2).ToString()
    End Sub

    Private Sub InitGrid()
        ' Makes sure there is a sheet, since every later step reads ActiveSheet.
        If fpGonghyu.Sheets.Count = 0 Then fpGonghyu.Sheets.Add(New FarPoint.Win.Spread.SheetView())
        Dim shv As FarPoint.Win.Spread.SheetView = fpGonghyu.ActiveSheet
        '비고 열: 여러 줄 텍스트
        Dim tct As New FarPoint.Win.Spread.CellType.TextCellType()
        tct.Multiline = True : tct.WordWrap = True
        ' Column 4 is the remarks column; multiline wrapping lets long remarks fit the 36-pixel
        ' rows.
        shv.Columns(4).CellType = tct

        shv.Columns(1).Width = 170.0F  '날짜
        shv.Columns(2).Width = 64.0F   '요일
        shv.Columns(3).Width = 300.0F  '휴일명
        shv.Columns(4).Width = 332.0F  '비고

        '세로 가운데 정렬
        shv.Columns(4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center

        '날짜 열 제약
        Try
            ' Restricts the date column to the school year. For a year of 2024, the range runs
            ' from 2024-03-01 to 2025-02-28, and DaysInMonth gives 29 for a leap February. This
            ' applies only when column 1 already has a date cell type, and a year that is not
            ' numeric skips the restriction.
            Dim ty As Integer = CInt(tyear)
            Dim dct As FarPoint.Win.Spread.CellType.DateTimeCellType =
                TryCast(shv.Columns(1).CellType, FarPoint.Win.Spread.CellType.DateTimeCellType)
            If dct IsNot Nothing Then
                dct.MinimumDate = New System.DateTime(ty, 3, 1)
                dct.MaximumDate = New System.DateTime(ty + 1, 2, System.DateTime.DaysInMonth(ty + 1, 2))
            End If
        Catch
        End Try

        shv.Rows.Default.Height = ROW_HEIGHT
        ' The header row is taller than the data row default.
        shv.Rows(0).Height = 38
        WriteGridHeader(shv)
    End Sub

    Private Sub WriteGridHeader(s As FarPoint.Win.Spread.SheetView)
        ' Creates row 0 if the sheet is empty, so the header cells exist before they are written.
        If s.RowCount < 1 Then s.RowCount = 1
        s.Rows(0).Height = 38
        Dim t As String() = New String() {"순", "날 짜", "요일", "휴 일 명", "비 고"}
        For ci = 0 To 4
            Dim hc As FarPoint.Win.Spread.Cell = s.Cells(0, ci)
            hc.CellType = New FarPoint.Win.Spread.CellType.TextCellType()
            hc.Value = t(ci)
            hc.BackColor = Color.FromArgb(47, 111, 180) : hc.ForeColor = Color.White
            ' The holiday-name header (column 3) gets a 10-point font; the others get 9-point.
            hc.Font = New Font("맑은 고딕", If(ci = 3, 10.0F, 9.0F), FontStyle.Bold)
            hc.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            hc.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            hc.Locked = True
        Next
    End Sub

    Private Sub LoadFromDb()
        suppressEvents = True
        Dim shv = fpGonghyu.ActiveSheet
        ' Keeps only the header row before reloading, so repeated loads do not duplicate rows.
        If shv.RowCount > 1 Then shv.Rows.Remove(1, shv.RowCount - 1)
        If shv.RowCount < 1 Then shv.RowCount = 1

        Try
            Dim dt As DataTable = EasyEduDb.Get공휴일(thak)
            For Each row As DataRow In dt.Rows
                Dim dtv As String = If(row.IsNull("날짜"), "", row("날짜").ToString())
                Dim nv As String = If(row.IsNull("요일"), "", row("요일").ToString())
                Dim bv As String = If(row.IsNull("휴일명"), "", row("휴일명").ToString())
                Dim cv As String = ""
                ' The remarks column is read only when the table has it; otherwise the remarks
                ' stay empty.
                If dt.Columns.Contains("비고") AndAlso Not row.IsNull("비고") Then cv = row("비고").ToString()
                AddRow(dtv, nv, bv, cv)
            Next
        Catch ex As Exception
            EduMsg.Show("불러오기 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        '첫 불러오기: 기본공휴일 자동 로드
        If fpGonghyu.ActiveSheet.RowCount <= 1 Then LoadDefaultHolidays()

        ' Sorting comes before renumbering, so the numbers in column 0 follow date order.
        SortByDate()
        RenumberRows()
        EnsureMinRows()
        suppressEvents = False
        ' Runs after suppressEvents is cleared, against the final row set.
        UpdateHolidaySummary()
        '시작일이 해당 학년도보다 앞이면 해당 년도로 이동
        Try
            ' Moves a start date from an earlier year into the school year, keeping the month and
            ' clamping the day. For example, 2024-02-29 with a year of 2025 becomes 2025-02-28.
            ' The end date is then set equal to the start date. A non-numeric year skips this
            ' step.
            Dim y As Integer = CInt(tyear)
            If deStartDate.DateTime.Year < y Then
                Dim m As Integer = deStartDate.DateTime.Month
                deStartDate.DateTime = New Date(y, m, Math.Min(deStartDate.DateTime.Day, Date.DaysInMonth(y, m)))
                deEndDate.DateTime = deStartDate.DateTime
            End If
        Catch
        End Try

    End Sub

    Private Sub OnDefaultClick(sender As System.Object, e As System.EventArgs) Handles btnDefault.Click
        ' Admins get three choices: Yes saves to the web, No loads from it and Cancel does
        ' nothing. Other users can only confirm a load.
        If Services.EasyEduWebApi.IsDefaultHolidayAdmin() Then
            Dim r = EduMsg.Show("기본공휴일을 어떻게 할까요?" & Environment.NewLine & "[예] 저장   [아니오] 불러오기",
                "기본공휴일 관리자", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If r = DialogResult.Yes Then SaveDefaultHolidaysToWeb()
            If r = DialogResult.No Then LoadDefaultHolidaysFromWeb(False)
            If r = DialogResult.Cancel Then Return
        Else
            If EduMsg.Show("서버에서 기본 공휴일을 불러오시겠습니까?",
                "기본공휴일 불러오기", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
            LoadDefaultHolidaysFromWeb(False)
        End If
    End Sub

    Private Sub SaveDefaultHolidaysToWeb()
        Dim issues = New List(Of Dictionary(Of String, String))
        Dim shv = fpGonghyu.ActiveSheet
        ' Sends only rows that have both a date (column 1) and a value in column 3, as date/name
        ' pairs. The server result is shown to the user as text.
        For r = DATA_START To shv.RowCount - 1
            Dim dv = SafeGet(shv, r, 1) : Dim nv = SafeGet(shv, r, 3)
            If dv = "" OrElse nv = "" Then Continue For
            Dim row As New Dictionary(Of String, String)
            row("날짜") = dv : row("휴일명") = nv : issues.Add(row)
        Next
        Dim result = Services.EasyEduWebApi.Save기본공휴일ToWeb(tyear, issues)
        EduMsg.Show("기본공휴일 서버 저장: " & result, "결과", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ' 개발용: 창 모습을 실행 폴더의 [이름].png 로 남긴다
    Private Shared Sub CaptureForm(f As Form, 이름 As String)
        Try
            ' Math.Max keeps the bitmap at least 1×1, because a zero size would make the Bitmap
            ' constructor throw. Errors are swallowed, so a failed capture never disturbs the
            ' form.
            Using bmp As New Bitmap(Math.Max(1, f.Width), Math.Max(1, f.Height))
                f.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
                bmp.Save(System.IO.Path.Combine(Application.StartupPath, 이름 & ".png"), System.Drawing.Imaging.ImageFormat.Png)
            End Using
        Catch
        End Try
    End Sub

End Class
End Namespace

Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Modules
Imports Microsoft.Win32

Namespace Forms
Partial Public Class BasicTimetableForm
    Inherits EduXtraForm


    ''' <summary>
    ''' 표시 칸 한 개에 전담(내 지정)을 건다 — DB에도
    ''' 저장한다. 창체자리나 정본 칸은 건드리지 않는다.
    ''' </summary>
    Private Sub 전담지정적용(fp As FpSpread, r As Integer, c As Integer,
                             subj As String)
        If String.IsNullOrEmpty((If(subj, "")).Trim) Then Exit Sub

        Dim s As SheetView = fp.ActiveSheet
        ' The same fpMain test picks both the semester string and the cell dictionary, so a grid
        ' is always paired with its own semester: fpMain gets "1학기" and _jCell1, and any other
        ' grid gets "2학기" and _jCell2.
        Dim hakgi As String = If(fp Is fpMain, "1학기", "2학기")
        Dim jCell = If(fp Is fpMain, _jCell1, _jCell2)

        ' Keys in the jCell dictionary are Point(column, row), with X as the column and Y as the
        ' row, so the lookup is built as (c, r). A cell found there is never overwritten here; the
        ' user only gets a toast pointing to [특별실/전담].
        If jCell IsNot Nothing AndAlso
           jCell.ContainsKey(New Point(c, r)) Then
            Try
                ' The toast is wrapped in its own Try so that a failing toast still reaches the
                ' Exit Sub below.
                Utils.EduToast.Show(Me,
                    "여긴 전담 기본시간표(정본) 칸입니다 —" &
                    " [특별실/전담]에서 고치세요", 1500)
            Catch
            End Try
            Exit Sub
        End If

        ' The text already in the cell is checked before it is replaced. With gChangcheSplit on,
        ' any cell that ChangcheRule.영역판정 places in an area other than 없음 is refused, so a 창체 slot
        ' keeps its value.
        Dim cur As String = CStr(s.Cells(r, c).Text).Trim
        If AppSettings.gChangcheSplit AndAlso ChangcheRule.영역판정(cur) <> ChangcheRule.영역.없음 Then
            Try
                Utils.EduToast.Show(Me,
                    "창체 자리는 전담으로 못 바꿉니다(창체분리 우선)", 1500)
            Catch
            End Try
            Exit Sub
        End If

        ' The screen cell is changed before the DB save. The note is wrapped separately, so an
        ' exception while setting it does not stop the save below.
        s.Cells(r, c).Value = subj
        s.Cells(r, c).ForeColor = _jeondamLocalFore
        Try
            s.Cells(r, c).Note = "전담(내 지정) · " & subj
        Catch
        End Try

        Try
            ' The DB holds zero-based day and period indexes, so grid column c and row r are each
            ' reduced by one. For example, the cell at row 3, column 2 is saved as day 1, period
            ' 2. 로컬전담적용 adds the one back when loading. Exceptions from the save are caught and
            ' ignored.
            Data.EasyEduDb.Save전담로컬(thak, tban, hakgi,
                                       c - 1, r - 1, subj)
        Catch
        End Try

        Try
            Utils.EduToast.Show(Me, subj &
                "을(를) 전담 시간으로 표시했습니다." &
                " 전담 선생님이 [특별실/전담]에서 짜면" &
                " 그것으로 바뀝니다.", 1500)
        Catch
        End Try

        ' The dirty flag and the summary number follow the same grid test, so an edit on the
        ' second grid sets isDirty2 and refreshes summary 2.
        If fp Is fpMain Then
            isDirty = True
            RefreshSummary(1)
        Else
            isDirty2 = True
            RefreshSummary(2)
        End If
    End Sub

    ''' <summary>
    ''' DB에 이미 저장된 전담(내 지정)을 불러온다 — 전담 선생님이
    ''' [특별실/전담]에서 짠 것 말고, 담임이 여기서 손으로 건
    ''' 것들. 주어진 학기 표에 깐다.
    ''' </summary>
    Private Sub 로컬전담적용(fp As FpSpread, hk As String)
        ' The whole load runs inside one Try. An exception ends the loop and shows a single
        ' warning, and entries after the failing one are not applied.
        Try
            If fp Is Nothing OrElse fp.Sheets.Count = 0 Then Exit Sub
            Dim s As SheetView = fp.ActiveSheet
            Dim jCell = If(fp Is fpMain, _jCell1, _jCell2)
            ' Map keys use X as the zero-based day and Y as the zero-based period, the same layout
            ' that 전담지정적용 saves.
            Dim map = Data.EasyEduDb.Get전담로컬(thak, tban, hk)
            For Each kv In map
                Dim ci = kv.Key.X
                Dim ri = kv.Key.Y
                ' The one that was subtracted on save is added back, so key (0,0) lands on row 1,
                ' column 1. Entries that fall outside rows 1–8 or columns 1–5 are skipped rather
                ' than written.
                Dim row As Integer = 1 + ri
                Dim col As Integer = 1 + ci
                If row < 1 OrElse row > 8 OrElse col < 1 OrElse col > 5 Then Continue For
                ' Cells in the jCell dictionary take priority over saved local entries, the same
                ' rule that 전담지정적용 applies when a cell is set by hand.
                If jCell IsNot Nothing AndAlso
                   jCell.ContainsKey(New Point(col, row)) Then
                    Continue For
                End If
                ' 안전장치: 창체자리가 되었으면
                ' 손대지 않는다(창체분리 우선)
                Dim cur As String =
                   CStr(s.Cells(row, col).Text).Trim
                If AppSettings.gChangcheSplit AndAlso ChangcheRule.영역판정(cur) <> ChangcheRule.영역.없음 Then Continue For
                ' Loaded entries get the same fore colour and note text as entries set by hand, so
                ' the two kinds look the same on the grid.
                s.Cells(row, col).Value = kv.Value
                s.Cells(row, col).ForeColor = _jeondamLocalFore
                Try
                    s.Cells(row, col).Note = "전담(내 지정) · " &
                                             kv.Value
                Catch
                End Try
            Next
        Catch ex As Exception
            Utils.EduMsg.Show("내 전담 지정을 불러오지 못했습니다: " & ex.Message, "오류",
                MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' A 1-pixel grey rectangle is drawn just inside the panel edges. Two lighter lines are then
    ''' drawn at x = Width and y = Height, each starting 2 pixels in from the corner.
    ''' </summary>
    Private Sub PalettePanel_Paint(sender As Object, pe As PaintEventArgs)
        Dim pnl = CType(sender, Panel)
        Using p As New Pen(Color.FromArgb(120, 120, 120), 1.0F)
            pe.Graphics.DrawRectangle(p, 0, 0, pnl.Width - 1, pnl.Height - 1)
        End Using
        Using p As New Pen(Color.FromArgb(180, 180, 180), 1.0F)
            pe.Graphics.DrawLine(p, 2, pnl.Height, pnl.Width, pnl.Height)
            pe.Graphics.DrawLine(p, pnl.Width, 2, pnl.Width, pnl.Height)
        End Using
    End Sub

    ''' <summary>
    ''' paletteRow and paletteCol go to -1 and paletteTargetFp to Nothing even when no panel exists,
    ''' so calling this twice leaves the same state.
    ''' </summary>
    Private Sub HidePalette()
        If palettePanel IsNot Nothing Then
            Me.Controls.Remove(palettePanel)
            palettePanel.Dispose()
            palettePanel = Nothing
        End If
        paletteRow = -1
        paletteCol = -1
        paletteTargetFp = Nothing
    End Sub

    ''' <summary>
    ''' 열 너비 — 한 학기 창에 꼭 맞게. 첫 열(교시 번호) 50 + 5 요일
    ''' + 비고 60. 폭이 200보다 작으면 680으로 보고 편다.
    ''' </summary>
    Private Sub SetGridColumnWidths(s As SheetView, controlWidth As Integer)
        ' Worked example: a controlWidth of 680 gives avail 676 and content 676 − 50 − 60 = 566,
        ' so each day column is 566 \ 5 = 113. Any width under 200 is treated as 680. Day columns
        ' never go below 60, even if the total then exceeds the control. Columns 0 to 6 are
        ' written, so the sheet needs at least seven columns.
        Dim cw = If(controlWidth < 200, 680, controlWidth)
        Dim avail As Integer = cw - 4
        Dim noW As Integer = 50
        Dim bigoW As Integer = 60
        Dim contentW As Integer = avail - noW - bigoW
        Dim dayW As Integer = contentW \ 5
        If dayW < 60 Then dayW = 60
        s.Columns(0).Width = noW
        For c As Integer = 1 To 5
            s.Columns(c).Width = dayW
        Next
        s.Columns(6).Width = bigoW
    End Sub

    ''' <summary>그리드 열 너비를 현재 창 크기에 맞게 다시 설정</summary>
    Private Sub AdjustGridColumnWidths(fp As FpSpread)
        ' The width is read from the control at call time, so the result depends on the control's
        ' current size.
        If fp Is Nothing OrElse fp.Sheets.Count = 0 Then Exit Sub
        SetGridColumnWidths(fp.ActiveSheet, fp.Width)
    End Sub

    ''' <summary>
    ''' 서머리 열 너비를 줄인다. 두 서머리를 한 번에 다룬다.
    ''' </summary>
    Private Sub AdjustSummaryColumnWidths()
        AdjustOneSummary(fpSummary1)
        AdjustOneSummary(fpSummary2)
    End Sub

    ''' <summary>
    ''' 서머리 한 개의 열 너비를 줄인다 — 한 화면에 다 보이도록.
    ''' 열마다 최소 40은 둔다.
    ''' </summary>
    Private Sub AdjustOneSummary(target As FpSpread)
        If target Is Nothing OrElse target.Sheets.Count = 0 Then Exit Sub
        Dim sVis As SheetView = target.ActiveSheet
        Dim colCount As Integer = sVis.ColumnCount
        If colCount = 0 Then Exit Sub

        ' Widths are divided by the DPI scale taken from this form's Graphics. Example: at 144 DPI
        ' the scale is 1.5, so a 604-wide control gives availWidth 600, then 600 / 1.5 = 400, and
        ' with 7 columns each gets 57. availWidth never drops below 200 and a column never drops
        ' below 40.
        Dim scale As Single = 1.0F
        Using g = Me.CreateGraphics()
            scale = g.DpiX / 96.0F
        End Using

        Dim availWidth As Integer =
            Math.Max(200, target.Width - 4)
        Dim perCol As Integer =
            Math.Max(40, CInt(availWidth / scale) \ colCount)
        For c As Integer = 0 To colCount - 1
            sVis.Columns(c).Width = perCol
        Next
    End Sub

#Region "과목 한 줄 편집"

    Private Function GetSubjectList() As String()
        Dim baseline As String()
        ' The baseline list is chosen by grade band: thak up to 2, up to 4, or anything higher.
        If thak <= 2 Then
            baseline = subjects12
        ElseIf thak <= 4 Then
            baseline = subjects34
        Else
            baseline = subjects56
        End If

        Dim baseList As New List(Of String)
        For Each s In baseline
            ' With gChangcheSplit on, only the bundled 「창체」 entry is dropped. With it off, 창체(자),
            ' 창체(동) and 창체(진) are dropped and every other entry passes through.
            If AppSettings.gChangcheSplit Then
                ' 창체 분리 켬 — 묶음 「창체」를 빼고 깐다
                If s = "창체" Then Continue For
            Else
                ' 창체 분리 끔 — 조각창체만 빼고 깐다.
                ' 묶음창체는 고를 수 있어야 한다.
                If s = "창체(자)" OrElse s = "창체(동)" Then Continue For
                If s = "창체(진)" Then Continue For
            End If
            baseList.Add(s)
        Next

        ' 창체 분리 끔 — 목록에 「창체」가 없으면 꽂아 준다.
        ' 「학자(학)」 앞, 없으면 「삭제」 앞, 그것도 없으면 맨 끝 항목 앞.
        If Not AppSettings.gChangcheSplit AndAlso
           Not baseList.Contains("창체") Then
            ' Example: [국어, 학자(학), 삭제] becomes [국어, 창체, 학자(학), 삭제]. If neither marker exists, 창체
            ' goes before the last item. An empty list gives index Max(0, -1) = 0, so 창체 becomes
            ' the only item.
            Dim pivot As Integer = baseList.IndexOf("학자(학)")
            If pivot < 0 Then pivot = baseList.IndexOf("삭제")
            If pivot < 0 Then pivot = Math.Max(0, baseList.Count - 1)
            baseList.Insert(pivot, "창체")
        End If

        Return baseList.ToArray()
    End Function

    ''' <summary>
    ''' 그리드 열 근사 가용 폭 (단일/양면 모드 둘 다)
    ''' </summary>
    Private Function GridAvailWidth() As Integer
        ' Fixed approximate widths rather than measured ones. Dual mode returns narrower values
        ' than single mode, and grades up to 2 get narrower values than higher grades.
        Dim is12 As Boolean = (thak <= 2)
        If isDualMode Then
            Return If(is12, 526, 624)
        Else
            Return If(is12, 1070, 1344)
        End If
    End Function

#End Region

#Region "총괄표 전용 과목 목록"

    ''' <summary>
    ''' 총괄표 드롭다운 전용 목록 — 학년군별 총괄표 과목 목록을 반환.
    ''' </summary>
    Private Function GetSummarySubjectList() As String()
        ' Uses the same three grade bands as GetSubjectList, but reads the summary-only arrays.
        If thak <= 2 Then Return summarySubjects12
        If thak <= 4 Then Return summarySubjects34
        Return summarySubjects56
    End Function

    ''' <summary>
    ''' 실제 과목명을 총괄표 묶음 이름으로 바꾼다. 1·2학년은 통합교과를
    ''' 「통합」으로, 창체와 그 갈래(학자(학) 포함)는 「창체」로,
    ''' 학교자율은 「학교」로 묶는다.
    ''' </summary>
    Private Function MapToSummaryGroup(v As String) As String
        ' The 통합 grouping applies only when thak is 2 or less. For higher grades those names fall
        ' through the second Select and come back unchanged. Example: "학자(학)" becomes "창체" for
        ' every grade, and an unlisted name is returned as given.
        If thak <= 2 Then
            Select Case v
                Case "바른생활", "슬기로운생활", "즐거운생활", "바생", "슬생", "즐생", "통합", "통합(학)"
                    Return "통합"
            End Select
        End If
        Select Case v
            Case "창체", "창(정)", "창체(자)", "창체(동)", "창체(봉)", "창체(진)", "학자(학)"
                Return "창체"
            Case "학교", "학교자율"
                Return "학교"
            Case Else
                Return v
        End Select
    End Function

#End Region

#Region "DB에서 과목 기준시수 로드"

    Private Function GetKijunMap() As Dictionary(Of String, Integer)
        Try
            ' 기준시수표.주당기준(thak, 0) is tried first. A Nothing result, an empty result or any
            ' exception falls back to the built-in kijun dictionary for the grade band.
            Dim rows = 기준시수표.주당기준(thak, 0)
            If rows IsNot Nothing AndAlso rows.Count > 0 Then
                Return rows
            End If
        Catch
        End Try
        If thak <= 2 Then Return kijun12
        If thak <= 4 Then Return kijun34
        Return kijun56
    End Function

#End Region

#Region "그리드 — 변환 / 저장 / 로드 / 합계"

    ''' <summary>
    ''' An out-of-range row or column and an empty cell all give "", so callers never receive
    ''' Nothing from this function.
    ''' </summary>
    Private Function SafeGet(s As SheetView, row As Integer, col As Integer) As String
        If row < 0 OrElse row >= s.RowCount OrElse
           col < 0 OrElse col >= s.ColumnCount Then
            Return ""
        End If
        Dim v = s.Cells(row, col).Value
        If v Is Nothing Then Return ""
        Return v.ToString()
    End Function

    ''' <summary>
    ''' Abbreviated and alternative names are turned into one spelling. Example: "슬생" becomes
    ''' "슬기로운생활" and "창(자)" becomes "창체(자)". Any name not listed, including Nothing, is returned as
    ''' is.
    ''' </summary>
    Private Shared Function NormalizeSubjectName(name As String) As String
        Select Case name
            Case "즐거운" : Return "즐거운생활"
            Case "슬기" : Return "슬기로운생활"
            Case "바생" : Return "바른생활"
            Case "슬생" : Return "슬기로운생활"
            Case "즐생" : Return "즐거운생활"
            Case "한(지)" : Return "창체(자)"
            Case "특(지)" : Return "창체(자)"
            Case "봉사" : Return "창체"
            Case "특활" : Return "창체"
            Case "외국어" : Return "영어"
            Case "창(자)" : Return "창체(자)"
            Case "창체(봉)" : Return "창체"
            Case "창체(적)" : Return "창체"
            Case Else : Return name
        End Select
    End Function

#End Region

    ''' <summary>
    ''' The button sends the request through OutputHubForm.문서로열기 with the "timebasic" kind, not
    ''' through ShowHwpDialog.
    ''' </summary>
    Private Sub btnHwp_Click(sender As Object, e As EventArgs) Handles btnHwp.Click
        OutputHubForm.문서로열기(Me, "timebasic", "", thak, tban, "", "")
    End Sub

    Private Sub ShowHwpDialog()
        ' ① 화면 표로 미리보기를 만들 수 있으면 미리보기 창으로 연다.
        ' ② 못 만들어 빈 문자열이면 한글 파일로 바로 내보낸다.
        Try
            ' BuildBasicPreview returns "" both when neither grid has a sheet and when it throws.
            ' That empty string is what sends control to the direct export further down.
            Dim html = BuildBasicPreview()
            If html <> "" Then
                Dim dlg As New OutputPreviewForm()
                dlg.Setup(thak & "학년 " & tban & "반 기본시간표", html, "")
                dlg.DocKind = "basic"
                dlg.DocGrade = thak : dlg.DocBan = tban
                ' Each delegate builds a new exporter when it is invoked, reading fpMain and
                ' fpMain2 at that moment. HWP output calls ExportToHwp(False); the DOCX path calls
                ' ExportToHwp(True) and passes the returned path to HwpToDocx.Convert.
                dlg.MakeHwp =
                    Function(tag As String) As String
                        Dim ex As New BasicTime.BasicTimetableHwpExporter(
                            basePath, thak, tban, tyear,
                            AppSettings.gSchool, fpMain, fpMain2)
                        Return ex.ExportToHwp(False)
                    End Function
                dlg.MakeDocx =
                    Function(tag As String) As String
                        Dim ex As New BasicTime.BasicTimetableHwpExporter(
                            basePath, thak, tban, tyear,
                            AppSettings.gSchool, fpMain, fpMain2)
                        Dim hwp = ex.ExportToHwp(True)
                        Return Output.HwpToDocx.Convert(hwp)
                    End Function
                ' Show opens the dialog without blocking and owned by this form, and the Return
                ' skips the fallback export.
                dlg.Show(Me)
                Return
            End If
            ' This fallback runs only when there is no preview HTML, and the path returned by
            ' ExportToHwp is not kept.
            Dim vex As New BasicTime.BasicTimetableHwpExporter(
                basePath, thak, tban, tyear, AppSettings.gSchool, fpMain, fpMain2)
            vex.ExportToHwp(False)
        Catch ex As Exception
            Utils.EduMsg.Show("HWP 출력 실패: " & ex.Message, "오류",
                MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>화면의 주간 표(fpMain/2)로 미리보기 HTML을 만든다.</summary>
    Private Function BuildBasicPreview() As String
        Try
            ' Each section pairs a sheet with its semester label, added in the order 1학기 then 2학기.
            ' A grid that is Nothing or has no sheets is left out.
            Dim secs As New List(Of System.Tuple(Of SheetView, String))()
            If fpMain IsNot Nothing AndAlso fpMain.Sheets.Count > 0 Then _
               secs.Add(System.Tuple.Create(fpMain.ActiveSheet, "1학기"))
            If fpMain2 IsNot Nothing AndAlso fpMain2.Sheets.Count > 0 Then _
               secs.Add(System.Tuple.Create(fpMain2.ActiveSheet, "2학기"))
            If secs.Count = 0 Then Return ""
            Dim dtmp As String = System.IO.Path.Combine(
                basePath, "프로그램자료", "Temp", "기본시간표미리보기.html")
            Return Output.SpreadHtmlBuilder.BuildMany(secs,
                thak & "학년 " & tban & "반 기본시간표",
                AppSettings.gSchool & "   ·   " & tyear & "학년도",
                dtmp, "", "",
                Nothing, -1, "")
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>확인 도구용 — 미리보기 HTML을 만들어 돌려준다.</summary>
    Friend Function BuildPreviewForVerify() As String
        ' Gives other classes in the assembly the same HTML the preview dialog uses.
        Return BuildBasicPreview()
    End Function

    Public Sub ExportHwpHeadless()
        Dim logPath As String = IO.Path.Combine(AppSettings.GetBasePath(), "hwpbasic.log")
        Try
            ' The form's load steps are replayed without showing the window: layout, grid setup,
            ' 전담 cells, special rooms, then the two DB loads. isLoading is set True before these
            ' steps and back to False before the export.
            isLoading = True
            ApplyDualLayout()
            InitMainGrid()
            InitMain2Grid()
            Apply전담칸(fpMain, "", _jCell1)
            Apply전담칸(fpMain2, "", _jCell2)
            Apply배정특별실()
            LoadFromDb("1학기", fpMain, _jCell1)
            LoadFromDb("2학기", fpMain2, _jCell2)
            isLoading = False

            Dim exp As New DevExpress.WindowsMailClient.Win.Modules.BasicTime.BasicTimetableHwpExporter(
                basePath, thak, tban, tyear, AppSettings.gSchool, fpMain, fpMain2)
            Dim dst As String = exp.ExportToHwp(True)
            ' On success, hwpbasic.log under GetBasePath receives the result path, grade, class,
            ' year and the semester-1 row count. On failure it receives the full exception text.
            ' Each run overwrites the log.
            IO.File.WriteAllText(logPath,
                "결과 파일: " & dst & vbCrLf &
                "학년/반/연도: " & thak & "/" & tban & "/" & tyear & vbCrLf &
                "1학기 그리드 행수: " & fpMain.ActiveSheet.RowCount)
        Catch ex As Exception
            IO.File.WriteAllText(logPath, ex.ToString())
        End Try
    End Sub

    ''' <summary>창을 띄우지 않고, 전담 칸이 눌러졌을 때 창 아래 정보란에
    ''' 적히는 글이 기대대로 적히는지 보고 적는다 — 두 가지 약속을 다 잰다.
    '''  (1) 전담 칸을 누르면 팔레트 대신 안내가 뜬다.
    '''  (2) 그 칸에서 화살표로 옮기면 안내가 사라진다.
    ''' 같은 그릇의 키보드 경로만 쓴다(진단용).</summary>
    Public Sub InfoProbeHeadless()
        ' This log goes under Application.StartupPath, not the base path used by
        ' ExportHwpHeadless. It is written as UTF-8, and a failed write is ignored.
        Dim logPath As String = IO.Path.Combine(Application.StartupPath, "infoprobe.log")
        Dim sb As New System.Text.StringBuilder()
        Try
            isLoading = True
            ApplyDualLayout()
            InitMainGrid()
            InitMain2Grid()
            Apply전담칸(fpMain, "", _jCell1)
            Apply전담칸(fpMain2, "", _jCell2)
            Apply배정특별실()
            LoadFromDb("1학기", fpMain, _jCell1)
            LoadFromDb("2학기", fpMain2, _jCell2)
            isLoading = False

            sb.AppendLine("학년/반 : " & thak & "/" & tban)
            sb.AppendLine("처음 안내말 : [" & lblInfo.Text & "]")
            sb.AppendLine("Designer 원래말 : [" & _infoDefault & "]")
            sb.AppendLine("1학기 전담 칸 수 : " & _jCell1.Count)

            If _jCell1.Count = 0 Then
                sb.AppendLine("⚠전담 칸이 없어 눌러 볼 수 없다 — 전담이 있는 학년/반으로 다시")
            Else
                ' (1) 전담 칸 누르기
                Dim jp As New Point
                ' The first key the dictionary enumerates is used. Because X is the column and Y
                ' the row, OnGridCellClick receives (jp.Y, jp.X).
                For Each k In _jCell1.Keys
                    jp = k : Exit For
                Next
                OnGridCellClick(fpMain, jp.Y, jp.X)
                sb.AppendLine("① 전담 칸(" & jp.Y & "행 " & jp.X & "열) 누른 뒤 : [" & lblInfo.Text & "]")

                ' (2) 화살표로 옮기기 — 전담 아닌 칸 하나를 잡아
                '     그 칸으로 화살표가 옮긴다(키보드 경로)
                Dim nj As New Point
                ' Rows 1–8 and columns 1–5 are scanned for the first cell that is not a jCell key.
                ' The inner Exit For leaves only the column loop, and the nj <> Point.Empty check
                ' then leaves the row loop. If every cell were a jCell key, nj would stay (0,0).
                For r As Integer = 1 To 8
                    For c As Integer = 1 To 5
                        If Not _jCell1.ContainsKey(New Point(c, r)) Then
                            nj = New Point(c, r) : Exit For
                        End If
                    Next
                    If nj <> Point.Empty Then Exit For
                Next
                OnGridCellClick(fpMain, nj.Y, nj.X)
                sb.AppendLine("② 다른 칸(" & nj.Y & "행 " & nj.X & "열) 누른 뒤 : [" & lblInfo.Text & "]")

                ' HidePalette runs before the repeat click, clearing any palette and stored
                ' palette position left by step ②.
                HidePalette()
                OnGridCellClick(fpMain, jp.Y, jp.X)
                sb.AppendLine("③ 전담 칸 다시 누른 뒤 : [" & lblInfo.Text & "]")
                OnGridCellMoved(fpMain, nj.Y, nj.X)
                sb.AppendLine("④ 화살표로 옮긴 뒤 : [" & lblInfo.Text & "]")
                ' The test passes only if the label text exactly equals _infoDefault after the
                ' move.
                Dim gone As Boolean = (lblInfo.Text = _infoDefault)
                sb.AppendLine(If(gone, "판정 : 합격 — 옮기면 안내가 사라진다",
                                       "판정 : 불합격 — 안내가 남는다"))
            End If

            ' (덤) 팔레트가 어떻게 생겼나
            ShowPalette(fpMain, 1, 1)
            ' Only Button children are listed, in the order of the panel's Controls collection.
            If palettePanel IsNot Nothing Then
                Dim btns As New List(Of String)
                For Each ctl As Control In palettePanel.Controls
                    If TypeOf ctl Is Button Then btns.Add(ctl.Text)
                Next
                sb.AppendLine("팔레트 단추 : " & String.Join(" · ", btns))
            End If
            HidePalette()
        Catch ex As Exception
            sb.AppendLine("예외: " & ex.ToString())
        End Try
        Try
            IO.File.WriteAllText(logPath, sb.ToString(), System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

#Region "화면 위치 기억"

    ''' <summary>
    ''' Only Left and Top are stored, not the size. Registry errors are ignored.
    ''' </summary>
    Private Sub SaveFormBounds()
        Try
            Registry.SetValue(REG_KEY, "BasicTimetable_X", Me.Left)
            Registry.SetValue(REG_KEY, "BasicTimetable_Y", Me.Top)
        Catch
        End Try
    End Sub

    Private Sub RestoreFormBounds()
        Try
            Dim x = Registry.GetValue(REG_KEY, "BasicTimetable_X", Nothing)
            Dim y = Registry.GetValue(REG_KEY, "BasicTimetable_Y", Nothing)
            ' Both values must be present. If the saved point plus the current Size does not
            ' intersect the working area of the screen returned for that point, the form falls
            ' back to CenterScreen.
            If x IsNot Nothing AndAlso y IsNot Nothing Then
                Me.StartPosition = FormStartPosition.Manual
                Me.Location = New Point(CInt(x), CInt(y))
                Dim scr = Screen.FromPoint(Me.Location)
                If Not scr.WorkingArea.IntersectsWith(
                        New Rectangle(Me.Location, Me.Size)) Then
                    Me.StartPosition = FormStartPosition.CenterScreen
                End If
            End If
        Catch
        End Try
    End Sub

#End Region

End Class
End Namespace

Imports System.Reflection
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Runtime.InteropServices
Imports Connector3            ' MariaDB 클래스
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
Public Class DeptInputForm

    ' ===== DB 연결 (서비스용 Web DB 직접 연결) =====
    Private ReadOnly DB_CONNECT As String = LegacyWebDb.Conn

    ''' <summary>
    ''' Grid rows 1 through DATA_ROWS hold departments below the header in row 0. Every load, save
    ''' and list loop stops at this bound, so server rows past the twentieth are dropped.
    ''' </summary>
    Private Const DATA_ROWS As Integer = 20

    ' 색상
    Private ReadOnly clrHeaderBg As Color = Color.FromArgb(47, 111, 180)
    Private ReadOnly clrHeaderFg As Color = Color.White
    ''' <summary>
    ''' Used only for even-numbered data rows (2, 4, …) in the name and note columns, giving
    ''' alternating row shading.
    ''' </summary>
    Private ReadOnly clrAltRow As Color = Color.FromArgb(245, 250, 255)
    Private ReadOnly clrSeqBg As Color = Color.FromArgb(230, 238, 248)
    Private ReadOnly clrGridLine As Color = Color.FromArgb(190, 205, 220)

    ' ===== 공통 변수 =====
    Private myid As String = ""
    ''' <summary>
    ''' This only gives a starting value; the constructor re-reads AppSettings.gYear and falls back
    ''' to the current year when it is empty.
    ''' </summary>
    Private tyear As String = AppSettings.gYear

    ''' <summary>
    ''' The order is: designer init, icon, caption colors, year and id, info labels, grid layout,
    ''' saved button colors, then a server load. Any exception after InitializeComponent is shown in
    ''' a message box, and the form still opens.
    ''' </summary>
    Public Sub New()
        Try
            InitializeComponent()
        Catch ex As Exception
            ' Returning here skips grid setup and the initial load, so the form opens with the
            ' designer layout only.
            EduMsg.Show("InitializeComponent error: " & ex.Message & Environment.NewLine & ex.ToString())
            Return
        End Try

        Try
            ' 앱 아이콘
            Try
                Dim asm = System.Reflection.Assembly.GetExecutingAssembly()
                Dim resNames = asm.GetManifestResourceNames()
                For Each rn In resNames
                    ' The first manifest resource whose name ends with this suffix becomes the
                    ' window icon. If none matches, or loading throws, the empty Catch keeps the
                    ' default icon.
                    If rn.EndsWith("EasyEdu.ico") Then
                        Using st = asm.GetManifestResourceStream(rn)
                            Me.Icon = New System.Drawing.Icon(st)
                        End Using
                        Exit For
                    End If
                Next
            Catch
            End Try

            ' 약속 A — DWM 캡션 색
            Try
                Dim captionColor As Integer = EasyEduColors.HeaderCaptionRef
                ' Attributes 35 and 36 set the caption background and caption text colors. The
                ' size of 4 is the byte size of the Integer passed by reference. Errors are
                ' ignored, so the window keeps its normal caption where DWM rejects these
                ' attributes.
                DwmSetWindowAttribute(Me.Handle, 35, captionColor, 4)
                Dim textColor As Integer = &HFFFFFF
                DwmSetWindowAttribute(Me.Handle, 36, textColor, 4)
            Catch
            End Try

            tyear = AppSettings.gYear
            ' An unset year ("" or "0") becomes the current calendar year, so the year label never
            ' shows a blank or zero.
            If tyear = "" OrElse tyear = "0" Then tyear = System.DateTime.Now.Year.ToString

            ' 내 부서 ID
            myid = MakeMyId()

            ' 정보바
            lblSchool.Text = "🏫  " + AppSettings.gSchool + " 업무부서"
            ' The year label is right-aligned later by PositionRightControls, once its width and
            ' the panel width are known.
            lblYear.Text = "📅  " + tyear + " 학년도"

            ' 그리드 세팅
            SetupSpread()

            ' 버튼 마우스 이벤트 (밝아짐/돌아옴)
            _btnLoadOrigColor = btnLoad.BackColor
            ' Captured after InitializeComponent so the hover handlers can restore the designer
            ' color exactly, rather than compounding lightening on each enter.
            _btnSaveOrigColor = btnSave.BackColor

            ' 서버에서 부서 목록 조회
            LoadFromWeb()

        Catch ex As Exception
            EduMsg.Show("Constructor error: " & ex.Message & Environment.NewLine & ex.ToString())
        End Try
    End Sub

    ' ====================================================================
    '  내 부서 ID 생성  (city + School)
    ' ====================================================================
    Private Function MakeMyId() As String
        ' Builds the key for all Work rows of this school. For example, city "A" and school "B"
        ' give "AB초등학교", while a school name already ending in 초등학교 is not suffixed again.
        Dim city As String = AppSettings.gCity
        Dim school As String = AppSettings.gSchool
        If Not school.EndsWith("초등학교") Then school &= "초등학교"
        Return city & school
    End Function

    ' ====================================================================
    '  그리드 설정 — 흰 배경, 큰 글씨
    ' ====================================================================
    Private Sub SetupSpread()
        ' Assumes the designer sheet has at least DATA_ROWS + 1 rows and three columns, because
        ' cells up to row 20 and column 2 are addressed directly.
        Dim sheet As SheetView = fpDept.ActiveSheet
        Dim bigFont As New System.Drawing.Font("맑은 고딕", 12, FontStyle.Bold)

        ' 열 너비 (순: 50, 부서명: 400, 비고: 200)
        sheet.Columns(0).Width = 50
        sheet.Columns(1).Width = 400
        sheet.Columns(2).Width = 200

        ' 행 높이
        sheet.Rows(0).Height = 46
        ' Heights are set for every sheet row, not just DATA_ROWS. This matters because scrollbars
        ' are hidden below and only rows that fit are visible.
        For r As Integer = 1 To sheet.RowCount - 1
            sheet.Rows(r).Height = 40
        Next

        ' --- 헤더 셀 ---
        sheet.Cells(0, 0).Value = "순"
        sheet.Cells(0, 1).Value = "부서명"
        sheet.Cells(0, 2).Value = "비고"

        For hc As Integer = 0 To 2
            sheet.Cells(0, hc).BackColor = clrHeaderBg
            sheet.Cells(0, hc).ForeColor = clrHeaderFg
            sheet.Cells(0, hc).Font = New System.Drawing.Font("맑은 고딕", 12.5, FontStyle.Bold)
            sheet.Cells(0, hc).HorizontalAlignment = CellHorizontalAlignment.Center
            sheet.Cells(0, hc).VerticalAlignment = CellVerticalAlignment.Center
            ' Locking the header cells keeps the labels from being edited. The data cells in
            ' columns 1 and 2 stay editable.
            sheet.Cells(0, hc).Locked = True
        Next

        ' --- 데이터 행 셀 ---
        For r As Integer = 1 To DATA_ROWS
            ' 순번
            sheet.Cells(r, 0).Value = r
            sheet.Cells(r, 0).Font = bigFont
            sheet.Cells(r, 0).HorizontalAlignment = CellHorizontalAlignment.Center
            ' The sequence column shows the row index 1..20 and is locked. Saving derives num from
            ' the grid row, not from this displayed value.
            sheet.Cells(r, 0).Locked = True
            sheet.Cells(r, 0).BackColor = clrSeqBg
            sheet.Cells(r, 0).ForeColor = Color.FromArgb(100, 110, 120)

            ' With r Mod 2 = 0, rows 2, 4, 6 … get clrAltRow and odd rows get white.
            Dim isAlt As Boolean = (r Mod 2 = 0)
            For c As Integer = 1 To 2
                sheet.Cells(r, c).BackColor = If(isAlt, clrAltRow, Color.White)
                sheet.Cells(r, c).VerticalAlignment = CellVerticalAlignment.Center
                sheet.Cells(r, c).Font = bigFont
            Next
            ' Only the department name is centered. The note column keeps the sheet's default
            ' horizontal alignment.
            sheet.Cells(r, 1).HorizontalAlignment = CellHorizontalAlignment.Center
        Next

        ' --- 격자선 ---
        sheet.HorizontalGridLine = New GridLine(GridLineType.Flat, clrGridLine)
        sheet.VerticalGridLine = New GridLine(GridLineType.Flat, clrGridLine)

        ' With both scrollbars off, FitColumns can use the full client width. Rows beyond the
        ' visible area cannot be scrolled to.
        fpDept.HorizontalScrollBarPolicy = ScrollBarPolicy.Never
        fpDept.VerticalScrollBarPolicy = ScrollBarPolicy.Never
    End Sub

    ' ====================================================================
    '  버튼 마우스 이벤트 (밝아짐/돌아옴)
    ' ====================================================================
    Private _btnLoadOrigColor As Color
    Private _btnSaveOrigColor As Color

    Private Sub btnLoad_MouseEnter(sender As Object, e As EventArgs) Handles btnLoad.MouseEnter
        ' Lightens the saved original color by 15% on hover. MouseLeave restores the stored value,
        ' so repeated hovering never drifts the color.
        btnLoad.BackColor = ControlPaint.Light(_btnLoadOrigColor, 0.15F)
    End Sub
    Private Sub btnLoad_MouseLeave(sender As Object, e As EventArgs) Handles btnLoad.MouseLeave
        btnLoad.BackColor = _btnLoadOrigColor
    End Sub
    Private Sub btnSave_MouseEnter(sender As Object, e As EventArgs) Handles btnSave.MouseEnter
        btnSave.BackColor = ControlPaint.Light(_btnSaveOrigColor, 0.15F)
    End Sub
    Private Sub btnSave_MouseLeave(sender As Object, e As EventArgs) Handles btnSave.MouseLeave
        btnSave.BackColor = _btnSaveOrigColor
    End Sub

    ' ====================================================================
    '  윈도우 리사이즈 시 컨트롤 재배치
    ' ====================================================================
    Private Sub DeptInputForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Runs on every resize, including those during construction before the form is shown. Both
        ' helpers guard against missing controls and swallow errors.
        PositionRightControls()
        FitColumns()
    End Sub

    Private Sub FitColumns()
        Try
            If fpDept Is Nothing OrElse fpDept.ActiveSheet Is Nothing Then Return

            ' 스크롤바가 숨겨지므로 ClientSize 그대로 사용
            Dim w As Integer = fpDept.ClientSize.Width - 1
            ' Below 200 pixels the method leaves widths unchanged, so a tiny or minimized window
            ' does not produce zero or negative columns.
            If w < 200 Then Return

            Dim sheet As SheetView = fpDept.ActiveSheet

            Dim c0 As Single = 55
            sheet.Columns(0).Width = c0
            ' Example: a client width of 656 gives w = 655 and remain = 600, so the name column
            ' gets 360 and the note column gets 240.
            Dim remain = CSng(w) - c0
            sheet.Columns(1).Width = CSng(remain * 0.6)
            sheet.Columns(2).Width = CSng(remain * 0.4)
        Catch
        End Try
    End Sub

    ' ====================================================================
    '  버튼/우측 라벨 위치 갱신
    ' ====================================================================
    Private Sub PositionRightControls()
        Try
            If headerPanel IsNot Nothing AndAlso btnLoad IsNot Nothing Then
                ' Keeps each control right-aligned with a 24-pixel margin inside its panel.
                ' Designer anchoring is not relied on here.
                btnLoad.Location = New Point(headerPanel.ClientSize.Width - btnLoad.Width - 24, 24)
            End If
            If infoPanel IsNot Nothing AndAlso lblYear IsNot Nothing Then
                lblYear.Location = New Point(infoPanel.ClientSize.Width - lblYear.Width - 24, 12)
            End If
            If footerPanel IsNot Nothing AndAlso btnSave IsNot Nothing Then
                btnSave.Location = New Point(footerPanel.ClientSize.Width - btnSave.Width - 24, 10)
            End If
        Catch
        End Try
    End Sub

    ' ====================================================================
    '  화면 처음 표시 시 위치 재조정
    ' ====================================================================
    Private Sub DeptInputForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Layout is redone after EduStartAnchor.Apply because that call may move or resize the
        ' form, and the panel widths are final only once the form is shown.
        EduStartAnchor.Apply(Me)
        PositionRightControls()
        FitColumns()
    End Sub

    ' ====================================================================
    '  조회 버튼
    ' ====================================================================
    Private Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        LoadFromWeb()
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Saving goes ahead only when the ShareGuard check returns True. Otherwise nothing is sent
        ' and the grid is left as is.
        If Not ShareGuard.교무연구만("업무 부서 목록 저장") Then Return
        SaveToWeb()
    End Sub

    ' ====================================================================
    '  폼 닫기 시 로컬 저장
    ' ====================================================================
    Private Sub DeptInputForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' The grid is written to the local template on every close, whether or not it was saved to
        ' the server, including unsaved edits.
        SaveToLocalSs9()
    End Sub

    ' ====================================================================
    '  서버에서 부서 목록 로드
    ' ====================================================================
    Private Sub LoadFromWeb()
        ' 웹API 우선
        If EduApiClient.UseServerApi() Then
            ' When the API returns Nothing, control falls through to the direct MariaDB query
            ' below. A non-Nothing but empty result ends up in FillDefaultDepts instead.
            Dim rows = EduApiClient.WorkLoad(myid)
            If rows IsNot Nothing Then
                Dim sheet As SheetView = fpDept.ActiveSheet
                For r As Integer = 1 To DATA_ROWS
                    ' Both editable columns are cleared first, so rows from a previous, longer
                    ' list do not linger under a shorter one.
                    sheet.Cells(r, 1).Value = Nothing
                    sheet.Cells(r, 2).Value = Nothing
                Next
                Dim lastnm As String = ""
                Dim rowIdx As Integer = 1
                For Each row In rows
                    If rowIdx > DATA_ROWS Then Exit For
                    sheet.Cells(rowIdx, 1).Value = row("bu")
                    sheet.Cells(rowIdx, 2).Value = row("bigo")
                    ' Only the writer of the last row processed survives, and it is what the
                    ' status shows as the last saver.
                    lastnm = row("writer")
                    rowIdx += 1
                Next
                ' Status precedence: a known writer, then a row count, and an empty list triggers
                ' the default department names.
                If lastnm <> "" Then
                    lblStatus.Text = "최종저장: " & lastnm
                ElseIf rowIdx > 1 Then
                    lblStatus.Text = "조회 완료 (" & (rowIdx - 1) & "건)"
                Else
                    FillDefaultDepts()
                End If
                Return
            End If
        End If

        Dim myDB As New MariaDB
        Try
            myDB.DBConnect = DB_CONNECT
            If Not myDB.Connect() Then
                lblStatus.Text = "서버 연결 실패"
                Return
            End If

            ' Rows come back ordered by the two-digit num string written by SaveToWeb, which
            ' reproduces the saved grid order.
            Dim sql As String = $"Select num, Bu, Bigo, Writer From Work Where myid='{Esc(myid)}' order by num"

            ' Close is called before every Execute or ExecuteRead in this class, including the
            ' ones inside the save transaction.
            myDB.Close()
            ' A False return is treated as no results. The grid keeps whatever it held and the
            ' connection is released.
            If Not myDB.ExecuteRead(sql) Then
                myDB.Close() : myDB.Exit()
                lblStatus.Text = "조회 결과 없음"
                Return
            End If

            Dim sheet As SheetView = fpDept.ActiveSheet
            For r As Integer = 1 To DATA_ROWS
                sheet.Cells(r, 1).Value = Nothing
                sheet.Cells(r, 2).Value = Nothing
            Next

            Dim lastNm As String = ""
            Dim rowIdx As Integer = 1
            While myDB.ReadNext()
                ' Reading stops once 20 rows are filled. Any further rows are left unread before
                ' Close.
                If rowIdx > DATA_ROWS Then Exit While
                ' Indexes follow the select list: 1 = Bu, 2 = Bigo, 3 = Writer. num at index 0 is
                ' used only for ordering.
                Dim bu As String = myDB.Read(1)
                Dim bigo As String = myDB.Read(2)
                lastNm = myDB.Read(3)

                sheet.Cells(rowIdx, 1).Value = bu
                sheet.Cells(rowIdx, 2).Value = bigo
                rowIdx += 1
            End While
            myDB.Close() : myDB.Exit()

            If lastNm <> "" Then
                lblStatus.Text = "최종저장: " & lastNm
            ElseIf rowIdx > 1 Then
                lblStatus.Text = "조회 완료 (" & (rowIdx - 1) & "건)"
            Else
                FillDefaultDepts()
            End If

        Catch ex As Exception
            lblStatus.Text = "조회 오류: " & ex.Message
            ' Each cleanup call has its own Try, so a failing Close still lets Exit run.
            Try : myDB.Close() : Catch : End Try
            Try : myDB.Exit() : Catch : End Try
        End Try
    End Sub

    ' ====================================================================
    '  서버에 데이터 없을 때 기본 부서 입력
    ' ====================================================================
    Private Sub FillDefaultDepts()
        ' The seven names fill rows 1 to 7. Rows 8 to 20 are not touched; both callers have
        ' already cleared them. Nothing is saved until the user presses Save.
        Dim defaultNames() As String = {"교무부", "연구부", "과학부", "정보부", "방과후부", "인성부", "혁신부"}
        Dim sheet As SheetView = fpDept.ActiveSheet
        For i As Integer = 0 To defaultNames.Length - 1
            sheet.Cells(i + 1, 1).Value = defaultNames(i)
        Next
        lblStatus.Text = "기본 부서가 입력되었습니다. 수정 후 저장하세요."
        EduMsg.Show("등록된 부서가 없습니다." & Environment.NewLine &
                       "기본 부서가 입력되었습니다. 수정 후 [저장] 버튼을 눌러주세요.",
                       "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ' ====================================================================
    '  저장시 알림. TESTRUN에서는 메시지박스 표시 생략.
    ' ====================================================================
    Private Sub 저장알림(cnt As Integer)
        ' Setting EASYEDU_TESTRUN to "1" suppresses the dialog so automated runs are not blocked.
        ' The status label is still updated by the caller.
        If Environment.GetEnvironmentVariable("EASYEDU_TESTRUN") = "1" Then Return
        Try
            EduMsg.Show(Me, "부서 " & cnt & "건을 저장했습니다.", "담당업무 부서",
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch
        End Try
    End Sub

    ' ====================================================================
    '  서버 저장
    ' ====================================================================
    Private Sub SaveToWeb()
        If EduApiClient.UseServerApi() Then
            Dim sheet As SheetView = fpDept.ActiveSheet
            ' The writer stamp is the external id followed by today's date as yyyy-MM-dd in
            ' parentheses. LoadFromWeb later shows it as the last saver.
            Dim myNm As String = AppSettings.외부아이디() & " ( " & System.DateTime.Now.ToString("yyyy-MM-dd") & " )"
            Dim toSend As New List(Of Dictionary(Of String, String))
            For r As Integer = 1 To DATA_ROWS
                Dim bu As String = If(sheet.Cells(r, 1).Value, "").ToString.Trim
                ' Blank name rows are skipped, so gaps are not stored. On reload the saved rows
                ' fill rows 1.. in num order, closing any gaps.
                If bu = "" Then Continue For
                Dim bigo As String = If(sheet.Cells(r, 2).Value, "").ToString.Trim
                ' num is the grid row plus one, zero-padded to two digits. Row 1 becomes "02" and
                ' row 10 becomes "11", so string ordering matches row ordering across all 20 rows.
                Dim sv = r + 1
                toSend.Add(New Dictionary(Of String, String) From {
                    {"bu", bu},
                    {"bigo", bigo},
                    {"num", sv.ToString("00")}
                })
            Next
            Dim okA = EduApiClient.WorkSave(myid, myNm, toSend)
            ' okA is nullable. Both Nothing and False fall through to the direct database save, so
            ' a failed API save is retried by that path.
            If okA.HasValue AndAlso okA.Value Then
                lblStatus.Text = toSend.Count & "건 저장 완료 - " & myNm
                SaveToLocalSs9()
                UpdateGlobalDeptList()
                저장알림(toSend.Count)
                Return
            End If
        End If

        Dim myDB As New MariaDB
        Try
            myDB.DBConnect = DB_CONNECT
            If Not myDB.Connect() Then
                lblStatus.Text = "서버 연결 실패"
                Return
            End If

            Dim sheet As SheetView = fpDept.ActiveSheet
            Dim myNm As String = AppSettings.외부아이디() & " ( " & System.DateTime.Now.ToString("yyyy-MM-dd") & " )"

            ' The school's whole list is replaced: all its rows are deleted and then the non-blank
            ' grid rows are inserted, inside one transaction.
            Dim sqlDel As String = $"Delete from Work where myid='{Esc(myid)}'"
            myDB.Close()
            myDB.Execute("START TRANSACTION")
            myDB.Close()
            ' A failed delete or insert throws into the Catch, which issues ROLLBACK, so the old
            ' list should remain.
            If Not myDB.Execute(sqlDel) Then Throw New Exception("기존 부서 삭제 실패")

            Dim savedCount As Integer = 0
            For r As Integer = 1 To DATA_ROWS
                Dim bu As String = If(sheet.Cells(r, 1).Value, "").ToString.Trim
                If bu = "" Then Continue For
                Dim bigo As String = If(sheet.Cells(r, 2).Value, "").ToString.Trim
                Dim sv = r + 1

                Dim sqlIns As String = $"INSERT INTO Work (myid, Bu, Bigo, num, Writer) " &
                                       $"VALUES ('{Esc(myid)}', '{Esc(bu)}', '{Esc(bigo)}', '{Esc(sv.ToString("00"))}', '{Esc(myNm)}')"
                myDB.Close()
                If Not myDB.Execute(sqlIns) Then Throw New Exception("부서 저장 실패: " & bu)
                ' Only non-blank rows are counted, so the count matches the number of rows
                ' actually inserted.
                savedCount += 1
            Next
            myDB.Close()
            myDB.Execute("COMMIT")
            myDB.Close() : myDB.Exit()

            lblStatus.Text = savedCount & "건 저장 완료 - " & myNm

            ' The local template and the global department setting are refreshed only after COMMIT
            ' succeeds. A failed save leaves both unchanged.
            SaveToLocalSs9()
            UpdateGlobalDeptList()
            저장알림(savedCount)

        Catch ex As Exception
            lblStatus.Text = "저장 오류: " & ex.Message
            ' Rollback is attempted after Close, mirroring the Close-before-statement pattern. Its
            ' errors are ignored so Exit still runs.
            Try : myDB.Close() : myDB.Execute("ROLLBACK") : Catch : End Try
            Try : myDB.Close() : Catch : End Try
            Try : myDB.Exit() : Catch : End Try
        End Try
    End Sub

    ' ====================================================================
    '  로컬 ss9 파일에 부서 목록 저장
    ' ====================================================================
    Private Sub SaveToLocalSs9()
        Try
            ' The grid, including header and sequence columns, is stored under the template name
            ' 담당업무부서. Failures are silently ignored.
            SpreadTemplateHelper.SaveTemplate(fpDept, "담당업무부서", Nothing)
        Catch
        End Try
    End Sub

    ' ====================================================================
    '  전역 설정에 업무부서 목록 저장
    ' ====================================================================
    Private Sub UpdateGlobalDeptList()
        Try
            Dim sheet As SheetView = fpDept.ActiveSheet
            Dim depts As New List(Of String)
            For r As Integer = 1 To DATA_ROWS
                Dim nm As String = If(sheet.Cells(r, 1).Value, "").ToString.Trim
                If nm <> "" Then depts.Add(nm)
            Next
            ' Stores the non-blank names joined by "|". For example, rows 교무부 and 연구부 give
            ' "교무부|연구부", and an all-blank grid stores an empty string.
            EasyEduDb.SetSetting("업무부서목록", String.Join("|", depts))
        Catch
        End Try
    End Sub

    ' ====================================================================
    '  Esc (문자열 이스케이프)
    ' ====================================================================
    Private Function Esc(s As String) As String
        If s Is Nothing Then Return ""
        ' Doubles single quotes and backslashes for use inside quoted SQL literals. For example,
        ' O'Neil becomes O''Neil, and Nothing becomes "".
        Return s.Replace("'", "''").Replace("\", "\\")
    End Function

    ' DWM (Windows 11) - 캡션바 색상 변경
    <DllImport("dwmapi.dll")>
    Private Shared Function DwmSetWindowAttribute(ByVal hwnd As IntPtr, ByVal attr As Integer, ByRef attrValue As Integer, ByVal attrSize As Integer) As Integer
    End Function

End Class
End Namespace

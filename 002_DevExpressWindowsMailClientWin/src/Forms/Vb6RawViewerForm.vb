Imports System.IO
Imports FarPoint.Win.Spread

Namespace Forms
''' <summary>
''' VB6 원본 보기 — **액면 그대로** (읽기전용). 프로그램자료\Temp\개인자료다운 아래 실제 원본
''' 파일(.dat/.ss7/.ss8)을 FpSpread 에 띄워, 원본 보관 형식과 한 칸씩 대조하려는 창.
''' (.ss8 은 지도요소추출폼2 양식 위에 같은 (행,열)로 얹어 보여준다.)
''' </summary>
Public Class Vb6RawViewerForm
    ''' <summary>다운로드 원본 폴더(프로그램자료\Temp\개인자료다운) — 동기화 받은 원본 보관 위치.</summary>
    Private tempRoot As String = ""
    ''' <summary>다른학교 관련영역 샘플 모드 — 원본 파일 경로(화면 표시용).</summary>
    Private samplePath As String = ""
    ''' <summary>표시용 마스킹 파일명(샘플 모드).</summary>
    Private sampleMasked As String = ""
    ''' <summary>샘플 전체 목록(이전/다음 순환용). 단일 샘플 모드면 null.</summary>
    Private _sampleList As List(Of Services.KanSampleService.SampleEntry) = Nothing
    ''' <summary>목록 내 현재 위치.</summary>
    Private _sampleIdx As Integer = -1

    ''' <summary>
    ''' 다른학교 관련영역 샘플 지정 — VB6 다운로드를 건너뛰고, 이 파일을 **그대로** 화면에 띄운다(액면 그대로·매핑X).
    ''' Show() 전에 호출.
    ''' </summary>
    Public Sub PrepareSample(fullPath As String, maskedName As String)
        samplePath = If(fullPath, "")
        sampleMasked = If(maskedName, "")
    End Sub

    ''' <summary>다른학교 샘플 전체 목록 지정(이전/다음 순환). Show() 전에 호출. startIndex 부터 연다.</summary>
    Public Sub PrepareSampleList(list As List(Of Services.KanSampleService.SampleEntry), startIndex As Integer)
        _sampleList = list
        ' Clamps startIndex into the list. A startIndex of 7 with 5 entries opens index 4. A null
        ' list gives 0, and so does an empty one, because Max(0, -1) is 0.
        _sampleIdx = Math.Max(0, Math.Min(startIndex, If(list Is Nothing, 0, list.Count - 1)))
        ' 목록이 있으면 샘플 모드로 열리도록 경로 자리에 목록 표시를 둔다.
        If _sampleList IsNot Nothing AndAlso _sampleList.Count > 0 Then
            sampleMasked = _sampleList(_sampleIdx).MaskedName
            ' This is a marker, not a path. Load only checks that samplePath is non-empty, so a
            ' non-empty list always takes the list branch there.
            samplePath = "(목록)"
        End If
    End Sub

    ''' <summary>목록 내 index 번째 샘플을 내려받아 표시.</summary>
    Private Sub ShowSampleAt(idx As Integer)
        If _sampleList Is Nothing OrElse _sampleList.Count = 0 Then Return
        ' Clamping keeps the navigation handlers from going out of range.
        _sampleIdx = Math.Max(0, Math.Min(idx, _sampleList.Count - 1))
        Dim e = _sampleList(_sampleIdx)
        sampleMasked = e.MaskedName
        Me.Text = "다른학교 관련영역 샘플 — " & sampleMasked & " (액면 그대로 · 읽기전용)"
        ' Buttons and title are refreshed before the download, so they show the new index even if
        ' the download fails.
        UpdateNavState()
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim gzPath As String = ""
            Dim tmpDat As String = Services.KanSampleService.Download(e, gzPath)
            ' A Nothing result means the download failed. gzPath is what gets shown to the user.
            If tmpDat Is Nothing Then
                lblInfo.Text = sampleMasked & "  —  받지 못했습니다: " & gzPath
                Return
            End If
            If e.IsNewFormat Then
                ' 새버전: 지도요소추출폼2 양식 위에 정렬된 관련영역만 채워 보여준다.
                If Not ShowNewFormat(tmpDat) Then OpenFile(tmpDat)  ' 새버전 펴보기 실패 시 원본이라도 표시
            Else
                ' 구버전은 내려받은 파일을 그대로 연다.
                OpenFile(tmpDat)
            End If
        Finally
            ' Runs on the early Return above as well, so the wait cursor never stays on.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub UpdateNavState()
        ' Prev/next only appear when there are at least two samples. The title is left untouched
        ' otherwise.
        Dim multi = (_sampleList IsNot Nothing AndAlso _sampleList.Count > 1)
        btnPrevSample.Visible = multi : btnNextSample.Visible = multi
        If Not multi Then Return
        btnPrevSample.Enabled = (_sampleIdx > 0)
        btnNextSample.Enabled = (_sampleIdx < _sampleList.Count - 1)
        ' 제목에 진행위치(k/N) 함께 표시.
        lblTitle.Text = "다른학교 샘플  " & (_sampleIdx + 1) & " / " & _sampleList.Count
    End Sub

    Private Sub OnPrevSample(sender As Object, e As EventArgs) Handles btnPrevSample.Click
        If _sampleIdx > 0 Then ShowSampleAt(_sampleIdx - 1)
    End Sub

    Private Sub OnNextSample(sender As Object, e As EventArgs) Handles btnNextSample.Click
        ' Guards the upper end even if the button state and the index disagree.
        If _sampleList IsNot Nothing AndAlso _sampleIdx < _sampleList.Count - 1 Then ShowSampleAt(_sampleIdx + 1)
    End Sub

    Private Sub Vb6RawViewerForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' PrepareSample or PrepareSampleList must run before Show, because Load only reads
        ' samplePath once.
        If samplePath <> "" Then
            ' **다른학교 관련영역 샘플 모드** — VB6 다운로드/콤보박스 없이, 원본 파일을 액면 그대로 연다.
            lblTitle.Text = "다른학교 샘플"
            Me.Text = "다른학교 관련영역 샘플 — " & sampleMasked & " (액면 그대로 · 읽기전용)"
            cboFile.Visible = False : btnOpen.Visible = False
            ' VB6 콤보/버튼 자리가 사라진 만큼 파일명 정보는 그 자리로 옮겨 겹침을 피한다.
            lblInfo.Location = New System.Drawing.Point(250, 0) : lblInfo.Size = New System.Drawing.Size(860, 56)
            ' **목록 모드면 전체 샘플을 이전/다음으로 순환**.
            If _sampleList IsNot Nothing AndAlso _sampleList.Count > 0 Then
                ShowSampleAt(_sampleIdx)  ' 첫 표시(여기서 내려받고, 새버전이면 양식 위에 정렬 표시)
            Else
                ' This goes through OpenFile, so a single .ss8 sample is still laid over the
                ' template.
                OpenFile(samplePath)   ' 단일 파일 모드(파일을 있는 그대로)
            End If
            Return
        End If

        ' (기본) VB6 다운로드 원본을 콤보로 보는 모드.
        ' 다운로드 원본(프로그램자료\Temp\개인자료다운)에서 실제 파일 목록을 스캔.
        tempRoot = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "개인자료다운")
        cboFile.Items.Clear()
        Try
            If Directory.Exists(tempRoot) Then
                For Each f In Directory.GetFiles(tempRoot, "*.*", SearchOption.AllDirectories)
                    Dim ext As String = Path.GetExtension(f).ToLower()
                    ' 원본 본체만: .dat(5년진도)·.ss7(주간계획)·.ss8(일일교수계획).
                    If ext <> ".dat" AndAlso ext <> ".ss7" AndAlso ext <> ".ss8" Then Continue For
                    ' Stores the path relative to tempRoot, and SelectedIndexChanged joins it
                    ' back. This relies on tempRoot having no trailing separator.
                    cboFile.Items.Add(f.Substring(tempRoot.Length + 1))
                Next
            End If
        Catch
        End Try
        lblInfo.Text = "파일 " & cboFile.Items.Count & "개 (다운로드 원본)"

        ' (G) 비데이터행 영향 비교용 — 1학기연간시간표를 기본 선택해 바로 대조.
        For i As Integer = 0 To cboFile.Items.Count - 1
            ' Setting SelectedIndex raises SelectedIndexChanged, which opens the file immediately.
            If cboFile.Items(i).ToString().EndsWith("1학기연간시간표.dat") Then
                cboFile.SelectedIndex = i : Exit For
            End If
        Next

        ' (G) 비데이터행 영향 대조 트리거 — 환경변수로 원본 열기(옵션).
        Dim autoView As String = Environment.GetEnvironmentVariable("EASYEDU_VIEW_FILE")
        ' Runs after the default selection, so this file replaces whatever was opened above.
        If Not String.IsNullOrEmpty(autoView) AndAlso File.Exists(autoView) Then OpenFile(autoView)
    End Sub

    Private Sub cboFile_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFile.SelectedIndexChanged
        Dim selName As String = If(cboFile.SelectedItem, "").ToString()
        If selName = "" Then Return
        OpenFile(Path.Combine(tempRoot, selName))
    End Sub

    Private Sub btnOpen_Click(sender As Object, e As EventArgs) Handles btnOpen.Click
        Using dlg As New OpenFileDialog()
            dlg.Filter = "VB6 자료 (*.dat;*.ss7;*.ss8)|*.dat;*.ss7;*.ss8|모든 파일|*.*"
            If Directory.Exists(tempRoot) Then dlg.InitialDirectory = tempRoot
            If dlg.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                OpenFile(dlg.FileName)
            End If
        End Using
    End Sub

    ''' <summary>
    ''' 원본 파일을 읽어 표시.
    ''' <para>.ss8(교수계획)은 '지도요소추출폼2' 양식 위에 얹고, 그 외 파일이나 양식 부재·실패 시 '있는 그대로' 표시.</para>
    ''' </summary>
    Private Sub OpenFile(fullPath As String)
        Try
            Dim usedMapped As Boolean = False
            ' Matches .ss8 in any letter case. If LayOnTemplate returns False, the raw file is
            ' opened instead.
            If fullPath.EndsWith(".ss8", StringComparison.OrdinalIgnoreCase) Then usedMapped = LayOnTemplate(fullPath) ' 교수계획 원본 → 지도요소추출폼2 양식 위
            If Not usedMapped Then fpView.Open(fullPath) ' 그 외(.dat 등) — 양식 없이 있는 그대로(폴백)
            ' **화면용 안전장치** — Open 후 VisualStyles를 다시 고정.
            Try : fpView.VisualStyles = FarPoint.Win.VisualStyles.Off : Catch : End Try
            ' With no sheet, lblInfo keeps its previous text.
            If fpView.Sheets.Count > 0 Then
                Dim sh As SheetView = fpView.ActiveSheet
                ' In sample mode the masked name is shown rather than the downloaded file name.
                Dim nm As String = If(samplePath <> "", sampleMasked, Path.GetFileName(fullPath))
                lblInfo.Text = nm & "  —  " & sh.RowCount & "행 × " & sh.ColumnCount & "열 (원본 그대로)"
            End If
        Catch ex As Exception
            lblInfo.Text = "열기 실패: " & ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' **새버전 샘플** — '지도요소추출폼2.ss7' 양식 시트를 연 뒤, 내려받은 원본에서 관련영역이 있는 행만 골라
    ''' 지도요소추출폼2 와 **같은 열번호로** 채운다. (순=데이터순번, 영역차시=관련영역1, 날짜=원본 그대로, 교과=교과명.)
    ''' </summary>
    Private Function ShowNewFormat(gzPath As String) As Boolean
        Try
            Dim errMsg As String = ""
            Dim dt As DataTable = Services.KanSampleService.ReadNewFormat(gzPath, errMsg)
            ' On a single-line If, both the label update and the Return belong to the Then branch.
            If dt Is Nothing Then lblInfo.Text = sampleMasked & "  —  펴 보지 못했습니다: " & errMsg : Return False

            Dim tplPath As String = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "지도요소추출폼2.ss7")
            ' Returning False makes the caller open the downloaded file as it is, replacing
            ' anything already loaded here.
            If Not File.Exists(tplPath) Then Return False
            fpView.Open(tplPath)
            Try : fpView.VisualStyles = FarPoint.Win.VisualStyles.Off : Catch : End Try
            If fpView.Sheets.Count = 0 Then Return False
            Dim Sheet As SheetView = fpView.ActiveSheet

            ' 관련영역이 있는 행만 추려 관련영역1·순번정렬 순으로 정렬.
            Dim src As New List(Of DataRow)()
            For Each r As DataRow In dt.Rows
                ' **관련영역1~3 중 하나라도 있으면** 관계 있는 것.
                If Convert.ToString(r("관련영역1")).Trim() = "" AndAlso Convert.ToString(r("관련영역2")).Trim() = "" AndAlso Convert.ToString(r("관련영역3")).Trim() = "" Then Continue For
                src.Add(r)
            Next
            ' 관련영역1 is compared ordinally, so "10" sorts before "2". A non-numeric or null 순번정렬
            ' throws, which the outer Catch turns into False.
            src.Sort(Function(a, b)
                         Dim c = String.Compare(Convert.ToString(a("관련영역1")), Convert.ToString(b("관련영역1")), StringComparison.Ordinal)
                         If c <> 0 Then Return c
                         Return Convert.ToInt32(a("순번정렬")).CompareTo(Convert.ToInt32(b("순번정렬")))
                     End Function)

            ' 지도요소추출폼2 열번호. 데이터는 H 다음 행부터.
            Dim ColumnIndexes As New Dictionary(Of String, Integer)() From {
                {"순", 1}, {"영역차시", 4}, {"날짜", 5}, {"요일", 6},
                {"교과", 7}, {"학기", 9}, {"대단원", 40}, {"학습주제", 42}, {"차시", 44}}
            ' Data starts at zero-based row H+1 = 4, because n starts at 1.
            Dim H = 3
            ' 열번호 기반 set — 지도요소추출폼2 와 동일 위치로 채움.
            Dim SetCell = Sub(rowIdx As Integer, key As String, v As String)
                              If ColumnIndexes.ContainsKey(key) Then
                                  Try
                                      ' A failing cell is skipped instead of aborting the whole
                                      ' fill.
                                      Sheet.Cells(rowIdx, ColumnIndexes(key)).Value = v
                                  Catch
                                  End Try
                              End If
                          End Sub
            fpView.SuspendLayout()
            Try
                ' Grows the sheet to fit. For example, 10 related rows need RowCount 14.
                If Sheet.RowCount < H + 1 + src.Count Then Sheet.RowCount = H + 1 + src.Count
                Dim n As Integer = 0
                For Each r In src
                    n += 1 : Dim rowNo = H + n
                    ' This is the position after sorting, not the source sequence number.
                    SetCell(rowNo, "순", n.ToString())
                    ' 영역차시 = 관련영역1.
                    SetCell(rowNo, "영역차시", Convert.ToString(r("관련영역1")))
                    SetCell(rowNo, "날짜", Convert.ToString(r("날짜")))                  ' 원본 그대로(가공X)
                    SetCell(rowNo, "교과", Convert.ToString(r("교과명")))
                    SetCell(rowNo, "학기", Convert.ToString(r("학기")))
                    Dim dan = Convert.ToString(r("대단원")).Trim()
                    If dan = "" Then dan = Convert.ToString(r("단원명")) ' 대단원이 비면 단원명 그대로
                    SetCell(rowNo, "대단원", dan)
                    SetCell(rowNo, "차시", Convert.ToString(r("차시")))
                    SetCell(rowNo, "학습주제", Convert.ToString(r("학습주제")))
                Next
                ' Trims leftover template rows below the data, so RowCount is exactly H+1+count.
                If Sheet.RowCount > H + 1 + src.Count Then Sheet.RowCount = H + 1 + src.Count
            Finally
                fpView.ResumeLayout()
            End Try
            lblInfo.Text = sampleMasked & "  —  새버전 자료 · 관련영역 " & src.Count & "차시 (읽기전용)"
            Return True
        Catch ex As Exception
            lblInfo.Text = sampleMasked & "  —  펴 보지 못했습니다: " & ex.Message
            Return False
        End Try
    End Function

    ''' <summary>
    ''' 자료(dataPath)를 **별도 임시 스프레드**에서 연 뒤, '지도요소추출폼2.ss7' 양식 시트를 화면에 열고
    ''' 자료의 (행,열) 값을 양식의 같은 (행,열)에 **대입**해 보여준다. (양식 파일은 저장하지 않음; 화면 전용.)
    ''' 양식 부재·실패 시 False → 호출측이 있는 그대로 표시.
    ''' </summary>
    Private Function LayOnTemplate(dataPath As String) As Boolean
        Dim parsed As FpSpread = Nothing
        Try
            Dim tplPath As String = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "지도요소추출폼2.ss7")
            If Not File.Exists(tplPath) Then Return False

            ' ① 자료: 보이지 않는 별도 임시 스프레드에서 연다.
            parsed = New FpSpread() : parsed.Visible = False : parsed.Size = New System.Drawing.Size(100, 100)
            ' The data gets its own hidden spread, because opening the template replaces fpView's
            ' sheets.
            parsed.Open(dataPath)
            If parsed.Sheets.Count = 0 Then Return False
            Dim dSv As SheetView = parsed.ActiveSheet

            ' ② 양식: 화면 스프레드에 지도요소추출폼2 양식을 연다.
            fpView.Open(tplPath)
            If fpView.Sheets.Count = 0 Then Return False
            Dim sv As SheetView = fpView.ActiveSheet

            ' **셀 단위 대입** — 자료의 (행,열)을 그대로 양식과 같은 (행,열)에 옮긴다.
            '  세로 범위 = 자료에 실제 데이터가 있는 마지막 행까지(그 아래는 양식 원본 유지). 가로 = 양쪽 열 수 중 작은 쪽.
            Dim nCols As Integer = Math.Min(dSv.ColumnCount, sv.ColumnCount)
            ' Stays 0 when the data has no non-blank cell, so at most row 0 is visited.
            Dim lastDataRow As Integer = 0
            ' Scans bottom-up and only within the shared columns, so data in extra columns does
            ' not extend the range.
            For rr As Integer = dSv.RowCount - 1 To 0 Step -1
                Dim hasData As Boolean = False
                For cc As Integer = 0 To nCols - 1
                    If (If(dSv.Cells(rr, cc).Text, "")).Trim() <> "" Then hasData = True : Exit For
                Next
                If hasData Then lastDataRow = rr : Exit For
            Next
            fpView.SuspendLayout()
            Try
                ' Data rows beyond the template's RowCount are dropped. The template is not grown
                ' here.
                Dim maxR As Integer = Math.Min(lastDataRow, sv.RowCount - 1)
                For r As Integer = 0 To maxR
                    For c As Integer = 0 To nCols - 1
                        Dim v = If(dSv.Cells(r, c).Text, "") ' 자료 셀 텍스트 그대로
                        If v = "" Then Continue For          ' **양식 고유 셀을 빈칸이 덮어쓰지 않게** 데이터만 대입
                        ' Writes the formatted text, not the typed value. Whitespace-only text is
                        ' still copied, because only the scan above trims.
                        sv.Cells(r, c).Value = v
                    Next
                Next
            Finally
                fpView.ResumeLayout()
            End Try
            Return True
        Catch
            Return False
        Finally
            Try
                ' Runs on every exit, including the early Returns.
                If parsed IsNot Nothing Then parsed.Dispose()
            Catch
            End Try
        End Try
    End Function
End Class
End Namespace

' Lets the user edit a school's special-room list in a grid of up to 20 rows: name, number of
' classes that can use the room at once, and a note. The constructor reads the region and school
' from settings, prepares the local store, styles the grid and loads the list. LoadRooms reads the
' web source unless an upload is pending and otherwise falls back to the local store. Saving
' writes the local store first and then the web source, and the pending flag links a failed web
' write to the next load. Web access tries the server API first and then a direct MariaDB
' connection. VerifyHeadless runs a save and reload cycle and writes the outcome to a log file.
Imports System.Runtime.InteropServices
Imports Connector3
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
Public Class SpecialRoomForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Number of editable data rows, which are rows 1 to 20; row 0 is the header. Loading shows at
    ''' most this many rooms, and saving reads only these rows.
    ''' </summary>
    Private Const DATA_ROWS As Integer = 20
    ''' <summary>
    ''' Local setting that is "1" while a saved list is only in the local store because its web write failed.
    ''' </summary>
    Private Const 웹올림대기키 As String = "특별실_웹올림대기"

    ''' <summary>
    ''' Header, alternate-row, sequence-column and grid-line colors applied by SetupSpread.
    ''' </summary>
    Private ReadOnly clrHeaderBg As Color = Color.FromArgb(47, 111, 180)
    Private ReadOnly clrHeaderFg As Color = Color.White
    Private ReadOnly clrAltRow As Color = Color.FromArgb(245, 250, 255)
    Private ReadOnly clrSeqBg As Color = Color.FromArgb(230, 238, 248)
    Private ReadOnly clrGridLine As Color = Color.FromArgb(190, 205, 220)
    ''' <summary>
    ''' The region and full school name select this school's rows on the web side. When either is
    ''' empty, web loading and saving are skipped and only the local store is used.
    ''' </summary>
    Private sido As String = ""
    Private schoolFull As String = ""
    ''' <summary>
    ''' Button colors captured after the designer has set them, so the hover handlers can restore
    ''' them exactly.
    ''' </summary>
    Private _btnLoadOrigColor As Color
    Private _btnSaveOrigColor As Color

    <DllImport("dwmapi.dll")>
    Private Shared Function DwmSetWindowAttribute(hwnd As IntPtr, attr As Integer, ByRef attrValue As Integer, attrSize As Integer) As Integer
    End Function

    Public Sub New()
        InitializeComponent()
        Try
        Catch
        End Try
        Try
            Me.Icon = EduAppIcon.앱아이콘(32)
        Catch
        End Try

        sido = If(AppSettings.gCity, "")
        schoolFull = If(AppSettings.gSchool, "")
        ' A school name without the 초등학교 ending gets it appended, so "X" becomes "X초등학교"; an empty
        ' name stays empty.
        If schoolFull <> "" AndAlso Not schoolFull.EndsWith("초등학교") Then
            schoolFull &= "초등학교"
        End If

        ' The local store is initialized only when it has no path yet. A failure is swallowed, and
        ' the later store calls sit in their own Try blocks.
        If EasyEduDb.DbPath = "" Then
            Try
                EasyEduDb.Initialize(AppSettings.GetBasePath())
            Catch
            End Try
        End If

        ' Styling comes before loading because LoadRooms only writes values into cells that
        ' SetupSpread has already formatted.
        SetupSpread()

        _btnLoadOrigColor = btnLoad.BackColor
        _btnSaveOrigColor = btnSave.BackColor

        LoadRooms()
    End Sub

    ''' <summary>
    ''' Sets row heights for every sheet row and labels and locks the header. It numbers and locks
    ''' the sequence column and shades the data rows. The sheet must have at least DATA_ROWS + 1
    ''' rows, since cells up to row DATA_ROWS are addressed.
    ''' </summary>
    Private Sub SetupSpread()
        Dim sv = fpRoom.ActiveSheet
        Dim cellFont As New Font("맑은 고딕", 12, FontStyle.Bold)
        sv.Rows(0).Height = 46
        For r As Integer = 1 To sv.RowCount - 1
            sv.Rows(r).Height = 40
        Next
        sv.Cells(0, 0).Value = "순"
        sv.Cells(0, 1).Value = "특별실 이름"
        sv.Cells(0, 2).Value = "동시사용 학급수"
        sv.Cells(0, 3).Value = "비고"
        For c As Integer = 0 To 3
            sv.Cells(0, c).BackColor = clrHeaderBg
            sv.Cells(0, c).ForeColor = clrHeaderFg
            sv.Cells(0, c).Font = New Font("맑은 고딕", 11.5F, FontStyle.Bold)
            sv.Cells(0, c).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            sv.Cells(0, c).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            sv.Cells(0, c).Locked = True
        Next
        For r As Integer = 1 To DATA_ROWS
            sv.Cells(r, 0).Value = r
            sv.Cells(r, 0).Font = cellFont
            sv.Cells(r, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            sv.Cells(r, 0).Locked = True
            sv.Cells(r, 0).BackColor = clrSeqBg
            sv.Cells(r, 0).ForeColor = Color.FromArgb(100, 110, 120)

            ' Even rows (2, 4, …) get the alternate shade and odd rows stay white, across the
            ' three editable columns.
            Dim isAlt As Boolean = (r Mod 2 = 0)
            For c As Integer = 1 To 3
                sv.Cells(r, c).BackColor = If(isAlt, clrAltRow, Color.White)
                sv.Cells(r, c).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                sv.Cells(r, c).Font = cellFont
            Next
            ' The name and count columns are centered, and the note column keeps its default
            ' alignment.
            sv.Cells(r, 1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            sv.Cells(r, 2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Next
        sv.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, clrGridLine)
        sv.VerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, clrGridLine)
        fpRoom.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        fpRoom.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
    End Sub

    ''' <summary>
    ''' Gives the sequence column a fixed 55 px and splits the rest 42/26/32 percent. For a client
    ''' width of 801, avail is 800 and gw is 745, giving widths of 312.9, 193.7 and 238.4. Widths
    ''' under 200 px are skipped so columns are not squeezed to nothing.
    ''' </summary>
    Private Sub FitColumns()
        Try
            If fpRoom Is Nothing OrElse fpRoom.ActiveSheet Is Nothing Then Return
            Dim avail As Integer = fpRoom.ClientSize.Width - 1
            If avail < 200 Then Return
            Dim sv = fpRoom.ActiveSheet
            Dim Acol As Single = 55
            sv.Columns(0).Width = Acol
            Dim gw As Single = avail - Acol
            sv.Columns(1).Width = CSng(gw * 0.42)
            sv.Columns(2).Width = CSng(gw * 0.26)
            sv.Columns(3).Width = CSng(gw * 0.32)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Hovering lightens the captured color by 15 percent, and leaving restores it.
    ''' </summary>
    Private Sub btnLoad_MouseEnter(sender As Object, e As EventArgs) Handles btnLoad.MouseEnter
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

    ''' <summary>
    ''' Shown and Resize both re-anchor the buttons and refit the columns, because panel and grid
    ''' widths are final only once the form is laid out.
    ''' </summary>
    Private Sub SpecialRoomForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        PositionRightControls()
        FitColumns()
    End Sub

    Private Sub SpecialRoomForm_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        PositionRightControls()
        FitColumns()
    End Sub

    ''' <summary>
    ''' Keeps each button 24 px from the right edge of its panel: at y = 24 in the header and y = 10
    ''' in the footer.
    ''' </summary>
    Private Sub PositionRightControls()
        Try
            If headerPanel IsNot Nothing AndAlso btnLoad IsNot Nothing Then
                btnLoad.Location = New Point(headerPanel.ClientSize.Width - btnLoad.Width - 24, 24)
            End If
            If footerPanel IsNot Nothing AndAlso btnSave IsNot Nothing Then
                btnSave.Location = New Point(footerPanel.ClientSize.Width - btnSave.Width - 24, 10)
            End If
        Catch
        End Try
    End Sub

    Private Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        LoadRooms()
    End Sub
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' The save runs only when this check returns True.
        If Not ShareGuard.교무연구만("특별실 등록 저장") Then Return
        SaveRooms()
    End Sub

    Private Sub LoadRooms()
        Dim rooms As List(Of Tuple(Of String, Integer, String)) = Nothing
        Dim src As String = ""

        ' An empty web result is handled like a failure, so the local store is shown instead. A
        ' non-empty web result overwrites the local store so the two stay alike. While a save is
        ' still waiting to go up, the web is not read, so its older list cannot overwrite the local one.
        Dim 올림대기 As Boolean = False
        Try
            올림대기 = (EasyEduDb.GetSetting(웹올림대기키, "") = "1")
        Catch
        End Try
        ' With an upload pending, rooms stays Nothing, which sends control to the local branch.
        rooms = If(올림대기, Nothing, LoadFromTukWeb())
        If rooms IsNot Nothing AndAlso rooms.Count > 0 Then
            src = "웹(특별실 서버)"
            Try
                EasyEduDb.Save학교특별실상세(rooms)
            Catch
            End Try
        Else
            rooms = New List(Of Tuple(Of String, Integer, String))
            Try
                ' Rows come back in the local store's order, and a null note becomes "". The
                ' pending flag is cleared only when the retried upload succeeds; otherwise it
                ' stays set for the next load.
                Dim dt As DataTable = EasyEduDb.Get학교특별실상세()
                For Each r As DataRow In dt.Rows
                    Dim Bcount As Integer = 1
                    Integer.TryParse(r("동시사용").ToString(), Bcount)
                    rooms.Add(Tuple.Create(
                        r("이름").ToString(),
                        Bcount,
                        If(r("비고") Is DBNull.Value, "", r("비고").ToString())))
                Next
                ' 웹에 못 올린 저장을 이제 올린다
                If 올림대기 AndAlso SaveToTukWeb(rooms) Then EasyEduDb.SetSetting(웹올림대기키, "")
            Catch
            End Try
            src = "내 컴퓨터"
        End If

        Dim sv = fpRoom.ActiveSheet
        ' All data cells are cleared first, so rooms from an earlier, longer list do not remain
        ' under a shorter one.
        For r As Integer = 1 To DATA_ROWS
            sv.Cells(r, 1).Value = Nothing
            sv.Cells(r, 2).Value = Nothing
            sv.Cells(r, 3).Value = Nothing
        Next

        ' row ends one past the last filled row, so three rooms leave row at 4 and the status
        ' reads "3건". With more than 20 rooms, only 20 are shown and counted.
        Dim row As Integer = 1
        For Each t In rooms
            If row > DATA_ROWS Then Exit For
            sv.Cells(row, 1).Value = t.Item1
            sv.Cells(row, 2).Value = t.Item2
            sv.Cells(row, 3).Value = t.Item3
            row += 1
        Next

        lblStatus.Text = $"{row - 1}건 조회 ({src})"

        ' The web footer text is appended to the status only when it is non-empty.
        Dim webFoot As String = EduApiClient.WebDbFooter("tuk")
        If webFoot <> "" Then
            lblStatus.Text &= "   " & webFoot
        End If
    End Sub

    ''' <summary>
    ''' 웹 DB(TB_CLASS)에서 특별실 목록을 읽어온다.
    ''' </summary>
    Private Function LoadFromTukWeb() As List(Of Tuple(Of String, Integer, String))
        ' Returns Nothing when the school identity is missing, which the callers treat the same as
        ' a failed read.
        If sido = "" OrElse schoolFull = "" Then Return Nothing

        ' An API result that is not Nothing is returned even when empty. Missing or null fields
        ' default, blank names are dropped, and unparsable or non-positive counts become 1. Only a
        ' Nothing result falls through to the direct database read.
        If EduApiClient.UseServerApi() Then
            Dim rows = EduApiClient.TukClassLoad(sido, schoolFull)
            If rows IsNot Nothing Then
                Dim lst As New List(Of Tuple(Of String, Integer, String))
                For Each row In rows
                    Dim name As String = If(If(row.ContainsKey("name"), row("name"), ""), "").Trim()
                    Dim cnt As Integer = 1
                    Integer.TryParse(If(If(row.ContainsKey("count"), row("count"), "1"), "1"), cnt)
                    If cnt <= 0 Then cnt = 1
                    Dim desc As String = If(If(row.ContainsKey("desc"), row("desc"), ""), "").Trim()
                    If name <> "" Then lst.Add(Tuple.Create(name, cnt, desc))
                Next
                Return lst
            End If
        End If

        ' Direct read ordered by xNum, the position SaveToTukWeb writes, so the saved order comes
        ' back. A failed connect or any exception returns Nothing after closing the connection. A
        ' failed query returns an empty list, which LoadRooms also treats as no web data.
        Dim DB As New MariaDB
        Try
            DB.DBConnect = LegacyWebDb.ConnTuk
            If Not DB.Connect() Then Return Nothing
            Dim lst As New List(Of Tuple(Of String, Integer, String))
            Dim sql As String = $"Select xTName, xCount, xDesc From TB_CLASS Where xSido='{Esc(sido)}' And xSchool='{Esc(schoolFull)}' Order by xNum"
            DB.Close()
            If DB.ExecuteRead(sql) Then
                Do While DB.ReadNext()
                    Dim name As String = If(DB.Read(0), "").ToString().Trim()
                    Dim cnt As Integer = 1
                    Integer.TryParse(If(DB.Read(1), "1").ToString(), cnt)
                    Dim Bdesc As String = If(DB.Read(2), "").ToString().Trim()
                    If name <> "" Then lst.Add(Tuple.Create(name, cnt, Bdesc))
                Loop
            End If
            DB.Close()
            DB.Exit()
            Return lst
        Catch
            Try
                DB.Close()
            Catch
            End Try
            Try
                DB.Exit()
            Catch
            End Try
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds the list from grid rows with a non-blank name, so a row with only a count or note is
    ''' ignored. A count that is zero, negative or not a number is saved as 1 and written back to
    ''' the cell; for example, "abc" becomes 1. An empty list shows a message and saves nothing.
    ''' </summary>
    Private Sub SaveRooms()
        Dim sv = fpRoom.ActiveSheet
        Dim rooms As New List(Of Tuple(Of String, Integer, String))
        For r As Integer = 1 To DATA_ROWS
            Dim Bname As String = If(sv.Cells(r, 1).Value, "").ToString().Trim()
            If Bname = "" Then Continue For
            Dim Bcount As Integer = 0
            Integer.TryParse(If(sv.Cells(r, 2).Value, "").ToString().Trim(), Bcount)
            If Bcount <= 0 Then
                Bcount = 1
                sv.Cells(r, 2).Value = 1
            End If
            Dim Bdesc As String = If(sv.Cells(r, 3).Value, "").ToString().Trim()
            rooms.Add(Tuple.Create(Bname, Bcount, Bdesc))
        Next
        If rooms.Count = 0 Then
            EduMsg.Show("특별실 이름을 1개 이상 입력하세요.", "특별실 등록", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Dim resultFoot As String = SaveRoomsCore(rooms)
        lblStatus.Text = resultFoot
        ' The success message appears unless SaveRoomsCore reported an error, which happens only
        ' when the local write failed.
        If Not resultFoot.StartsWith("저장 오류") Then
            EduMsg.Show("특별실이 저장되었습니다.", "특별실 등록", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ''' <summary>
    ''' 특별실 저장 본체 — 로컬 DB + 웹 DB(TB_CLASS)에 저장하고 결과 문구를 반환한다.
    ''' </summary>
    Private Function SaveRoomsCore(rooms As List(Of Tuple(Of String, Integer, String))) As String
        ' The local store is written first. If it throws, the error text is returned and the web
        ' write is not attempted.
        Try
            EasyEduDb.Save학교특별실상세(rooms)
        Catch ex As Exception
            Return "저장 오류: " & ex.Message
        End Try
        ' The flag is cleared whenever the web write succeeds, so a later successful save also
        ' cancels an earlier pending upload.
        Dim webOk As Boolean = SaveToTukWeb(rooms)
        ' A failed web save still counts as saved, because the local copy was written. Only a note
        ' is added, and LoadRooms uploads the local copy the next time it runs.
        Try
            EasyEduDb.SetSetting(웹올림대기키, If(webOk, "", "1"))
        Catch
        End Try
        ' For three rooms and a failed web write, this gives "3건 저장했습니다 (학교에는 나중에 올라갑니다)".
        Return $"{rooms.Count}건 저장했습니다{If(webOk, "", " (학교에는 나중에 올라갑니다)")}"
    End Function

    ''' <summary>
    ''' 자동 검증(E2E) 전용 — DB에 특별실을 저장/재조회하고 결과를
    ''' exe 폴더의 specialroom_verify.log 에 남긴다.
    ''' </summary>
    Public Sub VerifyHeadless()
        ' Takes the list from the grid as currently loaded, saves it again, reloads it and
        ' compares the two. Unlike LoadRooms, the reload reads the web source even while an upload
        ' is pending. The report overwrites specialroom_verify.log in the startup folder, and a
        ' write failure is ignored.
        Dim report As New System.Text.StringBuilder()
        report.AppendLine("=== 특별실 등록 검증 " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")
        report.AppendLine("신분: " & sido & " / " & schoolFull)
        Dim sv = fpRoom.ActiveSheet
        Dim rooms As New List(Of Tuple(Of String, Integer, String))
        For r As Integer = 1 To DATA_ROWS
            Dim nm As String = If(sv.Cells(r, 1).Value, "").ToString().Trim()
            If nm = "" Then Continue For
            Dim cnt As Integer = 1
            Integer.TryParse(If(sv.Cells(r, 2).Value, "1").ToString(), cnt)
            rooms.Add(Tuple.Create(nm, cnt, If(sv.Cells(r, 3).Value, "").ToString().Trim()))
        Next
        report.AppendLine("① 조회: " & rooms.Count & "건 — " & lblStatus.Text)
        For Each t In rooms
            report.AppendLine("   " & t.Item1 & " / 동시" & t.Item2 & " / " & t.Item3)
        Next

        ' An empty grid skips the save, and the result is then always FAIL.
        Dim resultFoot As String = If(rooms.Count > 0, SaveRoomsCore(rooms), "(빈 목록 — 저장 생략)")
        report.AppendLine("② 재저장: " & resultFoot)

        Dim loaded As List(Of Tuple(Of String, Integer, String)) = LoadFromTukWeb()
        Dim src As String = "웹"
        If loaded Is Nothing OrElse loaded.Count = 0 Then
            loaded = New List(Of Tuple(Of String, Integer, String))
            Try
                Dim dt As DataTable = EasyEduDb.Get학교특별실상세()
                For Each r As DataRow In dt.Rows
                    Dim cnt As Integer = 1
                    Integer.TryParse(r("동시사용").ToString(), cnt)
                    loaded.Add(Tuple.Create(r("이름").ToString(), cnt, If(r("비고") Is DBNull.Value, "", r("비고").ToString())))
                Next
            Catch
            End Try
            src = "로컬"
        End If

        ' Counts must be equal first. Then name and count are compared row by row in order, while
        ' notes are not compared.
        Dim match As Boolean = (loaded.Count = rooms.Count)
        If match Then
            For i As Integer = 0 To rooms.Count - 1
                If rooms(i).Item1 <> loaded(i).Item1 OrElse rooms(i).Item2 <> loaded(i).Item2 Then
                    match = False
                    Exit For
                End If
            Next
        End If
        report.AppendLine("③ 재조회(" & src & "): " & loaded.Count & "건 → 대조 " & If(match, "일치 ✓", "불일치 ✗"))
        report.AppendLine("결과: " & If(match AndAlso rooms.Count > 0, "PASS", "FAIL"))

        Try
            IO.File.WriteAllText(IO.Path.Combine(Application.StartupPath, "specialroom_verify.log"), report.ToString(), System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' 특별실 목록을 웹 DB(TB_CLASS)에 저장한다.
    ''' </summary>
    Private Function SaveToTukWeb(rooms As List(Of Tuple(Of String, Integer, String))) As Boolean
        ' An API result of zero or more counts as success. A negative result, or no API, falls
        ' through to the direct database write.
        If sido = "" OrElse schoolFull = "" Then Return False

        If EduApiClient.UseServerApi() Then
            Dim items As New List(Of Dictionary(Of String, String))
            For Each t In rooms
                items.Add(New Dictionary(Of String, String) From {
                    {"name", t.Item1}, {"count", t.Item2.ToString()}, {"desc", t.Item3}
                })
            Next
            Dim API_RESULT As Integer = EduApiClient.TukClassSave(sido, schoolFull, items)
            If API_RESULT >= 0 Then Return True
        End If

        ' A failed connect returns False before any transaction begins.
        Dim DB As New MariaDB
        Try
            DB.DBConnect = LegacyWebDb.ConnTuk
            If Not DB.Connect() Then Return False

            DB.Close()
            DB.Execute("START TRANSACTION")
            DB.Close()
            ' Rows are replaced wholesale in one transaction: every row for this region and school
            ' is deleted, then the list is inserted again in order; a failure rolls both back.
            If Not DB.Execute($"Delete From TB_CLASS Where xSido='{Esc(sido)}' And xSchool='{Esc(schoolFull)}'") Then Throw New Exception("TB_CLASS 삭제 실패")
            ' idx is stored as xNum 0, 1, 2, …, which LoadFromTukWeb orders by. The count is
            ' inserted as a bare integer, and the text values go through Esc.
            Dim idx As Integer = 0
            For Each t In rooms
                DB.Close()
                If Not DB.Execute($"Insert Into TB_CLASS (xNum, xSido, xSchool, xTName, xCount, xDesc) Values ('{idx}', '{Esc(sido)}', '{Esc(schoolFull)}', '{Esc(t.Item1)}', {t.Item2}, '{Esc(t.Item3)}')") Then Throw New Exception("TB_CLASS 저장 실패")
                idx += 1
            Next
            DB.Close()
            DB.Execute("COMMIT")
            DB.Close()
            DB.Exit()
            Return True
        Catch
            Try
                DB.Close()
                ' Any exception, including a failed delete or insert, attempts a rollback, so the
                ' school's earlier rows stay in place.
                DB.Execute("ROLLBACK")
            Catch
            End Try
            Try
                DB.Exit()
            Catch
            End Try
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Doubles backslashes and single quotes for use inside quoted SQL literals, so a'b\c becomes
    ''' a''b\\c. Nothing becomes "".
    ''' </summary>
    Private Function Esc(s As String) As String
        If s Is Nothing Then Return ""
        Return s.Replace("\", "\\").Replace("'", "''")
    End Function

End Class
End Namespace

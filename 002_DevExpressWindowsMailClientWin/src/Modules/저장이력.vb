' Keeps a save log in a SQLite table. 기록 appends one row per save with the time, screen label,
' school year, summary and user. 최근 reads the newest row for one screen and the current year and
' returns it as a one-line caption. 보기 lists up to 300 rows in a modal window. Each of the three
' runs the CREATE TABLE IF NOT EXISTS statement first, so no setup call or call order is needed.
' Database errors are swallowed, leaving no row, an empty string or an empty list instead of an
' exception.
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules
    ''' <summary>
    ''' "저장 이력" — 데이터를 실제로 쓰는 곳(DB 저장)에서만 한 줄 남긴다.
    '''   · 기록 : 언제/어떤 화면/학년도/요약/누가  (구분 열로 화면 구분)
    '''   · 보기: 저장 이력 창
    ''' </summary>
    Public Module 저장이력

        ''' <summary>
        ''' Run before every query on the same connection, and IF NOT EXISTS makes repeat runs
        ''' harmless. 일시 is stored as TEXT in yyyy-MM-dd HH:mm:ss form, which 최근 relies on when it
        ''' slices the string.
        ''' </summary>
        Private Const 만들기 As String = "CREATE TABLE IF NOT EXISTS 저장이력(id INTEGER PRIMARY KEY AUTOINCREMENT, 일시 TEXT, 구분 TEXT, 학년도 TEXT, 요약 TEXT, 저장자 TEXT)"

        ''' <summary>저장자: 담임이름 + 외부로그인 칸 아이디 → "담임" / "담임 (아이디)"</summary>
        Private Function 누가() As String
            Dim 담임 As String = ""
            ' & "" turns a Nothing name into an empty string before Trim, and any other failure
            ' leaves the name blank.
            Try : 담임 = (AppSettings.gTeacher & "").Trim() : Catch : End Try
            Dim 아이디 As String = ""
            Try
                아이디 = AppSettings.외부아이디().Trim()
                ' A "-" from the external login counts as no id.
                If 아이디 = "-" Then 아이디 = ""
            Catch : End Try
            ' A name T with id x gives "T (x)". With only one of them, that one is returned alone.
            ' With neither, the result is an empty string.
            If 담임 = "" Then Return 아이디
            If 아이디 = "" Then Return 담임
            Return 담임 & " (" & 아이디 & ")"
        End Function

        ''' <summary>한 줄 남김. 구분=어느 화면(예: "금빛 띠", "학년행사 칸꾸미기"), 요약=무엇을(예: "10월 4주 · 활동3건").
        ''' 조용히 실패 — 기록이 안 남는 한이 있어도 원래 저장은 절대 안 망친다.</summary>
        Public Sub 기록(ByVal 구분 As String, ByVal 요약 As String)
            Try
                Using db = EasyEduDb.GetConnection()
                    Using cmd = New SQLite.SQLiteCommand(만들기, db) : cmd.ExecuteNonQuery() : End Using
                    ' Bound parameters keep quotes in labels or summaries from breaking the SQL. &
                    ' "" sends Nothing as an empty string.
                    Using cmd = New SQLite.SQLiteCommand("INSERT INTO 저장이력(일시,구분,학년도,요약,저장자) VALUES(@d,@g,@y,@s,@u)", db)
                        cmd.Parameters.AddWithValue("@d", Date.Now.ToString("yyyy-MM-dd HH:mm:ss"))
                        cmd.Parameters.AddWithValue("@g", 구분 & "")
                        ' The year comes from AppSettings at save time, so 최근 only finds rows
                        ' saved under the year that is current when it runs.
                        cmd.Parameters.AddWithValue("@y", AppSettings.gYear & "")
                        cmd.Parameters.AddWithValue("@s", 요약 & "")
                        cmd.Parameters.AddWithValue("@u", 누가())
                        cmd.ExecuteNonQuery()
                    End Using
                End Using
            Catch : End Try
        End Sub

        ''' <summary>한 화면의 가장 최근 기록 한 줄 — 그 화면 상단에 "마지막 저장: 날짜 시각 저장자 · 요약" 으로 보여준다.</summary>
        Public Function 최근(ByVal 구분 As String) As String
            Try
                Using db = EasyEduDb.GetConnection()
                    Using cmd = New SQLite.SQLiteCommand(만들기, db) : cmd.ExecuteNonQuery() : End Using
                    ' Newest id first with LIMIT 1, filtered by both screen and year, so a save
                    ' made under another year never shows here.
                    Using cmd = New SQLite.SQLiteCommand("SELECT 일시, 저장자, 요약 FROM 저장이력 WHERE 구분=@g AND 학년도=@y ORDER BY id DESC LIMIT 1", db)
                        cmd.Parameters.AddWithValue("@g", 구분 & "")
                        cmd.Parameters.AddWithValue("@y", AppSettings.gYear & "")
                        Using rd = cmd.ExecuteReader()
                            If rd.Read() Then
                                Dim 일시 = If(rd(0), "").ToString()
                                ' Substring(5, 11) keeps characters 5 to 15, dropping the year and
                                ' the seconds. Values shorter than 16 characters are shown as
                                ' stored.
                                If 일시.Length >= 16 Then 일시 = 일시.Substring(5, 11)  ' "MM-dd HH:mm"
                                ' The " · summary" part is added only when the summary is
                                ' non-empty. Trim removes the stray space left when the time or
                                ' user is blank.
                                Return (일시 & " " & If(rd(1), "").ToString() & If(String.IsNullOrEmpty(If(rd(2), "").ToString()), "", " · " & rd(2).ToString())).Trim()
                            End If
                        End Using
                    End Using
                End Using
            Catch : End Try
            ' Reached when no row matches or any error occurs.
            Return ""
        End Function

        ''' <summary>저장 이력 창 — 구분 비우면 전부, 지정하면 그 화면만.</summary>
        Public Sub 보기(ByVal owner As Form, ByVal 구분 As String, ByVal 제목 As String)
            Dim 줄들 As New List(Of String())
            Try
                Using db = EasyEduDb.GetConnection()
                    Using cmd = New SQLite.SQLiteCommand(만들기, db) : cmd.ExecuteNonQuery() : End Using
                    Dim sql = "SELECT 일시, 구분, 학년도, 요약, 저장자 FROM 저장이력 "
                    ' The WHERE clause and the parameter binding below both test the same
                    ' condition, so they stay in step. An empty 구분 lists every screen.
                    If Not String.IsNullOrEmpty(구분) Then sql &= "WHERE 구분=@g "
                    ' Unlike 최근, there is no year filter here, so rows from all years appear,
                    ' capped at the newest 300.
                    sql &= "ORDER BY id DESC LIMIT 300"
                    Using cmd = New SQLite.SQLiteCommand(sql, db)
                        If Not String.IsNullOrEmpty(구분) Then cmd.Parameters.AddWithValue("@g", 구분)
                        Using rd = cmd.ExecuteReader()
                            While rd.Read()
                                줄들.Add(New String() {If(rd(0), "").ToString(), If(rd(1), "").ToString(), If(rd(2), "").ToString(), If(rd(3), "").ToString(), If(rd(4), "").ToString()})
                            End While
                        End Using
                    End Using
                End Using
            Catch : End Try

            Dim HistoryForm As New XtraForm
            HistoryForm.Text = If(String.IsNullOrEmpty(제목), "저장 이력", 제목)
            HistoryForm.StartPosition = FormStartPosition.CenterParent
            HistoryForm.Size = New Size(760, 560)
            HistoryForm.MinimumSize = New Size(560, 360)
            HistoryForm.Font = New Font("맑은 고딕", 9.5F)
            HistoryForm.ShowIcon = False : HistoryForm.ShowInTaskbar = False : HistoryForm.MinimizeBox = False : HistoryForm.MaximizeBox = False

            Dim lv As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True, .GridLines = True, .Font = New Font("맑은 고딕", 9.5F), .HeaderStyle = ColumnHeaderStyle.Nonclickable}
            lv.Columns.Add("저장한 때", 155, HorizontalAlignment.Left)
            ' The screen column exists only in the unfiltered view. The filtered rows below drop
            ' c(1) so the cells line up with the headers.
            If String.IsNullOrEmpty(구분) Then lv.Columns.Add("화면", 100, HorizontalAlignment.Center)
            lv.Columns.Add("학년도", 70, HorizontalAlignment.Center)
            lv.Columns.Add("무엇을", 250, HorizontalAlignment.Left)
            lv.Columns.Add("저장한 사람", 150, HorizontalAlignment.Left)
            For Each c In 줄들
                Dim it As ListViewItem
                If String.IsNullOrEmpty(구분) Then
                    it = New ListViewItem(New String() {c(0), c(1), c(2), c(3), c(4)})
                Else
                    it = New ListViewItem(New String() {c(0), c(2), c(3), c(4)})
                End If
                lv.Items.Add(it)
            Next

            Dim pnl As New Panel With {.Dock = DockStyle.Bottom, .Height = 52, .BackColor = Color.FromArgb(238, 243, 248)}
            ' The count is the number of rows loaded, at most 300, not the table total. A failed
            ' query also shows the empty message.
            Dim info As New Label With {.Text = If(줄들.Count = 0, "아직 저장한 기록이 없습니다. 저장하면 이곳에 하나씩 쌓입니다.", "모두 " & 줄들.Count & "건"), .Font = New Font("맑은 고딕", 8.5F), .ForeColor = Color.FromArgb(100, 110, 125), .AutoSize = False, .Bounds = New Rectangle(16, 16, 460, 22)}
            pnl.Controls.Add(info)
            Dim btnX As New Button With {.Text = "닫기", .Size = New Size(96, 34), .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(45, 128, 192), .ForeColor = Color.White, .Cursor = Cursors.Hand, .Font = New Font("맑은 고딕", 9.5F), .TextAlign = ContentAlignment.MiddleCenter, .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
            btnX.FlatAppearance.BorderSize = 0
            ' Set once from the form's client width, then kept against the right edge by the
            ' Top|Right anchor when the window resizes.
            btnX.Location = New Point(HistoryForm.ClientSize.Width - 96 - 16, 9)
            AddHandler btnX.Click, Sub() HistoryForm.Close()
            pnl.Controls.Add(btnX)
            ' The Fill list is added before the bottom-docked panel, so the panel is laid out
            ' first and the list takes the remaining space.
            HistoryForm.Controls.Add(lv)
            HistoryForm.Controls.Add(pnl)

            ' owner를 지정해 띄우다 실패하면 owner 없이 띄움
            Try : HistoryForm.ShowDialog(owner)
            Catch : HistoryForm.ShowDialog() : End Try
            ' Disposed explicitly because closing a form shown with ShowDialog does not dispose
            ' it.
            HistoryForm.Dispose()
        End Sub

    End Module
End Namespace

' Loads the year's non-curricular event rows for the school, from the server API when it is
' enabled and otherwise by a direct MariaDB query, then overlays the rows from the local EasyEduDb
' so that local owners replace any incoming rows with the same owner. Each owner is mapped to one
' of five vertical slots, first by exact name against _자리배치208.이름들 and then by keyword category,
' and 비교과실시행 turns that slot into a sheet row. The rest of the partial class handles the semester
' toggle, the load and recount buttons, preview and HWPX/DOCX export of fpAlloc's active sheet,
' and status hints on cell clicks. It also has a headless load, save and reload check that writes
' a log file. Recalc runs before every export so the output reflects the latest edits.
Imports System.Data
Imports System.Drawing
Imports System.Windows.Forms

Imports DevExpress.XtraEditors

Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Modules.Tuk

Namespace Forms
Partial Public Class JeondamWeeklyAllocForm
    Inherits EduXtraForm

#Region "화면 뼈대 상수"

#End Region

#Region "상태 보따리"

#End Region

#Region "비교과 데이터 읽기"

    ''' <summary>
    ''' 올해 비교과 행사를 통째로 읽는다. 서버가 있으면 서버에서,
    ''' 서버를 못 쓸 때만 직결. 행 모양 owner, x4, x5, x7, x8, x16.
    ''' </summary>
    Private Function LoadBigyoRows() As List(Of String())
        ' Each row holds six strings in the fixed order owner, x4, x5, x7, x8, x16; callers read
        ' the fields by position, so every source below must keep this order.
        Dim rows As New List(Of String())()
        Dim city As String = AppSettings.gCity
        Dim School As String = schoolFull
        Dim Year As String = AppSettings.gYear
        BigyoLog($"LoadBigyoRows: sido='{city}' school='{School}' year='{Year}' UseServerApi={Services.EduApiClient.UseServerApi()}")

        ' An empty city or school, or a school name that is only the generic "초등학교", returns an
        ' empty list without merging local rows.
        If (city = "" OrElse School = "") OrElse School = "초등학교" Then
            BigyoLog("  → 학교정보 비어 중단")
            Return rows
        End If

        '━━ 서버에서 ━━
        Try
            ' With the API on, a Nothing result and a non-Nothing result both return after
            ' merging. The direct query below is reached only when the API is off or the server
            ' call throws.
            If Services.EduApiClient.UseServerApi() Then
                Dim sList = Services.EduApiClient.BigyoLoad(city, School, Year)
                BigyoLog("  서버 BigyoLoad 반환 = " & If(sList Is Nothing, "Nothing", CStr(sList.Count) & "행"))
                If sList IsNot Nothing Then
                    For Each d In sList
                        ' Each server dictionary is read by key, and the key order here sets the
                        ' column layout that MergeLocalBigyo and the direct query mirror.
                        rows.Add(New String() {d("owner"), d("x4"), d("x5"), d("x7"), d("x8"), d("x16")})
                    Next
                    ' Debug logging stops after the first eight rows so a large year does not
                    ' flood the log.
                    If bigyoDbg Then
                        Dim c As Integer = 0
                        For Each r In rows
                            c += 1
                            If c > 8 Then Exit For
                            BigyoLog($"    [서버{c}] owner='{r(0)}' x4='{r(1)}' x5='{r(2)}' x7='{r(3)}' x8='{r(4)}' x16='{r(5)}'")
                        Next
                    End If
                    MergeLocalBigyo(rows)
                    Return rows
                End If
                MergeLocalBigyo(rows)
                Return rows
            End If
        Catch ex As Exception
            ' An exception is only logged and then falls through to the direct connection instead
            ' of returning.
            BigyoLog("  서버 예외: " & ex.Message)
        End Try

        '━━ 서버를 못 쓸 때 직결 ━━
        Dim db As Connector3.MariaDB = Nothing
        Try
            db = New Connector3.MariaDB()
            db.DBConnect = LegacyWebDb.Conn
            ' A failed connect still merges local rows before returning, like the exception path
            ' below.
            If db.Connect() = False Then
                MergeLocalBigyo(rows)
                Return rows
            End If
            Dim qur As String
            ' Values go through Esc before being placed inside the quotes. xClassId fills the
            ' owner position, so the direct rows line up with the server rows.
            qur = String.Format( _
                "Select xClassId, x4, x5, x7, x8, x16 From TB_HangsaBigyo " & _
                "Where xSido='{0}' And xSchool='{1}' And xYear='{2}'", _
                Esc(city), Esc(School), Esc(Year))

            db.Close()
            If db.ExecuteRead(qur) Then
                ' SafeRead turns a null or a failed read into an empty string, so every row still
                ' gets exactly six entries.
                Do While db.ReadNext()
                    rows.Add(New String() {
            SafeRead(db, 0), SafeRead(db, 1), SafeRead(db, 2),
            SafeRead(db, 3), SafeRead(db, 4), SafeRead(db, 5)
        })
                Loop
            End If
            db.Close()
            db.Exit()
            BigyoLog("  직결 폴백 = " & rows.Count & "행")
        Catch ex As Exception
            BigyoLog("  직결 예외: " & ex.Message)
            ' The inner Try swallows any error from Exit, including the case where the constructor
            ' threw and db was never assigned.
            Try : db.Exit() : Catch : End Try
        End Try
        ' Local rows are merged on every outcome of the direct path, including a query that threw
        ' part way through.
        MergeLocalBigyo(rows)
        Return rows
    End Function

    ''' <summary>
    ''' Local rows win by owner. Every incoming row whose owner appears locally is removed, then all
    ''' local rows are appended. Example: incoming owners A, B, B and local owners B, C give A,
    ''' B(local), C, so three rows. An exception is logged and leaves outp as it stood at that
    ''' point.
    ''' </summary>
    Private Sub MergeLocalBigyo(outp As List(Of String()))
        Try
            ' Initializes the local database from the base path only when no path has been set
            ' yet.
            If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(AppSettings.GetBasePath())
            Dim dt = EasyEduDb.Get비교과행사()
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                BigyoLog("  로컬 비교과 = 0행 (병합 없음)")
                Return
            End If
            Dim Keys As New HashSet(Of String)()
            Dim add As New List(Of String())()
            For Each r As DataRow In dt.Rows
                Dim own As String = r("학반아이디").ToString()
                ' A local row with an empty owner is still appended, but it removes nothing
                ' because the empty string never enters Keys.
                If own <> "" Then Keys.Add(own)
                add.Add(New String() {own, r("대상학년").ToString(), r("대상반").ToString(),
                r("시작시간").ToString(), r("종료시간").ToString(),
                If(dt.Columns.Contains("적용과목"), r("적용과목").ToString(), "")})
            Next
            Dim before As Integer = outp.Count
            ' Removal runs before AddRange, so the new local rows are not removed by their own
            ' keys.
            outp.RemoveAll(Function(x) Keys.Contains(x(0)))
            outp.AddRange(add)
            BigyoLog($"  로컬 병합: 로컬 {add.Count}행(소유자 {Keys.Count}명) → 서버 {before}행에서 겹친 소유자 제거 후 최종 {outp.Count}행")
        Catch ex As Exception
            BigyoLog("  로컬 병합 예외: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' 비교과 줄에 적힌 주인 이름에서 자리 번호를 뽑는다(이름들 기준) — 세로 자리는 이 번호 그대로.
    ''' 이름으로 못 찾으면 갈래말을 정해 칸 이름에서 찾는다(갈래자리찾기).
    ''' </summary>
    Private Function BigyoTypeIndex(owner As String, subject As String) As Integer
        Dim 주인 As String = (If(owner, "")).Trim()
        If _자리배치208 IsNot Nothing AndAlso 주인 <> "" Then
            ' The owner is given the "비-" prefix before an ordinal, case-sensitive comparison with
            ' the five layout names. Both "보건" and "비-보건" therefore match a slot named "비-보건".
            Dim 찾을말 As String = If(주인.StartsWith("비-"), 주인, "비-" & 주인)
            For i As Integer = 0 To 4
                If String.Equals(If(_자리배치208.이름들(i), ""), 찾을말, StringComparison.Ordinal) Then Return i
            Next
        End If

        ' The prefix is stripped only when something follows it, so a bare "비-" stays as it is.
        If 주인.StartsWith("비-") AndAlso 주인.Length > 2 Then 주인 = 주인.Substring(2)
        ' Owner and subject are joined and upper-cased so the Latin term "WEE" also matches "Wee"
        ' or "wee". Korean text is unchanged by the case change.
        Dim SubjectText As String = (주인 & " " & subject).ToUpperInvariant()

        Dim MatchesAnySubject = Function(terms() As String) As Boolean
                                    For Each t In terms
                                        If SubjectText.Contains(t) Then Return True
                                    Next
                                    Return False
                                End Function

        Dim 갈래말 As String = "기타"
        ' The check order settles overlaps: text that contains both "보건" and "상담" goes to 보건. A
        ' subject alone can decide the result, for example an owner with no keyword and subject
        ' "보건" becomes 보건.
        If MatchesAnySubject({"보건", "양호"}) Then
            갈래말 = "보건"
        ElseIf MatchesAnySubject({"상담", "위클래스", "WEE"}) Then
            갈래말 = "상담"
        ElseIf MatchesAnySubject({"사서", "도서"}) Then
            갈래말 = "사서"
        ElseIf MatchesAnySubject({"영양", "급식", "조리"}) Then
            갈래말 = "영양"
        End If
        ' Text that matches no term keeps "기타", which then goes through the same slot search.
        Return 갈래자리찾기(갈래말)
    End Function

    ''' <summary>갈래말이 들어갈 칸 자리 번호(몇째 줄인지) 찾기(이름들에서). 못 찾으면 기타 칸, 그래도 없으면 4.</summary>
    Private Function 갈래자리찾기(ByVal 갈래말 As String) As Integer
        ' With a layout, the search is by substring, so the category "보건" matches a name such as
        ' "비-보건".
        If _자리배치208 IsNot Nothing Then
            For i As Integer = 0 To 4
                If (If(_자리배치208.이름들(i), "")).Contains(갈래말) Then Return i
            Next
            For i As Integer = 0 To 4
                If (If(_자리배치208.이름들(i), "")).Contains("기타") Then Return i
            Next
        Else
            ' Without a layout, the category's position in the default list is used directly, and
            ' a missing category falls through to slot 4.
            Dim i As Integer = Array.IndexOf(Modules.Jeondam.BigyoRoster.기본갈래, 갈래말)
            If i >= 0 Then Return i
        End If
        Return 4
    End Function

    ''' <summary>비교과 주인을 실시 줄 번호로 바꾼다 — 자리 번호(0~4)를 비교과실시행으로 넘긴다.</summary>
    Private Function BigyoTypeRow(owner As String, subject As String) As Integer
        Return 비교과실시행(BigyoTypeIndex(owner, subject))
    End Function

    ''' <summary>
    ''' Uses fixed offsets from ROW_BG_FIRST and ignores both the layout and 비교과실시행.
    ''' </summary>
    Private Function BigyoTypeRow_옛(owner As String, subject As String) As Integer
        ' 비교과 주인과 과목 이름을 엮어, 갈래 낱말이 들어 있으면 그 줄로 보낸다.
        Dim 주인 As String = (If(owner, "")).Trim()
        If 주인.StartsWith("비-") AndAlso 주인.Length > 2 Then 주인 = 주인.Substring(2)
        Dim RoomText As String = (주인 & " " & subject).ToUpperInvariant()
        Dim MatchesAnyRoom = Function(terms() As String) As Boolean
                                 For Each t In terms
                                     If RoomText.Contains(t) Then Return True
                                 Next
                                 Return False
                             End Function
        ' Row order here is 사서 at ROW_BG_FIRST, then 보건 +1, 영양 +2, 상담 +3, and anything else
        ' ROW_BG_LAST. The checks still run in the order 보건, 상담, 사서, 영양.
        If MatchesAnyRoom({"보건", "양호"}) Then Return ROW_BG_FIRST + 1
        If MatchesAnyRoom({"상담", "위클래스", "WEE"}) Then Return ROW_BG_FIRST + 3
        If MatchesAnyRoom({"사서", "도서"}) Then Return ROW_BG_FIRST
        If MatchesAnyRoom({"영양", "급식", "조리"}) Then Return ROW_BG_FIRST + 2
        Return ROW_BG_LAST                       ' 기타는 늦은 칸
    End Function

    ''' <summary>
    ''' 갈래 시험: 담당 이름을 넣으면 어느 세로 줄로 들어가는지 로그로 본다.
    ''' </summary>
    Private Sub 검증_비교과갈래()
        ' Maps a slot index back to a category name in the order 사서, 보건, 영양, 상담, 기타. A layout
        ' whose 이름들 use a different order will show FAIL lines even when the category is right.
        Dim IndexedLookup As Func(Of Integer, String) = Function(i)
                                                             Select Case i
                                                                 Case 0 : Return "사서"
                                                                 Case 1 : Return "보건"
                                                                 Case 2 : Return "영양"
                                                                 Case 3 : Return "상담"
                                                                 Case Else : Return "기타"
                                                             End Select
                                                         End Function
        ' Each case is owner, subject, expected category. The last case checks that the subject
        ' alone can move an owner with no keyword into a category.
        Dim Cases As String()() = New String()() {
            New String() {"비-보건", "", "보건"},
            New String() {"비-양호", "", "보건"},
            New String() {"비-양호실", "", "보건"},
            New String() {"비-사서", "", "사서"},
            New String() {"비-도서관", "", "사서"},
            New String() {"비-영양", "", "영양"},
            New String() {"비-급식", "", "영양"},
            New String() {"비-조리실", "", "영양"},
            New String() {"비-상담", "", "상담"},
            New String() {"비-위클래스", "", "상담"},
            New String() {"비-Wee클래스", "", "상담"},
            New String() {"비-wee", "", "상담"},
            New String() {"비-김영희", "", "기타"},
            New String() {"비-김영희", "보건", "보건"}
        }
        Dim fail As Integer = 0
        BigyoLog("── 갈래 시험(담당 이름 → 들어갈 줄) ──")
        For Each c In Cases
            Dim 나온 As String = IndexedLookup(BigyoTypeIndex(c(0), c(1)))
            Dim ok As Boolean = (나온 = c(2))
            If Not ok Then fail += 1
            BigyoLog($"  {c(0),-14} 과목'{c(1)}' → {나온,-4} (바람 {c(2),-4}) {If(ok, "OK", "FAIL")}")
        Next
        ' The summary line reports PASS only when every case matched; otherwise it gives the count
        ' of failures.
        BigyoLog("갈래 시험 결과: " & If(fail = 0, "PASS", "FAIL " & fail & "건"))
    End Sub

    ''' <summary>
    ''' Parses only the leading run of digits. "12교시" gives 12 and "교시3" gives 0. A digit run too
    ''' long for Integer fails TryParse and also gives 0.
    ''' </summary>
    Private Function LeadingInt(txt As String) As Integer
        If String.IsNullOrEmpty(txt) Then Return 0
        Dim sb As New System.Text.StringBuilder()
        For Each ch As Char In txt
            If Char.IsDigit(ch) Then sb.Append(ch) Else Exit For
        Next
        Dim v As Integer
        If sb.Length > 0 AndAlso Integer.TryParse(sb.ToString(), v) Then Return v
        Return 0
    End Function

    ''' <summary>
    ''' Any null value or read exception becomes an empty string, so callers never have to check for
    ''' Nothing.
    ''' </summary>
    Private Function SafeRead(db As Connector3.MariaDB, idx As Integer) As String
        Try
            Dim v = db.Read(idx)
            If v Is Nothing Then Return ""
            Return v.ToString()
        Catch
            Return ""
        End Try
    End Function

#End Region

    Private Sub btnLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLoad.Click
        LoadAll()
    End Sub

    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
    End Sub

    Private Sub btnRealCount_Click(sender As System.Object, e As System.EventArgs) Handles btnRealCount.Click
        Me.Cursor = Cursors.WaitCursor
        ' The button is disabled and a wait cursor shown while LoadRealCount runs; the status text
        ' notes that the recount is shown on screen only.
        btnRealCount.Enabled = False
        LoadRealCount()
        lblStatus.Text = "실시수를 새로 세었습니다 (화면만 — 저장은 207 전담 배당에서)"
        btnRealCount.Enabled = True
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cboHakki_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles cboHakki.SelectedIndexChanged
        ' isLoading suppresses the reload while the combo is being filled by code.
        If isLoading Then Return
        ' hakki is set first because the button colors, the title and LoadAll all read it.
        hakki = cboHakki.Text
        학기단추색208()
        제목학기표시208()
        LoadAll()
    End Sub

    Private Sub 제목학기표시208()
        Try
            lblTitle.Text = "전담 주당 수업시수 배당 (" & hakki & ")"
        Catch
        End Try
    End Sub

    Private Sub 학기단추색208()
        Try
            ' Buttons 1 and 2 are compared with "1학기" and "2학기". The active one gets a green fill
            ' with white text, the other white with slate text, and missing buttons are skipped.
            For nCnt As Integer = 1 To 2
                If Me.btn학기208(nCnt) Is Nothing Then Continue For
                Dim 켜짐 As Boolean = (hakki = nCnt & "학기")
                Me.btn학기208(nCnt).BackColor = If(켜짐, Color.FromArgb(46, 139, 87), Color.White)
                Me.btn학기208(nCnt).ForeColor = If(켜짐, Color.White, Color.FromArgb(74, 92, 114))
                Me.btn학기208(nCnt).FlatAppearance.BorderColor = _
                    If(켜짐, Color.FromArgb(46, 139, 87), Color.FromArgb(200, 210, 222))
            Next
        Catch
        End Try
    End Sub

#Region "내보내기"

    Private Sub btnHwp_Click(sender As System.Object, e As System.EventArgs) Handles btnHwp.Click
        Dim html As String = BuildPreviewHtml()
        ' A non-empty preview opens the preview form, where both the HWPX and the DOCX callbacks
        ' go through 모델로내보내기. An empty preview falls back to the exporter in ExportHwp.
        If html <> "" Then
            Dim ow As New OutputPreviewForm()
            ow.Setup(tyear & "학년도 전담 주당배당", html, "")
            ow.DocKind = "jeondamweek"
            ow.DocGrade = 0
            ow.DocBan = 0
            ow.MakeHwp = Function(tag As String) As String
                             Dim f As String = 모델로내보내기(False)
                             If f <> "" Then
                                 ' Only the HWPX callback opens the new file with the shell; a
                                 ' failed open is ignored and the path is still returned.
                                 Try : Process.Start(f) : Catch : End Try
                             End If
                             Return f
                         End Function
            ow.MakeDocx = Function(tag As String) 모델로내보내기(True)
            ow.Show(Me)
        Else
            ExportHwp(False)
        End If
    End Sub

    Private Function 모델로내보내기(docx As Boolean) As String
        Try
            ' Recalc runs first so the built model reflects the latest edits on the sheet.
            Recalc()
            Dim m As Hwpx문서 = SpreadHwpxBuilder.Build( _
                fpAlloc.ActiveSheet, _
                tyear & "학년도 전담 주당 수업시수 배당 (" & hakki & ")", _
                If(AppSettings.gSchool, ""), -1)
            Dim 출력폴더 As String = System.IO.Path.Combine(AppSettings.GetBasePath(), "한글출력자료")
            Try : System.IO.Directory.CreateDirectory(출력폴더) : Catch : End Try
            ' The file name is stamped to the minute, so two exports of the same kind within one
            ' minute target the same path.
            Dim 경로 As String = System.IO.Path.Combine(출력폴더, _
                "전담 주당배당(" & hakki & ")_" & System.DateTime.Now.ToString("yyyyMMdd_HHmm") & If(docx, ".docx", ".hwpx"))
            Dim f As String = If(docx, Modules.Output.DocxWriter.Write(m, 경로), Modules.Output.HwpxWriter.Write(m, 경로))
            ' An empty path from either writer means no file was made. The user is told, and the
            ' empty string is returned to the preview form.
            If f = "" Then
                Utils.EduMsg.Show(Me, "파일을 만들지 못했습니다(hwpx템플릿 확인).", "전담 주당배당")
            End If
            Return f
        Catch ex As Exception
            Utils.EduMsg.Show(Me, "만들다 문제가 생겼습니다: " & ex.Message, "전담 주당배당")
            Return ""
        End Try
    End Function

    ''' <summary>배당표 시트를 미리보기 HTML로 만든다.</summary>
    Private Function BuildPreviewHtml() As String
        Try
            ' Returns an empty string when there is no sheet or when any step throws, and btnHwp
            ' treats that as a cue to fall back.
            If fpAlloc Is Nothing OrElse fpAlloc.Sheets.Count = 0 Then Return ""
            Recalc()
            Dim 임시 As String = System.IO.Path.Combine(AppSettings.GetBasePath(), _
                "프로그램자료", "Temp", "전담주당배당미리보기.html")
            Return SpreadHtmlBuilder.Build( _
                fpAlloc.ActiveSheet, _
                tyear & "학년도 전담 주당배당", _
                If(AppSettings.gSchool, ""), 임시, _
                "", "", False)
        Catch
            Return ""
        End Try
    End Function

    Friend Function BuildPreviewForVerify() As String
        Return BuildPreviewHtml()
    End Function

    ''' <summary>배당표 시트를 한글 문서로 내보낸다.</summary>
    Public Function ExportHwp(autoTest As Boolean) As String
        Recalc()

        '━━ Hwp 만들기 ━━
        Dim Hwp As New TukHwpExporter(AppSettings.GetBasePath(), tyear, schoolFull)
        Hwp.AutoTestMode = autoTest

        ' Unlike 모델로내보내기, this path hands the sheet straight to TukHwpExporter; autoTest is passed
        ' through as its AutoTestMode.
        Return Hwp.ExportWeeklyAlloc(fpAlloc.ActiveSheet)
    End Function

#End Region

#Region "스프레드 이벤트"

    Private Sub fpAlloc_Change(sender As System.Object, e As FarPoint.Win.Spread.ChangeEventArgs) Handles fpAlloc.Change
        If isLoading Then Return
        ' Only edits inside the data columns trigger Recalc, and isLoading suppresses it while the
        ' sheet is being filled.
        If e.Column >= COL_DATA1 AndAlso e.Column <= COL_DATA_LAST Then
            Recalc()
        End If
    End Sub

    Private Shared Function 계획대비색(계획 As Integer, 실시 As Integer) As Color
        ' Red means the actual count is over plan, blue under plan, green equal. Example: plan 3
        ' and actual 4 gives red.
        If 실시 > 계획 Then Return Color.FromArgb(192, 40, 40)    'Overrun
        If 실시 < 계획 Then Return Color.FromArgb(47, 111, 180)   'Short
        Return Color.FromArgb(21, 115, 71)
    End Function

    Private Shared Sub 실시색입히기(s As FarPoint.Win.Spread.SheetView, 계획행 As Integer, 실시행 As Integer)
        Try
            For c As Integer = COL_DATA1 To COL_DATA_LAST
                If Not s.GetColumnVisible(c) Then Continue For
                ' Val reads the leading number of the cell text, so a missing text counts as 0.
                Dim p As Integer = CInt(Val(If(s.Cells(계획행, c).Text, "0")))
                Dim a As Integer = CInt(Val(If(s.Cells(실시행, c).Text, "0")))
                ' Hidden columns and columns where both plan and actual are zero keep their
                ' existing color.
                If p = 0 AndAlso a = 0 Then Continue For
                s.Cells(실시행, c).ForeColor = 계획대비색(p, a)
            Next
        Catch
        End Try
    End Sub

    Private Sub OnAllocCellClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs)
        Try
            ' 비교과 줄.
            If e.Row >= ROW_BG_FIRST AndAlso e.Row <= ROW_BG_LAST Then
                lblStatus.Text = If(비교과계획줄인가(e.Row),
                    "비교과 계획 — 두 번 누르면 [비교과 시간편성]",
                    "비교과 실시 — 비교과행사에서 모은 값")
                Return
            End If

            ' 그 밖의 데이터 칸.
            If e.Column < COL_DATA1 OrElse e.Column > COL_DATA_LAST Then Return
            If e.Row < ROW_T_FIRST OrElse e.Row > ROW_T_LAST Then Return
            ' Teacher rows come in pairs from ROW_T_FIRST: an even offset is plan and an odd one
            ' is actual. Example: ROW_T_FIRST+3 gives k=3, so actual.
            Dim k As Integer = e.Row - ROW_T_FIRST
            lblStatus.Text = If(k Mod 2 = 0, "전담 계획", "전담 실시 — 시간표에서 모은 값")
        Catch
        End Try
    End Sub

    Private Sub OnAllocCellDoubleClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs)
        Try
            ' Only non-curricular rows open the dialog; double clicks elsewhere do nothing.
            If e.Row < ROW_BG_FIRST OrElse e.Row > ROW_BG_LAST Then Return

            Using f As New BigyoTimePlanForm()
                f.ShowDialog(Me)
            End Using

            Try
                ' After the modal dialog closes, LoadAll rereads everything so edits made there
                ' appear. A failed reload is ignored, but the status message still says it
                ' reloaded.
                LoadAll()
            Catch : End Try
            lblStatus.Text = "비교과 시간편성을 닫고 다시 읽었습니다."
        Catch ex As Exception
            Try
                lblStatus.Text = "비교과 시간편성을 여는 중 오류: " & ex.Message
            Catch : End Try
        End Try
    End Sub

#End Region

    Public Sub VerifyHeadless()
        Dim sb As New System.Text.StringBuilder()
        sb.AppendLine("=== 전담 주당배당 검증 " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")
        sb.AppendLine("신분: " & sido & " / " & schoolFull & " / " & tyear & " " & hakki)

        Dim Sheet As FarPoint.Win.Spread.SheetView = fpAlloc.ActiveSheet

        ' Reads column 3 of each plan row (every second row from ROW_T_FIRST) as that teacher's
        ' summary, so the list has one entry per teacher pair.
        Dim BuildVisibleRowSummaries = Function() As List(Of String)
                                           Dim nl As New List(Of String)()
                                           For r As Integer = ROW_T_FIRST To ROW_T_LAST Step 2
                                               nl.Add(Sheet.Cells(r, 3).Text)
                                           Next
                                           Return nl
                                       End Function

        ' ① 조회
        Dim list1 = BuildVisibleRowSummaries()
        sb.AppendLine("① 조회: 교사 " & list1.Count & "명, 학급 " & classCount & " — " & lblStatus.Text)
        For Each nm In list1
            sb.AppendLine("   " & nm)
        Next

        ' ② 재저장
        Dim msg = If(list1.Count > 0, SaveCore(), "(교사 없음 — 저장 생략)")
        sb.AppendLine("② 재저장: " & msg)

        ' ③ 재조회
        LoadAll()
        Dim list2 = BuildVisibleRowSummaries()
        ' The reload must give the same count and the same text at every position, in order, to be
        ' reported as a match.
        Dim same As Boolean = (list1.Count = list2.Count)
        If same Then
            For i As Integer = 0 To list1.Count - 1
                If list1(i) <> list2(i) Then same = False : Exit For
            Next
        End If
        sb.AppendLine("③ 재조회: " & list2.Count & "명 → 대조 " & If(same, "일치 ✓", "불일치 ✗"))
        If Not same Then
            For Each nm In list2
                sb.AppendLine("   " & nm)
            Next
        End If

        ' PASS needs a match and a non-empty first list. An empty first list gives SKIP, and any
        ' other outcome gives FAIL.
        sb.AppendLine("결과: " & If((same AndAlso list1.Count > 0), "PASS", If(list1.Count = 0, "SKIP(자료 없음)", "FAIL")))

        ' The log is written as UTF-8 to the application's startup folder and overwrites any
        ' earlier run; write errors are ignored.
        Try
            System.IO.File.WriteAllText( _
                System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "weeklyalloc_verify.log"), _
                sb.ToString(), System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

End Class
End Namespace

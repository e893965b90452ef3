' Loads the shared list of non-curricular events for the configured city, school and year into
' allRows, filters it by owner and shows it in a FarPoint sheet where only the signed-in owner's
' rows can be edited. LoadFromWeb tries the server API and then a MariaDB table, LoadFromLocal
' reads the local database, and OverlayMyLocalRows swaps the user's own rows in allRows for their
' local copies. PopulateOwnerFilter fills ownerMap (combo label to owner id) and rebuilds the
' header owner buttons from one sorted list, and a combo change refills the grid and re-runs
' RenumberAndLock, which sets each row's locks and colours through LockRow and TintShareSeq. Row
' add, delete, reference import and undo snapshots all treat a row as empty when its event (col 7)
' and date (col 2) are blank, and as the user's own when col 4 equals myId.
Imports System.IO
Imports System.Text
Imports System.Text.Json
Imports FarPoint.Win.Spread
Imports FarPoint.Win
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars
Imports Connector3
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class BigyoHangsaForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Rebuilds the combo and ownerMap from three sources in turn: owners in allRows, then the
    ''' current user, then the roster. Ids are deduplicated through seen, so the first label found
    ''' for an id wins. The handler is detached so that Items.Clear and the SelectedIndex assignment
    ''' do not trigger a grid refill, and Finally reattaches it even after an error.
    ''' </summary>
    Private Sub PopulateOwnerFilter()
        Try
            Dim sortScope As New OwnerSortScope(Nothing)
            RemoveHandler cboOwnerFilter.SelectedIndexChanged, AddressOf cboOwnerFilter_SelectedIndexChanged
            cboOwnerFilter.Items.Clear()
            ownerMap.Clear()
            ' Index 0 is the unfiltered entry; the change handler maps index 0 to an empty
            ' currentFilter.
            cboOwnerFilter.Items.Add("전체 보기")
            Dim seen As New HashSet(Of String)
            If allRows IsNot Nothing Then
                For Each r As DataRow In allRows.Rows
                    Dim oid As String = r("OWNER").ToString().Trim()
                    If oid = "" OrElse seen.Contains(oid) Then Continue For
                    seen.Add(oid)
                    Dim name As String = r("DAMDANG").ToString().Trim()
                    ' For example, DAMDANG "X" with OWNER "비-X" gives the label "X (비-X)"; a blank
                    ' DAMDANG gives just "비-X".
                    Dim label As String = If(name = "", oid, name & " (" & oid & ")")
                    ownerMap(label) = oid
                    cboOwnerFilter.Items.Add(label)
                Next
            End If
            ' 우리반 목록에 아직 행사가 없어도 드롭다운에 표시
            If 편집가능 AndAlso myId <> "" AndAlso Not seen.Contains(myId) Then
                Dim myLabel As String = If(myName = "", myId, myName & " (" & myId & ")")
                ownerMap(myLabel) = myId
                cboOwnerFilter.Items.Add(myLabel)
                seen.Add(myId)
            End If

            ' ─── 비교과 명부도 드롭다운에 합집합 (명렬 담임 + 행사 담임이 한 드롭다운에) ───
            Try
                ' Roster lookup needs the full school name, so the suffix is appended when it is
                ' missing; a Nothing setting is first turned into "".
                Dim gCityR As String = AppSettings.gCity
                Dim gSchoolR As String = AppSettings.gSchool
                If gCityR Is Nothing Then gCityR = ""
                If gSchoolR Is Nothing Then gSchoolR = ""
                If gSchoolR <> "" AndAlso Not gSchoolR.EndsWith("초등학교") Then
                    gSchoolR = gSchoolR & "초등학교"
                End If
                Dim rosterOwners As List(Of String) = DevExpress.WindowsMailClient.Win.Services.JeondamRosterSync.GetRosterOf(
                    gCityR, gSchoolR, AppSettings.gYear, "비교과")
                If rosterOwners IsNot Nothing Then
                    For Each o As String In rosterOwners
                        Dim nm As String = o.Trim()
                        If nm = "" Then Continue For
                        ' Roster names become ids by adding the "비-" prefix, and an id already
                        ' taken from allRows or myId is skipped. Roster errors are swallowed, so
                        ' the combo still lists the owners from allRows.
                        Dim rid As String = "비-" & nm
                        If seen.Contains(rid) Then Continue For
                        seen.Add(rid)
                        Dim rlabel As String = nm & " (" & rid & ")"
                        ownerMap(rlabel) = rid
                        cboOwnerFilter.Items.Add(rlabel)
                    Next
                End If
            Catch
            End Try

            ' 필터 유지
            Dim idx As Integer = 0
            ' The search starts at 1 to skip the unfiltered entry; if no label maps to
            ' currentFilter, the combo shows index 0.
            If currentFilter <> "" Then
                For i As Integer = 1 To cboOwnerFilter.Items.Count - 1
                    Dim key As String = cboOwnerFilter.Items(i).ToString()
                    If ownerMap.ContainsKey(key) AndAlso ownerMap(key) = currentFilter Then idx = i : Exit For
                Next
            End If
            cboOwnerFilter.SelectedIndex = idx

            ' ─── 셀 담당 콤보/버튼: 우리 명부에 있는 사람만 노출 ───
            Dim SidoC As String = AppSettings.gCity
            Dim SchoolC As String = FixSchool(AppSettings.gSchool)
            ' rosterSet limits which ownerMap entries become grid owners and buttons; when it is
            ' Nothing, every entry is kept.
            Dim rosterSet As HashSet(Of String) = DevExpress.WindowsMailClient.Win.Modules.Jeondam.BigyoRoster.명부이름집합(SidoC, SchoolC)
            Dim ownerList As New List(Of Tuple(Of String, String))()
            For Each kv In ownerMap
                Dim ownerId As String = kv.Value
                ' 명부에 없는 담당은 목록에서 제외. 빈 id는 항상 넣음.
                If rosterSet IsNot Nothing AndAlso ownerId <> "" AndAlso Not rosterSet.Contains(ownerId) Then Continue For
                ' Each tuple is (owner id, display name), built by OwnerName from the id and the
                ' combo label.
                ownerList.Add(Tuple.Create(ownerId, OwnerName(ownerId, kv.Key)))
            Next
            ' 정렬: 학년반 목록의 비교과 순서에 따라 정렬
            sortScope.OrderIndex = New Dictionary(Of String, Integer)()
            Try
                Dim cgR = DevExpress.WindowsMailClient.Win.Services.EduApiClient.GradeClassLoad(AppSettings.gCity, FixSchool(AppSettings.gSchool))
                If cgR IsNot Nothing Then
                    Dim orderNo As Integer = 0
                    For Each ccc In cgR
                        Dim gR As String = If(ccc.ContainsKey("grade"), ccc("grade"), "")
                        If gR <> "비교과" Then Continue For
                        Dim cR As String = If(ccc.ContainsKey("class"), ccc("class"), "").Trim()
                        If cR = "" Then Continue For
                        If Not cR.StartsWith("비-") Then cR = "비-" & cR
                        If Not sortScope.OrderIndex.ContainsKey(cR) Then
                            sortScope.OrderIndex(cR) = orderNo : orderNo += 1
                        End If
                    Next
                End If
            Catch
            End Try
            ownerList.Sort(AddressOf sortScope.CompareByOrder)
            ' ─── 헤더 버튼바도 같은 ownerList로 동기 재생성 ───
            ' 한 번에 같이 재생성하면 콤보 + 버튼이 항상 같은 명단/순서.
            RebuildOwnerButtons(ownerList)
        Catch
        Finally
            AddHandler cboOwnerFilter.SelectedIndexChanged, AddressOf cboOwnerFilter_SelectedIndexChanged
        End Try
    End Sub

    ''' <summary>
    ''' Index 0 or an unknown label clears the filter. The grid is refilled before renumbering and
    ''' locking, and UpdateEditButtons then reads the new currentFilter. A failed calendar refresh
    ''' is ignored, so the grid update still stands.
    ''' </summary>
    Private Sub cboOwnerFilter_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim selText As String = (If(cboOwnerFilter.SelectedItem, "")).ToString()
        If cboOwnerFilter.SelectedIndex <= 0 OrElse Not ownerMap.ContainsKey(selText) Then currentFilter = "" Else _
            currentFilter = ownerMap(selText)
        FillGrid(currentFilter)
        RenumberAndLock()
        UpdateInfo()
        UpdateEditButtons()
        ' 월간 캘린더 색칠/탭을 필터된 행사로 재구성 (담당 필터 연동)
        Try
            RefreshCalendarEvents()
        Catch
        End Try
    End Sub

    Private Sub UpdateEditButtons()
        ' Editing controls show only when the filter equals myId, so the unfiltered view hides
        ' them for any non-empty myId; btnShareLive is always hidden here.
        Dim canEdit As Boolean = 편집가능 AndAlso currentFilter = myId
        btnAddRow.Visible = canEdit
        btnDelRow.Visible = canEdit
        btnSave.Visible = canEdit
        btnShareLive.Visible = False
    End Sub

    ''' <summary>
    ''' Row 0 is the header and is kept; only columns 0 through COL_DAMDANG are cleared.
    ''' </summary>
    Private Sub ClearDataRows()
        Dim sheet As SheetView = Spread.ActiveSheet
        For r As Integer = 1 To sheet.RowCount - 1
            For c As Integer = 0 To COL_DAMDANG
                sheet.Cells(r, c).Value = Nothing
            Next
        Next
    End Sub

    ' ─── DB 로드 ───
    Private Function LoadFromWeb() As Boolean
        Dim sc As String = AppSettings.gCity
        Dim sch As String = FixSchool(AppSettings.gSchool)
        Dim yr As String = AppSettings.gYear
        If sc = "" OrElse sch = "" OrElse sch = "초등학교" Then Return False

        ' ─── 우선: 서버 API ───
        If DevExpress.WindowsMailClient.Win.Services.EduApiClient.UseServerApi() Then
            ' API rows map by key: owner goes to OWNER and x2..x16 go to the named columns. The
            ' method returns True only if allRows has rows afterwards; otherwise it falls through
            ' to MariaDB.
            Dim apiRows = DevExpress.WindowsMailClient.Win.Services.EduApiClient.BigyoLoad(sc, sch, yr)
            If apiRows IsNot Nothing Then
                For Each r In apiRows
                    Dim row As DataRow = allRows.NewRow()
                    row("OWNER") = r("owner") : row("DATE") = r("x2") : row("DAY") = r("x3")
                    row("GRADE") = GradeStr(r("x4")) : row("BAN") = BanStr(r("x5"))
                    row("EVENT") = r("x6") : row("START") = r("x7") : row("END") = r("x8")
                    row("TOPIC") = r("x9") : row("REL1") = r("x10") : row("REL2") = r("x11") : row("REL3") = r("x12")
                    row("SISU") = r("x13") : row("BIGO") = r("x14") : row("DAMDANG") = OwnerName(r("owner"), r("x15"))
                    row("SUBJECT") = r("x16")
                    allRows.Rows.Add(row)
                Next
                If allRows.Rows.Count > 0 Then Return True
            End If
        End If

        ' ─── Fallback: 관리자 MariaDB ───
        Dim maria As MariaDB = Nothing
        Try
            maria = New MariaDB()
            maria.DBConnect = WebConn
            ' The connection is probed first, then the table is created and the subject column
            ' added before the SELECT, so older tables still return x16.
            If Not maria.Connect() Then Return False
            maria.Close()
            maria.Execute(CreateSql)
            maria.Close()
            maria.Execute(AlterSubjectSql)
            ' xClassId 포함 SELECT (인덱스 0 = 학반아이디)
            Dim sql As String = String.Format("Select xClassId, x1, x2, x3, x4, x5, x6, x7, x8, x9, x10, x11, x12, x13, x14, x15, x16 From TB_HangsaBigyo Where xSido='{0}' And xSchool='{1}' And xYear='{2}' order by x2, x7", EscSql(sc), EscSql(sch), EscSql(yr))
            maria.Close()
            If Not maria.ExecuteRead(sql) Then
                maria.Close()
                maria.Exit()
                Return False
            End If
            While maria.ReadNext()
                Dim row As DataRow = allRows.NewRow()
                ' OWNER comes from xClassId at index 0. Index 1 (x1) is selected but not read.
                row("OWNER") = SafeRead(maria, 0)  ' 학반아이디
                row("DATE") = SafeRead(maria, 2) ' x2 (인덱스 2)
                row("DAY") = SafeRead(maria, 3)
                row("GRADE") = GradeStr(SafeRead(maria, 4))
                row("BAN") = BanStr(SafeRead(maria, 5))
                row("EVENT") = SafeRead(maria, 6)
                row("START") = SafeRead(maria, 7)
                row("END") = SafeRead(maria, 8)
                row("TOPIC") = SafeRead(maria, 9)
                row("REL1") = SafeRead(maria, 10)
                row("REL2") = SafeRead(maria, 11)
                row("REL3") = SafeRead(maria, 12)
                row("SISU") = SafeRead(maria, 13)
                row("BIGO") = SafeRead(maria, 14)
                ' x15 = 담당 텍스트
                row("DAMDANG") = OwnerName(SafeRead(maria, 0), SafeRead(maria, 15))
                row("SUBJECT") = SafeRead(maria, 16)   ' 인덱스 16 = x16 (적용과목)
                allRows.Rows.Add(row)
            End While
            maria.Close()
            maria.Exit()
            ' Unlike the API path, this returns True even when no rows were read. Any exception
            ' ends in False after the connection is released.
            Return True
        Catch
            ' The inner Try absorbs a failing Exit, including when maria was never created.
            Try : maria.Exit() : Catch : End Try
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Appends every local row to allRows; an error stops the loop silently and keeps the rows
    ''' added so far. SUBJECT is "" when the local table has no 적용과목 column.
    ''' </summary>
    Private Sub LoadFromLocal()
        Try
            If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(AppSettings.GetBasePath())
            Dim dt As DataTable = EasyEduDb.Get비교과행사()
            For Each r As DataRow In dt.Rows
                Dim row As DataRow = allRows.NewRow()
                ' 로컬DB 컬럼: 학년/반 분리 저장. 로드 시 "1"→"1학년" 런타임 변환만
                row("OWNER")  = r("학반아이디").ToString()
                row("DATE")   = r("날짜").ToString()
                row("DAY")    = r("요일").ToString()
                row("GRADE")  = GradeStr(r("대상학년").ToString())
                row("BAN")    = BanStr(r("대상반").ToString())
                row("EVENT")  = r("행사명").ToString()
                row("SUBJECT")= If(dt.Columns.Contains("적용과목"), r("적용과목").ToString(), "")
                row("START")  = r("시작시간").ToString()
                row("END")    = r("종료시간").ToString()
                row("TOPIC")  = r("학습주제").ToString()
                row("REL1")   = r("관련영역1").ToString()
                row("REL2")   = r("관련영역2").ToString()
                row("REL3")   = r("관련영역3").ToString()
                row("SISU")   = r("시수").ToString()
                row("BIGO")   = r("비고").ToString()
                ' 담당은 행의 학반아이디(OWNER) 기준으로 이름 조회 — 콤보 선택과 동기화
                row("DAMDANG") = OwnerName(r("학반아이디").ToString(), r("담당").ToString())
                allRows.Rows.Add(row)
            Next
        Catch
        End Try
    End Sub

    ' 우리반(myId) 행만 내 SQLite 로컬 표의 내용으로 덮어쓴다 (방금 담은 것도 화면에 표시).
    ' 원칙: 다른 반 행은 항상 서버 권한(진실의 소스), 내 행만 내 로컬이 최신. 통신 실패로 서버
    ' 강제로드에 빠져도 로컬 보낸 것이 사라지지 않는다.
    ' (키 = 학반아이디 == myId. 로컬에 우리반 행이 없으면(처음 사용) no-op.)
    Private Sub OverlayMyLocalRows()
        If myId = "" Then Return
        ' dt starts as an empty table, and any failing local read returns before allRows is
        ' touched.
        Dim dt As New DataTable()
        Try
            If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(AppSettings.GetBasePath())
            dt = EasyEduDb.Get비교과행사()
        Catch
            Return ' 로컬 조회 실패 → 서버 권한 그대로
        End Try
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return

        ' 로컬에서 우리반 행 추출
        Dim myRows As New List(Of DataRow)
        For Each rr As DataRow In dt.Rows
            If rr("학반아이디").ToString() = myId Then myRows.Add(rr)
        Next
        If myRows.Count = 0 Then Return ' 로컬에 우리반 행 없음(처음 사용) → 서버 그대로

        ' allRows의 우리반 행 제거 후 로컬 내용으로 재삽입
        Dim stale As New List(Of DataRow)
        For Each ar As DataRow In allRows.Rows
            If ar("OWNER").ToString() = myId Then stale.Add(ar)
        Next
        For Each s As DataRow In stale
            allRows.Rows.Remove(s)
        Next
        ' Local copies are appended at the end of allRows, not at the positions of the removed
        ' rows.
        For Each rr As DataRow In myRows
            Dim row As DataRow = allRows.NewRow()
            row("OWNER")   = rr("학반아이디").ToString()
            row("DATE")    = rr("날짜").ToString()
            row("DAY")     = rr("요일").ToString()
            row("GRADE")   = GradeStr(rr("대상학년").ToString())
            row("BAN")     = BanStr(rr("대상반").ToString())
            row("EVENT")   = rr("행사명").ToString()
            row("SUBJECT") = If(dt.Columns.Contains("적용과목"), rr("적용과목").ToString(), "")
            row("START")   = rr("시작시간").ToString()
            row("END")     = rr("종료시간").ToString()
            row("TOPIC")   = rr("학습주제").ToString()
            row("REL1")    = rr("관련영역1").ToString()
            row("REL2")    = rr("관련영역2").ToString()
            row("REL3")    = rr("관련영역3").ToString()
            row("SISU")    = rr("시수").ToString()
            row("BIGO")    = rr("비고").ToString()
            row("DAMDANG") = OwnerName(rr("학반아이디").ToString(), rr("담당").ToString())
            allRows.Rows.Add(row)
        Next
    End Sub

    ' ─── 행 번호 재정렬 + 잠금 ───
    Private Sub RenumberAndLock()
        ' Non-empty rows are numbered 1, 2, 3 in sheet order, and empty rows get a blank number
        ' and are unlocked. For example, rows with data, empty, data get 1, "", 2.
        Dim sheet As SheetView = Spread.ActiveSheet
        Dim num As Integer = 0
        For r As Integer = 1 To sheet.RowCount - 1
            Dim ev As String = CellText(sheet, r, 7)
            Dim dt As String = CellText(sheet, r, 2)
            Dim isEmpty As Boolean = (ev = "" AndAlso dt = "")
            If isEmpty Then
                sheet.Cells(r, 0).Value = ""
                LockRow(sheet, r, False)
            Else
                num += 1
                sheet.Cells(r, 0).Value = num.ToString()
                ' OWNER = 학반아이디 (col 4)
                Dim ownerId As String = CellText(sheet, r, 4)
                ' A row is locked when the form is read-only or another owner holds it; a row with
                ' a blank owner stays editable while 편집가능 is true.
                Dim lockIt As Boolean = Not 편집가능 OrElse (ownerId <> "" AndAlso ownerId <> myId)
                LockRow(sheet, r, lockIt)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Locks and colours one row. The listed columns are always locked and the rest follow the
    ''' locked flag. Other owners' rows get otherRowBg, and the rest get white. Col 4 then takes the
    ''' owner's own colours from AppSettings, and TintShareSeq colours col 1 last.
    ''' </summary>
    Private Sub LockRow(s As SheetView, r As Integer, locked As Boolean)
        ' 전체 잠금/배경만. 절대 MergeCells/UnmergeCells 호출 금지 → 병합 영역 보존
        For c As Integer = 0 To COL_DAMDANG
            If c = 15 OrElse c = 17 OrElse c = 4 OrElse c = 0 OrElse c = 1 OrElse c = 3 Then
                ' col 0/1/3/4/15/17은 항상 잠금
                s.Cells(r, c).Locked = True
            Else
                s.Cells(r, c).Locked = locked
            End If
        Next
        Dim ownerId As String = CellText(s, r, 4)
        Dim bg As Color = If(ownerId <> "" AndAlso ownerId <> myId, otherRowBg, Color.White)
        For c As Integer = 0 To COL_DAMDANG
            If c = COL_SISU Then Continue For        ' 시수: RecomputeBadge에서 색상 처리
            If c = 1 Then Continue For               ' 공유 칸: TintShareSeq에서 색상 처리
            s.Cells(r, c).BackColor = bg
        Next
        ' OWNER 색상 (학반아이디로 매칭)
        If ownerId <> "" Then
            s.Cells(r, 4).BackColor = AppSettings.Bigyo배경색(ownerId)
            s.Cells(r, 4).ForeColor = AppSettings.Bigyo글씨색(ownerId)
        End If
        ' 공유 칸 색칠
        TintShareSeq(s, r)
    End Sub

    ' col 1 (공유 여부): 빈 행은 비우고, 다른 담당자 행은 공유로, 본인 행은 행의 공유 상태로 표시
    Private Sub TintShareSeq(s As SheetView, r As Integer)
        ' Errors are swallowed, so a failed tint never interrupts LockRow or its callers.
        Try
            Dim ownerId As String = CellText(s, r, 4)
            Dim hasData As Boolean = (CellText(s, r, 7) <> "" OrElse CellText(s, r, 2) <> "")
            If Not hasData Then
                s.Cells(r, 1).Value = ""
                s.Cells(r, 1).BackColor = Color.White
                Return
            End If
            If ownerId <> "" AndAlso ownerId <> myId Then
                SetShareCell(s, r, True)
                Return
            End If
            ' Own rows and rows with no owner show their actual shared state from IsRowShared.
            SetShareCell(s, r, IsRowShared(s, r))
        Catch
        End Try
    End Sub

    ' ═══════════════════════════════════════
    '  다른 학교 참고 — 선택한 학교 자료를 내 표의 빈 행에 이어 붙임(비교과 담당 본인일 때만).
    ' ═══════════════════════════════════════
    Private Sub OnRefOther(sender As Object, e As EventArgs)
        ' The dialog calls AppendReferenceRows through OnApplyRows; Using disposes the dialog when
        ' it closes.
        Using f As New OtherSchoolBrowserForm(OtherSchoolBrowserForm.RefDomain.BigyoEvent, 0)
            f.OnApplyRows = AddressOf AppendReferenceRows
            f.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>
    ''' Each incoming row goes into the first empty row, scanning again from row 1 each time, and
    ''' the user's id and name are stamped on it. SISU is not copied. With 5 incoming rows and 3
    ''' empty rows, 3 are added, the rest are dropped, and the message reports 3.
    ''' </summary>
    Public Sub AppendReferenceRows(rows As List(Of Dictionary(Of String, String)))
        If rows Is Nothing OrElse rows.Count = 0 Then Return
        If Not 편집가능 OrElse myId = "" Then
            Notify("비교과 담당으로 접속했을 때만 담을 수 있습니다.", "다른학교 참고") : Return
        End If
        Dim s As SheetView = Spread.ActiveSheet
        Dim added As Integer = 0
        For Each rowD In rows
            Dim targetR As Integer = -1
            For r As Integer = 1 To s.RowCount - 1
                If CellText(s, r, 7) = "" AndAlso CellText(s, r, 2) = "" Then targetR = r : Exit For
            Next
            If targetR < 0 Then
                ' 빈 행이 더는 없음 — 여기서 멈춤 (행 추가 후 다시 담으면 이어서 담을 수 있음)
                Exit For
            End If
            ' A key missing from the source row becomes "".
            Dim nx = Function(key As String) If(rowD.ContainsKey(key), rowD(key), "")
            s.Cells(targetR, 2).Value = nx("날짜")
            s.Cells(targetR, 3).Value = nx("요일")
            s.Cells(targetR, 4).Value = myId   ' 학반아이디
            s.Cells(targetR, COL_DAMDANG).Value = myName
            s.Cells(targetR, 5).Value = nx("대상학년")
            s.Cells(targetR, 6).Value = nx("대상반")
            s.Cells(targetR, 7).Value = nx("행사명")
            s.Cells(targetR, 8).Value = nx("적용과목")
            s.Cells(targetR, 9).Value = nx("시작시간")
            s.Cells(targetR, COL_END).Value = nx("종료시간")
            s.Cells(targetR, COL_TOPIC).Value = nx("학습주제")
            s.Cells(targetR, COL_REL1).Value = nx("관련영역1")
            s.Cells(targetR, COL_REL2).Value = nx("관련영역2")
            s.Cells(targetR, COL_REL3).Value = nx("관련영역3")
            s.Cells(targetR, COL_BIGO).Value = nx("비고")
            LockRow(s, targetR, False)
            added += 1
        Next
        ' Rows are only marked dirty here; nothing is saved until the user saves.
        If added > 0 Then
            isDirty = True
            RefreshShareUI()
            Notify(added & "건을 내 표에 담았습니다. 저장·공유확정은 직접 하세요.", "다른학교 참고")
        End If
    End Sub

    ' ─── 행 추가 / 삭제 ───
    Private Sub OnAddRow()
        ' The first empty row is reused by stamping myId and myName on it. Only when none exists
        ' does the sheet grow by 20 rows, with each new SISU cell locked and tinted pale yellow,
        ' and the first new row is stamped. RecomputeBadge runs only after growth.
        If Not 편집가능 Then Return
        Dim s As SheetView = Spread.ActiveSheet
        ' 빈 행 찾기
        For r As Integer = 1 To s.RowCount - 1
            If CellText(s, r, 7) = "" AndAlso CellText(s, r, 2) = "" Then
                s.Cells(r, 4).Value = myId   ' 학반아이디 (col 4)
                s.Cells(r, COL_DAMDANG).Value = myName
                LockRow(s, r, False)
                Spread.ActiveSheet.SetActiveCell(r, 2)
                Return
            End If
        Next
        Dim oldCount As Integer = s.RowCount
        s.RowCount = oldCount + 20
        For r As Integer = oldCount To s.RowCount - 1
            s.Rows(r).Height = 36
            ' 시수 셀 선택 잠금 (ReadOnly) + 편집 불가 시각(연노랑 배경=자동계산값)
            s.Cells(r, COL_SISU).Locked = True
            s.Cells(r, COL_SISU).BackColor = Color.FromArgb(255, 255, 230)
        Next
        s.Cells(oldCount, 4).Value = myId       ' 학반아이디 (col 4)
        s.Cells(oldCount, COL_DAMDANG).Value = myName
        RecomputeBadge()
        ' 새 첫 행의 공유 칸 색칠
        Try : TintShareSeq(Spread.ActiveSheet, oldCount) : Catch : End Try
        Spread.ActiveSheet.SetActiveCell(oldCount, 2)
    End Sub

    ''' <summary>
    ''' Header row 0 and a missing selection (index below 1) are rejected, as are other owners'
    ''' rows. The user must confirm before deletion.
    ''' </summary>
    Private Sub OnDelRow()
        If Not 편집가능 Then Return
        Dim s As SheetView = Spread.ActiveSheet
        Dim ai As Integer = s.ActiveRowIndex
        If ai < 1 Then Return
        ' 다른 담당자 행은 삭제 불가 (UI에서 먼저 막음)
        Dim pOwner As String = CellText(s, ai, 4)  ' 학반아이디 (col 4)
        If pOwner <> "" AndAlso pOwner <> myId Then
            EduMsg.Show("다른 비교과 담당자의 행은 삭제할 수 없습니다.",
                           "알림", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        Dim evName As String = CellText(s, ai, 7)
        Dim msg As String = If(evName <> "", "'" & evName & "' 행을 지울까요?", "이 행을 지울까요?")
        If EduMsg.Show(msg & vbCrLf & "지운 뒤 [되살리기]로 되돌릴 수 있습니다.", "행 삭제", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
        ' The snapshot is taken before removal so that it still holds the row being deleted.
        SaveUndoSnapshot()   ' 삭제 직전 내 행 스냅샷 (되살리기용)
        Try
            ' If RemoveRows throws, the row's values are cleared instead, so RenumberAndLock then
            ' treats it as an empty row.
            s.RemoveRows(ai, 1)
        Catch
            For c As Integer = 0 To COL_DAMDANG
                s.Cells(ai, c).Value = Nothing
            Next
        End Try
        RenumberAndLock()
        UpdateInfo()
        RefreshShareUI()
    End Sub

    ' ─── 되살리기 스냅샷: 내 행들을 로컬 DB에 저장 ───
    Private Sub SaveUndoSnapshot()
        Try
            Dim s As SheetView = Spread.ActiveSheet
            Dim sb As New StringBuilder()
            sb.Append("[")
            Dim first As Boolean = True
            For r As Integer = 1 To s.RowCount - 1
                If CellText(s, r, 4) <> myId Then Continue For
                If CellText(s, r, 7) = "" AndAlso CellText(s, r, 2) = "" Then Continue For
                If Not first Then sb.Append(",")
                first = False
                sb.Append("{")
                Dim cols() As Integer = {2, 3, 5, 6, 7, 8, 9, COL_END, COL_TOPIC, COL_REL1, COL_REL2, COL_REL3, COL_SISU, COL_BIGO}
                For i As Integer = 0 To cols.Length - 1
                    If i > 0 Then sb.Append(",")
                    sb.Append("""" & cols(i) & """:""" & JsonEsc(CellText(s, r, cols(i))) & """")
                Next
                sb.Append("}")
            Next
            sb.Append("]")
            EasyEduDb.Save되살리기("비교과행사_" & myId, 0, sb.ToString())
        Catch ex As Exception
            Debug.WriteLine("SaveUndoSnapshot 오류: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Backslashes are escaped first so the escapes added for quotes are not doubled. CR and LF
    ''' become spaces, so multi-line cell text is restored on one line. Nothing becomes "".
    ''' </summary>
    Private Shared Function JsonEsc(v As String) As String
        Return (If(v, "")).Replace("\", "\\").Replace("""", "\""").Replace(vbCr, " ").Replace(vbLf, " ")
    End Function

End Class
End Namespace

Imports System.IO
Imports System.Text
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    ' 조회조건

    ' 그리드(비고열)

    ' 상태(isDirty)

    ' 자료복원(스냅샷)


#Region "자료복원 — 디스크 저장 / 복원"

    ''' <summary>
    ''' 현재 화면(활성 시트)의 셀 값·꼬리표·색을 비고열까지 긁어 CellShot 목록으로 만든다.
    ''' </summary>
    Private Function CaptureDisplayShots() As List(Of CellShot)
        Dim shots As New List(Of CellShot)
        Try
            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return shots
            Dim sheet = Spread.ActiveSheet

            ' Columns 0 through COL_BIGO (98) are covered, or fewer if the sheet is narrower.
            Dim maxCol = Math.Min(sheet.ColumnCount - 1, COL_BIGO)
            For r As Integer = 0 To sheet.RowCount - 1
                For c As Integer = 0 To maxCol
                    Dim cell = sheet.Cells(r, c)

                    ' ─ 값 ─
                    Dim sVal As String = ""
                    Try
                        ' Each cell's reads have their own Try, so one failing cell does not drop
                        ' the others.
                        If cell.Value IsNot Nothing Then sVal = cell.Value.ToString()
                    Catch
                    End Try

                    ' ─ 꼬리표 ─
                    Dim sTag As String = ""
                    Try
                        If cell.Tag IsNot Nothing Then sTag = cell.Tag.ToString()
                    Catch
                    End Try

                    ' ─ 배경/글자색 (없으면 Empty → 0) ─
                    Dim bc As Integer = 0, fc As Integer = 0
                    Try
                        Dim b1 = cell.BackColor
                        If Not b1.IsEmpty Then bc = b1.ToArgb()
                        Dim f1 = cell.ForeColor
                        If Not f1.IsEmpty Then fc = f1.ToArgb()
                    Catch
                    End Try

                    ' 값·꼬리표·색 어느 하나라도 있으면 기록 (빈 셀은 제외해 파일을 가볍게)
                    If sVal = "" AndAlso sTag = "" AndAlso bc = 0 AndAlso fc = 0 Then Continue For

                    shots.Add(New CellShot With {.R = r, .C = c, .V = sVal, .T = sTag, .BC = bc, .FC = fc})
                Next
            Next
        Catch
        End Try
        ' If the outer loop fails, the cells gathered so far are still returned.
        Return shots
    End Function

    ''' <summary>
    ''' 저장본(shots) 목록을 화면에 다시 그린다.
    ''' 기존 셀을 깨끗이 비운 뒤 저장 시점의 값·색·꼬리표로 채운다. DB엔 안 건드리고 화면만 바꾼다.
    ''' </summary>
    Private Sub PaintShots(shots As List(Of CellShot))
        If shots Is Nothing Then Return
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
        Dim sheet = Spread.ActiveSheet
        Dim wasLoading = isLoading
        ' The previous isLoading value is restored afterwards instead of being set to False, so a
        ' caller that is already loading stays loading.
        isLoading = True
        Try
            Spread.SuspendLayout()

            ' ① 먼저 화면을 깨끗이 비운다 (비고열까지)
            Dim maxCol = Math.Min(sheet.ColumnCount - 1, COL_BIGO)
            For r As Integer = 0 To sheet.RowCount - 1
                For c As Integer = 0 To maxCol
                    Dim cell = sheet.Cells(r, c)
                    cell.Value = Nothing
                    cell.Tag = Nothing
                    cell.BackColor = Color.Empty
                    cell.ForeColor = Color.Empty
                Next
            Next

            ' ② 저장본 값을 채운다
            For Each s In shots
                ' Shots outside the current sheet are skipped, for example when the sheet now has
                ' fewer rows than it had at save time.
                If s.R < 0 OrElse s.R >= sheet.RowCount Then Continue For
                If s.C < 0 OrElse s.C > maxCol Then Continue For
                Dim cell = sheet.Cells(s.R, s.C)
                If s.V <> "" Then cell.Value = s.V
                If s.T <> "" Then cell.Tag = s.T
                If s.BC <> 0 Then cell.BackColor = Color.FromArgb(s.BC)
                If s.FC <> 0 Then cell.ForeColor = Color.FromArgb(s.FC)
            Next
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("PaintShots 오류: " & ex.Message)
        Finally
            Try
                Spread.ResumeLayout(True)
            Catch
            End Try
            isLoading = wasLoading
        End Try
    End Sub

    ''' <summary>
    ''' 학기별 실제 시수(CalcSubjectHoursBySemester)를 요약명 단위로 합산하고, 학기 ①+② 기준 시수와 비교해
    ''' 요약명 → 차이(실제 − 기준) 매핑을 돌려준다. 총계와 기준 0 이하인 항목은 제외한다.
    ''' </summary>
    Private Function BuildSisuDiffStats() As Dictionary(Of String, Integer)
        Dim result As New Dictionary(Of String, Integer)
        Try
            Dim bySem1 As Dictionary(Of String, Integer) = Nothing
            Dim bySem2 As Dictionary(Of String, Integer) = Nothing
            ' Both maps are iterated below. If either is left as Nothing, the loop throws and an
            ' empty result is returned.
            CalcSubjectHoursBySemester(bySem1, bySem2)

            ' 실제 시수 합계 (학기 ① + 학기 ② 합산, 요약명 단위로 묶음)
            Dim actMap As New Dictionary(Of String, Integer)
            For Each kvp In bySem1
                Dim sm = ShortToSummaryName(kvp.Key)
                If actMap.ContainsKey(sm) Then actMap(sm) += kvp.Value Else actMap(sm) = kvp.Value
            Next
            For Each kvp In bySem2
                Dim sm = ShortToSummaryName(kvp.Key)
                If actMap.ContainsKey(sm) Then actMap(sm) += kvp.Value Else actMap(sm) = kvp.Value
            Next

            ' 기준 시수 (학기 ① + ②). 총계 행은 제외.
            Dim kijunMap As New Dictionary(Of String, Integer)
            For Each kvp In GetKijunHoursBySemester(1)
                If kijunMap.ContainsKey(kvp.Key) Then kijunMap(kvp.Key) += kvp.Value Else kijunMap(kvp.Key) = kvp.Value
            Next
            For Each kvp In GetKijunHoursBySemester(2)
                If kijunMap.ContainsKey(kvp.Key) Then kijunMap(kvp.Key) += kvp.Value Else kijunMap(kvp.Key) = kvp.Value
            Next

            For Each kvp In kijunMap
                ' The total row and summaries whose baseline is 0 or less are skipped. A summary
                ' that has actual hours but no baseline entry never appears.
                If kvp.Key = "총계" OrElse kvp.Value <= 0 Then Continue For
                Dim act = If(actMap.ContainsKey(kvp.Key), actMap(kvp.Key), 0)
                ' For example, 10 actual hours against a baseline of 12 gives -2.
                result(kvp.Key) = act - kvp.Value   ' 양수면 초과, 음수면 부족
            Next
        Catch
        End Try
        Return result
    End Function

    ''' <summary>
    ''' 자리별(1~10) 파일에 그 순간의 상태를 저장한다.
    ''' 그리드 JSON + 당시 화면 값(cells) + 시수 차이(sisu)를 한 파일에 담는다.
    ''' 빈자리가 있으면 첫 빈자리에, 없으면 가장 오래된 자리에 덮어쓴다.
    ''' 가장 최근 저장본의 json 과 같으면 건너뛴다. 실패해도 화면/DB 에 영향 없음.
    ''' </summary>
    Private Sub WriteYearSnapshot()
        Try
            Dim json As String = GridToJson()
            ' An empty grid JSON means nothing is written.
            If json = "" Then Return
            Directory.CreateDirectory(GetSnapDir())

            ' ⓪ 중복 확인 — 가장 최근 저장본의 json 이 이번과 같으면 저장하지 않음.
            Try
                ' Any failure while checking for a duplicate is swallowed, and the snapshot is
                ' then written anyway.
                Dim lastFile As String = "" : Dim lastTime As DateTime = DateTime.MinValue
                For p As Integer = 1 To 10
                    Dim f As String = GetSnapPath(p)
                    ' The most recent snapshot is chosen by file write time, not by slot number,
                    ' since slots are reused round-robin.
                    If File.Exists(f) AndAlso File.GetLastWriteTime(f) > lastTime Then
                        lastTime = File.GetLastWriteTime(f) : lastFile = f
                    End If
                Next
                If lastFile <> "" Then
                    Dim lastText As String = File.ReadAllText(lastFile, Encoding.UTF8)
                    ' 마지막 파일에서 "json" 값 뽑아서 현재 json 과 같으면 저장 안 함.
                    Const JKEY As String = ",""json"":"
                    Dim ji As Integer = lastText.IndexOf(JKEY)
                    If ji > 0 AndAlso lastText.EndsWith("}") Then
                        ' The stored grid JSON is everything after ,"json": up to the final
                        ' closing brace. This only works because the writer always puts json as
                        ' the last field. For example, text ending ,"json":{"a":1}} yields
                        ' {"a":1}.
                        Dim lastJson As String = lastText.Substring(ji + JKEY.Length, lastText.Length - ji - JKEY.Length - 1)
                        If lastJson = json Then Return
                    End If
                End If
            Catch
            End Try

            ' ① 첫 빈자리, 없으면 가장 오래된 자리(파일 수정시각이 가장 이른 번호)
            Dim oldestNum As Integer = 0
            For p As Integer = 1 To 10
                ' The first missing slot number wins. The scan by write time below runs only when
                ' all ten files exist.
                If Not File.Exists(GetSnapPath(p)) Then oldestNum = p : Exit For
            Next
            If oldestNum = 0 Then
                Dim oldestTime As DateTime = DateTime.MaxValue
                ' When all ten slots are taken, the file with the earliest write time is
                ' overwritten. Ties keep the lower slot number.
                For p As Integer = 1 To 10
                    Dim t As DateTime = File.GetLastWriteTime(GetSnapPath(p))
                    If t < oldestTime Then oldestTime = t : oldestNum = p
                Next
            End If

            ' ② 그 순간의 화면 값·시수 차이
            Dim shots As List(Of CellShot) = CaptureDisplayShots()
            Dim sisu As Dictionary(Of String, Integer) = BuildSisuDiffStats()

            Dim rows As Integer = 0, cols As Integer = 0
            Try
                rows = Spread.ActiveSheet.RowCount
                cols = Spread.ActiveSheet.ColumnCount
            Catch
            End Try

            ' 파일 본문 — ver / savedAt / hak·ban·hakki / sisu / rows·cols / cells / json
            Dim sbFile As New StringBuilder()
            sbFile.Append("{""ver"":1")
            ' This format is read back with DateTime.TryParse when the banner and popup show
            ' times.
            sbFile.AppendFormat(",""savedAt"":""{0}""", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
            sbFile.AppendFormat(",""hak"":{0},""ban"":{1},""hakki"":""{2}""", thak, tban, EscapeJson(hakki))
            ' 시수 차이
            sbFile.Append(",""sisu"":[")
            Dim firstSisu As Boolean = True
            For Each kvp In sisu
                If Not firstSisu Then sbFile.Append(",")
                firstSisu = False
                sbFile.AppendFormat("""{0}""", EscapeJson(kvp.Key & "|" & CStr(kvp.Value)))
            Next
            sbFile.Append("]")
            ' 시트 크기
            sbFile.AppendFormat(",""rows"":{0},""cols"":{1}", rows, cols)
            ' 화면 값
            sbFile.Append(",""cells"":[")
            Dim firstCell As Boolean = True
            For Each s In shots
                If Not firstCell Then sbFile.Append(",")
                firstCell = False
                ' The value goes last so that a | inside it survives parsing, because
                ' ParseSnapCells splits into at most six parts. The order R|C|BC|FC|T|V must match
                ' that parser.
                Dim payload As String = CStr(s.R) & "|" & CStr(s.C) & "|" & CStr(s.BC) & "|" & CStr(s.FC) & "|" & s.T & "|" & s.V
                sbFile.AppendFormat("""{0}""", EscapeJson(payload))
            Next
            sbFile.Append("]")
            ' json must stay the last field written. The duplicate check in WriteYearSnapshot cuts
            ' it out by position, from the key to the final brace.
            sbFile.Append(",""json"":").Append(json)   ' 그리드 JSON
            sbFile.Append("}")
            ' The file is written as UTF-8 without a BOM. Readers use Encoding.UTF8.
            File.WriteAllText(GetSnapPath(oldestNum), sbFile.ToString(), New UTF8Encoding(False))
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("WriteYearSnapshot 오류: " & ex.Message)
        End Try
    End Sub

    ' ───────────────── 자료복원 화면 보기 ─────────────────


    ''' <summary>
    ''' 화면(cells 줄)이 있는 저장본 파일 목록을 최신순으로 돌려준다.
    ''' 이 목록의 위치(pos, 0=최근)가 곧 사용자에게 보이는 저장본 번호다.
    ''' </summary>
    Private Function ListSnapFilesWithDisplay() As List(Of String)
        Dim result As New List(Of String)()
        Try
            For pn As Integer = 1 To 10
                Dim f As String = GetSnapPath(pn)
                If Not File.Exists(f) Then Continue For
                Try
                    Dim txt As String = File.ReadAllText(f, Encoding.UTF8)
                    ' Only files whose cells array has at least one string element are listed.
                    ' Snapshots with an empty cells array never appear.
                    If txt.Contains("""cells"":[""") Then result.Add(f)
                Catch
                End Try
            Next
            ' Newest first, so list position 0 is the latest snapshot. The popup and the arrow
            ' buttons depend on this order.
            result.Sort(Function(fileA, fileB) File.GetLastWriteTime(fileB).CompareTo(File.GetLastWriteTime(fileA)))  ' 최신이 앞
        Catch
        End Try
        Return result
    End Function

    ''' <summary>JSON 원문을 단순 스캔해 key 배열(cells/sisu)의 문자열 원소를 리스트로 뽑는다.</summary>
    Private Shared Function ScanJsonStringArray(json As String, key As String) As List(Of String)
        Dim out As New List(Of String)()
        Dim marker As String = """" & key & """:["
        Dim start As Integer = json.IndexOf(marker)
        If start < 0 Then Return out
        Dim i As Integer = start + marker.Length
        While i < json.Length
            ' Spaces and commas between elements are skipped. The scan stops at ] or at any
            ' element that is not a quoted string.
            While i < json.Length AndAlso (json(i) = " "c OrElse json(i) = ","c)
                i += 1
            End While
            If i >= json.Length OrElse json(i) = "]"c Then Exit While
            If json(i) <> """"c Then Exit While   ' "..." 가 아니면 종료
            i += 1
            Dim item As New StringBuilder()
            While i < json.Length
                Dim c As Char = json(i)
                If c = "\"c AndAlso i + 1 < json.Length Then
                    Select Case json(i + 1)
                        Case """"c : item.Append(""""c) : i += 2
                        Case "\"c : item.Append("\"c) : i += 2
                        Case "n"c : item.Append(vbLf) : i += 2
                        Case "t"c : item.Append(vbTab) : i += 2
                        Case "r"c : item.Append(vbCr) : i += 2
                        Case Else : item.Append("\"c).Append(json(i + 1)) : i += 2
                    End Select
                ElseIf c = """"c Then
                    i += 1 : Exit While
                Else
                    item.Append(c) : i += 1
                End If
            End While
            out.Add(item.ToString())
        End While
        Return out
    End Function

    ''' <summary>스냅샷 파일 텍스트에서 "cells" 배열만 긁어 CellShot 리스트로 돌려준다.</summary>
    Private Shared Function ParseSnapCells(snapText As String) As List(Of CellShot)
        Dim out As New List(Of CellShot)()
        For Each itm In ScanJsonStringArray(snapText, "cells")
            ' itm 구성: 행|열|배경|글자색|꼬리표|값
            Dim sp As String() = itm.Split(New Char() {"|"c}, 6)      ' 값에 | 가 들어 있어도 6개로만 나눈다
            If sp.Length < 6 Then Continue For
            Dim r As Integer, c As Integer
            If Not Integer.TryParse(sp(0), r) Then Continue For
            If Not Integer.TryParse(sp(1), c) Then Continue For
            Dim bc As Integer = 0, fc As Integer = 0
            ' A colour that fails to parse becomes 0, which PaintShots treats as no colour.
            Integer.TryParse(sp(2), bc)
            Integer.TryParse(sp(3), fc)
            out.Add(New CellShot With {.R = r, .C = c, .BC = bc, .FC = fc, .T = sp(4), .V = sp(5)})
        Next
        Return out
    End Function

    ''' <summary>스냅샷 파일 텍스트에서 "sisu" 딕셔너리를 돌려준다.(요약명|차이)</summary>
    Private Shared Function ParseSnapSisu(snapText As String) As Dictionary(Of String, Integer)
        Dim out As New Dictionary(Of String, Integer)()
        For Each itm In ScanJsonStringArray(snapText, "sisu")
            ' "요약명|차이" 문자열
            Dim sp = itm.Split(New Char() {"|"c}, 2)
            If sp.Length < 2 Then Continue For
            Dim v As Integer
            ' If a summary name repeats, the last value wins.
            If Integer.TryParse(sp(1), v) Then out(sp(0)) = v
        Next
        Return out
    End Function

    ''' <summary>스냅샷 파일 텍스트에서 "json" 객체 본문만 뽑는다.</summary>
    Private Shared Function ExtractSnapJson(snapText As String) As String
        Dim marker As String = """json"":{"
        Dim start As Integer = snapText.IndexOf(marker)
        If start < 0 Then Return ""
        ' The marker ends with {, so this index points at the opening brace.
        Dim objStart As Integer = start + marker.Length - 1   ' 열린 중괄호 위치
        Dim objEnd As Integer = FindMatchingBrace(snapText, objStart)
        If objEnd < 0 Then Return ""
        Return snapText.Substring(objStart, objEnd - objStart + 1)
    End Function

    ''' <summary>저장본 보기 모드 진입. startPos = 보여줄 저장본의 목록 위치(0=최근).</summary>
    Private Sub EnterRestoreView(Optional startPos As Integer = 0)
        Dim files = ListSnapFilesWithDisplay()
        ' With no snapshot that holds cells, this falls back to reloading the last stored state
        ' after asking the user.
        If files.Count = 0 Then
            ' 화면이 담긴 저장본 없음 → 예전 방식(다시 불러오기)으로 대신한다.
            LegacyRestore()
            Return
        End If
        ' The pre-view screen and dirty flag are captured only on first entry. Moving between
        ' snapshots therefore keeps the original screen for Cancel.
        If Not restoreViewActive Then
            preRestoreDisplay = CaptureDisplayShots()
            preRestoreDirty = isDirty
            restoreViewActive = True
            Try
                Spread.ActiveSheet.OperationMode = OperationMode.ReadOnly   ' 보기 모드 = ReadOnly
            Catch
            End Try
            restoreBannerPanel.Visible = True
        End If
        restoreSnapFiles = files
        ShowSnapAt(startPos)
    End Sub

    ''' <summary>화면이 담긴 저장본이 없을 때 — 예전 방식(DB에서 마지막 저장 상태 다시 불러오기).</summary>
    Private Sub LegacyRestore()
        Dim msg As String = "마지막 저장 상태로 복원합니다. 현재 변경사항은 사라집니다." & vbCrLf &
                            "계속하시겠습니까?"
        If EduMsg.Show(msg, "자료복원", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            LoadData(Nothing)
        End If
    End Sub

    ''' <summary>restoreSnapFiles 의 pos번째 저장본을 화면에 띄운다. pos = 저장본 번호 (0=가장 최근).</summary>
    Private Sub ShowSnapAt(pos As Integer)
        If restoreSnapFiles Is Nothing OrElse restoreSnapFiles.Count = 0 Then Return
        ' Out-of-range positions are clamped to the first or last entry.
        If pos < 0 Then pos = 0
        If pos > restoreSnapFiles.Count - 1 Then pos = restoreSnapFiles.Count - 1
        Dim txt As String = ""
        Try
            txt = File.ReadAllText(restoreSnapFiles(pos), Encoding.UTF8)
        Catch
        End Try
        Dim shots = ParseSnapCells(txt)
        ' For a snapshot with no cells, the position, stored text and screen stay unchanged.
        If shots.Count = 0 Then
            EduMsg.Show("이 저장본에는 당시 모습이 없습니다.", "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        restoreSnapPos = pos
        restoreCurrentSnapText = txt
        PaintShots(shots)

        ' 파일 수정시각을 기본으로, savedAt 이 있으면 그것으로 표시.
        Dim stamp As DateTime = File.GetLastWriteTime(restoreSnapFiles(pos))
        Dim savedAt As String = ExtractJsonString(txt, "savedAt")
        Dim dt As DateTime
        ' savedAt is used when present and parseable. Otherwise the file write time is shown.
        If savedAt <> "" AndAlso DateTime.TryParse(savedAt, dt) Then stamp = dt
        ' The position is shown one-based, for example "1/10" for the newest snapshot.
        lblRestoreBanner.Text = String.Format("{0:M/d HH:mm} 저장본 — 당시 모습 그대로 보는 중  ({1}/{2}, ◀ 이전 · ▶ 다음)",
                                              stamp, pos + 1, restoreSnapFiles.Count)
    End Sub

    ''' <summary>보기 모드 해제만(배너 숨김 + 활성 시트 OperationMode 복원 + 상태 초기화). 화면 값은 건드리지 않는다.</summary>
    Private Sub ExitRestoreViewCore()
        restoreViewActive = False
        Try
            restoreBannerPanel.Visible = False
        Catch
        End Try
        Try
            ' Editing is restored according to is비교과조회: read-only in that mode, normal otherwise.
            If Spread.Sheets.Count > 0 AndAlso Spread.ActiveSheet IsNot Nothing Then Spread.ActiveSheet.OperationMode = If(is비교과조회, OperationMode.ReadOnly, OperationMode.Normal)
        Catch
        End Try
        preRestoreDisplay = Nothing
        restoreSnapFiles = Nothing
        ' -1 means no snapshot is being viewed. The popup's IsCurrent and canGoRight checks rely
        ' on this.
        restoreSnapPos = -1
        restoreCurrentSnapText = ""
    End Sub

    ''' <summary>보기 모드에서 취소 — 진입 전 화면과 변경 여부를 되돌린다.</summary>
    Private Sub CancelRestoreView()
        If Not restoreViewActive Then Return
        ' Copy these before ExitRestoreViewCore, because it sets preRestoreDisplay to Nothing.
        Dim shots = preRestoreDisplay
        Dim prevDirty = preRestoreDirty
        ExitRestoreViewCore()
        If shots IsNot Nothing Then PaintShots(shots)
        ' isDirty is set back after painting, so the view session leaves the dirty state as it was
        ' before entry.
        isDirty = prevDirty
        Try
            UpdateHoursSummary(False)
        Catch
        End Try
    End Sub

    ''' <summary>시수 차이 딕셔너리 → "요약명 -4·요약명 +2" 문자열. 비면 "실수 0".</summary>
    Private Shared Function FormatSisuDiff(d As Dictionary(Of String, Integer)) As String
        If d Is Nothing OrElse d.Count = 0 Then Return "실수 0"
        Dim items As New List(Of String)()
        For Each kvp In d
            If kvp.Value = 0 Then Continue For
            ' 양수에는 + 부호를 붙인다
            items.Add(kvp.Key & " " & If(kvp.Value > 0, "+", "") & CStr(kvp.Value))
        Next
        ' This also covers a map where every difference is 0. For example, {국어:-4, 수학:2} becomes
        ' "국어 -4·수학 +2".
        Return If(items.Count = 0, "실수 0", String.Join("·", items))
    End Function

    ''' <summary>두 시수 차이 딕셔너리가 전부 같은지(없는 키는 0 취급).</summary>
    Private Shared Function SisuDiffEquals(a As Dictionary(Of String, Integer), b As Dictionary(Of String, Integer)) As Boolean
        ' Both maps must be non-null. A key present in only one of them is compared against 0.
        Dim keys As New HashSet(Of String)(a.Keys)
        keys.UnionWith(b.Keys)
        For Each k In keys
            Dim va = If(a.ContainsKey(k), a(k), 0)
            Dim vb = If(b.ContainsKey(k), b(k), 0)
            If va <> vb Then Return False
        Next
        Return True
    End Function


    ''' <summary>자료복원 버튼. 저장본 목록 팝업을 띄운다.</summary>
    Private Sub btn자료복원_Click(sender As Object, e As EventArgs) Handles btn자료복원.Click
        ShowRestorePopup120()
    End Sub

    ''' <summary>저장본 목록 팝업을 띄운다. 날짜별 머리줄 아래 시각 행을 두고, 선택하면 해당 저장본을 보기 모드로 띄운다.
    ''' 저장본이 없으면 바로 EnterRestoreView(0) 로 넘긴다.</summary>
    Private Sub ShowRestorePopup120()
        Try
            HideRestoreArrows()
            Dim files = ListSnapFilesWithDisplay()
            ' With no listable snapshots, EnterRestoreView(0) in turn falls back to LegacyRestore.
            If files.Count = 0 Then EnterRestoreView(0) : Return
            Dim frm As New RestorePopupForm()
            Dim entries As New List(Of RestorePopupForm.Entry)
            Dim prevGroup As String = ""
            For i As Integer = 0 To files.Count - 1
                ' 시각: savedAt(파일 내용) 우선, 없으면 파일 수정시각.
                Dim stamp As DateTime = File.GetLastWriteTime(files(i))
                Try
                    Dim ft = File.ReadAllText(files(i), Encoding.UTF8)
                    Dim sa = ExtractJsonString(ft, "savedAt")
                    Dim dt As DateTime
                    If DateTime.TryParse(sa, dt) Then stamp = dt
                Catch
                End Try
                ' 날짜가 바뀌면 날짜 머리줄, 각 행에는 시각만
                Dim gKey As String = stamp.ToString("MM-dd (ddd)")
                If gKey <> prevGroup Then
                    entries.Add(New RestorePopupForm.Entry With {.IsDateHeader = True, .Idx = -1, .TimeText = gKey})
                    prevGroup = gKey
                End If
                entries.Add(New RestorePopupForm.Entry With {.Idx = i, .TimeText = stamp.ToString("HH:mm"), .IsCurrent = (restoreViewActive AndAlso i = restoreSnapPos)})
            Next
            Dim subText As String = If(restoreViewActive, "보는 중 — 두 번 눌러 이동",
                                       "저장본 " & CStr(files.Count) & "개 — 두 번 눌러 보기")
            ' Going left is offered whenever more than one snapshot exists. Outside view mode it
            ' enters at the newest one.
            Dim canGoLeft As Boolean = (files.Count > 1)
            ' Going right is offered only while viewing and not already at the newest snapshot.
            Dim canGoRight As Boolean = (restoreViewActive AndAlso restoreSnapPos > 0)
            frm.Setup(entries, subText, Sub(k As Integer) EnterRestoreView(k), Sub() btn자료복원좌_Click(Nothing, EventArgs.Empty),
                      Sub() btn자료복원우_Click(Nothing, EventArgs.Empty), canGoLeft, canGoRight)
            ' 팝업위치: 자료복원 버튼 아래, 오른쪽 끝 맞춤, 화면 안쪽으로.
            Dim btn = btn자료복원
            Dim pt = btn.PointToScreen(New Point(btn.Width, btn.Height + 4))
            Dim wa = Screen.FromControl(btn).WorkingArea
            ' The popup's right edge aligns with the button's right edge, and the popup is kept
            ' inside the screen's working area. For example, with pt.X = 900 and a width of 300,
            ' Left becomes 600 unless that falls outside the working area.
            frm.Location = New Point(Math.Max(wa.Left, Math.Min(pt.X - frm.Width, wa.Right - frm.Width)),
                                     Math.Min(pt.Y, wa.Bottom - frm.Height))
            ' The popup is shown without blocking, so the form stays usable while it is open.
            frm.Show(Me)   ' 모달 아님
        Catch
        End Try
    End Sub

    ''' <summary>좌우 화살표 버튼 숨김.</summary>
    Private Sub HideRestoreArrows()
        Try
            btn자료복원좌.Visible = False
            btn자료복원우.Visible = False
        Catch
        End Try
    End Sub

    ' ========== "◀ 이전": 더 오래된 저장본으로 (보기 모드가 아니면 진입) ==========
    Private Sub btn자료복원좌_Click(sender As Object, e As EventArgs) Handles btn자료복원좌.Click
        ' Outside view mode, either arrow enters at the newest snapshot instead of stepping.
        If Not restoreViewActive Then EnterRestoreView(0) : Return       ' 보기 모드 아님 -> 가장 최근 저장본으로 진입
        If restoreSnapFiles Is Nothing Then Return
        If restoreSnapPos >= restoreSnapFiles.Count - 1 Then
            EduMsg.Show("더 이전 저장본이 없습니다.", "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ShowSnapAt(restoreSnapPos + 1)
        End If
    End Sub

    ' =========== "다음 ▶": 최근 저장본 쪽으로 ===========
    Private Sub btn자료복원우_Click(sender As Object, e As EventArgs) Handles btn자료복원우.Click
        If Not restoreViewActive Then EnterRestoreView(0) : Return       ' 보기 모드 아님 -> 가장 최근 저장본으로 진입
        If restoreSnapPos <= 0 Then
            EduMsg.Show("가장 최근 저장본입니다.", "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ShowSnapAt(restoreSnapPos - 1)
        End If
    End Sub

    ' ================= 취소 (보기 모드 → 진입 전 화면으로 복귀) =================
    Private Sub btn복원취소_Click(sender As Object, e As EventArgs) Handles btn복원취소.Click
        CancelRestoreView()
    End Sub

#End Region

End Class
End Namespace

Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class EduCurriculumEditForm
    Inherits EduXtraForm

    ' ═══════════════════════════════════════════════════
    ' 변수
    ' ═══════════════════════════════════════════════════

#Region "줄 재배치"

    ''' <summary>보호줄(고정·행사·비교과·전담)은 제자리에 두고, 그 밖의 줄 내용만 모아 insAt 자리에 빈 줄을 끼우거나 del 줄을 빼고 다시 채운다. 표 밖으로 밀려날 내용 줄 수를 돌려준다(미리보기면 바꾸지 않고 세기만).</summary>
    Private Function 줄재배치(ByVal s As SheetView, ByVal insAt As Dictionary(Of Integer, Integer), ByVal del As HashSet(Of Integer), ByVal 미리보기 As Boolean) As Integer
        Dim cols As Integer() = CurDataCols()
        Dim 시작 As Integer = s.RowCount
        If insAt IsNot Nothing Then
            For Each k As Integer In insAt.Keys
                시작 = Math.Min(시작, k)
            Next
        End If
        If del IsNot Nothing Then
            For Each k As Integer In del
                시작 = Math.Min(시작, k)
            Next
        End If
        If 시작 < 1 Then 시작 = 1
        If Not (시작 < s.RowCount) Then Return 0

        ' 보호줄이 아닌 자리(내용이 옮겨 다닐 수 있는 줄)
        Dim 자리 As New List(Of Integer)()
        For r As Integer = 시작 To s.RowCount - 1
            If Not IsShiftProtected(s, r) Then 자리.Add(r)
        Next

        ' 자리 순서대로 내용을 모으며 빈 줄을 끼우고 지울 줄은 뺀다
        Dim 내용 As New List(Of Dictionary(Of Integer, Object))()
        For Each r As Integer In 자리
            Dim n As Integer = 0
            If insAt IsNot Nothing AndAlso insAt.TryGetValue(r, n) Then
                For i As Integer = 1 To n
                    내용.Add(Nothing)
                Next
            End If
            If Not (del IsNot Nothing AndAlso del.Contains(r)) Then
                Dim row As New Dictionary(Of Integer, Object)()
                For Each c As Integer In cols
                    If c < s.ColumnCount Then
                        Try
                            row(c) = s.Cells(r, c).Value
                        Catch
                        End Try
                    End If
                Next
                내용.Add(row)
            End If
        Next

        ' 자리보다 넘치는 내용 중 실제로 글이 든 줄 수
        Dim 넘침 As Integer = 0
        For i As Integer = 자리.Count To 내용.Count - 1
            Dim row As Dictionary(Of Integer, Object) = 내용(i)
            If row Is Nothing Then Continue For
            For Each kv In row
                If kv.Value IsNot Nothing AndAlso kv.Value.ToString().Trim() <> "" Then
                    넘침 += 1
                    Exit For
                End If
            Next
        Next
        If 미리보기 Then Return 넘침

        ' 모은 내용을 자리 순서대로 다시 쓴다 — 남는 자리는 빈 줄
        For i As Integer = 0 To 자리.Count - 1
            Dim r As Integer = 자리(i)
            Dim row As Dictionary(Of Integer, Object) = If(i < 내용.Count, 내용(i), Nothing)
            For Each c As Integer In cols
                If c < s.ColumnCount Then
                    Try
                        Dim v As Object = Nothing
                        If row IsNot Nothing AndAlso row.ContainsKey(c) Then v = row(c)
                        s.Cells(r, c).Value = v
                    Catch
                    End Try
                End If
            Next
        Next
        Return 넘침
    End Function

#End Region

#Region "행 삽입"

    ''' <summary>
    ''' [행 삽입 (위)] = 고른 줄 '위'에 빈 줄을 둔다.
    ''' 고른 줄 덩어리마다 고른 줄 수만큼 빈 줄이 생긴다. 줄재배치로 일괄 처리한다.
    ''' </summary>
    Private Sub OnInsertRow(ByVal sender As Object, ByVal e As EventArgs) Handles btn입력.Click
        InsertRowCore(-1)  ' offset -1 = 위
    End Sub

    ''' <summary>[행 삽입 (아래)] = 고른 줄 '아래'에 빈 줄을 둔다.</summary>
    Private Sub InsertRowBelow()
        InsertRowCore(1)   ' offset +1 = 아래
    End Sub

    ''' <summary>행 삽입 공통 — 화면에서 고른 줄에 넣는다.</summary>
    Private Sub InsertRowCore(ByVal offset As Integer)
        InsertRowsAt(offset, 고른줄들())
    End Sub

    ''' <summary>행 삽입 — offset -1=위, +1=아래 (고정·행사·비교과·전담 줄에는 못 넣음)</summary>
    Private Sub InsertRowsAt(ByVal offset As Integer, ByVal rows As List(Of Integer))
        ' 종합 과목은 표시 전용 — 행 편집(삽입)을 막는다
        If currentSubject = "종" Then
            EduMsg.Show("종합에서는 행 편집이 불가합니다." & vbCrLf & "해당 과목 탭에서 편집하세요.", "창체종합", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If fpSpread.Sheets.Count = 0 Then Return
        Dim s As SheetView = fpSpread.ActiveSheet
        If rows Is Nothing OrElse rows.Count = 0 Then Exit Sub

        ' 고른 줄 덩어리마다 빈 줄을 끼울 자리(insAt)와 줄 수
        Dim insAt As New Dictionary(Of Integer, Integer)
        For Each 덩 In 줄덩어리(rows)
            Dim 첫줄 As Integer = 덩(0), 빈 As Integer = 덩(1)
            Dim at As Integer = -1
            If offset > 0 Then
                ' 아래: 덩어리 끝 다음 줄부터 보호줄이 아닌 첫 줄
                Dim j As Integer = 첫줄 + 빈
                While j <= s.RowCount - 1 AndAlso IsShiftProtected(s, j)
                    j = j + 1
                End While
                If Not (j > s.RowCount - 1) Then at = j
            Else
                ' 위: 덩어리 안에서 보호줄이 아닌 첫 줄
                For j As Integer = 첫줄 To 첫줄 + 빈 - 1
                    If Not IsShiftProtected(s, j) Then
                        at = j
                        Exit For
                    End If
                Next
            End If
            If at < 1 Then Continue For
            If insAt.ContainsKey(at) Then insAt(at) += 빈 Else insAt(at) = 빈
        Next
        If insAt.Count = 0 Then
            EduMsg.Show(If(offset > 0, "아래에 넣을 자리가 없습니다.", "고정·행사·비교과·전담 줄에는 넣을 수 없습니다."),
                        "행 삽입", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' 자리가 모자라면 맨 아래에 빈 줄을 붙이고 준비 — 내용이 사라지는 것을 막는다
        Dim 모자람 As Integer = 줄재배치(s, insAt, Nothing, True)
        If 모자람 > 0 Then
            Try
                s.RowCount = s.RowCount + (모자람 + 2)
            Catch
            End Try
            If 줄재배치(s, insAt, Nothing, True) > 0 Then
                EduMsg.Show("맨 아래에 빈 줄이 모자라 넣지 못했습니다." & vbCrLf & "내용이 표 밖으로 밀려 사라지는 것을 막았습니다.", "행 삽입", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        End If

        TakeSnapshot()  ' 변경 전 상태 저장 (Ctrl+Z 복원용)

        ' 재배치 — 고정·행사 줄·비교과·전담은 제자리 고정, 그 사이 수업 내용만 통째로 옮긴다
        줄재배치(s, insAt, Nothing, False)
        RenumberSeq(s)

        isDirty = True
        Dim 총n As Integer = 0
        For Each kv In insAt
            총n += kv.Value
        Next
        상태줄알림(총n & "줄 삽입 — 아래 내용이 한 칸씩 내려갔습니다 (고정·행사 줄은 그대로)")
    End Sub

    ''' <summary>행삽입·행삭제 결과를 상태줄 문구로 짧게 알린다. 3초 뒤 원래 문구로 돌려놓는다.</summary>
    Private Sub 상태줄알림(ByVal msg As String)
        Try
            If footerLabel Is Nothing Then Exit Sub
            If _알림원문 Is Nothing Then _알림원문 = footerLabel.Text
            footerLabel.Text = "  ✓ " & msg
            If _알림타이머 Is Nothing Then
                _알림타이머 = New Timer With {.Interval = 3000}
                AddHandler _알림타이머.Tick, AddressOf RestoreFooterText
            End If
            _알림타이머.Stop()
            _알림타이머.Start()
        Catch
        End Try
    End Sub

#End Region

#Region "행 삭제"

    ''' <summary>[행삭제] = '선택한 줄만' 지운다. 보호줄은 지우지 않고, 뒤에 수업 내용이 있으면 지운 자리로 당긴다.</summary>
    Private Sub OnDeleteRow(ByVal sender As Object, ByVal e As EventArgs) Handles btn삭제.Click
        DeleteRowsAt(고른줄들())
    End Sub

    ''' <summary>행삭제 — 고른 수업 줄만 지우고, 지운 자리에 아래 수업 줄을 올려 끝 쪽에 빈 줄로 남긴다. 고정·행사 줄·비교과·전담 줄은 지우지 않는다(지우면 내용이 사라짐). 줄재배치(보호줄 제자리 고정 + 나머지 내용 이동).</summary>
    Private Sub DeleteRowsAt(ByVal selRows As List(Of Integer))
        ' 종합 과목은 표시 전용 — 행 편집(삭제)을 막는다
        If currentSubject = "종" Then
            EduMsg.Show("종합에서는 행 편집이 불가합니다." & vbCrLf & "해당 과목 탭에서 편집하세요.", "창체종합", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        If fpSpread.Sheets.Count = 0 Then Return
        Dim s As SheetView = fpSpread.ActiveSheet
        If selRows Is Nothing OrElse selRows.Count = 0 Then Exit Sub

        ' 고정·행사·비교과·전담 줄은 지우지 않는다 — 지우면 내용이 사라지기 때문. 임자별로 센다.
        Dim shifts As New List(Of Integer)
        Dim 보호ByName As New Dictionary(Of String, Integer)
        Dim 보호수 As Integer = 0
        For Each r In selRows
            If IsShiftProtected(s, r) Then
                Dim nm As String = 보호이름(s, r)
                If nm = "" Then nm = "고정"
                If 보호ByName.ContainsKey(nm) Then 보호ByName(nm) += 1 Else 보호ByName(nm) = 1
                보호수 += 1
            Else
                shifts.Add(r)
            End If
        Next
        If shifts.Count = 0 Then
            EduMsg.Show("고른 줄이 모두 고정·행사·비교과·전담 줄이라 지울 수 없습니다." & vbCrLf & "비교과 수업은 담당 선생님(비교과행사), 전담 수업은 전담 선생님이 고칩니다.", "행삭제", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        shifts.Sort()
        _blockRowLastMsg = ""   ' 묻지 않으면 빈 값
        Dim 묻지않았음 As Boolean = (shifts.Count = 1 AndAlso 보호수 = 0)  ' 수업 1줄만은 확인창 생략
        If Not 묻지않았음 Then
            Dim shown As New List(Of String)
            For i As Integer = 0 To Math.Min(shifts.Count, 12) - 1
                shown.Add(줄표시(s, shifts(i)))
            Next
            Dim 줄목록 As String = String.Join("·", shown) & If(shifts.Count > 12, "…", "") & "줄"
            Dim msg As String = shifts.Count & "줄을 지웁니다. (" & 줄목록 & ")"
            If 보호수 > 0 Then
                Dim 임자들 As New List(Of String)
                For Each kv In 보호ByName
                    임자들.Add(kv.Key)
                Next
                Dim 임자목록 As String = String.Join("·", 임자들)
                msg = msg & vbCrLf & "그중 " & 보호수 & "줄은 " & 임자목록 & 조사이가(임자목록) & " 잡고 있어 남깁니다."
            End If
            msg &= vbCrLf & vbCrLf & "계속할까요?"
            _blockRowLastMsg = msg
            If Not (_blockRowSilent OrElse EduMsg.Show(msg, "행삭제", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then Exit Sub
        End If

        TakeSnapshot()  ' 변경 전 상태 저장 (Ctrl+Z 복원용)

        ' 재배치 — 수업 줄만 지우고 아래 수업 내용을 당겨 채움, 끝 쪽 자리는 빈 줄. 고정·행사는 제자리 고정.
        줄재배치(s, Nothing, New HashSet(Of Integer)(shifts), False)
        RenumberSeq(s)

        isDirty = True
        상태줄알림(shifts.Count & "줄 지움 — 아래 내용이 위로 올라왔습니다" & If(보호수 > 0, " (임자 있는 " & 보호수 & "줄은 남김)", ""))
    End Sub

#End Region

#Region "행삽입·행삭제 자동 검증 (결과는 blockrow.log에)"

    ''' <summary>행삽입·행삭제 자동검증. 국(교과형)·자(창체형) 두 갈래에서 붙은 3줄·떨어진 3줄·임자 섞인 블록의 넣기·삭제, 화면선택/문구, 저장·왕복(시험 DB일 때만)을 점검한다. 결과는 앱 폴더 blockrow.log</summary>
    Private Sub Run블록행검증()
        Dim sb As New System.Text.StringBuilder()
        sb.AppendLine("═══ 블록 행삽입·행삭제 자동 검증 (" & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & ") ═══")
        sb.AppendLine("학년=" & thak & " 학기=" & hakki & " 시험DB격리=" & If(Environment.GetEnvironmentVariable("EASYEDU_TESTRUN") = "1", "ON", "OFF(실DB!)"))
        _blockRowSilent = True            ' 확인창이 검증을 막지 않게
        Try
            ' 국 = 교과형, 자 = 창체형으로 두 갈래를 모두 검증한다
            For Each gcode As String() In New String()() {New String() {"국", "교과형"}, New String() {"자", "창체형"}}
                Try
                    If allTabButtons.ContainsKey(gcode(0)) Then
                        Dim btn = allTabButtons(gcode(0))
                        btn.Visible = True
                        OnSubjectTabClick(btn, EventArgs.Empty)   ' 과목 전환(DB에서 불러옴)
                        Application.DoEvents()
                        검증한갈래(sb, gcode(0), gcode(1))
                    Else
                        sb.AppendLine(vbCrLf & "[" & gcode(1) & "] " & gcode(0) & " 탭이 없어 건너뜀")
                    End If
                Catch ex As Exception
                    sb.AppendLine(vbCrLf & "[" & gcode(1) & "] 예외: " & ex.ToString())
                End Try
            Next
        Catch ex As Exception
            sb.AppendLine("예외: " & ex.ToString())
        Finally
            _blockRowSilent = False
        End Try
        Try
            IO.File.WriteAllText(IO.Path.Combine(Application.StartupPath, "blockrow.log"), sb.ToString(), New System.Text.UTF8Encoding(True))
        Catch
        End Try
        Try
            If Environment.GetEnvironmentVariable("EASYEDU_BLOCKROW_EXIT") = "1" Then MyBase.Close()
        Catch
        End Try
    End Sub

    ''' <summary>검증용 — 선택 범위를 여러 줄(덩어리별)로 잡아 화면에서 고른 것을 재현한다.</summary>
    Private Sub 검증고르기(ByVal s As SheetView, ByVal rows As List(Of Integer))
        Try
            If rows.Count > 0 Then s.SetActiveCell(rows(0), 0)
            s.ClearSelection()
            For Each 덩 As Integer() In 줄덩어리(rows)
                s.AddSelection(덩(0), 0, 덩(1), s.ColumnCount)
            Next
        Catch
        End Try
    End Sub

    ''' <summary>검증용 — 내용이 든 줄을 순서대로 모은 목록. 갈래: "" =전부, "보호" =고정·행사 등 임자가 있는 줄(줄 번호 붙임), "자유" =보호 아닌 줄.</summary>
    Private Function 내용목록(ByVal s As SheetView, ByVal 갈래 As String) As List(Of String)
        Dim r As New List(Of String)()
        For i As Integer = 1 To s.RowCount - 1
            Dim bo As Boolean = IsShiftProtected(s, i)
            If 갈래 = "자유" AndAlso bo Then Continue For
            If 갈래 = "보호" AndAlso Not bo Then Continue For
            Dim key As String = 내용한줄(s, i)
            If key = "" Then Continue For
            r.Add(If(갈래 = "보호", i & "»" & key, key))
        Next
        Return r
    End Function

    ''' <summary>검증용 — 한 줄의 핵심 내용 칸 네 개를 앞뒤 공백을 정리해 이어 붙인다. 모두 비면 빈 문자열.</summary>
    Private Function 내용한줄(ByVal s As SheetView, ByVal r As Integer) As String
        Dim 창 As Boolean = Is창체양식()
        Dim a As String = SafeGet(s, r, If(창, 1, 22)).Trim()
        Dim b As String = SafeGet(s, r, If(창, -1, 24)).Trim()
        Dim c As String = SafeGet(s, r, If(창, 3, 31)).Trim()
        Dim d As String = SafeGet(s, r, If(창, 4, 27)).Trim()
        If a = "" AndAlso b = "" AndAlso c = "" AndAlso d = "" Then Return ""
        Return a & "|" & b & "|" & c & "|" & d
    End Function

    Private Sub 검증한갈래(ByVal sb As System.Text.StringBuilder, ByVal code As String, ByVal 갈래 As String)

        Dim s As SheetView = fpSpread.ActiveSheet
        sb.AppendLine()
        sb.AppendLine("──────── [" & 갈래 & "] 과목=" & code & " (창체양식=" & Is창체양식() & ") 줄수=" & s.RowCount & " ────────")

        Dim 바탕 As List(Of String) = 내용목록(s, "")
        Dim 자유 As List(Of String) = 내용목록(s, "자유")
        Dim 보호 As List(Of String) = 내용목록(s, "보호")
        sb.AppendLine("바탕 차시 " & 바탕.Count & "개 (임자 없는 줄 " & 자유.Count & " · 임자 있는 줄 " & 보호.Count & ")")
        If 자유.Count < 10 Then
            sb.AppendLine("⚠임자 없는 내용 줄이 10줄보다 적어 시험을 건너뜁니다(=" & 자유.Count & ").")
            Return
        End If

        ' ── 임자 없는 내용 줄, 순서대로 ──
        Dim free As New List(Of Integer)()
        For i As Integer = 1 To s.RowCount - 1
            If Not IsShiftProtected(s, i) AndAlso 내용한줄(s, i) <> "" Then free.Add(i)
        Next

        ' ── 붙은 3줄 블록 — 임자 없는 줄이 연속으로 3줄 있는 첫 자리 ──
        Dim 블럭A As New List(Of Integer)()
        For i As Integer = 0 To free.Count - 3
            If free(i + 1) = free(i) + 1 AndAlso free(i + 2) = free(i) + 2 Then
                블럭A.AddRange(New Integer() {free(i), free(i) + 1, free(i) + 2})
                Exit For
            End If
        Next
        If 블럭A.Count = 0 Then
            sb.AppendLine("⚠붙은 3줄이 없어 ①②③을 건너뜁니다.")
        Else
            ' ①②③ — 붙은 3줄을 [위] 넣기 → [아래] 넣기 → 삭제
            검증한판(sb, "①붙은 3줄 [위] 삽입", 블럭A, Sub() InsertRowsAt(-1, 블럭A), False)
            검증한판(sb, "②붙은 3줄 [아래] 삽입", 블럭A, Sub() InsertRowsAt(1, 블럭A), False)
            검증한판(sb, "③붙은 3줄 삭제", 블럭A, Sub() DeleteRowsAt(블럭A), True)
        End If

        ' ── 떨어진 3줄 — 임자 없는 줄을 건너뛰어 골라 [위] 넣기·삭제 ──
        Dim 블럭B As New List(Of Integer) From {free(1), free(4), free(7)}
        검증한판(sb, "④떨어진 3줄 [위] 삽입", 블럭B, Sub() InsertRowsAt(-1, 블럭B), False)
        검증한판(sb, "⑤떨어진 3줄 삭제", 블럭B, Sub() DeleteRowsAt(블럭B), True)

        ' ── 임자 있는 줄과 임자 없는 줄이 섞인 블록 — 지워도 임자 있는 줄은 남아야 ──
        Try
            Dim ownedIdx As Integer = -1
            For i As Integer = 2 To s.RowCount - 2
                If IsShiftProtected(s, i) AndAlso Not IsShiftProtected(s, i - 1) AndAlso Not IsShiftProtected(s, i + 1) AndAlso 내용한줄(s, i) <> "" Then
                    ownedIdx = i : Exit For
                End If
            Next
            If ownedIdx < 0 Then
                sb.AppendLine("⑥임자 있는 줄 섞기 — 그런 줄이 없어 건너뜀")
            Else
                Dim who As String = 보호이름(s, ownedIdx)
                Dim 혼합 As New List(Of Integer) From {ownedIdx - 1, ownedIdx, ownedIdx + 1}
                검증한판(sb, "⑥임자(" & who & ") 섞인 블록 삭제", 혼합, Sub() DeleteRowsAt(혼합), True)
                sb.AppendLine("   알림 문구: " & _blockRowLastMsg.Replace(vbCrLf, " / "))
            End If
        Catch ex As Exception
            sb.AppendLine("⑥예외: " & ex.Message)
        End Try

        ' ── 화면선택 읽기 — 고른 줄을 셀에 잡아 재현 → 읽은 것이 고른 것과 같은지 + 메뉴 문구 점검 ──
        Try
            검증고르기(s, 블럭B)
            Dim 읽음 As List(Of Integer) = 고른줄들()
            sb.AppendLine("⑦화면 선택 읽기: 고른 줄 " & String.Join("·", 블럭B) & " → 읽은 줄 " & String.Join("·", 읽음) & "  " & If(String.Join("·", 읽음) = String.Join("·", 블럭B), "합격", "🔴불합격(FpSpread 다중선택)"))
            Dim solo As List(Of Integer) = New List(Of Integer) From {블럭B(0)}
            sb.AppendLine("   메뉴 글자: [행 삽입 (위)" & 줄수꼬리(읽음) & "] [행삭제" & 줄수꼬리(읽음) & "] · 1줄일 때 [행삭제" & 줄수꼬리(solo) & "]  " & If(줄수꼬리(읽음) = " 3줄" AndAlso 줄수꼬리(solo) = "", "합격", "🔴불합격"))
        Catch ex As Exception
            sb.AppendLine("⑦예외: " & ex.Message)
        End Try

        ' ── 저장 → 불러오기 왕복(시험 DB 격리일 때만) — 삭제 후 다시 열어도 같은지, 취소(Ctrl+Z) 후 저장해도 원래와 같은지 ──
        Try
            If Not EasyEduDb.TestRunMode Then
                sb.AppendLine("⑧저장·불러오기 왕복 — 시험 DB 격리가 아니어서 건너뜀(실 DB 보호)")
            Else
                Dim semNow As String = If(hakki.Contains("1"), "1학기", "2학기")
                Dim org As List(Of String) = 내용목록(s, "")     ' 바탕(원래) 차시 — 삭제 전 상태
                ' 행삭제 후 저장 → 다시 열기 = 화면과 같아야
                SaveSubjectToDb2(semNow)
                DeleteRowsAt(블럭B)
                Dim del As List(Of String) = 내용목록(s, "")
                SaveSubjectToDb2(semNow)
                isLoading = True : LoadSubjectData(currentSubject) : isLoading = False
                Dim afterReopen As SheetView = fpSpread.ActiveSheet
                Dim br As List(Of String) = 내용목록(afterReopen, "")
                sb.AppendLine("⑧저장·불러오기 왕복: 삭제 후 " & del.Count & "개 → 저장·다시 열기 " & br.Count & "개  " & If(목록같음(del, br), "합격", "🔴어긋남 — " & 첫차이(del, br)))
                ' 취소(Ctrl+Z)로 되돌린 뒤 저장 → 다시 열기 = 원래와 같아야
                OnUndoLeft(Nothing, EventArgs.Empty)
                SaveSubjectToDb2(semNow)
                isLoading = True : LoadSubjectData(currentSubject) : isLoading = False
                Dim afterUndo As List(Of String) = 내용목록(fpSpread.ActiveSheet, "전부")
                sb.AppendLine("   되돌린 뒤 다시 열기: " & afterUndo.Count & "개, 바탕 " & org.Count & "개와 " & If(목록같음(org, afterUndo), "일치(합격)", "🔴어긋남 — " & 첫차이(org, afterUndo)))
            End If
        Catch ex As Exception
            sb.AppendLine("⑧예외: " & ex.Message)
        End Try
    End Sub
#End Region
End Class
End Namespace

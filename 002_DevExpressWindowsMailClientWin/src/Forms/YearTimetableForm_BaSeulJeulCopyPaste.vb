Imports System.Drawing
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm


    ' ======================================================================
    '  바슬즐 칸 편집마무리 + 복사하기/잘라내기/붙여넣기/지우기
    ' ======================================================================

    '  칸 클립보드 (복사/잘라내기 ↔ 붙여넣기). 과목 글자 하나. 시스템 클립보드에도
    '  같이 담아 둔다 — 다른 표로 옮길 때.
    '  통을 바슬즐로 다시 깐 횟수.


    ' ══════════════════════════════════════════════════════════════════════
    '  수동 표시 칸의 색·굵기 되돌리기
    '  수동 표시 Tag("jtime"/"ttime")가 붙은 칸이면 Tag를 걷어내고
    '  글자색·글꼴을 원래대로 직접 되돌린다.
    ' ══════════════════════════════════════════════════════════════════════

    Private Sub 수동표시해제(s As SheetView, r As Integer, c As Integer)
        Try
            Dim tg As String = If(s.Cells(r, c).Tag, "").ToString()
            If tg = "jtime" OrElse tg = "ttime" Then
                s.Cells(r, c).Tag = Nothing
                ' 스타일을 이미 칠한 칸일 수 있다 — 색·굵기 직접 복원
                s.Cells(r, c).ForeColor = Color.Black
                s.Cells(r, c).Font = New Font("맑은 고딕", 10.0F, FontStyle.Regular)
            End If
        Catch
        End Try
    End Sub

    ' ══════════════════════════════════════════════════════════════════════
    '  칸 편집마무리
    '  과목을 직접 칸에 적어 두는 모든 경로(칸끌어놓기·복사·잘라내기·붙여넣기·지우기)
    '  - 저장 방패(isDirty)
    '  - 바슬즐 칸배경색(흰색/통합색)
    '  - 바슬즐↔통 되살림 (손댄 칸에 통건드림이면)
    '  - 시수 요약 갱신
    '  - 포커스R>=0이면 포커스칸 시수창 짚기
    ' ══════════════════════════════════════════════════════════════════════
    Private Sub 칸편집마무리(s As SheetView, 손댄 As List(Of Point), 통건드림 As Boolean,
                        포커스R As Integer, 포커스C As Integer)
        isDirty = True
        ApplyCellStyles()        ' 손댄 칸에 수동 표시 Tag 없으면 원래 색·굵기로 되돌림
        ' 바슬즐 칸배경색 — 손댄 칸 중 Tag가 없는 칸
        Try
            Dim bamslLane As Boolean = (thak <= 2 AndAlso Not AppSettings.gBaSeulJeulSplit)
            For Each p In 손댄
                If p.Y < 0 OrElse p.X < 0 Then Continue For
                Dim tg As String = ""
                Try : tg = If(s.Cells(p.Y, p.X).Tag, "").ToString() : Catch : End Try
                If tg <> "" Then Continue For
                Dim txt As String = SafeGetText(s, p.Y, p.X).Trim()
                Dim isBamSlJeul As Boolean = bamslLane AndAlso
                    (txt = "통" OrElse txt = "바" OrElse txt = "슬" OrElse txt = "즐")
                s.Cells(p.Y, p.X).BackColor = If(isBamSlJeul, AppSettings.ClrTonghapBg, Color.White)
            Next
        Catch
        End Try
        ' 바슬즐↔통 되살림 — 손댄 칸 중 이미 통·바·슬·즐이면 되살림으로 이어진다
        If thak <= 2 AndAlso Not 통건드림 Then
            For Each p In 손댄
                If p.Y < 0 OrElse p.X < 0 Then Continue For
                If IsTongVal(SafeGetText(s, p.Y, p.X)) Then 통건드림 = True : Exit For
            Next
        End If
        If thak <= 2 AndAlso 통건드림 Then
            _통다시깔림 += 1
            Try
                ConvertTongToBarSeulJeul()
            Catch
            End Try
        End If
        ' 시수 요약 갱신
        UpdateHoursSummary(False)
        ' 포커스칸이 있으면 그 칸을 활성으로
        If 포커스R >= 0 Then
            Try : s.SetActiveCell(포커스R, 포커스C) : Catch : End Try
        End If
        '  고른칸 풀기 — 복사/잘라내기/붙여넣기/지우기 끝.
        고른칸풀기(False)
        Try
            If 포커스R >= 0 Then
                시수창과목짚기(SafeGetText(s, 포커스R, 포커스C).Trim(), 줄학기(포커스R))
            ElseIf 손댄.Count > 0 Then
                시수창과목짚기(SafeGetText(s, 손댄(0).Y, 손댄(0).X).Trim(), 줄학기(손댄(0).Y))
            End If
        Catch
        End Try
        Spread.Refresh()
        KickDualLive()
        Try : RenderMultiView() : Catch : End Try
    End Sub

    ' ══════════════════════════════════════════════════════════════════════
    '  복붙 결과 알림 — 실패만 토스트로 띄운다. 성공은 푸터 한 줄 + 로그로 조용히.
    ' ══════════════════════════════════════════════════════════════════════
    Private Sub 복붙알림(msg As String, 성공 As Boolean)
        Try : footerLabel.Text = "  " & msg & "  |  " & DateTime.Now.ToString("HH:mm:ss") : Catch : End Try
        If Not 성공 Then
            Try : Win.Utils.EduToast.Show(Me, msg, 1500) : Catch : End Try
        End If
        복붙로그(If(성공, "OK   ", "SKIP ") & msg)
    End Sub

    ' ── 고른칸 진단 — 선택 상태를 복붙 진단 로그에 남기는 별도 핸들러. ──
    Private Sub fp1_SelectionChanged진단(sender As Object, e As SelectionChangedEventArgs) Handles Spread.SelectionChanged
        If Environment.GetEnvironmentVariable("EASYEDU_COPYPASTE") <> "1" Then Return
        Try
            Dim s = Spread.ActiveSheet : If s Is Nothing Then Return
            Dim sels = s.GetSelections()
            Dim cells As Integer = 0
            Dim items As New List(Of String)
            If sels IsNot Nothing Then
                For Each sel In sels
                    cells += Math.Max(1, sel.RowCount) * Math.Max(1, sel.ColumnCount)
                    items.Add($"({sel.Row},{sel.Column})+{sel.RowCount}x{sel.ColumnCount}")
                Next
            End If
            복붙로그($"고른칸 덩이={If(sels Is Nothing, 0, sels.Length)} 칸수={cells} 활성=({s.ActiveRowIndex},{s.ActiveColumnIndex}) 모디파이어={ModifierKeys} [{String.Join(" ", items)}]")
        Catch
        End Try
    End Sub


    '  선택이 바뀌거나 칸을 떠날 때 시수창이 포커스칸 과목을 따라가게 한다.
    Private Sub fp1_시수창따라짚기(sender As Object, e As SelectionChangedEventArgs) Handles Spread.SelectionChanged
        시수창짚기갱신()
    End Sub
    Private Sub fp1_시수창따라짚기2(sender As Object, e As LeaveCellEventArgs) Handles Spread.LeaveCell
        시수창짚기갱신()
    End Sub

    ' ── 복붙 진단 로그 — 환경변수 EASYEDU_COPYPASTE=1 일 때 exe 폴더의
    '    copypaste.log에 기록. ──
    Private Sub 복붙로그(line As String)
        If Environment.GetEnvironmentVariable("EASYEDU_COPYPASTE") <> "1" Then Return
        Try
            System.IO.File.AppendAllText(System.IO.Path.Combine(Application.StartupPath, "copypaste.log"),
                DateTime.Now.ToString("HH:mm:ss.fff") & "  " & line & vbCrLf, System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub


    ' ── 칸끌어놓기 — 다른 칸으로 드롭: 교환 (복사=True면 도착칸에 복사) ──
    '   성공했으면 "" , 실패했으면 사유 문자열.
    '   가드는 붙여넣기 경로와 같다 — 표 범위·임자·울타리·학년에서 쓸 수 있는 과목.
    Private Function 칸끌어놓기(srcR As Integer, srcC As Integer,
                                 dstR As Integer, dstC As Integer, 복사 As Boolean) As String
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return ""
        Dim s As SheetView = Spread.ActiveSheet
        If srcR < 0 OrElse srcC < 0 Then Return ""        ' 원래 칸을 정하지 못했으면 무시
        If dstR = srcR AndAlso dstC = srcC Then Return ""       ' 제자리는 무시
        If dstR < 2 OrElse dstC < 8 OrElse dstC > 67 Then Return ""  ' 표 안의 차시칸만
        Dim ownerStr = 임자까닭(s, dstR, dstC)
        If ownerStr <> "" Then Return "여기는 " & ownerStr & " 칸이라 " & If(복사, "복사하지", "옮기지") & " 않았습니다"
        Dim wallStr = 울타리까닭(dstC)
        If wallStr <> "" Then Return wallStr & " — 그 너머로는 넣을 수 없습니다"
        Dim sS As String = SafeGetText(s, srcR, srcC).Trim()     ' 원래 칸 과목
        Dim dT As String = SafeGetText(s, dstR, dstC).Trim()     ' 도착칸 옛 내용
        If Not 과목글자쓸수있나(sS) Then Return "'" & sS & "'은(는) " & thak & "학년에서 쓸 수 없는 과목이라 두지 않았습니다"
        If Not 복사 AndAlso Not 과목글자쓸수있나(dT) Then Return "'" & dT & "'은(는) " & thak & "학년에서 쓸 수 없는 과목이라 바꾸지 않았습니다"
        Dim 통건드림 As Boolean = IsTongVal(sS) OrElse IsTongVal(dT)
        ' Undo — 복사는 칸이 하나, 교환은 두 칸.
        Dim M As List(Of Point) = New List(Of Point)
        Dim 체 = 수담기(s,
            If(복사, {New Point(dstC, dstR)}, {New Point(srcC, srcR), New Point(dstC, dstR)}),
            If(복사, "끌기 복사", "끌기 교환"))
        If 복사 Then
            수동표시해제(s, dstR, dstC)
            s.Cells(dstR, dstC).Value = sS              ' 도착칸에 과목 복사 (원 칸은 그대로)
            s.Cells(dstR, dstC).Tag = Nothing
            M.Add(New Point(dstC, dstR))
        Else
            Dim sd = s.Cells(srcR, srcC).Tag            ' 과목끼리 맞바꿈 (교환)
            s.Cells(srcR, srcC).Value = dT
            s.Cells(srcR, srcC).Tag = s.Cells(dstR, dstC).Tag
            s.Cells(dstR, dstC).Value = sS
            s.Cells(dstR, dstC).Tag = sd
            M.Add(New Point(srcC, srcR))
            M.Add(New Point(dstC, dstR))
        End If
        수기록(체)
        칸편집마무리(s, M, 통건드림, dstR, dstC)
        복붙로그((If(복사, "끌기복사", "끌기교환")) & $" ({srcR},{srcC})'{sS}' → ({dstR},{dstC})'{dT}'")
        If 복사 Then 복붙알림("복사 : " & sS, True)      ' 복사만 푸터에 알림
        Return ""
    End Function


    ' ── 칸잘라내기 — 단일 선택 칸을 클립보드에 담고 비움 ──
    '   성공했으면 "" , 실패했으면 사유 문자열.
    Private Function 칸잘라내기(r As Integer, c As Integer) As String
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return "표가 없습니다"
        Dim s = Spread.ActiveSheet
        Dim ownerStr = 임자까닭(s, r, c)
        If ownerStr <> "" Then Return "여기는 " & ownerStr & " 칸이라 잘라내지 않았습니다"
        Dim vStr As String = SafeGetText(s, r, c).Trim()
        If vStr = "" Then Return "빈 칸이라 잘라낼 것이 없습니다"
        _칸클립값 = vStr
        _칸클립잘라내기 = True
        _칸클립행 = r : _칸클립열 = c
        _칸클립목록.Clear()                                     ' 한 칸 모드 → 여러칸 목록 해제
        Try : Clipboard.SetText(vStr) : Catch : End Try      ' 시스템에도 — 다른 표로 옮길 때
        ' Undo — 원본을 기억한다
        Dim 체 = 수담기(s, {New Point(c, r)}, "잘라내기")
        ' 그 자리에서 곧바로 비운다
        수동표시해제(s, r, c)
        s.Cells(r, c).Value = ""
        s.Cells(r, c).Tag = Nothing
        수기록(체)
        Dim L As New List(Of Point)
        L.Add(New Point(c, r))
        칸편집마무리(s, L, IsTongVal(vStr), r, c)
        복붙로그($"잘라내기 ({r},{c})'{vStr}' — 그 자리에서 곧바로 비움")
        복붙알림("잘라내기 : " & vStr & " — Ctrl+V로 붙입니다 (그 자리에 붙이면 되돌아옵니다)", True)
        Return ""
    End Function

    ' ── 칸붙여넣기 — 클립보드 칸을 선택한 칸에 붙여 넣음 (가드는 칸끌어놓기와 같다) ──
    Private Function 칸붙여넣기(r As Integer, c As Integer) As String
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return "표가 없습니다"
        Dim s = Spread.ActiveSheet
        If _칸클립값 = "" Then Return "복사해 둔 과목이 없습니다 (칸을 고르고 Ctrl+C)"
        Dim ownerStr = 임자까닭(s, r, c)
        If ownerStr <> "" Then Return "여기는 " & ownerStr & " 칸이라 붙이지 않았습니다"
        Dim wallStr = 울타리까닭(c)
        If wallStr <> "" Then Return wallStr & " — 그 너머로는 넣을 수 없습니다"
        If Not 과목글자쓸수있나(_칸클립값) Then Return "'" & _칸클립값 & "'은(는) " & thak & "학년에서 쓸 수 없는 과목이라 붙이지 않았습니다"
        Dim 통건드림 As Boolean = IsTongVal(_칸클립값) OrElse IsTongVal(SafeGetText(s, r, c).Trim())      ' 붙임 칸에 무엇이 있었든
        Dim M As New List(Of Point)
        M.Add(New Point(c, r))
        ' 엔진 붙여넣기는 쓰지 않고 값을 직접 대입한다.
        ' Undo — 붙일 자리
        Dim 체 = 수담기(s, {New Point(c, r)}, "붙여넣기")
        수동표시해제(s, r, c)
        s.Cells(r, c).Value = _칸클립값
        s.Cells(r, c).Tag = Nothing
        수기록(체)
        _칸클립잘라내기 = False
        칸편집마무리(s, M, 통건드림, r, c)
        복붙알림("붙여넣기 : " & _칸클립값, True)
        Return ""
    End Function

    ' ── 칸지우기 — 선택 칸 비움 ──
    '   성공했으면 "" , 실패했으면 사유 문자열.
    Private Function 칸지우기(r As Integer, c As Integer) As String
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return "표가 없습니다"
        Dim s = Spread.ActiveSheet
        Dim ownerStr = 임자까닭(s, r, c)
        If ownerStr <> "" Then Return "여기는 " & ownerStr & " 칸이라 지우지 않았습니다"
        Dim before As String = SafeGetText(s, r, c).Trim()
        If before = "" Then
            복붙로그($"지움 건너뜀(빈 칸) ({r},{c})")          ' 빈 칸 — 건드릴 것이 없다
            Return ""
        End If
        ' Undo — 지우기는 채워진 칸이 하나
        Dim 체 = 수담기(s, {New Point(c, r)}, "지움")
        수동표시해제(s, r, c)
        s.Cells(r, c).Value = ""
        s.Cells(r, c).Tag = Nothing
        수기록(체)
        Dim L As New List(Of Point)
        L.Add(New Point(c, r))
        칸편집마무리(s, L, IsTongVal(before), r, c)
        ' 비워진 과목을 푸터에 알린다
        복붙알림("지움 : " & before, True)
        복붙로그($"지움 ({r},{c})'{before}'")
        Return ""
    End Function

    ' ── 고른칸 가드 — 단일칸 복붙/지우기의 공통 선행조건 ──
    '   활성칸이 표 안의 차시칸이면 True, r/c에 행·열을 채운다. 아니면 False.
    Private Function 고른칸(ByRef r As Integer, ByRef c As Integer) As Boolean
        r = -1 : c = -1
        Try
            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return False
            Dim s = Spread.ActiveSheet
            r = s.ActiveRowIndex : c = s.ActiveColumnIndex
            If r < 2 OrElse c < 8 OrElse c > 67 Then Return False
            Return True
        Catch
        End Try
        Return False
    End Function

    ' ── 칸복사하기/칸잘라내기 핸들러 ──
    Private Sub 칸복사하기(잘라내기 As Boolean)
        Dim r As Integer, c As Integer
        If Not 고른칸(r, c) Then 복붙알림("", False) : Return
        '  고른칸이 둘 이상이면 덩이를 담는다.
        If _고른칸들.Count > 1 Then 여러칸담기(잘라내기) : Return
        If 잘라내기 Then
            Dim m = 칸잘라내기(r, c)
            If m <> "" Then 복붙알림(m, False)
        Else
            Dim s = Spread.ActiveSheet, vStr As String = SafeGetText(s, r, c).Trim()
            If vStr = "" Then 복붙알림("", False) : Return
            _칸클립값 = vStr : _칸클립잘라내기 = False : _칸클립행 = r : _칸클립열 = c
            _칸클립목록.Clear()
            Try : Clipboard.SetText(vStr) : Catch : End Try
            복붙알림("복사 : " & vStr & " — Ctrl+V로 붙입니다", True)
        End If
    End Sub

    ' ── 여러칸담기 — 고른칸이 둘 이상인 덩이 경로 ──
    '  고른칸들의 좌상단을 기준칸으로, 모든 칸을 기준칸에 대한 (행,열) 간격과
    '  과목으로 클립보드 목록에 담는다. 잘라내기면 임자칸을 뺀 칸을 비운다.
    Private Sub 여러칸담기(잘라내기 As Boolean)
        Dim s = Spread.ActiveSheet
        Dim n As Integer = _고른칸들.Count
        Dim r0 As Integer = Integer.MaxValue, c0 As Integer = Integer.MaxValue
        For Each p In _고른칸들
            r0 = Math.Min(r0, p.Y) : c0 = Math.Min(c0, p.X)
        Next
        _칸클립목록.Clear()
        Dim 담음 As Integer = 0, 임자칸건너뜀 As Integer = 0, 비움 As Integer = 0
        Dim M As New List(Of Point) ' 비운 칸들 — 편집마무리에
        Dim 통건드림 As Boolean = False
        Dim 담긴칸 As New List(Of String)   ' 시스템 클립보드용 — 빈 칸은 제외
        ' Undo — 잘라내기는 고른칸 덩이로
        Dim 체 As 되살리기수 = Nothing
        If 잘라내기 Then 체 = 수담기(s, _고른칸들, $"잘라내기 {n}칸")
        For Each p In _고른칸들
            Dim vStr As String = SafeGetText(s, p.Y, p.X).Trim()
            _칸클립목록.Add(Tuple.Create(p.Y - r0, p.X - c0, vStr))
            If vStr <> "" Then 담음 += 1 : 담긴칸.Add(vStr)
            If 잘라내기 AndAlso vStr <> "" Then                ' 임자칸은 건드리지 않는다
                If 임자까닭(s, p.Y, p.X) <> "" Then
                    임자칸건너뜀 += 1
                Else
                    If IsTongVal(vStr) Then 통건드림 = True
                    수동표시해제(s, p.Y, p.X)
                    s.Cells(p.Y, p.X).Value = ""
                    s.Cells(p.Y, p.X).Tag = Nothing
                    M.Add(p)
                    비움 += 1
                End If
            End If
        Next
        ' 여러칸 클립보드는 붙일 때 목록대로 다시 깔린다 — 한 칸 클립값은 비워 둔다.
        _칸클립값 = "" : _칸클립잘라내기 = False
        Try : Clipboard.SetText(String.Join(" ", 담긴칸)) : Catch : End Try
        If 잘라내기 AndAlso 비움 > 0 Then 수기록(체)
        If M.Count > 0 Then 칸편집마무리(s, M, 통건드림, M(0).Y, M(0).X)
        Dim msg As String = If(잘라내기, $"잘라내기 : {비움}칸", $"복사 : {담음}칸") & " — Ctrl+V로 붙입니다"
        If 임자칸건너뜀 > 0 Then msg &= $" ({임자칸건너뜀}칸은 임자가 있어 건너뜀)"
        복붙알림(msg, 임자칸건너뜀 = 0)          ' 건너뛴 칸이 있을 때만 토스트
        복붙로그($"여러칸담기 잘라내기={잘라내기} 고른={n} 담음={담음} 비움={비움} 건너뜀={임자칸건너뜀}")
        고른칸풀기(True)      ' 담았으니 잡은 칸들을 놓아준다.
    End Sub

    ' ── 여러칸붙이기 — 클립보드 여러칸을 선택 칸 자리부터 붙인다 (임자칸·표 밖은 건너뜀) ──
    '   붙일 것이 없으면 사유 문자열, 있으면 "".
    Private Function 여러칸붙이기(r As Integer, c As Integer) As String
        Dim s = Spread.ActiveSheet
        Dim 담음 As Integer = 0, 건너뜀 As Integer = 0
        Dim M As New List(Of Point) ' 값을 넣은 칸
        Dim 통건드림 As Boolean = False
        ' Undo — 붙일 자리를 미리 모두 기억해 두고 한 번에
        Dim 빈자리 As New List(Of Point)
        For Each t In _칸클립목록
            Dim tr = r + t.Item1, tc = c + t.Item2
            If t.Item3 <> "" AndAlso tr >= 2 AndAlso tc >= 8 AndAlso tc <= 67 Then
                빈자리.Add(New Point(tc, tr))
            End If
        Next
        Dim 체 = 수담기(s, 빈자리, $"붙여넣기 {빈자리.Count}칸")
        For Each t In _칸클립목록
            Dim tr = r + t.Item1, tc = c + t.Item2
            If tr < 2 OrElse tc < 8 OrElse tc > 67 Then        ' 차시칸 바깥은 건너뜀
                건너뜀 += 1 : Continue For
            End If
            Try                                                ' 표 아래 바깥은 건너뜀
                If tr > s.RowCount - 1 Then
                    건너뜀 += 1 : Continue For
                End If
            Catch
                건너뜀 += 1 : Continue For
            End Try
            If t.Item3 = "" Then Continue For
            If 임자까닭(s, tr, tc) <> "" Then 건너뜀 += 1 : Continue For
            ' 울타리 — 칸끌어놓기·붙여넣기와 같은 기준
            If 울타리까닭(tc) <> "" Then 건너뜀 += 1 : Continue For
            If Not 과목글자쓸수있나(t.Item3) Then 건너뜀 += 1 : Continue For   ' 학년상 쓸 수 없는 과목
            If IsTongVal(t.Item3) OrElse IsTongVal(SafeGetText(s, tr, tc).Trim()) Then 통건드림 = True   ' 붙임 칸에 무엇이 있었든
            ' 엔진 붙여넣기 대신 직접 대입. Tag 정리도 같이
            수동표시해제(s, tr, tc)
            s.Cells(tr, tc).Value = t.Item3
            s.Cells(tr, tc).Tag = Nothing
            M.Add(New Point(tc, tr))
            담음 += 1
        Next
        If 담음 = 0 AndAlso 건너뜀 = 0 Then Return "붙일 것이 없습니다"
        If 담음 > 0 Then 수기록(체)
        If M.Count > 0 Then 칸편집마무리(s, M, 통건드림, r, c)
        Dim msg As String = $"붙여넣기 : {담음}칸"
        If 건너뜀 > 0 Then msg &= $" ({건너뜀}칸은 임자가 있거나 표 밖이라 건너뜀)"
        복붙알림(msg, 건너뜀 = 0)                ' 건너뛴 칸이 있을 때만 토스트
        복붙로그($"여러칸붙이기 ({r},{c}) 넣음={담음} 건너뜀={건너뜀}")
        고른칸풀기(True)      ' 붙였으니 잡은 칸들을 놓아준다.
        Return ""
    End Function

    ' ── 칸붙이기 핸들러 ──
    '   클립보드가 여러칸이면 목록대로 다시 깔고, 아니면 칸붙여넣기(단일).
    Private Sub 칸붙이기하기()
        Dim r As Integer, c As Integer
        If Not 고른칸(r, c) Then 복붙알림("", False) : Return
        If _칸클립목록.Count > 0 Then
            Dim m = 여러칸붙이기(r, c)
            If m <> "" Then 복붙알림(m, False)
            Return
        End If
        Dim m2 = 칸붙여넣기(r, c)
        If m2 <> "" Then 복붙알림(m2, False)
    End Sub


    ' ══════════════════════════════════════════════════════════════════════
    '  여러칸지우기 — 고른칸들을 다 지운다(임자칸은 건너뜀).
    ' ══════════════════════════════════════════════════════════════════════
    Private Sub 여러칸지우기()
        Dim s = Spread.ActiveSheet
        Dim n As Integer = _고른칸들.Count
        Dim 체 = 수담기(s, _고른칸들, $"지움 {n}칸")
        Dim 지움 As Integer = 0, 건너뜀 As Integer = 0
        Dim M As New List(Of Point)
        Dim 통건드림 As Boolean = False
        For Each p In _고른칸들
            Dim vStr As String = SafeGetText(s, p.Y, p.X).Trim()
            If vStr = "" Then Continue For
            If 임자까닭(s, p.Y, p.X) <> "" Then 건너뜀 += 1 : Continue For
            If IsTongVal(vStr) Then 통건드림 = True
            수동표시해제(s, p.Y, p.X)
            s.Cells(p.Y, p.X).Value = ""
            s.Cells(p.Y, p.X).Tag = Nothing
            M.Add(p) : 지움 += 1
        Next
        If 지움 > 0 Then 수기록(체)
        If M.Count > 0 Then 칸편집마무리(s, M, 통건드림, M(0).Y, M(0).X)
        Dim msg As String = $"지움 : {지움}칸"
        If 건너뜀 > 0 Then msg &= $" ({건너뜀}칸은 임자가 있어 건너뜀)"
        복붙알림(msg, 건너뜀 = 0)          ' 건너뛴 칸이 있을 때만 토스트
        복붙로그($"여러칸지우기 고른={n} 지움={지움} 건너뜀={건너뜀}")
        ' 지웠으니 잡은 칸들을 놓아준다.
        고른칸풀기(True)
    End Sub

    ' ══════════════════════════════════════════════════════════════════════
    '  칸지우기 핸들러 — 여러칸을 고르고 있으면 다 지우고, 아니면 포커스칸만.
    ' ══════════════════════════════════════════════════════════════════════
    Private Sub 칸지우기하기()
        If _고른칸들.Count > 1 Then 여러칸지우기() : Return
        Dim r As Integer, c As Integer
        If Not 고른칸(r, c) Then Return
        Dim m = 칸지우기(r, c)
        If m <> "" Then 복붙알림(m, False)
    End Sub


End Class
End Namespace

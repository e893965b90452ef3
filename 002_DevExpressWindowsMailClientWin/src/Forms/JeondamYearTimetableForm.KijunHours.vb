' Computes per-semester standard hours and tallies the class hours actually placed in the
' timetable spreadsheet. The semester split of an annual figure uses class-day counts from 연간시수공용,
' with a fixed 51% first-semester share when no days come back. CalcSubjectHoursBySemester scans
' the active sheet's body cells and counts each valid subject line into a semester-1 or semester-2
' dictionary, picked by BuildRowSemesterFlags. It reads bigyo and event cells through the original
' text kept in bigyoOrigValue and eventOrigValue under "row,col" keys, and only when the matching
' countable flag is set. UpdatePureHours keeps a single total from plain cells only, shows it in
' lblPureHours and passes it to sisuForm.
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits EduXtraForm

#Region "필드 선언부 (Fields & Constants)"

    ' ── 팝업 폼

    ' ── 비교과/행사 셀 원본 값 및 집계 여부

    ' ── 학년

    ' ── 학기 비율 기본값 / 라벨 배치 여백

    ' ── 유효 교과 약어 목록

    ' ── 컨트롤

#End Region


#Region "기준 시수 계산"

    ' 학사일정 수업일수 비율로 학기별 배분 (조회 실패 시 1학기 51%)
    Private Function GetKijun030BySemesterRatio(jeondamKey As String, annual As Integer, sem As Integer) As Integer
        ' Only the grade from ParseJeondamKey is used here; abbr and jBan are filled but ignored,
        ' and a grade of 0 falls back to selectedGrade.
        Dim abbr As String = ""
        Dim jGrade As Integer = 0
        Dim jBan As Integer = 0
        ParseJeondamKey(jeondamKey, abbr, jGrade, jBan)
        If jGrade = 0 Then jGrade = selectedGrade

        Dim s1Days As Integer = 0, s2Days As Integer = 0
        연간시수공용.학기수업일수(jGrade, s1Days, s2Days)

        Dim total As Integer = s1Days + s2Days
        ' With no class days the split is fixed: CInt rounds half to even, so annual 50 gives
        ' 50*51/100 = 25.5 → 26 for semester 1 and 50 - 26 = 24 for semester 2.
        If total <= 0 Then
            ' DB 조회 실패 시 fallback: 51% 고정
            If sem = 1 Then Return CInt(annual * 51 / 100)
            Return annual - CInt(annual * 51 / 100)
        End If

        ' For example, annual 102 with s1Days 100 and s2Days 90 gives 102*100/190 = 53.68 → 54 and
        ' 102 - 54 = 48. Semester 2 is taken as the remainder so the two always add up to annual.
        Dim ratioDouble As Double = CDbl(annual) * s1Days / total
        Dim s1 As Integer = CInt(Math.Round(ratioDouble, MidpointRounding.AwayFromZero))
        Dim s2 As Integer = annual - s1

        If sem = 1 Then Return s1
        Return s2
    End Function

    ' 학년별 기본 기준 시수 Dictionary 반환
    Private Function GetDefaultKijun(grade As Integer) As Dictionary(Of String, Integer)
        ' Each call builds a new dictionary, so a caller may change it freely. Grades outside 1–6
        ' get an empty dictionary, not Nothing.
        Select Case grade
            Case 1
                Return New Dictionary(Of String, Integer)() From {
                    {"국", 244}, {"수", 120}, {"바", 68}, {"슬", 106}, {"즐", 188}, {"창", 138}
                }
            Case 2
                Return New Dictionary(Of String, Integer)() From {
                    {"국", 238}, {"수", 136}, {"바", 76}, {"슬", 118}, {"즐", 212}, {"창", 100}
                }
            Case 3, 4  '// 3~4학년
                Return New Dictionary(Of String, Integer)() From {
                    {"국", 204}, {"사", 102}, {"도", 34}, {"수", 136}, {"과", 102}, {"체", 102}, {"음", 68}, {"미", 68}, {"영", 68}, {"창", 102}
                }
            Case 5, 6  '// 5~6학년
                Return New Dictionary(Of String, Integer)() From {
                    {"국", 204}, {"사", 102}, {"도", 34}, {"수", 136}, {"과", 102}, {"실", 68}, {"체", 102}, {"음", 68}, {"미", 68}, {"영", 102}, {"창", 102}
                }
            Case Else
                Return New Dictionary(Of String, Integer)()
        End Select
    End Function

#End Region


#Region "기준 시수 패널 헤더 자동 갱신"

    ''' <summary>
    ''' The handler body is empty, so Change events routed here do nothing.
    ''' </summary>
    Private Sub fpHoursSummary_Change(sender As Object, e As ChangeEventArgs)
    End Sub

#End Region

#Region "순수 수업 시수 계산 (학기별 판정)"

    '// 학기별 기준 시수 Dictionary 반환 (시수조정 데이터 기반)
    Private Function GetKijunHoursBySemester(sem As Integer) As Dictionary(Of String, Integer)
        ' Works entirely through 연간시수공용.학기기준시수 for the form's selectedGrade.
        Return 연간시수공용.학기기준시수(selectedGrade, sem)
    End Function

    ' 학기별 교과별 실제 시수 계산 (시간표 셀 기반)
    Private Sub CalcSubjectHoursBySemester(ByRef sem1Hours As Dictionary(Of String, Integer),
                                            ByRef sem2Hours As Dictionary(Of String, Integer))
        ' Both outputs are replaced before the early exit, so callers always get non-null
        ' dictionaries, which are empty when there is no sheet.
        sem1Hours = New Dictionary(Of String, Integer)
        sem2Hours = New Dictionary(Of String, Integer)
        If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Exit Sub

        Dim sv = SpreadView.ActiveSheet
        ' Flags are indexed by row number; any row beyond the array's length is counted as
        ' semester 1.
        Dim rowSemFlags = BuildRowSemesterFlags(sv)
        Dim validSet As New HashSet(Of String)(validSubjects)

        ' Rows 0–1 and columns before 8 are never counted; the column range 8–67 is also clipped
        ' to ColumnCount.
        For r As Integer = 2 To sv.RowCount - 1
            Dim rTag As String = If(sv.Cells(r, 0).Tag, "").ToString()
            If rTag = "sem2_separator" OrElse rTag = "summary" Then Continue For

            ' 학기 판별
            Dim targetDict = If(r < rowSemFlags.Length AndAlso rowSemFlags(r), sem2Hours, sem1Hours)

            For c As Integer = 8 To 67
                If c >= sv.ColumnCount Then Exit For
                Dim tag As String = If(sv.Cells(r, c).Tag, "").ToString()
                ' 달력 유래 고정 셀(holiday/vacation/fixed)과 합계 셀은 제외
                If tag = "holiday" OrElse tag = "vacation" OrElse tag = "fixed" OrElse tag = "summary" Then Continue For

                Dim cellText As String
                ' Bigyo and event cells are counted from their stored original text, not from the
                ' shown text. They are skipped unless the countable flag is True and an original
                ' value exists.
                If tag = "bigyo" Then
                    Dim bgKey = r & "," & c
                    If Not (bigyoCountable.ContainsKey(bgKey) AndAlso bigyoCountable(bgKey)) Then Continue For
                    If Not bigyoOrigValue.ContainsKey(bgKey) Then Continue For
                    cellText = bigyoOrigValue(bgKey).Trim()
                ElseIf tag = "event" Then
                    Dim evKey = r & "," & c
                    If Not (eventCountable.ContainsKey(evKey) AndAlso eventCountable(evKey)) Then Continue For
                    If Not eventOrigValue.ContainsKey(evKey) Then Continue For
                    cellText = eventOrigValue(evKey).Trim()
                Else
                    cellText = SafeGetText(sv, r, c).Trim()
                End If
                If cellText = "" Then Continue For

                ' CChar(vbCrLf) keeps only its first character, so lines split on LF and CR.
                ' RemoveEmptyEntries drops the empty piece between a CR and an LF.
                Dim shortNames = cellText.Split(New Char() {CChar(vbLf), CChar(vbCrLf)}, StringSplitOptions.RemoveEmptyEntries)
                For Each sn In shortNames
                    Dim snClean = sn.Trim()
                    If snClean = "" Then Continue For

                    ' 1단계: 약어 추출 및 유효성 검사
                    Dim extractedAbbr = GetAbbrFromKey(snClean)

                    ' 유효 과목 목록에 없는 약어는 제외
                    If Not validSet.Contains(extractedAbbr) AndAlso Not validSet.Contains(snClean) Then
                        Continue For
                    End If

                    ' 2단계: 비교과 단일 행사 제외
                    If extractedAbbr = "휴" OrElse extractedAbbr = "대" OrElse extractedAbbr = "행" OrElse extractedAbbr = "재" Then Continue For

                    ' 3단계: 빈 약어 제외
                    If extractedAbbr = "" Then Continue For

                    ' 4단계: 키 생성 및 학년 보정
                    Dim targetKey As String = snClean
                    ' Lines for 창 and 입 are merged under grade-based keys: with a grade of 3 and a
                    ' second number of 2 the key is "창3-2", with only the grade it is "창3학년", and
                    ' otherwise it is "창".
                    If extractedAbbr.StartsWith("창") OrElse extractedAbbr = "입" Then
                        Dim rawG As String = ""
                        Dim rawGrade, rawDay As Integer
                        ParseJeondamKey(snClean, rawG, rawGrade, rawDay)
                        If rawGrade > 0 AndAlso rawDay > 0 Then
                            targetKey = $"창{rawGrade}-{rawDay}"
                        ElseIf rawGrade > 0 Then
                            targetKey = $"창{rawGrade}학년"
                        Else
                            targetKey = "창"
                        End If
                    End If

                    ' Each surviving line adds one hour, so a cell holding two lines counts twice.
                    If targetDict.ContainsKey(targetKey) Then
                        targetDict(targetKey) += 1
                    Else
                        targetDict(targetKey) = 1
                    End If
                Next
            Next
        Next
    End Sub

    ' 전체 시수 변경 시 순수 수업 시수 단순 집계 (비교과/행사 제외)
    Private Sub UpdatePureHours()
        ' Any error goes to Debug output and leaves the label as it was.
        Try
            If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Exit Sub
            Dim sv = SpreadView.ActiveSheet

            Dim validSet As New HashSet(Of String)(validSubjects)
            Dim totalCount As Integer = 0

            For rr As Integer = 2 To sv.RowCount - 1
                Dim rTag As String = If(sv.Cells(rr, 0).Tag, "").ToString()
                If rTag = "summary" OrElse rTag = "sem2_separator" Then Continue For
                For cc As Integer = 8 To 67
                    If cc >= sv.ColumnCount Then Exit For
                    Dim tg As String = If(sv.Cells(rr, cc).Tag, "").ToString()
                    ' Only untagged or "normal" cells are counted, so bigyo and event cells are
                    ' never included here, even when CalcSubjectHoursBySemester would count them.
                    If tg <> "" AndAlso tg <> "normal" Then Continue For

                    Dim txt As String = SafeGetText(sv, rr, cc).Trim()
                    If txt = "" Then Continue For

                    Dim sNames = txt.Split(New Char() {CChar(vbLf), CChar(vbCrLf)}, StringSplitOptions.RemoveEmptyEntries)
                    For Each snRaw In sNames
                        Dim sn = snRaw.Trim()
                        If sn = "" Then Continue For

                        ' Exclusions run before the validity test here, the reverse of
                        ' CalcSubjectHoursBySemester, and the result is the same.
                        Dim abbr = GetAbbrFromKey(sn)
                        ' 비교과/행사(휴, 대, 행, 재)는 순수 수업 시수에서 제외
                        If abbr = "휴" OrElse abbr = "대" OrElse abbr = "행" OrElse abbr = "재" Then Continue For
                        If abbr = "" Then Continue For

                        ' 유효 교과로 판정되면 수업 1건으로 카운트
                        If validSet.Contains(abbr) OrElse validSet.Contains(sn) Then
                            totalCount += 1
                        End If
                    Next
                Next
            Next

            ' 라벨 갱신
            If totalCount > 0 Then
                lblPureHours.Text = $"수업 총 {totalCount}시간 (비교과·행사 제외)"
                lblPureHours.Visible = True
                ' Right-aligned inside infoLabel with a 20-pixel margin and centred
                ' vertically, using the label's current width.
                lblPureHours.Location = New Point(infoLabel.ClientSize.Width - lblPureHours.Width - 20, (infoLabel.ClientSize.Height - lblPureHours.Height) \ 2)
            Else
                ' A zero total hides the label instead of showing 0.
                lblPureHours.Text = ""
                lblPureHours.Visible = False
            End If

            ' 학칙 조정 폼(SisuPreviewForm)에 순수 수업 시수 전달
            Try
                ' The inner Try swallows any failure in the preview form, so the label update
                ' still stands. A zero total is sent as "순수 수업 0시간".
                If Me.sisuForm IsNot Nothing AndAlso Not Me.sisuForm.IsDisposed Then
                    Me.sisuForm.UseJeondamPureSide(If(totalCount > 0, $"순수 수업 {totalCount}시간", "순수 수업 0시간"))
                End If
            Catch : End Try

        Catch ex As Exception
            Debug.WriteLine("UpdatePureHours 오류: " & ex.Message)
        End Try
    End Sub

#End Region

End Class
End Namespace

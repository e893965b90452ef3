' Handles edits in the curriculum grid of EduCurriculumEditForm and pushes them outward.
' OnSpreadChanged marks the form dirty, mirrors a note column, and writes the edited row back
' through EasyEduDb to the grade-event table or the fixed-hours table for rows whose Tag reads
' "kind|date|period". SyncToAnnualTimetable copies grid rows into an open YearTimetableForm at a
' column block chosen by GetSubjectOffset. ValidateEventFixedConflicts deletes fixed hours that
' fall on a grade event, found through HasEventAt. Header, footer and info-panel texts are built
' from the shared fields thak, hakki, tyear and currentSubject, and SafeGet underlies every cell
' read.
Imports System.Text
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Basic
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class EduCurriculumEditForm
    Inherits DevExpress.WindowsMailClient.Win.Forms.EduXtraForm

#Region "변수"

#End Region

    ''' <summary>
    ''' Only the first open YearTimetableForm is used, and its active sheet receives the data.
    ''' Nothing is copied if no such form is open, if it has no sheets, or if the subject offset is
    ''' 0.
    ''' </summary>
    Private Sub SyncToAnnualTimetable()
        ' 1) 열려있는 연간시간표 폼 탐색
        Dim ytf As YearTimetableForm = Nothing
        For Each f As Form In Application.OpenForms
            If TypeOf f Is YearTimetableForm Then
                ytf = CType(f, YearTimetableForm)
                Exit For
            End If
        Next
        If ytf Is Nothing OrElse ytf.Spread.Sheets.Count = 0 Then Return

        ' 2) 현재 과목의 과목오프셋 결정
        Dim subOff As Integer = GetSubjectOffset(currentSubject)
        ' An offset of 0 means this subject has no column block in the timetable, so the copy is
        ' skipped.
        If subOff = 0 Then Return

        Dim ySheet As SheetView = ytf.Spread.ActiveSheet

        ' 3) 교육과정 그리드에서 과목 데이터 행을 읽어 연간시간표에 복사
        Dim eduSheet As SheetView
        If fpSpread.Sheets.Count = 0 Then Return
        eduSheet = fpSpread.ActiveSheet
        Dim isKwgy As Boolean = Array.IndexOf(changcheSubjects, currentSubject) >= 0

        ' Row 0 of the curriculum sheet is skipped. A blank 차시 cell ends the loop only after row
        ' 50, so gaps among the first 50 rows are still copied across as empty strings.
        For i As Integer = 1 To eduSheet.RowCount - 1
            Dim cha As String = SafeGet(eduSheet, i, 1)  ' 차시
            If String.IsNullOrWhiteSpace(cha) AndAlso i > 50 Then Exit For

            ' 연간시간표의 행 = i+1
            Dim yRow As Integer = i + 1
            ' Curriculum row i lands on timetable row i+1, so row 1 goes to row 2. The loop stops
            ' once the target row would be past the timetable's last row.
            If yRow >= ySheet.RowCount Then Exit For

            ' 교육과정의 열(1~30)을 연간시간표의 subOff+21부터 차례로 복사
            Dim yCol As Integer = subOff + 21
            ' Curriculum columns 1 to 30, or fewer if the sheet is narrower, fill timetable
            ' columns from subOff+21 onward. With subOff 10, column 1 goes to 31 and column 30
            ' goes to 60. Copying stops at the timetable's right edge.
            Dim maxEduCol As Integer = Math.Min(30, eduSheet.ColumnCount - 1)

            For c As Integer = 1 To maxEduCol
                If yCol >= ySheet.ColumnCount Then Exit For
                Dim val As String = SafeGet(eduSheet, i, c)
                If ySheet.ColumnCount > yCol Then
                    ySheet.Cells(yRow, yCol).Value = val
                End If
                yCol += 1
            Next

            ' subOff+20 = 행번호
            If ySheet.ColumnCount > subOff + 20 Then
                ' Column subOff+20 stores the curriculum row number. With subOff 10, curriculum
                ' row 5 writes 5 into column 30 of timetable row 6.
                ySheet.Cells(yRow, subOff + 20).Value = i
            End If
        Next

        ' 고정시간 데이터 조회 후 연간시간표 다시 그리기
        Try
            ' Any hakki containing "1" maps to the first-semester label, and every other value
            ' maps to the second.
            Dim hakki_str As String = If(hakki.Contains("1"), "1학기", "2학기")
            Dim dt As DataTable = EasyEduDb.Get고정시간(thak, tban, hakki_str, tyear)
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                For Each dr As DataRow In dt.Rows
                    Dim sCode As String = dr("과목코드").ToString()
                    If sCode <> currentSubject Then Continue For  ' 현재 열린 과목만
                Next
                ' 고정시간 표시를 위해 연간시간표 다시 그리기
                ytf.RefreshCellStyles()
            End If
        Catch
        End Try
    End Sub

    ''' <summary>SpreadSheet 셀에서 안전하게 문자열 읽기</summary>
    Private Function SafeGet(s As SheetView, row As Integer, col As Integer) As String
        ' Negative or out-of-range coordinates and Nothing values both yield "", so callers can
        ' test the result with IsNullOrWhiteSpace without range checks of their own.
        If row < 0 OrElse row >= s.RowCount OrElse col < 0 OrElse col >= s.ColumnCount Then Return ""
        Dim v = s.Cells(row, col).Value
        If v Is Nothing Then Return ""
        Return v.ToString()
    End Function

    ''' <summary>열려있는 학년달력 폼 탐색</summary>
    Private Sub NotifyTallallForm()
        ' UI 역반영 제거: 교육과정 수정창 닫을 때 학교달력과 독립 운영
        For Each f As Form In Application.OpenForms
            If TypeOf f Is TallallForm Then
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' 학년행사에 해당 날짜/교시에 이벤트가 있으면 행사명 반환 (없으면 "")
    ''' </summary>
    Private Function HasEventAt(dateStr As String, period As Integer) As String
        ' The whole event table for thak is queried on every call, so a caller looping over many
        ' rows issues one query per row. Dates are compared as yyyy-MM-dd text, so dateStr must be
        ' in that form to match.
        Try
            Dim dt = EasyEduDb.Get학년행사(thak)
            If dt Is Nothing Then Return ""
            For Each r As DataRow In dt.Rows
                Dim d As DateTime
                If Not DateTime.TryParse(r("날짜").ToString(), d) Then Continue For
                If d.ToString("yyyy-MM-dd") <> dateStr Then Continue For
                Dim st As Integer = 0, en As Integer = 0
                ' Texts such as "3교시" are reduced to their number, and an unparsable value leaves
                ' 0. If the end is missing or comes before the start, the event covers only its
                ' start period: start 3 with an empty end gives the range 3 to 3.
                Integer.TryParse(r("시작시간").ToString().Replace("교시", "").Trim(), st)
                Integer.TryParse(r("종료시간").ToString().Replace("교시", "").Trim(), en)
                If en < st Then en = st
                ' The first matching event wins and its trimmed name is returned. Query or parse
                ' exceptions fall through to the empty result.
                If period >= st AndAlso period <= en Then
                    Return r("행사명").ToString().Trim()
                End If
            Next
        Catch
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' 이 과목의 고정시간 중 행사날짜와 겹치는 것을 DB(교과고정시간)에서 자동 해제
    ''' </summary>
    Private Sub ValidateEventFixedConflicts()
        ' Conflicts are gathered in a first pass over dt, and the DB deletions run only after that
        ' scan has finished.
        Dim hakki_str As String = If(hakki.Contains("1"), "1학기", "2학기")

        Try
            ' 이 과목의 고정시간 전체 조회
            Dim dt = EasyEduDb.Get교과고정시간BySubject(thak, hakki_str, tyear, currentSubject, -1)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Exit Sub

            Dim removed As New StringBuilder()
            Dim toDelete As New List(Of DataRow)

            For Each r As DataRow In dt.Rows
                Dim dateStr As String = r("날짜").ToString().Trim()
                ' A 교시 value that cannot be converted throws and jumps to the catch below. Because
                ' deletion comes after the scan, nothing is deleted in that case.
                Dim period As Integer = Convert.ToInt32(r("교시"))

                Dim eventName As String = HasEventAt(dateStr, period)
                If eventName <> "" Then
                    ' Each conflict adds one line naming its date, period and event, and the
                    ' collected lines are shown in the closing message.
                    removed.AppendLine($"  {dateStr} {period}교시: [{eventName}] 행사와 고정 충돌 → 고정 해제")
                    toDelete.Add(r)
                End If
            Next

            ' DB에서 직접 삭제
            If toDelete.Count > 0 Then
                For Each r As DataRow In toDelete
                    Dim dateStr As String = r("날짜").ToString().Trim()
                    Dim period As Integer = Convert.ToInt32(r("교시"))

                    ' DB에서 삭제
                    EasyEduDb.Delete교과고정시간(thak, hakki_str, tyear, dateStr, period, -1)
                Next

                ' UI 갱신
                LoadFixedIndicators()

                EduMsg.Show("행사와 겹치는 고정시간이 자동 해제되었습니다:" &
                    vbCrLf & vbCrLf & removed.ToString(),
                    "행사↔고정 충돌 해제", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            ' Some deletes may already have run when an error occurs, so the indicators are
            ' reloaded anyway, with that reload's own errors ignored, before the warning is shown.
            Try
                LoadFixedIndicators()
            Catch
            End Try
            EduMsg.Show("행사와 겹치는 고정시간 해제 중 오류가 발생했습니다. 일부만 해제되었을 수 있습니다." &
                vbCrLf & vbCrLf & ex.Message,
                "행사↔고정 충돌 해제", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' The handler does nothing while isLoading is set or while suppressChangeReentry marks a write
    ''' made by this handler itself. Otherwise isDirty and _cellChangedSinceSnap are both set before
    ''' any write-back is attempted.
    ''' </summary>
    Private Sub OnSpreadChanged(sender As Object, e As FarPoint.Win.Spread.ChangeEventArgs) Handles fpSpread.Change
        If isLoading Then Return
        If suppressChangeReentry Then Return
        isDirty = True
        _cellChangedSinceSnap = True

        ' 통합 탭: 과목코드(29열)가 변경되면 정보패널 갱신
        If currentSubject = "통" AndAlso e.Column = 29 Then
            Try
                UpdateInfoPanel()
            Catch
            End Try
        End If

        ' ─── 행사/고정시간 역저장 ───
        Try
            If fpSpread.Sheets.Count = 0 Then Return
            Dim sheet As SheetView = fpSpread.ActiveSheet
            Dim row As Integer = e.Row
            Dim col As Integer = e.Column
            ' Row 0 and rows outside the sheet are never written back.
            If row < 1 OrElse row >= sheet.RowCount Then Return

            ' 창체양식: BIGO(49) → 15열 미러링
            If col = BIGO_MIRROR AndAlso Is창체양식() AndAlso 15 < sheet.ColumnCount Then
                Try
                    suppressChangeReentry = True
                    sheet.Cells(row, 15).Value = sheet.Cells(row, BIGO_MIRROR).Value
                Finally
                    suppressChangeReentry = False
                End Try
            End If

            ' Row.Tag에서 행 메타 파악 ("종류|날짜|교시")
            Dim tag = sheet.Rows(row).Tag
            ' Only tagged rows are written back. For example, a tag "event|<date>|3" sends the
            ' edit to SaveEventCellChange with period 3. A missing part or a period that is
            ' non-numeric or not positive stops the write here.
            If tag Is Nothing Then Return
            Dim tagStr As String = tag.ToString()
            Dim parts() As String = tagStr.Split("|"c)
            If parts.Length < 3 Then Return

            Dim rowType As String = parts(0)
            Dim dateStr As String = parts(1)
            Dim period As Integer = 0
            Integer.TryParse(parts(2), period)
            If period <= 0 Then Return

            ' 변경된 셀의 현재 값
            Dim newVal As String = SafeGet(sheet, row, col)

            ' Rows of any other kind stay edits to the grid only. Failures are written to debug
            ' output and are not shown to the user.
            If rowType = "event" Then
                SaveEventCellChange(row, col, dateStr, period, newVal)
            ElseIf rowType = "fixed" Then
                SaveFixedCellChange(row, col, dateStr, period, newVal)
            End If
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("OnSpreadChanged 역저장 ERROR: " & ex.Message)
        End Try
    End Sub

    ''' <summary>행사 행의 셀 변경을 학년행사 테이블에 저장</summary>
    Private Sub SaveEventCellChange(row As Integer, col As Integer, dateStr As String, period As Integer, newVal As String)
        ' Only the eleven listed columns map to event fields, so an edit in any other column is
        ' not saved. Only the single edited field is updated, keyed by thak, date and period.
        Dim fieldName As String = ""
        Select Case col
            Case 24 : fieldName = "행사명"
            Case 27 : fieldName = "차시"
            Case 31 : fieldName = "학습주제"
            Case 34 : fieldName = "학습활동"
            Case 36 : fieldName = "쪽수"
            Case 38 : fieldName = "준비물"
            Case 41 : fieldName = "관련영역1"
            Case 42 : fieldName = "관련영역2"
            Case 43 : fieldName = "관련영역3"
            Case 45 : fieldName = "평가계획"
            Case 46 : fieldName = "비고"
            Case Else : Return
        End Select

        Try
            EasyEduDb.Update학년행사Field(thak, dateStr, period, fieldName, If(newVal, ""))
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("학년행사 역저장 ERROR: " & ex.Message)
        End Try
    End Sub

    ''' <summary>고정시간 행의 셀 변경을 교과고정시간 테이블에 저장</summary>
    Private Sub SaveFixedCellChange(row As Integer, col As Integer, dateStr As String, period As Integer, newVal As String)
        ' 역저장 대상 열: 22, 24, 27, 31, 36, 38, 41, 42, 43, 45, 46
        ' (48·49열은 역저장 대상에서 제외)
        Dim fixedCols As New HashSet(Of Integer) From {22, 24, 27, 31, 36, 38, 41, 42, 43, 45, 46}
        ' Unlike the event path, the whole row is re-read and saved in one call, so an edit in any
        ' of these columns rewrites every field for that date and period. Column 34 is not in this
        ' set.
        If Not fixedCols.Contains(col) Then Return

        Dim s As SheetView = fpSpread.ActiveSheet

        Dim chasi_gubun As String = SafeGet(s, row, 22)
        Dim act_name As String = SafeGet(s, row, 24)
        Dim hakgi As String = SafeGet(s, row, 27)
        Dim myunitName As String = SafeGet(s, row, 31)
        Dim note As String = SafeGet(s, row, 36)
        Dim junbi As String = SafeGet(s, row, 38)
        Dim pyeong_kae As String = SafeGet(s, row, 45)
        Dim gwan1 As String = SafeGet(s, row, 41)
        Dim gwan2 As String = SafeGet(s, row, 42)
        Dim gwan3 As String = SafeGet(s, row, 43)
        Dim bigo As String = SafeGet(s, row, 46)
        ' An empty activity name falls back to the column 22 value.
        If String.IsNullOrWhiteSpace(act_name) Then act_name = chasi_gubun

        ' 차시 번호(표시용) 계산
        Dim cha_index As Integer = 0
        ' cha_index counts the rows from 1 through the edited row that have text in column 22 or
        ' column 24. If rows 1, 2 and 4 are filled and row 4 is edited, the count is 3.
        For r2 As Integer = 1 To row
            If Not String.IsNullOrWhiteSpace(SafeGet(s, r2, 22)) OrElse
               Not String.IsNullOrWhiteSpace(SafeGet(s, r2, 24)) Then
                cha_index += 1
            End If
        Next

        ' 행 머리글의 괄호 안 값을 번호로 사용
        Dim savedBunwonNo As String = ""
        Try
            ' The number is the text between the first "(" and the first ")" of the header, so
            ' "3.2(15)" gives "15". A "(" at position 0, a missing ")" or a Nothing header leaves
            ' it empty, and the resulting error is ignored.
            Dim rhText As String = s.RowHeader.Cells(row, 0).Value.ToString()
            Dim openPos As Integer = rhText.IndexOf("("c)
            Dim closePos As Integer = rhText.IndexOf(")"c)
            If openPos > 0 AndAlso closePos > openPos Then savedBunwonNo = rhText.Substring(openPos + 1, closePos - openPos - 1)
        Catch
        End Try

        ' UI 역반영 제거: 학교달력/연간시간표는 자동 변경 없이 독립 유지. DB만 갱신.
        Dim hakgi_str As String = If(hakki.Contains("1"), "1학기", "2학기")
        ' The date and period go through 시각열쇠 to 고정저장과목. Its two results are passed to the save
        ' call in swapped order, Item2 before Item1.
        Dim saveSubject As (String, String) = 고정저장과목(s, row, 시각열쇠(dateStr, period))
        Try
            EasyEduDb.Save교과고정시간Full(thak, hakgi_str, tyear, dateStr, savedBunwonNo, period, saveSubject.Item2,
                saveSubject.Item1, act_name, myunitName, cha_index, hakgi,
                note, junbi, pyeong_kae, gwan1, gwan2, gwan3, bigo, 0)
        Catch ex As Exception
            System.Diagnostics.Debug.WriteLine("고정시간 역저장 ERROR: " & ex.Message)
            ' A failed save is shown to the user as well as written to debug output, unlike the
            ' event path.
            EduMsg.Show("고정시간 변경 내용을 저장하지 못했습니다." & vbCrLf & vbCrLf & ex.Message,
                "고정시간 저장", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

#Region "헤더/푸터/정보패널"
    Private Sub UpdateHeader()
        headerLabel.Text = If(currentSubjectName <> "", currentSubjectName, "교육과정 편집")
        If isViewOnly Then Exit Sub
        ' In view-only mode the class info line is left unchanged. A thak outside 1 to 6 drops the
        ' grade part, leaving only hakki.
        lblClassInfo.Text = "▸ " & If(thak >= 1 AndAlso thak <= 6, thak & "학년 ", "") & hakki
    End Sub

    Private Sub UpdateInfoPanel()
        ' 교과 기준시수 / 편성시수 (학년별_시수조정 기준)
        Dim baseHoursStr As String = "-"
        Dim subjHoursStr As String = "-"
        Try
            ' Each figure is shown only when it is positive, so zeros, an unmapped subject or a
            ' failed query all display "-". The semester part is added only when both the planned
            ' hours and the semester figure are positive: (68, 70, 34) in semester 1 gives "70
            ' (1학기 34)".
            Dim tgt = SubjectHourTarget()  ' (기준시수, 편성시수, ○학기 편성시수)
            If tgt.Item1 > 0 Then
                baseHoursStr = tgt.Item1.ToString()
            End If
            If tgt.Item2 > 0 Then
                subjHoursStr = tgt.Item2.ToString()
                If tgt.Item3 > 0 Then
                    subjHoursStr = subjHoursStr & " (" & If(hakki.Contains("1"), "1학기", "2학기") & " " & tgt.Item3 & ")"
                End If
            End If
        Catch
        End Try
        Dim note As String = ""
        ' The extra explanatory note is shown only on the "학" tab.
        If currentSubject = "학" Then note = "      ※ 각 과목의 관련영역에 「학교자율」을 적은 차시 + 연간시간표에 「학」으로 입력된 시간이 함께 나옵니다"
        lblInfo.Text = $"  교과: {currentSubjectName}    기준시수: {baseHoursStr}    편성시수: {subjHoursStr}{TonghapHoursText()}{note}"
    End Sub

    ''' <summary>이 교과의 기준시수/편성시수/○학기 편성시수.
    '''  학년별_시수조정 기준. 통합(초등)은 3개 교과 합산. ○학기 편성시수는 현재 학기 열.</summary>
    Private Function SubjectHourTarget() As Tuple(Of Integer, Integer, Integer)
        ' The method sums every hour-adjustment row whose 학기구분 matches the parity of thak (odd
        ' gives 홀수학년, even gives 짝수학년) and whose 교과명 is in names. For "통" the three subjects are
        ' added together, so base hours of 10, 12 and 14 give 36. Val turns non-numeric text into
        ' 0, and any exception returns all zeros.
        Try
            Dim names As New List(Of String)
            If currentSubject = "통" Then
                names.AddRange(New String() {"바른생활", "슬기로운생활", "즐거운생활"})
            Else
                Dim t As String = SisuTableName(currentSubject)
                If t = "" Then Return Tuple.Create(0, 0, 0)
                names.Add(t)
            End If

            Dim need As String = If(thak Mod 2 = 1, "홀수학년", "짝수학년")
            ' 편성시수: 현재 학기의 컬럼. (1학기=일학기시수 / 2학기=이학기시수)
            Dim semCol As String = If(hakki.Contains("1"), "일학기시수", "이학기시수")

            Dim dt = EasyEduDb.Get시수조정(thak, tyear)
            If dt Is Nothing Then Return Tuple.Create(0, 0, 0)
            Dim bTot As Integer = 0, sTot As Integer = 0, semTot As Integer = 0
            For Each r As DataRow In dt.Rows
                If CStr(r("학기구분")).Trim() <> need Then Continue For
                If Not names.Contains(CStr(r("교과명")).Trim()) Then Continue For
                bTot += CInt(Val(CStr(r("기준시수"))))
                sTot += CInt(Val(CStr(r("편성시수"))))
                semTot += CInt(Val(CStr(r(semCol))))
            Next
            Return Tuple.Create(bTot, sTot, semTot)
        Catch
        End Try
        Return Tuple.Create(0, 0, 0)
    End Function

    ''' <summary>과목코드 → 학년별_시수조정의 교과명 매핑.</summary>
    Private Shared Function SisuTableName(code As String) As String
        ' The five listed codes share the 창의적체험활동 row, so each of them gets the same combined
        ' figures. An unknown code returns "", which makes SubjectHourTarget return zeros.
        Select Case code
            Case "국" : Return "국어"
            Case "사" : Return "사회"
            Case "도" : Return "도덕"
            Case "수" : Return "수학"
            Case "과" : Return "과학"
            Case "실" : Return "실과"
            Case "체" : Return "체육"
            Case "음" : Return "음악"
            Case "미" : Return "미술"
            Case "영" : Return "영어"
            Case "바" : Return "바른생활"
            Case "슬" : Return "슬기로운생활"
            Case "즐" : Return "즐거운생활"
            Case "학" : Return "학교자율시간"
            ' 「창」「자」「동」「진」「종」 = '창의적체험활동'
            Case "창", "자", "동", "진", "종" : Return "창의적체험활동"
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>통합(초등) 과목: 바생/슬생/즐생의 현재 학기 완수/목표 시수.
    '''  정보패널 과목명 오른쪽에 표시.</summary>
    Private Function TonghapHoursText() As String
        ' Text is produced only on the "통" tab and only when the sheet has more than 31 columns. A
        ' row counts as done when column 31 has text, column 29 holds 바생, 슬생 or 즐생, and the header
        ' text before any "(" splits on "." into two numbers that are both at least 1, such as
        ' "2.5".
        If currentSubject <> "통" Then Return ""
        If fpSpread.Sheets.Count = 0 Then Return ""
        Try
            Dim s As SheetView = fpSpread.ActiveSheet
            ' 열이 충분하지 않은 시트(로딩 중 등)는 건너뜀
            If s.ColumnCount <= 31 Then
                Return ""
            End If
            ' 완수: 학습주제(31열)가 있고 행 머리글에 번호가 매겨진 행 수
            Dim done As New Dictionary(Of String, Integer) From {{"바생", 0}, {"슬생", 0}, {"즐생", 0}}
            Dim unindexed As Integer = 0   ' 학습주제는 있으나 번호 없는 행 수
            For i As Integer = 1 To s.RowCount - 1
                Dim subj As String = SafeGet(s, i, 31)  ' 학습주제
                ' 빈 행은 건너뜀
                If String.IsNullOrWhiteSpace(subj) Then Continue For

                Dim code As String = SafeGet(s, i, 29).Trim()  ' 과목코드
                If Not done.ContainsKey(code) Then Continue For
                Dim indexed As Boolean = False
                Try
                    Dim hv = Convert.ToString(s.RowHeader.Cells(i, 0).Value)
                    If Not String.IsNullOrWhiteSpace(hv) Then
                        Dim p = hv.Split("("c)(0).Trim().Split("."c)
                        indexed = p.Length >= 2 AndAlso Val(p(0)) >= 1 AndAlso Val(p(1)) >= 1
                    End If
                Catch
                End Try
                If indexed Then
                    done(code) += 1
                Else
                    unindexed += 1
                End If
            Next

            ' 목표: 학년별_시수조정의 바른생활/슬기로운생활/즐거운생활 행에서 현재 학기 열의 시수
            Dim need As String = If(thak Mod 2 = 1, "홀수학년", "짝수학년")
            Dim isSecond = hakki.Contains("2")
            ' Targets come from the current-semester column of rows matching the parity of thak. A
            ' later row for the same subject replaces an earlier one rather than adding to it.
            Dim semCol As String = If(isSecond, "이학기시수", "일학기시수")
            Dim target As New Dictionary(Of String, Integer) From {{"바생", 0}, {"슬생", 0}, {"즐생", 0}}
            Dim codeOf As New Dictionary(Of String, String) From {
                {"바른생활", "바생"}, {"슬기로운생활", "슬생"}, {"즐거운생활", "즐생"}}
            Try
                Dim dt = EasyEduDb.Get시수조정(thak, tyear)
                If dt IsNot Nothing Then
                    For Each r As DataRow In dt.Rows
                        If CStr(r("학기구분")).Trim() <> need Then Continue For
                        Dim nm = CStr(r("교과명")).Trim()
                        If Not codeOf.ContainsKey(nm) Then Continue For
                        target(codeOf(nm)) = CInt(Val(CStr(r(semCol))))
                    Next
                End If
            Catch
            End Try
            ' If any target is still 0, the zero entries are filled from BasicFitEngine.학기기준시수 for
            ' the keys it contains. If that call fails, those targets stay at 0.
            If target.Values.Any(Function(x) x = 0) Then
                Try
                    Dim t = BasicFitEngine.학기기준시수(thak, If(isSecond, 2, 1))
                    For Each k In target.Keys.ToList()
                        If target(k) = 0 AndAlso t.ContainsKey(k) Then target(k) = t(k)
                    Next
                Catch
                End Try
            End If

            Dim hk As String = If(isSecond, "2학기", "1학기")
            Dim parts As New List(Of String)
            For Each sc In New String() {"바생", "슬생", "즐생"}
                ' d is the number done minus the target. Done 30 against target 28 shows "바생 30/28
                ' +2", done 25 shows "-3", an exact match shows ✓, and a target of 0 shows "-"
                ' with no mark.
                Dim d As Integer = done(sc) - target(sc)
                Dim mark As String = ""
                If target(sc) = 0 Then
                    mark = ""
                ElseIf d = 0 Then
                    mark = " ✓"
                ElseIf d > 0 Then
                    mark = " +" & d
                Else
                    mark = " " & d
                End If
                parts.Add($"{sc} {done(sc)}/{If(target(sc) = 0, "-", target(sc).ToString())}{mark}")
            Next
            ' The leading separator lets UpdateInfoPanel append this text directly after the
            ' planned-hours figure.
            Return "      │   " & hk & ": " & String.Join("    ", parts)
        Catch
            Return ""
        End Try
    End Function

    Private Sub UpdateFooter()
        ' The footer shows the field values at the moment of the call and does not update on its
        ' own when they change.
        footerLabel.Text = $"  EASYEDU 교육과정 {tyear}  |  {thak}학년 {hakki}  |  {currentSubjectName}  |  교과 탭 선택 후 편집"
    End Sub
#End Region

    ''' <summary>관련영역 배치 현황 토글</summary>
    Private Sub btn관련영역현황_Click(sender As Object, e As EventArgs) Handles btn관련영역현황.Click
        ' The click only toggles the related-area status panel; ToggleRelAreaPanel does the work.
        ToggleRelAreaPanel()
    End Sub

End Class
End Namespace

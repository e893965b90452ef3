' Saves the time-allocation adjustment screen and splits yearly hours into semesters. OnSave may
' first run a rule check, then writes one grade or all six grades to EasyEduDb. It then records
' history, raises a change event and stores a caret-joined snapshot of the combined sheet. In
' all-grade mode, values from fpSpreadAll are copied into fpSpread12 (grades 1–2) or fpSpread36
' (grades 3–6), and each grade is saved in turn. The semester split copies annual rows into
' semester row pairs, divides them by school days or week ratio, and may then overlay a stored
' split whose halves still add up to the annual figure.
Imports System.IO
Imports System.Text
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class SiganpyoAdjustForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Reset to False at the start of every OnSave and set to True by SaveGradeData or
    ''' SyncAllToIndividualGrades when a grade fails; OnSave checks it to decide whether isDirty may
    ''' be cleared.
    ''' </summary>
    Private 시수저장실패 As Boolean = False

    '/// 편성행(vb6Row)에서 증감행(편성+1)을 역산. colStart~colEnd 범위
    Private Sub 편성행에서증감역산(fp As FarPoint.Win.Spread.FpSpread, 편성행vb6 As Integer, colStart As Integer, colEnd As Integer)
        Try
            Dim s = fp.ActiveSheet
            ' The row above the given row is the original value and the row below receives the
            ' difference, e.g. 64 above and 68 in the given row write "4" below; text that Val
            ' cannot read counts as 0.
            Dim 원행 = 편성행vb6 - 1
            Dim 증감행 = 편성행vb6 + 1    ' vb6Row=15 → 증감=16, 원행=14 (0-based)
            For col = colStart To colEnd
                Dim 원 = CInt(Val(GetCellValue(s, 원행, col)))
                Dim 편 = CInt(Val(GetCellValue(s, 편성행vb6, col)))
                ' An exception ends the loop silently, so columns already processed keep their new
                ' values.
                SetCellValue(s, 증감행, col, CStr(편 - 원))
            Next
        Catch
        End Try
    End Sub

    '/// 학기 행쌍(1학기/2학기) 하나 재계산. 편집된 학기에 따라 다른 학기 시수를 역산하고 합계 갱신.
    Private Sub RecalcSemesterPair(fp As FpSpread, vb6Row As Integer, vb6Col As Integer)
        ' With no sheets there is nothing to recalculate, and ActiveSheet would not be usable.
        If fp.Sheets.Count = 0 Then Return
        Dim s = fp.ActiveSheet

        ' (원행, 1학기행, 2학기행)
        Dim pairs = New Integer()() {
            New Integer() {56, 54, 55},
            New Integer() {61, 59, 60},
            New Integer() {67, 65, 66},
            New Integer() {72, 70, 71},
            New Integer() {78, 76, 77},
            New Integer() {83, 81, 82}
        }

        ' Each entry is (annual row, semester-1 row, semester-2 row); the two pairs at rows 61 and
        ' below cover columns 6–13, the rest columns 6–18, with the last column holding the
        ' totals.
        For Each p In pairs
            Dim 원행 = p(0), 일행 = p(1), 이행 = p(2)
            Dim colEnd = If(원행 <= 61, 13, 18)

            If vb6Row = 일행 AndAlso vb6Col >= 6 AndAlso vb6Col <= colEnd Then
                ' 1학기 편집 → 2학기 역산 → 합계 갱신
                Dim 원 = CInt(Val(GetCellValue(s, 원행, vb6Col)))
                Dim 일 = CInt(Val(GetCellValue(s, 일행, vb6Col)))
                ' The other semester becomes annual minus the edited one, e.g. annual 68 and
                ' semester 1 set to 40 give semester 2 "28"; there is no clamping, so an edit
                ' larger than the annual value yields a negative number.
                SetCellValue(s, 이행, vb6Col, CStr(원 - 일))
                ' Totals are summed over columns 6 to colEnd-1 and written into colEnd for both
                ' semester rows.
                RecalcSemesterSum(s, 일행, 이행, 6, colEnd - 1, colEnd)
                ' Rows in the table are distinct, so at most one pair can match the edited cell.
                Return
            ElseIf vb6Row = 이행 AndAlso vb6Col >= 6 AndAlso vb6Col <= colEnd Then
                ' 2학기 편집 → 1학기 역산 → 합계 갱신
                Dim 원 = CInt(Val(GetCellValue(s, 원행, vb6Col)))
                Dim 이 = CInt(Val(GetCellValue(s, 이행, vb6Col)))
                SetCellValue(s, 일행, vb6Col, CStr(원 - 이))
                RecalcSemesterSum(s, 일행, 이행, 6, colEnd - 1, colEnd)
                Return
            End If
        Next
    End Sub

    '/// 주어진 행(들)의 colStart~colEnd 합을 sumCol에 기록. 빈칸/없는칸과 skipCol은 건너뜀.
    Private Sub RecalcSemesterSum(s As SheetView, sem1Row As Integer, sem2Row As Integer, colStart As Integer, colEnd As Integer, sumCol As Integer, Optional skipCol As Integer = -1)
        ' Cells for which 없는칸 is true and empty cells are skipped rather than read as zero, e.g.
        ' values 34, "", 17 sum to 51.
        Dim s1 As Integer = 0, s2 As Integer = 0
        For c = colStart To colEnd
            If c = skipCol Then Continue For

            Dim a = GetCellValue(s, sem1Row, c)
            If Not 없는칸(a) AndAlso a <> "" Then s1 += CInt(Val(a))
            Dim b = GetCellValue(s, sem2Row, c)
            If Not 없는칸(b) AndAlso b <> "" Then s2 += CInt(Val(b))
        Next
        SetCellValue(s, sem1Row, sumCol, CStr(s1))
        SetCellValue(s, sem2Row, sumCol, CStr(s2))
    End Sub

    Public Overrides Function 미저장있음() As Boolean
        Return isDirty
    End Function

    Public Overrides Function 지금저장() As Boolean
        Try
            ' Passing Nothing as sender makes OnSave skip the rule check, the error box and the
            ' toast.
            OnSave(Nothing, EventArgs.Empty)
        Catch
            Return False
        End Try
        ' This is True unless OnSave threw or a database write failed before it cleared isDirty.
        Return Not isDirty
    End Function

    Public Overrides Function 저장이름() As String
        Return "시간배당 조정"
    End Function


    Private Sub btnHistory_Click(sender As Object, e As EventArgs) Handles btnHistory.Click
        저장이력.보기(Me, "시간배당", "시간 배당 저장 이력")
    End Sub

    Private Sub OnSave(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Only a button click (non-null sender) runs the rule check; declining the prompt cancels
        ' the save before any write.
        If sender IsNot Nothing AndAlso Not 저장전검산() Then Return
        시수저장실패 = False
        ' "전" saves every grade from the combined sheet; a grade outside 1–6 writes nothing, yet
        ' the flow still clears isDirty below.
        If currentGrade = "전" Then
            SaveAllGradeData()
        ElseIf Val(currentGrade) >= 1 AndAlso Val(currentGrade) <= 6 Then
            SaveGradeData(CInt(currentGrade), False)
        End If
        ' SaveGradeData logs its own errors and marks a failed database write, which keeps the
        ' unsaved state.
        If 시수저장실패 Then
            If sender IsNot Nothing Then
                EduMsg.Show("시수조정 자료를 저장하지 못했습니다.", "시간배당 조정",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Error)
            End If
            Return
        End If
        ' Reached only when no database write failed, so the unsaved state survives a partial
        ' failure.
        isDirty = False
        Try
            ' The history label is "전학년 시수조정" or, for grade 3, "3학년 시수조정"; a failure here does not
            ' undo the save.
            DevExpress.WindowsMailClient.Win.Modules.저장이력.기록("시간배당", (If(currentGrade = "전", "전학년", currentGrade & "학년") & " 시수조정"))
        Catch
        End Try
        Try
            ' The flag is True only while the event is raised, and Finally resets it even if a
            ' handler throws.
            raising시수 = True
            DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Raise시수조정Changed(-1)
        Finally
            raising시수 = False
        End Try

        ' ── 로컬 직렬 테이블 갱신 ──
        If fpSpreadAll IsNot Nothing AndAlso fpSpreadAll.Sheets.Count > 0 Then
            Try
                Dim saSheet = fpSpreadAll.ActiveSheet
                ' Rows 4–34 and 54–84, columns 6–18, become two strings of 403 caret-prefixed
                ' cells each; row 51 column 2 is the ratio label written by CalcSemesterSplit.
                Dim s1Line = SerializeFpA(saSheet, 4, 34, 6, 18)
                Dim s2Line = SerializeFpA(saSheet, 54, 84, 6, 18)
                Dim orderLine = GetCellValue(saSheet, 51, 2)
                EasyEduDb.Save시수직렬(tyear, s1Line, s2Line, orderLine)
            Catch ex As Exception
                ' A failure of this snapshot is logged only and does not mark the save as failed.
                Debug.WriteLine("시수 로컬 직렬 저장 실패: " & ex.ToString())
            End Try
        End If
        If sender IsNot Nothing Then ShowToast("저장되었습니다", 1500)
    End Sub

    '/// 저장 전 규칙 검산. 어긋난 곳이 있으면 그대로 저장할지 묻는다.
    Private Function 저장전검산() As Boolean
        ' The grade list mirrors OnSave: all six grades for "전", one grade for 1–6, and no check
        ' for anything else.
        Try
            Dim gs As New List(Of Integer)
            If currentGrade = "전" Then
                gs.AddRange({1, 2, 3, 4, 5, 6})
            ElseIf Val(currentGrade) >= 1 AndAlso Val(currentGrade) <= 6 Then
                gs.Add(CInt(Val(currentGrade)))
            Else
                Return True
            End If

            Dim issues As New List(Of String)
            For Each g In gs
                Dim t = 검산용표(g)
                ' Grades whose table cannot be built or is empty are skipped, not reported.
                If t Is Nothing OrElse t.Rows.Count = 0 Then Continue For
                Dim r = Sisubaedang.SisuVerify.Check(g, tyear, t)
                For Each ln In r.줄들
                    ' 학년군 총계 and 학기 합 lines are never reported, 학년 총량 only when its message
                    ' contains "적습니다", and every other line only when judged 어긋남.
                    If ln.검사 = "학년군 총계" OrElse ln.검사 = "학기 합" Then Continue For
                    If ln.검사 = "학년 총량" Then
                        If ln.말.Contains("적습니다") Then
                            issues.Add($"· {g}학년 [{ln.검사}] {ln.말}")
                        End If
                        Continue For
                    End If
                    If ln.판정 <> Sisubaedang.SisuVerify.등급.어긋남 Then Continue For
                    issues.Add($"· {g}학년 [{ln.검사}] {ln.말}")
                Next
            Next
            If issues.Count = 0 Then Return True

            ' Only the first three issues are listed, e.g. five issues show three lines plus "… 외
            ' 2건".
            Dim msg = $"규칙에 어긋난 곳 {issues.Count}군데 — 그대로 저장할까요?" & vbCrLf & vbCrLf &
                String.Join(vbCrLf, issues.Take(3)) &
                If(issues.Count > 3, vbCrLf & $"… 외 {issues.Count - 3}건", "")
            Return EduMsg.Show(msg, "시수 검산",
                               MessageBoxButtons.YesNo,
                               MessageBoxIcon.Exclamation) = DialogResult.Yes
        Catch ex As Exception
            Debug.WriteLine("저장전검산 오류: " & ex.ToString())
            ' A failing check lets the save go ahead instead of blocking it.
            Return True
        End Try
    End Function

    Private Function 검산용표(g As Integer) As DataTable
        Try
            Dim fp As FpSpread
            ' In all-grade mode the table is read from the combined sheet: for grade 3, 기준시수 comes
            ' from row 15, 편성시수 from row 16 and 증감시수 from row 17, at the columns given by
            ' GetSubjectMap.
            If currentGrade = "전" Then
                If fpSpreadAll Is Nothing OrElse fpSpreadAll.Sheets.Count = 0 Then Return Nothing
                Dim ss = fpSpreadAll.ActiveSheet
                Dim i0 = New Integer() {4, 9, 15, 20, 26, 31}
                Dim i1 = New Integer() {5, 10, 16, 21, 27, 32}
                Dim i2 = New Integer() {6, 11, 17, 22, 28, 33}
                Dim tt As New DataTable()
                tt.Columns.Add("학기구분", GetType(String))
                tt.Columns.Add("교과명", GetType(String))
                tt.Columns.Add("기준시수", GetType(Integer))
                tt.Columns.Add("증감시수", GetType(Integer))
                tt.Columns.Add("편성시수", GetType(Integer))
                For Each kv In GetSubjectMap(g)
                    ' The section is chosen by parity, so grades 1, 3 and 5 are 홀수학년.
                    tt.Rows.Add(
                        If(g Mod 2 = 1, "홀수학년", "짝수학년"),
                        kv.Value,
                        ParseSisuVal(GetCellValue(ss, i0(g - 1), kv.Key)),
                        ParseSisuVal(GetCellValue(ss, i2(g - 1), kv.Key)),
                        ParseSisuVal(GetCellValue(ss, i1(g - 1), kv.Key)))
                Next
                Return tt
            Else
                ' Grades 1–2 live on fpSpread12 and grades 3–6 on fpSpread36, the same split
                ' SaveGradeData uses.
                fp = If(g <= 2, fpSpread12, fpSpread36)
                If fp Is Nothing OrElse fp.Sheets.Count = 0 Then Return Nothing
                Return ExtractAdjustmentData(fp, g)
            End If
        Catch
            Return Nothing
        End Try
    End Function

    '/// startRow~endRow, startCol~endCol 셀을 "^" 구분 문자열로 직렬화
    Private Function SerializeFpA(s As SheetView, startRow As Integer, endRow As Integer, startCol As Integer, endCol As Integer) As String
        ' Every cell is preceded by a caret, so a 2×2 range gives "^a^b^c^d" and empty cells leave
        ' empty segments.
        Dim sb As New StringBuilder()
        For r = startRow To endRow
            For c = startCol To endCol
                sb.Append("^"c)
                sb.Append(GetCellValue(s, r, c))
            Next
        Next
        Return sb.ToString()
    End Function

    '/// SerializeFpA 로 만든 문자열을 같은 범위 셀에 복원
    Private Sub DeserializeFpA(s As SheetView, payload As String, startRow As Integer, endRow As Integer, startCol As Integer, endCol As Integer)
        If String.IsNullOrEmpty(payload) Then Return
        ' parts(0) is the empty text before the leading caret, hence idx starts at 1; a short
        ' payload leaves the remaining cells unchanged.
        Dim parts = payload.Split("^"c)
        Dim idx = 1
        For r = startRow To endRow
            For c = startCol To endCol
                If idx < parts.Length Then SetCellValue(s, r, c, parts(idx))
                idx += 1
            Next
        Next
    End Sub

    '/// grade 학년 현재 화면 → EasyEduDb로 저장
    '/// ownSectionOnly=True: "전학년" 저장 시 루프에서 호출 → 자기 학년 섹션만 저장
    Private Sub SaveGradeData(grade As Integer, Optional ownSectionOnly As Boolean = False)
        ' The spread must already hold this grade's data; in all-grade mode
        ' SyncAllToIndividualGrades fills it just before the call.
        Dim fp = If(grade <= 2, fpSpread12, fpSpread36)

        ' ── EasyEduDb DB 저장 (로컬 테이블) ──
        ' ownSectionOnly=True면 자기 섹션 한 줄만, False면 두 줄 다 (개별 학년 저장)
        Try
            ' DB 저장용 데이터 추출
            Dim dt = ExtractAdjustmentData(fp, grade)
            For Each row As DataRow In dt.Rows
                Debug.WriteLine($"시수조정DB [{grade}학년] {row("학기구분")} {row("교과명")}: 편성={row("편성시수")} 1학기={row("일학기시수")} 2학기={row("이학기시수")}")
            Next
            ' Section-only saves store just this grade's parity section under the grade and tyear;
            ' otherwise both sections of the grade pair are stored, e.g. grade 4 writes 홀수학년 under
            ' grade 3 and 짝수학년 under grade 4, each with the year from SectionYear.
            If ownSectionOnly Then
                EasyEduDb.Save시수조정(grade, tyear, FilterSection(dt, If(grade Mod 2 = 1, "홀수학년", "짝수학년")))
            Else
                Dim baseHolGrade = If(grade Mod 2 = 1, grade, grade - 1)
                EasyEduDb.Save시수조정(baseHolGrade, SectionYear(grade, True), FilterSection(dt, "홀수학년"))
                EasyEduDb.Save시수조정(baseHolGrade + 1, SectionYear(grade, False), FilterSection(dt, "짝수학년"))
            End If
        Catch ex As Exception
            ' Any failure marks the whole save as failed so OnSave keeps the unsaved state.
            Debug.WriteLine($"시수조정 DB 저장 실패: {ex.Message}")
            시수저장실패 = True
        End Try

        '현 화면 백업
        Try
            Dim bu = Path.Combine(basePath, "프로그램자료", "백업", "시수조정")
            Directory.CreateDirectory(bu)
            ' The name carries a minute-resolution timestamp, so saves of one grade within the
            ' same minute share a file name; backup errors are ignored and never mark the save as
            ' failed.
            Dim sfile = Path.Combine(bu, grade & "학년시수조정_" & DateTime.Now.ToString("yyyyMMdd_HHmm") & ".ss9")
            fp.Save(sfile, False)
        Catch : End Try
    End Sub

    '/// "전학년" 모드에서 저장: fpSpreadAll 의 6개 학년 데이터를 각각 반영하여 저장
    Private Sub SaveAllGradeData()
        SyncAllToIndividualGrades()
    End Sub

    '/// fpSpreadAll (전학년 통합) → 개별학년 fpSpread12/36 스프레드로 동기화 후 학년별 저장
    Private Sub SyncAllToIndividualGrades()
        If fpSpreadAll.Sheets.Count = 0 Then Return
        Dim all = fpSpreadAll.ActiveSheet

        Dim ratioRows = New Integer() {6, 11, 17, 22, 28, 33}
        Dim sem1Rows = New Integer() {5, 10, 16, 21, 27, 32}
        Dim sem2Rows = New Integer() {4, 9, 15, 20, 26, 31}

        ' Grades 3–6 share fpSpread36, so each grade reopens the file, which drops the previous
        ' grade's copied values after they were already saved.
        For g As Integer = 1 To 6
            Try
                Dim fp = If(g <= 2, fpSpread12, fpSpread36)
                Dim fName = If(g <= 2, "종합시수표저학년.ss9", "종합시수표고학년.ss9")
                Dim fPath = Path.Combine(basePath, "프로그램자료", fName)
                Dim fNameOld = If(g <= 2, "종합시수표저학년.ss7", "종합시수표고학년.ss7")
                Dim fPathOld = Path.Combine(basePath, "프로그램자료", fNameOld)
                ' The .ss9 file wins over the .ss7 one, and only the .ss7 one gets
                ' ApplyCleanStyle; if neither exists the spread keeps its current contents.
                If File.Exists(fPath) Then
                    fp.Open(fPath)
                ElseIf File.Exists(fPathOld) Then
                    fp.Open(fPathOld)
                    ApplyCleanStyle(fp, g)
                End If
                If fp.Sheets.Count = 0 Then Continue For
                Dim individual = fp.ActiveSheet

                Dim rr = ratioRows(g - 1)
                Dim s1 = sem1Rows(g - 1)
                Dim s2 = sem2Rows(g - 1)
                ' Odd grades land in rows 6, 5, 4 and even grades in rows 11, 10, 9; e.g. grade 4
                ' copies combined rows 22, 21, 20 into rows 11, 10, 9.
                Dim isOdd = (g Mod 2 = 1)
                Dim destR1 = If(isOdd, 6, 11)
                Dim destR2 = If(isOdd, 5, 10)
                Dim ratioR = If(isOdd, 4, 9)
                Dim colEnd = If(g <= 2, 13, 18)

                ' 열 6~colEnd 통합 스프레드 값을 개별 학년 스프레드로 복사
                For c As Integer = 6 To colEnd
                    Dim rr_val = GetCellValue(all, rr, c)
                    Dim s1_val = GetCellValue(all, s1, c)
                    Dim s2_val = GetCellValue(all, s2, c)
                    SetCellValue(individual, destR1, c, rr_val)
                    SetCellValue(individual, destR2, c, s1_val)
                    SetCellValue(individual, ratioR, c, s2_val)
                Next

                ' Only this grade's own section is saved, so odd and even grades sharing a spread
                ' do not overwrite each other's section.
                SaveGradeData(g, True)
            Catch ex As Exception
                ' One failing grade is flagged but the remaining grades are still processed.
                Debug.WriteLine($"SyncAllToIndividual {g}학년 실패: {ex.Message}")
                시수저장실패 = True
            End Try
        Next
        ' "전학년" 뷰에서는 통합 스프레드만 표시
        Try
            fpSpread12.Visible = False
            fpSpread36.Visible = False
            If fpSpreadAll IsNot Nothing Then
                fpSpreadAll.Visible = True
                fpSpreadAll.BringToFront()
            End If
        Catch
        End Try
    End Sub

    '/// 연간 시수를 학기 표로 복사한 뒤 수업일수 또는 주수 비율로 학기배분.
    '/// forceRatio=False 이면 저장된 학기배분을 다시 덮어씀.
    Private Sub CalcSemesterSplit(Optional forceRatio As Boolean = False)
        If fpSpreadAll.Sheets.Count = 0 Then Return
        Dim s = fpSpreadAll.ActiveSheet

        ' 비율 라벨
        SetCellValue(s, 51, 2, If(ratioUseSchoolDays, "수업일수비례 (" & CInt(sem1SchoolDays / Math.Max(totalSchoolDays, 1) * 100) & ":" & CInt(100 - Math.Round(sem1SchoolDays / Math.Max(totalSchoolDays, 1) * 100)) & ")", ratio1 & "/" & ratio2))

        ' Annual rows of the combined sheet are copied into the annual rows of the semester block,
        ' columns 6–13 for grades 1–2 and 6–18 for the rest.
        CopyAnnualToLower(s, 5, 56, 6, 13)
        CopyAnnualToLower(s, 10, 61, 6, 13)
        CopyAnnualToLower(s, 16, 67, 6, 18)
        CopyAnnualToLower(s, 21, 72, 6, 18)
        CopyAnnualToLower(s, 27, 78, 6, 18)
        CopyAnnualToLower(s, 32, 83, 6, 18)

        If ratioUseSchoolDays Then
            CalcBySchoolDays(s)
        Else
            CalcByWeeks(s)
        End If

        ' ForceRatioHeadless passes True to keep the freshly computed split; otherwise stored
        ' splits replace it where they still fit.
        If Not forceRatio Then Overlay저장된학기배분(s)
    End Sub

    '/// 전학년 화면 학기행표(row 0-based): (학년, 전체행, 1학기행, 2학기행, 마지막열)
    Private Shared Function 학기행표() As Integer()()
        Return New Integer()() {
            New Integer() {1, 56, 54, 55, 13},
            New Integer() {2, 61, 59, 60, 13},
            New Integer() {3, 67, 65, 66, 18},
            New Integer() {4, 72, 70, 71, 18},
            New Integer() {5, 78, 76, 77, 18},
            New Integer() {6, 83, 81, 82, 18}
        }
    End Function

    '/// DB에 저장된 학기배분을 "학년|교과명" → {1학기, 2학기, 편성} 으로 읽음
    Private Function Load저장된학기배분() As Dictionary(Of String, Integer())
        Dim result As New Dictionary(Of String, Integer())
        For g As Integer = 1 To 6
            Try
                Dim section = If(g Mod 2 = 1, "홀수학년", "짝수학년")
                ' When a grade has no rows, its pair's table is read instead, because a full grade
                ' save stores both sections of the pair.
                Dim dt = EasyEduDb.Get시수조정(g, tyear)
                If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                    Dim pairGrade = If(g Mod 2 = 1, g + 1, g - 1)
                    dt = EasyEduDb.Get시수조정(pairGrade, tyear)
                End If
                If dt Is Nothing OrElse dt.Rows.Count = 0 Then Continue For
                If Not dt.Columns.Contains("일학기시수") Then Continue For
                For Each row As DataRow In dt.Rows
                    ' Only rows of this grade's parity section are kept, so the odd and even
                    ' grades of a pair get separate entries.
                    If row("학기구분").ToString() <> section Then Continue For
                    Dim sem1 As Integer = 0
                    Dim sem2 As Integer = 0
                    Dim annual As Integer = 0
                    Integer.TryParse(row("일학기시수").ToString(), sem1)
                    Integer.TryParse(row("이학기시수").ToString(), sem2)
                    Integer.TryParse(row("편성시수").ToString(), annual)
                    ' Splits whose halves sum to zero or less are ignored; keys are the grade, "|"
                    ' and the trimmed subject name.
                    If sem1 + sem2 <= 0 Then Continue For
                    result(g & "|" & row("교과명").ToString().Trim()) = New Integer() {sem1, sem2, annual}
                Next
            Catch
            End Try
        Next
        Return result
    End Function

    '/// 저장된 학기배분(1학기/2학기 시수)을 화면에 재오버레이.
    '/// 1학기+2학기 합이 현재 연간 시수와 같을 때만 덮어씀.
    Private Sub Overlay저장된학기배분(s As SheetView)
        Try
            Dim saved = Load저장된학기배분()
            If saved.Count = 0 Then Return
            For Each t In 학기행표()
                Dim g = t(0), allRow = t(1), sem1Row = t(2), sem2Row = t(3), lastCol = t(4)
                ' Grades 3 and 4 leave column 11 out of both the overlay and the semester totals.
                Dim skipCol As Integer
                Select Case g
                    Case 3, 4
                        skipCol = 11
                    Case Else
                        skipCol = -1
                End Select
                Dim changed = False
                For Each kv In GetSubjectMapAll(g)
                    Dim col = kv.Value
                    If col = skipCol Then Continue For
                    Dim v As Integer() = Nothing
                    If Not saved.TryGetValue(g & "|" & kv.Key, v) Then Continue For
                    Dim annual = CInt(Val(GetCellValue(s, allRow, col)))
                    If annual <= 0 Then Continue For
                    ' A stored split is used only if it still adds up, e.g. 34+34 with annual 68
                    ' is applied, but after the annual becomes 70 the computed split stays.
                    If v(0) + v(1) <> annual Then Continue For
                    ' For subjects whose name starts with 학교자율, a stored split is applied only
                    ' when one half is zero.
                    If kv.Key.StartsWith("학교자율") AndAlso v(0) > 0 AndAlso v(1) > 0 Then Continue For
                    SetCellValue(s, sem1Row, col, v(0).ToString())
                    SetCellValue(s, sem2Row, col, v(1).ToString())
                    changed = True
                Next
                ' Totals are recomputed only for grades where a cell was overwritten.
                If changed Then RecalcSemesterSum(s, sem1Row, sem2Row, 6, lastCol - 1, lastCol, skipCol)
            Next
        Catch
        End Try
    End Sub

    '/// 현재 화면의 학기배분을 "학년|교과명" → {1학기, 2학기, 연간} 으로 읽음
    Private Function Read화면학기배분() As Dictionary(Of String, Integer())
        Dim result As New Dictionary(Of String, Integer())
        Try
            If fpSpreadAll Is Nothing OrElse fpSpreadAll.Sheets.Count = 0 Then Return result
            Dim s = fpSpreadAll.ActiveSheet
            For Each t In 학기행표()
                Dim g = t(0), allRow = t(1), sem1Row = t(2), sem2Row = t(3)
                For Each kv In GetSubjectMapAll(g)
                    Dim col = kv.Value
                    Dim v1 = GetCellValue(s, sem1Row, col)
                    Dim v2 = GetCellValue(s, sem2Row, col)
                    ' Only cells with both semester values present are recorded; the annual value
                    ' is read from the row in 학기행표 without that check.
                    If Not 없는칸(v1) AndAlso Not 없는칸(v2) AndAlso v1 <> "" AndAlso v2 <> "" Then
                        result(g & "|" & kv.Key) = New Integer() {CInt(Val(v1)), CInt(Val(v2)), CInt(Val(GetCellValue(s, allRow, col)))}
                    End If
                Next
            Next
        Catch
        End Try
        Return result
    End Function

    '/// 화면 → 저장값 순으로 합이 annual 과 맞는 학기배분을 찾음
    Private Function TryGet학기배분(scr As Dictionary(Of String, Integer()), saved As Dictionary(Of String, Integer()), g As Integer, name As String, annual As Integer, ByRef sem1 As Integer, ByRef sem2 As Integer) As Boolean
        If annual <= 0 Then Return False
        Dim key = g & "|" & name
        Dim v As Integer() = Nothing
        ' The screen value wins over the stored one, and each is accepted only when its halves sum
        ' to annual, e.g. 30+38 for annual 68.
        If scr IsNot Nothing AndAlso scr.TryGetValue(key, v) AndAlso v(0) + v(1) = annual Then
            sem1 = v(0)
            sem2 = v(1)
            Return True
        ElseIf saved IsNot Nothing AndAlso saved.TryGetValue(key, v) AndAlso v(0) + v(1) = annual Then
            sem1 = v(0)
            sem2 = v(1)
            Return True
        Else
            Return False
        End If
    End Function

    Friend Sub SaveAllHeadless()
        ' Runs the full save without prompt, error box or toast.
        OnSave(Nothing, EventArgs.Empty)
    End Sub

    Friend Sub ForceRatioHeadless()
        CalcSemesterSplit(True)
    End Sub

    Friend Function Dump학기배분() As List(Of String)
        Dim lines As New List(Of String)
        Try
            For Each kv In Read화면학기배분()
                ' Each line is "grade|subject|semester 1|semester 2|annual"; an exception adds an
                ' "오류:" line instead of throwing.
                lines.Add(kv.Key & "|" & kv.Value(0) & "|" & kv.Value(1) & "|" & kv.Value(2))
            Next
        Catch ex As Exception
            lines.Add("오류: " & ex.Message)
        End Try
        Return lines
    End Function

    Private Function IsRatioLabelRow(s As SheetView, r As Integer) As Boolean
        Try
            Dim v As Object = s.Cells(r, 4).Value
            ' Column 4 must read 증감비율 once spaces are removed; an unreadable cell counts as no
            ' match.
            Return v IsNot Nothing AndAlso v.ToString().Replace(" ", "").Trim() = "증감비율"
        Catch
            Return False
        End Try
    End Function

    Private Sub CopyAnnualToLower(s As SheetView, srcRow As Integer, destRow As Integer, colStart As Integer, colEnd As Integer)
        For c = colStart To colEnd
            SetCellValue(s, destRow, c, GetCellValue(s, srcRow, c))
        Next
    End Sub

    '/// 주수 비율(ratio1:ratio2)로 학년별 학기배분
    Private Sub CalcByWeeks(s As SheetView)
        Dim w2 = ratio2
        ' Rows and columns mirror 학기행표; grade 1 uses its own routine without the total, and grades
        ' 3 and 4 pass 11 as the excluded column, matching the overlay.
        Dim total = ratio1 + ratio2
        SplitGradeByWeeks_Grade1(s, 56, 54, 55, 6, 12, 13, w2)
        SplitGradeByWeeks(s, 61, 59, 60, 6, 12, 13, w2, total, -1)
        SplitGradeByWeeks(s, 67, 65, 66, 6, 17, 18, w2, total, 11)
        SplitGradeByWeeks(s, 72, 70, 71, 6, 17, 18, w2, total, 11)
        SplitGradeByWeeks(s, 78, 76, 77, 6, 17, 18, w2, total, -1)
        SplitGradeByWeeks(s, 83, 81, 82, 6, 17, 18, w2, total, -1)
    End Sub
End Class
End Namespace

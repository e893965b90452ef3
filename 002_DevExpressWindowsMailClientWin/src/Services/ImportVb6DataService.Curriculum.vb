' Imports spreadsheet curriculum and holiday data from a per-grade folder tree under basePath into
' EasyEduDb, and fills the 관련영역 table from the web when its local copy is empty. Import교육과정내용
' walks every grade, semester and subject, loads each .ss7 file with LoadSpreadFile, and detects
' one of three column layouts. It turns the rows into a fixed 22-column DataTable and saves it,
' plus a JSON copy of the sheet for P81 and C50 files. RunImportAllCategories runs RunImportAll,
' Import공휴일 and Import관련영역마스터 in that order. All import methods share basePath, tyear and the
' successCount/failCount tallies, and report through Log and UpdateProgress.
Imports System.IO
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules


Namespace Services
    Partial Public Class ImportVb6DataService

        ' ═══ 설정 ═══

        ' ── 통계 ──

        ' ── 이벤트 ──
        Public Delegate Sub ProgressChangedEventHandler(category As String, detail As String, percent As Integer)
        Public Delegate Sub LogMessageEventHandler(message As String)
        Public Delegate Sub ImportCompletedEventHandler(totalSuccess As Integer, totalFail As Integer)

        Private Structure JeondamEntry
            Public 주차 As Integer
            Public 요일 As String
            Public 교시 As Integer
            Public 과목 As String
            Public 학년 As Integer
            Public 반 As Integer
            Public 구분 As String
            Public 날짜 As String
        End Structure

        ' ═══════════════════════════════════════════
        '  교육과정내용 가져오기
        ' ═══════════════════════════════════════════

        Private Sub Import교육과정내용()
            Log("── 교육과정내용 가져오기 ──")
            ' Grades 1 to 6 and semesters 1 and 2 are fixed, and subject codes come per grade from
            ' GetSubjectCodes, so each (grade, semester, subject) triple is one file attempt.
            For grade As Integer = 1 To 6
                Dim subjectCodes As String() = GetSubjectCodes(grade)

                Dim semesters As Integer() = {1, 2}
                For Each semester As Integer In semesters
                    ' hakgi is the semester label, such as 2학기, passed to Save교육과정, Save교육과정2 and
                    ' the log lines.
                    Dim hakgi As String = semester & "학기"

                    For Each subjCode As String In subjectCodes
                        Dim subjName As String = GetSubjectName(subjCode)
                        UpdateProgress("교육과정내용", grade & "학년 " & hakgi & " " & subjName)

                        Try
                            ' {grade}{semester}학기{subjCode}.ss7
                            Dim ss7Name As String = grade & semester & "학기" & subjCode & ".ss7"
                            ' Grade and semester are joined with no separator: grade 1, semester 2
                            ' and code 융 give basePath\1학년교육과정\교육과정내용\12학기융.ss7.
                            Dim ss7Path As String = Path.Combine(basePath, grade & "학년교육과정", "교육과정내용", ss7Name)

                            ' When the plain file is missing, the same name with a 완 suffix is
                            ' tried; if neither exists the subject is skipped silently, counting
                            ' as neither a success nor a failure.
                            If Not File.Exists(ss7Path) Then
                                ' 완료파일 패턴: *완.ss7 (예: 1학기바르완.ss7)
                                Dim wanfiName As String = grade & semester & "학기" & subjCode & "완.ss7"
                                Dim wanfiPath As String = Path.Combine(basePath, grade & "학년교육과정", "교육과정내용", wanfiName)
                                If File.Exists(wanfiPath) Then
                                    ss7Path = wanfiPath
                                Else
                                    Continue For
                                End If
                            End If

                            Dim sheet As SheetView = LoadSpreadFile(ss7Path)
                            ' An unreadable spreadsheet counts as one failure, and nothing is
                            ' saved for that subject.
                            If sheet Is Nothing Then failCount += 1 : Continue For

                            ' 레이아웃 감지: 기본=P81행 / C50 / 레거시
                            Dim layoutType As String = DetectCurriLayout(sheet)

                            ' DataTable 생성
                            Dim dt As New DataTable()
                            ' All three layouts fill the same 22 string columns, so the saved
                            ' table has the same shape whatever the layout; a column a layout has
                            ' no source for is set to an empty string.
                            dt.Columns.Add("순번", GetType(String))
                            dt.Columns.Add("단원명", GetType(String))
                            dt.Columns.Add("차시", GetType(String))
                            dt.Columns.Add("학습주제", GetType(String))
                            dt.Columns.Add("쪽수", GetType(String))
                            dt.Columns.Add("교과서활용", GetType(String))
                            dt.Columns.Add("실험실습활용", GetType(String))
                            dt.Columns.Add("평가활용", GetType(String))
                            dt.Columns.Add("핵심역량", GetType(String))
                            dt.Columns.Add("준비물", GetType(String))
                            dt.Columns.Add("관련영역1", GetType(String))
                            dt.Columns.Add("관련영역2", GetType(String))
                            dt.Columns.Add("관련영역3", GetType(String))
                            dt.Columns.Add("관련영역전체", GetType(String))
                            dt.Columns.Add("시수", GetType(String))
                            dt.Columns.Add("교사명", GetType(String))
                            dt.Columns.Add("활동내용", GetType(String))
                            dt.Columns.Add("활동유형", GetType(String))
                            dt.Columns.Add("사이트1", GetType(String))
                            dt.Columns.Add("사이트2", GetType(String))
                            dt.Columns.Add("사이트3", GetType(String))
                            dt.Columns.Add("비고", GetType(String))

                            ' rowCount counts added rows for the log and the success check; seq
                            ' numbers 순번 from 1 within this file; prevIlyeondanwonmyeong carries
                            ' the last legacy col1 value down to later rows and starts empty for
                            ' each file.
                            Dim rowCount As Integer = 0
                            Dim seq As Integer = 0
                            Dim prevIlyeondanwonmyeong As String = ""

                            For r As Integer = 0 To sheet.RowCount - 1
                                ' Each branch either skips the row with Continue For or assigns
                                ' dr, so the merge step below always has a row; skipped rows do
                                ' not advance seq, so 순번 has no gaps.
                                Dim dr As DataRow = Nothing

                                If layoutType = "P81" Then
                                    ' ── 기본 레이아웃 ──
                                    ' 열(22)=단원명, Y열(24)=일련번호, AB열(27)=차시, AF열(31)=학습주제
                                    ' 윈도우즈 탭 순서: 차시→단원명→학습주제→쪽수→교과서활용→실험실습→평가활용→핵심역량→시수→활동내용→비고(+준비물/관련영역)
                                    Dim pVal As String = SafeGet(sheet, r, 22)        ' 열(22) = 단원명
                                    Dim yIlyeon As String = SafeGet(sheet, r, 24)     ' Y열(24) = 일련번호
                                    Dim abVal As String = SafeGet(sheet, r, 27)       ' AB열(27) = 차시
                                    Dim aeVal As String = SafeGet(sheet, r, 31)       ' AF열(31) = 학습주제(핵심내용)
                                    ' 스킵: AF열(학습주제)+일련번호+차시 모두 빈 행
                                    If aeVal.Trim() = "" AndAlso yIlyeon.Trim() = "" AndAlso abVal.Trim() = "" Then Continue For
                                    ' "필요시" 포함 + 일련번호·학습주제 빈 행 건너뜀
                                    If pVal.Contains("필요시") AndAlso yIlyeon.Trim() = "" AndAlso aeVal.Trim() = "" Then Continue For

                                    ' Rows reach here only if at least one of 학습주제, 일련번호 or 차시 is
                                    ' non-blank, and only if they are not 필요시 rows with both 일련번호
                                    ' and 학습주제 blank; such a row is dropped even when it has a 차시.
                                    seq += 1

                                    dr = dt.NewRow()
                                    dr("순번") = seq.ToString()
                                    ' 단원명 = Y열(일련번호) 우선, 비어있으면 열(22) fallback
                                    dr("단원명") = If(yIlyeon <> "", yIlyeon, pVal)
                                    dr("차시") = abVal  ' 차시 = AB열(단일값)
                                    dr("학습주제") = aeVal  ' 학습주제 = 핵심내용(AF, 단일값)
                                    dr("쪽수") = SafeGet(sheet, r, 36)  ' AK열(37-based) = 쪽수
                                    dr("교과서활용") = SafeGet(sheet, r, 40)  ' AO열(41-based) = 교과서활용
                                    dr("실험실습활용") = ""  ' 데이터 소스 없음
                                    dr("평가활용") = SafeGet(sheet, r, 45)  ' AT열(46-based) = 평가활용
                                    dr("핵심역량") = SafeGet(sheet, r, 39)  ' AN열(40-based) = 핵심역량
                                    dr("준비물") = SafeGet(sheet, r, 38)  ' AM열(39-based) = 준비물
                                    dr("관련영역1") = SafeGet(sheet, r, 41)
                                    dr("관련영역2") = SafeGet(sheet, r, 42)
                                    dr("관련영역3") = SafeGet(sheet, r, 43)
                                    ' 시수 takes column 44 when it is non-blank; otherwise it is 1
                                    ' whenever 차시 is non-empty, and empty when 차시 is empty.
                                    ' Example: column 44 blank and 차시 '3' gives '1', not '3'.
                                    dr("시수") = If(SafeGet(sheet, r, 44).Trim() <> "", SafeGet(sheet, r, 44), If(abVal <> "", "1", ""))  ' AS열(45-based) = 시수
                                    dr("교사명") = ""  ' 교과서 행 — 교사명 없음
                                    dr("활동내용") = SafeGet(sheet, r, 34)  ' AI열(35-based) = 활동내용
                                    dr("활동유형") = SafeGet(sheet, r, 29)  ' AD열(30-based) = 활동유형
                                    dr("사이트1") = ""
                                    dr("사이트2") = ""
                                    dr("사이트3") = ""
                                    dr("비고") = SafeGet(sheet, r, 46)  ' AU열(47-based)

                                ElseIf layoutType = "C50" Then
                                    ' C50레이아웃
                                    ' 윈도우즈 탭 순서에 맞게 열 재배치: 차시→단원명→학습주제→쪽수→교과서활용→실험실습→평가활용→핵심역량→시수→활동내용→비고(+준비물/관련영역)
                                    Dim cA As String = SafeGet(sheet, r, 1)   ' 마이그 col0 → ss col1 = 단원명
                                    Dim cC As String = SafeGet(sheet, r, 3)   ' 마이그 col2 → ss col3 = 학습주제
                                    Dim cD As String = SafeGet(sheet, r, 4)   ' 마이그 col3 → ss col4 = 차시
                                    ' A row is skipped only when columns 1, 3 and 4 are all blank,
                                    ' or when column 1 or column 3 contains the text 버튼 부호변경.
                                    If cA.Trim() = "" AndAlso cC.Trim() = "" AndAlso cD.Trim() = "" Then Continue For
                                    If cA.Contains("버튼 부호변경") OrElse cC.Contains("버튼 부호변경") Then Continue For

                                    seq += 1

                                    dr = dt.NewRow()
                                    dr("순번") = seq.ToString()
                                    dr("단원명") = cA  ' 마이그 col0 → ss col1
                                    dr("차시") = cD   ' 마이그 col3 → ss col4
                                    dr("학습주제") = cC  ' 마이그 col2 → ss col3
                                    dr("쪽수") = SafeGet(sheet, r, 6)  ' 마이그 col5 → ss col6
                                    dr("교과서활용") = ""  ' 데이터 소스 없음
                                    dr("실험실습활용") = ""  ' 데이터 소스 없음
                                    dr("평가활용") = SafeGet(sheet, r, 13)  ' 마이그 col12 → ss col13
                                    dr("핵심역량") = SafeGet(sheet, r, 9)  ' 마이그 col8 → ss col9
                                    dr("준비물") = SafeGet(sheet, r, 7)  ' 마이그 col6 → ss col7
                                    dr("관련영역1") = SafeGet(sheet, r, 10)  ' 마이그 col9 → ss col10
                                    dr("관련영역2") = SafeGet(sheet, r, 11)   ' 마이그 col10 → ss col11
                                    dr("관련영역3") = SafeGet(sheet, r, 12)  ' 마이그 col11 → ss col12
                                    ' The C50 branch has no 시수 source, so any non-empty 차시 yields
                                    ' 1.
                                    dr("시수") = If(cD <> "", "1", "")
                                    dr("교사명") = ""
                                    dr("활동내용") = SafeGet(sheet, r, 8)  ' 마이그 col7 → ss col8
                                    dr("활동유형") = SafeGet(sheet, r, 5)  ' 마이그 col4 → ss col5
                                    dr("사이트1") = ""
                                    dr("사이트2") = ""
                                    dr("사이트3") = ""
                                    dr("비고") = SafeGet(sheet, r, 15)  ' 마이그 col14 → ss col15

                                Else
                                    ' ── 레거시 레이아웃: 윈도우즈 탭 순서에 맞게 열 재배치 ──
                                    ' col1이 있으면 단원명으로 보관, 이후 행에 상속
                                    Dim curriCol0 As String = SafeGet(sheet, r, 0)
                                    Dim curriCol1 As String = SafeGet(sheet, r, 1)
                                    Dim curriCol2 As String = SafeGet(sheet, r, 2)
                                    Dim curriCol3 As String = SafeGet(sheet, r, 3)
                                    Dim curriCol4 As String = SafeGet(sheet, r, 4)
                                    Dim curriCol5 As String = SafeGet(sheet, r, 5)
                                    Dim curriCol7 As String = SafeGet(sheet, r, 7)

                                    ' Columns 2 and 4 are left out of this emptiness test, so a
                                    ' row that holds only a 차시 value is skipped.
                                    If String.IsNullOrWhiteSpace(curriCol0) AndAlso
                                       String.IsNullOrWhiteSpace(curriCol1) AndAlso
                                       String.IsNullOrWhiteSpace(curriCol3) AndAlso
                                       String.IsNullOrWhiteSpace(curriCol5) AndAlso
                                       String.IsNullOrWhiteSpace(curriCol7) Then Continue For

                                    ' A non-empty col1 updates the inherited value before it is
                                    ' used, so the row that brings in a new col1 already uses it.
                                    If curriCol1 <> "" Then prevIlyeondanwonmyeong = curriCol1

                                    ' 단원명: col5 > col3 > col1(상속)
                                    Dim ilyeondanwonmyeong As String = prevIlyeondanwonmyeong
                                    ' Later assignments win, giving col5 over col3 over the
                                    ' inherited col1. Trace: row A has col1 'U1' and gets 'U1';
                                    ' row B has only col3 'T' and gets 'T'; row C has none of
                                    ' col1, col3 or col5 but has col7, and gets 'U1'.
                                    If curriCol3 <> "" Then ilyeondanwonmyeong = curriCol3
                                    If curriCol5 <> "" Then ilyeondanwonmyeong = curriCol5

                                    ' 차시: col4 > col2
                                    Dim cha_si As String = curriCol2
                                    ' A non-empty col4 replaces col2; values are not trimmed here,
                                    ' so a space in col4 still wins.
                                    If curriCol4 <> "" Then cha_si = curriCol4

                                    seq += 1

                                    dr = dt.NewRow()
                                    dr("순번") = seq.ToString()
                                    dr("단원명") = ilyeondanwonmyeong
                                    dr("차시") = cha_si
                                    dr("학습주제") = curriCol7
                                    dr("쪽수") = SafeGet(sheet, r, 6)
                                    ' Columns 8 to 15 are read only when the sheet is wide enough;
                                    ' on narrower legacy sheets those fields stay empty.
                                    dr("교과서활용") = If(sheet.ColumnCount > 8, SafeGet(sheet, r, 8), "")
                                    dr("실험실습활용") = If(sheet.ColumnCount > 9, SafeGet(sheet, r, 9), "")
                                    dr("평가활용") = If(sheet.ColumnCount > 10, SafeGet(sheet, r, 10), "")
                                    dr("핵심역량") = If(sheet.ColumnCount > 11, SafeGet(sheet, r, 11), "")
                                    dr("준비물") = If(sheet.ColumnCount > 12, SafeGet(sheet, r, 12), "")
                                    dr("관련영역1") = If(sheet.ColumnCount > 13, SafeGet(sheet, r, 13), "")
                                    dr("관련영역2") = If(sheet.ColumnCount > 14, SafeGet(sheet, r, 14), "")
                                    dr("관련영역3") = If(sheet.ColumnCount > 15, SafeGet(sheet, r, 15), "")
                                    dr("시수") = If(cha_si <> "", "1", "")
                                    dr("교사명") = ""
                                    dr("활동내용") = ""
                                    dr("활동유형") = ""
                                    dr("사이트1") = ""
                                    dr("사이트2") = ""
                                    dr("사이트3") = ""
                                    dr("비고") = ""
                                End If

                                ' 관련영역전체 = 관련영역1,2,3 합침
                                Dim regionList As New List(Of String)
                                ' Only non-empty region values are joined, in order, with a comma
                                ' and no space: 'x', '', 'z' gives 'x,z', and three empty values
                                ' give an empty string.
                                If dr("관련영역1").ToString() <> "" Then regionList.Add(dr("관련영역1").ToString())
                                If dr("관련영역2").ToString() <> "" Then regionList.Add(dr("관련영역2").ToString())
                                If dr("관련영역3").ToString() <> "" Then regionList.Add(dr("관련영역3").ToString())
                                dr("관련영역전체") = String.Join(",", regionList)

                                dt.Rows.Add(dr)
                                rowCount += 1
                            Next

                            ' 저장: '융' → '학'(학교자율)으로 매핑
                            Dim saveHakgi As String = GetSubjectName(subjCode)
                            Dim saveSubjCode As String = subjCode
                            Dim saveSubjName As String = saveHakgi
                            ' Subject code 융 is stored under code 학 with a fixed name; every other
                            ' code keeps its own code and the name from GetSubjectName.
                            If subjCode = "융" Then
                                saveSubjCode = "학"
                                saveSubjName = "학자(학교자율)"
                            End If
                            ' Save교육과정 is called even when rowCount is 0, so a file with no usable
                            ' rows still passes an empty table to the save.
                            EasyEduDb.Save교육과정(grade, hakgi, saveSubjCode, saveSubjName, tyear, dt)

                            ' Success is counted only when rows were produced; an empty result
                            ' counts as neither a success nor a failure.
                            If rowCount > 0 Then
                                Log("  " & grade & "학년 " & hakgi & " " & saveSubjName & "(" & saveSubjCode & ")[" & layoutType & "]: " & rowCount & "건")
                                successCount += 1
                            End If

                            ' 교육과정2 저장: P81/C50 모두 SheetToJson 으로 저장
                            If (layoutType = "P81" OrElse layoutType = "C50") AndAlso rowCount > 0 Then
                                Try
                                    Dim json As String = CurriculumGridJson.SheetToJson(sheet, 0, -1)
                                    ' A null result, or JSON of 10 characters or fewer, is not
                                    ' saved.
                                    If json IsNot Nothing AndAlso json.Length > 10 Then
                                        EasyEduDb.Save교육과정2(grade, hakgi, saveSubjCode, saveSubjName, tyear, json)
                                    End If
                                Catch ex As Exception
                                    Log("  " & grade & "학년 " & hakgi & " " & saveSubjCode & " 교육과정2 저장 오류: " & ex.Message)
                                End Try
                            End If

                        Catch ex As Exception
                            ' Any other exception for this subject is logged with the raw subject
                            ' code and counted as one failure, and the loop goes on with the next
                            ' subject.
                            Log("  " & grade & "학년 " & hakgi & " " & subjCode & " 오류: " & ex.Message)
                            failCount += 1
                        End Try
                    Next
                Next
            Next
        End Sub

        ' ═══════════════════════════════════════════
        '  7. 공휴일 가져오기
        ' ═══════════════════════════════════════════

        Public Sub Import공휴일()
            Log("── 공휴일 가져오기 ──")
            ' Each grade reads basePath\{grade}학년교육과정\{grade}학년공휴일.dat; a missing file is logged
            ' and skipped without counting, while a file that fails to load counts as a failure.
            For grade As Integer = 1 To 6
                Try
                    Dim gonghyugilPath As String = Path.Combine(basePath, grade & "학년교육과정", grade & "학년공휴일.dat")
                    If Not File.Exists(gonghyugilPath) Then
                        Log("  " & grade & "학년: 파일 없음")
                        Continue For
                    End If

                    Dim sheet As SheetView = LoadSpreadFile(gonghyugilPath)
                    If sheet Is Nothing Then
                        Log("  " & grade & "학년: 로드 실패")
                        failCount += 1
                        Continue For
                    End If

                    Dim dt As New DataTable()
                    dt.Columns.Add("날짜", GetType(String))
                    dt.Columns.Add("요일", GetType(String))
                    dt.Columns.Add("휴일명", GetType(String))
                    dt.Columns.Add("비고", GetType(String))

                    Dim count As Integer = 0
                    ' Column 1 holds the date and goes through FormatDate, column 2 is the weekday
                    ' input to 요일맞춤, column 3 is the holiday name and column 4 the remark.
                    For r As Integer = 0 To sheet.RowCount - 1
                        Dim 날짜 As String = FormatDate(SafeGet(sheet, r, 1))
                        Dim 휴일명 As String = SafeGet(sheet, r, 3)
                        ' A row is kept only when both the formatted date and the name are
                        ' non-blank.
                        If String.IsNullOrWhiteSpace(날짜) OrElse String.IsNullOrWhiteSpace(휴일명) Then Continue For

                        Dim dr As DataRow = dt.NewRow()
                        dr("날짜") = 날짜
                        dr("요일") = 요일맞춤(날짜, SafeGet(sheet, r, 2))
                        dr("휴일명") = 휴일명
                        dr("비고") = SafeGet(sheet, r, 4)
                        dt.Rows.Add(dr)
                        count += 1
                    Next

                    ' Nothing is saved for a grade with no valid rows, and no success is counted
                    ' for it.
                    If count > 0 Then
                        EasyEduDb.Save공휴일(grade, dt)
                        ' 학교 공통 scope에도 저장
                        Try
                            ' The same table is also saved under grade 0. This runs once for each
                            ' grade that has rows, in grade order, and a failure here is only
                            ' logged, without affecting that grade's own save or its success
                            ' count.
                            EasyEduDb.Save공휴일(0, dt)
                            Log("  " & grade & "학년: " & count & "건 저장 (학교공통에도 반영)")
                        Catch
                            Log("  " & grade & "학년: " & count & "건 저장 (학교공통 반영 실패)")
                        End Try
                        successCount += 1
                    Else
                        Log("  " & grade & "학년: 데이터 없음")
                    End If
                Catch ex As Exception
                    Log("  " & grade & "학년 오류: " & ex.Message)
                    failCount += 1
                End Try
            Next
        End Sub

        ' ═══════════════════════════════════════════
        '  8. 모든 카테고리 가져오기
        ' ═══════════════════════════════════════════

        Public Sub RunImportAllCategories()
            ' These eight category names go to RunImportAll; holidays and the 관련영역 master run
            ' after RunImportAll returns, in that fixed order.
            Dim categories As New List(Of String) From {
                "학사일정", "학교행사", "학년행사",
                "종합시수표", "기본시간표", "연간시간표",
                "고정시간", "교육과정내용"
            }
            RunImportAll(categories)
            ' 공휴일은 RunImportAll에 포함되지 않으므로 추가 실행
            Import공휴일()
            ' 관련영역 마스터 — EasyEdu 웹사이트(K_kan)에서 당해 학년 0건이면 자동 채움
            Import관련영역마스터()
        End Sub

        ''' <summary>관련영역 마스터 — 로컬에 이미 있으면 유지, 0건이면 웹 K_kan 에서 채움.
        ''' 실패해도 이관은 정상.</summary>
        Private Sub Import관련영역마스터()
            Log("── 관련영역 마스터 자동 채움 (웹 K_kan) ──")
            ' WebSido and WebSchool take precedence; otherwise the trimmed AppSettings values are
            ' used, with Nothing treated as empty. If either value ends up empty, the step is
            ' skipped for every grade.
            Dim ksi As String = If(WebSido <> "", WebSido, If(AppSettings.gCity, "").Trim())
            Dim kgyo As String = If(WebSchool <> "", WebSchool, If(AppSettings.gSchool, "").Trim())
            If ksi = "" OrElse kgyo = "" Then
                Log("  건너뜀: 학교 정보(시도/학교명) 없음")
                Return
            End If
            For grade As Integer = 1 To 6
                Try
                    ' 해당 학년 데이터 없으면 건너뜀 (가드)
                    Dim hasDat = File.Exists(Path.Combine(basePath, grade & "학년교육과정", grade & "학년학사일정.dat"))
                    If Not hasDat AndAlso GetClassFolders(grade).Count = 0 Then Continue For

                    ' 로컬에 이미 있으면 건드리지 않음(받아온 데이터 유지)
                    Dim localCount As Integer = 0
                    Using conn = EasyEduDb.GetConnection()
                        ' The count uses its own connection, and any existing row for the grade
                        ' leaves that grade untouched.
                        Using cmd As New SQLite.SQLiteCommand("SELECT COUNT(*) FROM 관련영역 WHERE 학년=" & grade, conn)
                            localCount = Convert.ToInt32(cmd.ExecuteScalar())
                        End Using
                    End Using
                    If localCount > 0 Then
                        Log("  " & grade & "학년: 로컬 " & localCount & "건 있음 — 유지")
                        Continue For
                    End If

                    ' 웹 K_kan 에서 당해 학년 행 가져옴 → 로컬 저장
                    Dim rows = EasyEduWebApi.Load관련영역FromWeb(ksi, kgyo, grade & "학년")
                    ' A null or empty web result leaves the table empty for that grade.
                    If rows Is Nothing OrElse rows.Count = 0 Then
                        Log("  " & grade & "학년: 웹 K_kan 0건 — 채움 없음")
                        Continue For
                    End If

                    Dim saved As Integer = 0
                    Using conn = EasyEduDb.GetConnection()
                        ' All inserts for a grade share one transaction that is committed only
                        ' after the loop, so an exception part-way skips the commit and goes to
                        ' the per-grade Catch.
                        Using tx = conn.BeginTransaction()
                            ' The same regDate text goes into the 비고 column of every row inserted
                            ' in this pass.
                            Dim regDate As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm") & "  (이관 자동채움)"
                            Dim seq As Integer = 0
                            For Each row In rows
                                Dim nm As String = If(row.ContainsKey("영역명"), row("영역명").Trim(), "")
                                If nm = "" Then Continue For
                                ' seq advances only for rows with a non-blank 영역명.
                                seq += 1
                                Dim s As Integer = seq
                                Dim ns As Integer
                                ' A positive integer 순번 from the web row overrides seq. Example:
                                ' rows with 영역명 '', 'a' (순번 '5') and 'b' (순번 'x') insert a as 5
                                ' and b as 2.
                                If row.ContainsKey("순번") AndAlso Integer.TryParse(row("순번").Trim(), ns) AndAlso ns > 0 Then s = ns
                                Using cmd As New SQLite.SQLiteCommand("INSERT INTO 관련영역 (학년, 순번, 부호, 영역명, 시수, 비고) VALUES (@h, @n, @b, @d, @s, @g)", conn, tx)
                                    cmd.Parameters.AddWithValue("@h", grade)
                                    cmd.Parameters.AddWithValue("@n", s)
                                    ' A missing 부호 or 시수 key is stored as an empty string.
                                    cmd.Parameters.AddWithValue("@b", If(row.ContainsKey("부호"), row("부호").Trim(), ""))
                                    cmd.Parameters.AddWithValue("@d", nm)
                                    cmd.Parameters.AddWithValue("@s", If(row.ContainsKey("시수"), row("시수").Trim(), ""))
                                    cmd.Parameters.AddWithValue("@g", regDate)
                                    cmd.ExecuteNonQuery()
                                End Using
                                saved += 1
                            Next
                            tx.Commit()
                        End Using
                    End Using
                    Log("  " & grade & "학년: 웹 " & rows.Count & "건 → 로컬 " & saved & "건 저장")
                Catch ex As Exception
                    ' Failures here are only logged and change neither failCount nor successCount.
                    Log("  " & grade & "학년 관련영역 자동채움 실패(이관은 정상): " & ex.Message)
                End Try
            Next
        End Sub

        Private Sub Import원본교육과정()
            Log("── 원본(교육과정) 가져오기 ──")
            UpdateProgress("원본(교육과정)", "검인정 .ss7 파일 마이그레이션")
            Try
                ' LastError is cleared before each migration, so the error example logged
                ' afterwards comes from that call alone.
                CurriculumSampleMigrator.LastError = ""
                ' 1) 출판사별 검인정 → 원본(교육과정) grid_json
                Dim result = CurriculumSampleMigrator.MigrateAll(basePath, tyear, False)
                Log("  원본(출판사별): 총 " & result.Item1 & "건, 성공 " & result.Item2 & ", 실패 " & result.Item3 & ", 건너뜀 " & result.Item4)
                ' The error example is logged only when failures were reported and LastError was
                ' set.
                If result.Item3 > 0 AndAlso Not String.IsNullOrEmpty(CurriculumSampleMigrator.LastError) Then
                    Log("  ※ 오류 예시: " & CurriculumSampleMigrator.LastError)
                End If
                ' 2) 일반(교육과정2) grid_json
                CurriculumSampleMigrator.LastError = ""
                Dim result2 = CurriculumSampleMigrator.MigrateAllRegular(basePath, tyear, False)
                Log("  일반(교육과정2): 총 " & result2.Item1 & "건, 성공 " & result2.Item2 & ", 실패 " & result2.Item3 & ", 건너뜀 " & result2.Item4)
                If result2.Item3 > 0 AndAlso Not String.IsNullOrEmpty(CurriculumSampleMigrator.LastError) Then
                    Log("  ※ 오류 예시: " & CurriculumSampleMigrator.LastError)
                End If
                ' One success is counted for the whole step when either migration reports at least
                ' one success; a thrown exception counts one failure.
                If result.Item2 + result2.Item2 > 0 Then successCount += 1
            Catch ex As Exception
                Log("  원본 가져오기 오류: " & ex.Message)
                failCount += 1
            End Try
        End Sub
    End Class
End Namespace

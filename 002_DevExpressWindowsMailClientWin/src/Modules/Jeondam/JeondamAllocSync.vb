' Builds the sisu table rows for one school year and term from the given per-class and per-grade
' hour maps, compares each row with what the server holds, and can overwrite the server table.
' 계획을208로 takes the roster from 명부덮기 or the server and turns it into slots through
' JeondamAutoPlan.줄배정. It then loads the sorted class list with 반목록읽기 and builds one
' ChrW(2)-joined line per slot, where cell (grade-1)*15 + class index holds the hours found by
' 시수찾기. The helpers 칸요약, 시간합, 담은학년 and 같은가 read that same cell layout back. Only when 진짜저장 is True
' does it send every row from 3 upward in one save call; otherwise the 반영결과 holds only the
' preview.
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Jeondam

    ''' <summary>
    ''' 전담 배정 시수를 208 서버의 전담 시수 표(sisu)로 반영한다.
    '''   한 줄 = 95칸 (학년 6 × 15칸 + 여분), 학년 안 칸 순서 = 반 순서.
    '''   줄 안 칸 구분 = ChrW(2).
    '''   진짜저장이 아니면 바뀌는 것만 보여 주고 서버에는 쓰지 않는다.</summary>
    Public NotInheritable Class JeondamAllocSync

        ''' <summary>
        ''' Outcome of one run. 성공 is set only when a preview or a save finishes, and 오류 holds the
        ''' message when a step stops early. The three counters add up over all slot lines, and 말,
        ''' 바뀜 and 지워짐 collect the preview text, the changed rows and the rows whose hours drop to
        ''' zero.
        ''' </summary>
        Public Class 반영결과
            Public 성공 As Boolean = False
            Public 오류 As String = ""
            Public 줄수 As Integer = 0
            Public 칸수 As Integer = 0
            Public 시간합 As Integer = 0
            Public 말 As New List(Of String)   ' 보여 줄 줄들
            Public 바뀜 As New List(Of String)   ' 서버와 달라지는 줄들
            Public 지워짐 As New List(Of String)
        End Class

        Private Sub New()
        End Sub

        ''' <summary>
        ''' A grade's cells start at (grade-1)*15, so grade 6 takes cells 75–89; cells 90–94 of the
        ''' 95 are never filled and are ignored when lines are read back.
        ''' </summary>
        Friend Const 학년당칸 As Integer = 15   ' 한 학년의 칸수 (= 반 자리 수)
        Private Const 칸수전체 As Integer = 95

        ''' <summary>배정 시수 → 208 서버 전담 시수 표</summary>
        Public Shared Function 계획을208로(ByVal sido As String, ByVal school As String, ByVal yr As String,
                                       ByVal hakki As String,
                                       ByVal 반별 As Dictionary(Of String, Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, Integer)))),
                                       ByVal 학년별 As Dictionary(Of String, Dictionary(Of String, Dictionary(Of Integer, Integer))),
                                       Optional ByVal 진짜저장 As Boolean = False,
                                       Optional ByVal 명부덮기 As List(Of Dictionary(Of String, String)) = Nothing) _
            As 반영결과
            Dim 결과 As New 반영결과()
            Try
                ' 1) 전담 명부 — 명부덮기가 주어지면 그걸 쓰고, 아니면 서버에서 읽는다
                Dim tukList As List(Of Dictionary(Of String, String)) = If(명부덮기, EduApiClient.TukTeacherLoad(sido, school, yr))
                Dim 슬롯선 = JeondamAutoPlan.줄배정(tukList, 10)
                ' With no slots there are no lines to build, so nothing else is loaded or written.
                If 슬롯선.Count = 0 Then
                    결과.오류 = "전담 명부가 비어 있습니다 — 이름부터 등록해 주세요."
                    Return 결과
                End If

                ' 2) 학년별 반 목록
                Dim 반목록 = 반목록읽기(sido, school)
                ' 반목록읽기 also returns an empty map when its load throws, so a load error is
                ' reported with this same message.
                If 반목록.Count = 0 Then
                    결과.오류 = "학반 자료가 비어 있습니다 — 학반 설정에서 먼저 등록해 주세요."
                    Return 결과
                End If

                ' 3) 서버에 지금 있는 줄들 (비교용)
                Dim 서버줄 As New Dictionary(Of Integer, Dictionary(Of String, String))
                ' Existing rows are keyed by their num field; a row whose num does not parse is
                ' skipped, and a later row with the same num replaces an earlier one.
                Dim 같이팅 = EduApiClient.TukTeacher2Load(sido, school, yr, hakki)
                If 같이팅 IsNot Nothing AndAlso 같이팅.Item2 IsNot Nothing Then
                    For Each d In 같이팅.Item2
                        Dim n As Integer = 0
                        If Integer.TryParse(값(d, "num"), n) Then 서버줄(n) = d
                    Next
                End If

                ' 4) 슬롯마다 줄 만들기(칸 구분 = ChrW(2)) → 서버 값과 비교
                Dim 답줄 As New Dictionary(Of Integer, String)
                Dim 슬롯줄맵 As New Dictionary(Of Integer, JeondamAutoPlan.줄정보)
                For Each 긁 In 슬롯선
                    ' Worked: slot 0 gives row 3 and slot 4 gives row 11, so slot rows are odd and
                    ' no two slots share a row.
                    Dim rowNum = 긁.슬롯 * 2 + 3    ' 슬롯 0..7 → 행 3..17 (홀수 행)
                    슬롯줄맵(rowNum) = 긁
                    ' All 95 cells start as empty strings, so the joined line always has 95 fields
                    ' even when no class has hours.
                    Dim 칸들(칸수전체 - 1) As String
                    For i = 0 To 칸수전체 - 1 : 칸들(i) = "" : Next
                    Dim 시수합 As Integer = 0, 칸수 As Integer = 0
                    For 학년 As Integer = 1 To 6
                        If Not 반목록.ContainsKey(학년) Then Continue For
                        Dim 반들 = 반목록(학년)
                        ' 당번 is the position in the sorted class list, not the class number;
                        ' classes past the 15th in a grade get no cell.
                        For 당번 = 0 To Math.Min(반들.Count, 학년당칸) - 1
                            ' Worked: the third class in grade 3's list (index 2) with 4 hours
                            ' goes into cell (3-1)*15+2 = 32. Zero or negative hours leave the
                            ' cell empty and are not counted.
                            Dim hh As Integer = 시수찾기(반별, 학년별, 긁.교사id, 긁.과목, 학년, 반들(당번))
                            If hh <= 0 Then Continue For
                            칸들((학년 - 1) * 학년당칸 + 당번) = hh.ToString()
                            시수합 += hh
                            칸수 += 1
                        Next
                    Next
                    답줄(rowNum) = String.Join(ChrW(2), 칸들)
                    결과.줄수 += 1 : 결과.칸수 += 칸수 : 결과.시간합 += 시수합
                    결과.말.Add(
                        $"행{rowNum} {긁.교사id} 「{긁.과목}」 → {칸수}칸 {시수합}시간 : " + 칸요약(칸들, 반목록))

                    ' A row the server lacks compares as an empty line, so any slot with hours
                    ' shows as changed.
                    Dim 먼저값 As String = If(서버줄.ContainsKey(rowNum), 값(서버줄(rowNum), "sisu"), "")
                    Dim 먼저시간 As Integer = 시간합(먼저값)
                    ' The comparison goes cell by cell and treats "0" and blank alike, so those
                    ' differences are not reported as changes.
                    If 같은가(먼저값, 답줄(rowNum)) Then
                        결과.말.Add("      (서버와 같음 — 바뀌는 것 없음)")
                    Else
                        결과.바뀜.Add($"행{rowNum} {긁.교사id} 「{긁.과목}」")
                        결과.말.Add("      옛값 : " + 칸요약((If(먼저값, "")).Split(ChrW(2)), 반목록))
                        ' Records rows that had hours on the server but would now be written with
                        ' none.
                        If 먼저시간 > 0 AndAlso 시수합 = 0 Then
                            결과.지워짐.Add($"{긁.교사id} 「{긁.과목}」 {먼저시간}시간")
                        End If
                    End If
                Next

                ' Preview mode stops here: the result has all counts and messages, but nothing has
                ' been sent.
                If Not 진짜저장 Then
                    결과.성공 = True
                    Return 결과
                End If

                ' 5) 서버에 쓰기 — 208 TukTeacher2Save 전량 덮기
                Dim 처리일 As String = Date.Now.ToString("yyyy-MM-dd")
                Dim 처리자 As String = AppSettings.외부아이디()
                ' The highest row number across server rows and new rows sets the end of the save
                ' loop, so server rows above the last slot row are sent back as well.
                Dim 마지막줄 As Integer = 0
                For Each k In 서버줄.Keys
                    If k > 마지막줄 Then 마지막줄 = k
                Next
                For Each k In 답줄.Keys
                    If k > 마지막줄 Then 마지막줄 = k
                Next
                Dim 몸 As New List(Of Dictionary(Of String, String))
                ' The save overwrites the whole table, so every row from 3 up to the highest
                ' server or new row is sent. Rows with no new line keep every field the server has.
                For s = 3 To 마지막줄
                    ' A slot row gets its new line; any other row keeps the server's sisu, or an
                    ' empty one when the server has no such row.
                    Dim ssisu As String = If(답줄.ContainsKey(s), 답줄(s),
                                    If(서버줄.ContainsKey(s), 값(서버줄(s), "sisu"), ""))
                    ' 옛 is Nothing for slot rows, so their sCount, gCount, timeNum and desc are
                    ' sent empty; only non-slot server rows carry their old fields over.
                    Dim 옛 As Dictionary(Of String, String) = If(서버줄.ContainsKey(s) AndAlso Not 슬롯줄맵.ContainsKey(s), 서버줄(s), Nothing)
                    Dim 슬 = 값(옛, "id")
                    Dim jname As String = 값(옛, "jname"), sN As String = 값(옛, "sCount"), gN As String = 값(옛, "grade"), tN As String = 값(옛, "subject"), desc As String = 값(옛, "desc")
                    ' For slot rows up to 22, the id, name, subject and grade come from the slot;
                    ' a slot row above 22 sends those fields empty too.
                    If 슬롯줄맵.ContainsKey(s) AndAlso s <= 22 Then   ' 22행 뒤는 id 칸들을 비운다
                        Dim 긁 = 슬롯줄맵(s)
                        슬 = 긁.교사id
                        jname = 긁.교사명
                        tN = 긁.과목
                        ' 한 줄 안의 학년들 = 그 줄에 한 칸이라도 놓인 학년
                        gN = String.Join(", ", 담은학년(답줄(s), 반목록).Select(Function(g) $"{g}학년"))
                    End If
                    몸.Add(New Dictionary(Of String, String) From {
                        {"num", s.ToString()}, {"id", 슬}, {"jname", jname}, {"sCount", sN},
                        {"subject", tN}, {"gCount", 값(옛, "gCount")}, {"grade", gN}, {"timeNum", 값(옛, "timeNum")},
                        {"desc", desc}, {"makeName", 처리자}, {"makeTime", 처리일},
                        {"sisu", ssisu}
                    })
                Next
                ' The save returns a row count; a negative value means it failed, and 성공 stays
                ' False.
                Dim 줄수2 As Integer = EduApiClient.TukTeacher2Save(sido, school, yr, hakki, 몸)
                If 줄수2 < 0 Then
                    결과.오류 = "208 서버 저장에 실패했습니다 — 배당 시수는 서버에 담기지 않았습니다."
                    Return 결과
                End If

                결과.성공 = True
                결과.말.Add($"저장 완료 — {줄수2}행({hakki} {처리일})")
            Catch ex As Exception
                결과.오류 = "208 반영 중 오류: " & ex.Message
            End Try
            ' Any exception above also ends here, with 성공 False and the message in 오류.
            Return 결과
        End Function

        ' ── 학년별 반 목록 ──
        ' 학반 자료의 grade/class 에서 학년과 반 번호를 읽어 학년마다 정렬해 쌓는다.
        Public Shared Function 반목록읽기(ByVal sido As String, ByVal school As String) As Dictionary(Of Integer, List(Of Integer))
            ' Each grade's list is kept sorted and free of duplicates, so a class's index matches
            ' its cell position in every line.
            Dim 반목록 As New Dictionary(Of Integer, List(Of Integer))
            Try
                Dim 목 = EduApiClient.GradeClassLoad(sido, school)
                If 목 IsNot Nothing Then
                    For Each d In 목
                        Dim 학년 As Integer = 0, 반 As Integer = 0
                        ' Worked: "3학년" gives 3; a grade that does not parse stays 0, and the
                        ' entry is dropped below.
                        Integer.TryParse(값(d, "grade").Replace("학년", "").Trim(), 학년)
                        Dim 반s As String = 값(d, "class").Trim()
                        If 반s.Contains("-") Then 반s = 반s.Substring(반s.LastIndexOf("-"c) + 1)   ' "2-1" → "1"
                        ' Then "1반" gives 1; only grades 1–6 with a positive class number are
                        ' kept.
                        Integer.TryParse(반s.Replace("반", "").Trim(), 반)
                        If 학년 >= 1 AndAlso 학년 <= 6 AndAlso 반 > 0 Then
                            If Not 반목록.ContainsKey(학년) Then 반목록(학년) = New List(Of Integer)
                            If Not 반목록(학년).Contains(반) Then 반목록(학년).Add(반)
                        End If
                    Next
                    For Each kv In 반목록
                        kv.Value.Sort()
                    Next
                End If
            Catch
            End Try
            ' On any exception, the classes collected so far are returned, which may be none.
            Return 반목록
        End Function

        ''' <summary>
        ''' Per-class hours win over per-grade hours. If 반별 has no entry for this class, the grade's
        ''' value in 학년별 applies to every class of that grade; with neither, or on any error, the
        ''' result is 0 and the cell stays empty.
        ''' </summary>
        Private Shared Function 시수찾기(ByVal 반별 As Dictionary(Of String, Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, Integer)))),
                                      ByVal 학년별 As Dictionary(Of String, Dictionary(Of String, Dictionary(Of Integer, Integer))),
                                      ByVal 슬롯 As String, ByVal 과목 As String,
                                      ByVal g As Integer, ByVal b As Integer) As Integer
            Try
                If 반별 IsNot Nothing AndAlso 반별.ContainsKey(슬롯) AndAlso
                   반별(슬롯).ContainsKey(과목) AndAlso
                   반별(슬롯)(과목).ContainsKey(g) AndAlso 반별(슬롯)(과목)(g).ContainsKey(b) Then
                    Return 반별(슬롯)(과목)(g)(b)
                End If
                If 학년별 IsNot Nothing AndAlso 학년별.ContainsKey(슬롯) AndAlso
                   학년별(슬롯).ContainsKey(과목) AndAlso
                   학년별(슬롯)(과목).ContainsKey(g) Then
                    Return 학년별(슬롯)(과목)(g)
                End If
            Catch
            End Try
            Return 0
        End Function

        ''' <summary>
        ''' Turns a line back into "grade-class:hours" items. Worked: cell 17 holding "2" gives g =
        ''' 2 and b = 2, shown with grade 2's third class number, or as 2-?2 when grade 2 has fewer
        ''' than three classes.
        ''' </summary>
        Private Shared Function 칸요약(ByVal 칸 As String(),
                                    ByVal 반목록 As Dictionary(Of Integer, List(Of Integer))) As String
            Dim 대목들 As New List(Of String)
            If 칸 Is Nothing Then Return "(없음)"
            For i = 0 To 칸.Length - 1
                Dim hh As Integer = 0
                ' Blank, non-numeric, zero and negative cells are skipped, matching what the
                ' builder leaves empty.
                If Not Integer.TryParse((If(칸(i), "")).Trim(), hh) OrElse hh <= 0 Then Continue For
                Dim g As Integer = i \ 학년당칸 + 1, b As Integer = i Mod 학년당칸
                If g < 1 OrElse g > 6 Then Continue For
                Dim 반토막 As String = If(반목록.ContainsKey(g) AndAlso b < 반목록(g).Count,
                                         반목록(g)(b).ToString(), "?" & b)
                대목들.Add($"{g}-{반토막}:{hh}")
            Next
            Return If(대목들.Count = 0, "(빈 줄)", String.Join(" ", 대목들))
        End Function

        ''' <summary>
        ''' Adds only cells 0–89 (grades 1–6); the caller uses it for the hours a row had on the
        ''' server.
        ''' </summary>
        Private Shared Function 시간합(ByVal sisu As String) As Integer
            Dim 합 As Integer = 0
            Dim 칸들 = (If(sisu, "")).Split(ChrW(2))
            For i = 0 To 칸들.Length - 1
                Dim hh As Integer = 0
                If Not Integer.TryParse((If(칸들(i), "")).Trim(), hh) OrElse hh <= 0 Then Continue For
                Dim g As Integer = i \ 학년당칸 + 1
                If g >= 1 AndAlso g <= 6 Then 합 += hh
            Next
            Return 합
        End Function

        ''' <summary>
        ''' Collects, in ascending order, each grade with at least one positive cell; the caller
        ''' writes these as the row's grade text, joined with ", ".
        ''' </summary>
        Private Shared Function 담은학년(ByVal sisu As String,
                                     ByVal 반목록 As Dictionary(Of Integer, List(Of Integer))) As List(Of Integer)
            Dim 학년셋 As New SortedSet(Of Integer)
            Dim 칸들 = (If(sisu, "")).Split(ChrW(2))
            For i = 0 To 칸들.Length - 1
                Dim hh As Integer = 0
                If Not Integer.TryParse((If(칸들(i), "")).Trim(), hh) OrElse hh <= 0 Then Continue For
                Dim g As Integer = i \ 학년당칸 + 1
                If g >= 1 AndAlso g <= 6 Then 학년셋.Add(g)
            Next
            Return 학년셋.ToList()
        End Function

        ''' <summary>두 줄이 같은가 — "0" 과 빈칸은 같은 것으로 친다. 칸 단위 비교.</summary>
        Private Shared Function 같은가(ByVal a As String, ByVal b As String) As Boolean
            Dim aa = (If(a, "")).Split(ChrW(2))
            Dim bb = (If(b, "")).Split(ChrW(2))
            ' Uses the longer length, so missing trailing cells count as blank, and a shorter line
            ' equals a longer one padded with blanks or zeros.
            Dim 수 As Integer = Math.Max(aa.Length, bb.Length)
            For i = 0 To 수 - 1
                Dim x As String = If(i < aa.Length, (If(aa(i), "")).Trim(), "")
                Dim y As String = If(i < bb.Length, (If(bb(i), "")).Trim(), "")
                If x = "0" Then x = ""
                If y = "0" Then y = ""
                If x <> y Then Return False
            Next
            Return True
        End Function

        Private Shared Function 값(ByVal d As Dictionary(Of String, String), ByVal k As String) As String
            ' A missing dictionary, a missing key and a Nothing value all read as "", which lets
            ' callers pass Nothing for rows the server lacks.
            Return If(d Is Nothing OrElse Not d.ContainsKey(k), "", If(d(k), ""))
        End Function

    End Class

End Namespace

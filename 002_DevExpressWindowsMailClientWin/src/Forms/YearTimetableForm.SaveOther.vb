' Builds and checks the "save under another class name" feature of the year timetable form.
' Build반목록 turns the server's list of classes for the user's grade into picker items, marking each
' one's lock state, local registration and whether it has data. Verify반비번 and 비번통과 gate locked
' classes behind that class's password. Copy시간표To copies the semester base timetables and the
' annual timetable to the target class. DumpSaveOtherProbe runs the whole path against the live
' form: it seeds rows that must survive, copies, and compares counts before and after. The two
' button handlers save-and-sort or run a full re-sort.
Imports System.Text
Imports System.Text.Json
Imports DevExpress.Office.Utils
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports DevExpress.XtraRichEdit.Commands
Imports DevExpress.XtraScheduler
Imports FarPoint.Win.Spread
Imports GrapeCity.Documents.Excel
Imports DevExpress.Export
Imports DevExpress.XtraPrinting
Imports DevExpress.WindowsMailClient.Win.Data


Namespace Forms

    Partial Public Class YearTimetableForm
        Inherits EduXtraForm


        ' ═══════════════════════════════════════════════════════════════════════
        '  다른반 이름으로 저장 — 반목록 (원리 A: 정본 학반아이디)
        ' ═══════════════════════════════════════════════════════════════════════

        ' 서버 정본(_WEBPASS 기준 본인 학년)의 반들로 반선택폼용 목록을 짓는다.
        ' 잠금 여부 = 이 학년 각 반의 "학년-반" 학반아이디. 비밀번호가 걸린 반은 잠금.
        ' 이 PC 학반등록으로 반 이름/담임을 얹는다.
        Private Function Build반목록(ByVal 정본반 As List(Of Integer)) As List(Of 반선택폼.반항목)
            ' Stays Nothing when the lock lookup throws, and the loop then leaves every item's 잠김
            ' at its default, so a missing server means no class shows as locked.
            Dim 잠긴true As HashSet(Of String) = Nothing
            Try
                ' 학반아이디 "학년-반"이 우리 양식.
                Dim 찾을이름 = New List(Of String)()
                ' Lock ids take the "grade-class" form, e.g. thak=3 with classes {1,2,5} asks
                ' about "3-1", "3-2" and "3-5".
                For Each b In 정본반
                    찾을이름.Add($"{thak}-{b}")
                Next
                잠긴true = DevExpress.WindowsMailClient.Win.Services.ShareGuard.WebPassLockedIds(찾을이름)
            Catch
                ' 서버 없음(혼자 쓰는 선생님) → 잠금 없음.
            End Try

            Dim 결과 = New List(Of 반선택폼.반항목)()
            For Each b In 정본반
                ' 내반 marks the class currently open on screen (tban), so the picker can tell it
                ' apart from the targets.
                Dim 항목 = New 반선택폼.반항목 With {.Ban = b, .내반 = (b = tban)}
                Try
                    ' A missing row or a lookup error both set 로컬미등록, so the item still appears
                    ' but without a name or homeroom teacher.
                    Dim r = EasyEduDb.Get학반(thak, b)
                    If IsNothing(r) Then
                        항목.로컬미등록 = True
                    Else
                        항목.담임 = Convert.ToString(r("교사명")).Trim()
                        항목.반이름 = Convert.ToString(r("반이름")).Trim()
                    End If
                Catch
                    항목.로컬미등록 = True
                End Try

                항목.자료있음 = Has반시간표자료(thak, b)

                ' Only applied when the server answered; otherwise the item keeps its default lock
                ' value.
                If Not IsNothing(잠긴true) Then
                    항목.잠김 = 잠긴true.Contains($"{thak}-{b}")
                End If

                결과.Add(항목)
            Next
            Return 결과
        End Function

        ' 화면표시자료 칸 = "둘 중 하나라도 있으면" 단 하나. 기본시간표(교사단위)+연간시간표 통째.
        Private Shared Function Has반시간표자료(ByVal hak As Integer, ByVal ban As Integer) As Boolean
            ' True as soon as either source has content; any database error is swallowed and reads
            ' as "no data".
            Try
                Dim 연간 = EasyEduDb.Get연간시간표2(hak, ban, "연간", AppSettings.gYear)
                ' The annual timetable is stored as one text blob, so any non-blank text counts as
                ' data.
                If Not String.IsNullOrWhiteSpace(연간) Then Return True
                ' Either semester's base timetable with at least one row is enough.
                For Each hk In {"1학기", "2학기"}
                    Dim dt = EasyEduDb.Get기본시간표(hak, ban, hk, AppSettings.gYear)
                    If Not IsNothing(dt) AndAlso dt.Rows.Count > 0 Then Return True
                Next
            Catch
            End Try
            Return False
        End Function

        Private Function Verify반비번(ByVal 학반아이디 As String, ByVal 표시이름 As String) As Boolean
            ' 본 창 모달. 본인확인폼으로 그 반의 비밀번호를 묻는다.
            Using 확인 As New 본인확인폼(표시이름 + " 은(는) 비밀번호가 걸려 있습니다." + vbCrLf + "그 반의 비밀번호를 입력해 주십시오.")
                ' Cancelling the dialog refuses the save silently, with no warning.
                If 확인.ShowDialog(Me) <> DialogResult.OK Then Return False
                Dim pw = (확인.비번 & "").Trim()
                If Not 비번통과(학반아이디, pw) Then
                    ' A blank entry fails too, but only a non-blank wrong password gets a warning
                    ' box.
                    If pw <> "" Then Utils.EduMsg.Show("비밀번호가 맞지 않아 저장하지 않았습니다.", "다른반 이름으로 저장",
                             MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return False
                End If
            End Using
            Return True
        End Function

        ' 본인확인폼 mPassOK와 동일 규칙(→정본: WebPass 잠금 비번검증만·빈칸=차단·2026-08-05 6348 제거).
        Friend Function 비번통과(ByVal 학반아이디 As String, ByVal pw As String) As Boolean
            ' Appending "" turns Nothing into an empty string before trimming.
            pw = (pw & "").Trim()
            ' Blank passwords are rejected here, before any server call is made.
            If pw = "" Then Return False
            Return DevExpress.WindowsMailClient.Win.Services.EzAccountClient.Verify(학반아이디, pw)
        End Function

        ' ═══════════════════════════════════════════════════════════════════════
        '  다른반 이름으로 저장 — 복제 본체 (층4: 손대면 안 되는 자료 절대 안 건드림)
        ' ═══════════════════════════════════════════════════════════════════════
        ' '화면표시/수동 자료'만 복제. 대상반 고정·진도·전담·비교과(비주류 고정) 4종은 배제.
        ' 옮길 것: 기본시간표(1·2학기, 교사단위) + 연간시간표.
        Friend Function Copy시간표To(ByVal targetBan As Integer) As String
            ' 옮긴 and 빈것 collect the labels that make up the summary message returned to the
            ' caller.
            Dim 옮긴 = New List(Of String)()
            Dim 빈것 = New List(Of String)()
            ' 기본시간표 — 교사단위(학년,반,학기,연도). 자리 대응 아니라 테이블째 통째 옮김.
            For Each hk In {"1학기", "2학기"}
                ' The source is always the on-screen class (thak, tban); only the class number
                ' changes for the target.
                Dim dt As DataTable = EasyEduDb.Get기본시간표(thak, tban, hk, AppSettings.gYear)
                If IsNothing(dt) OrElse dt.Rows.Count = 0 Then
                    ' 층3 털림: 내 반에 기본시간표가 하나도 없음 → 옮길 게 없으니 건너뜀(명시). 대상 기존자료는 안 건드림.
                    빈것.Add("기본시간표 " & hk & "(내 반이 비어 있음)")
                    ' With an empty source the target's existing rows for that semester are left
                    ' as they are, rather than overwritten with nothing.
                    Continue For
                End If
                ' Exceptions from this save are not caught here and reach the caller;
                ' DumpSaveOtherProbe catches them and reports.
                EasyEduDb.Save기본시간표(thak, targetBan, hk, AppSettings.gYear, dt)
                옮긴.Add("기본시간표 " & hk)
            Next
            ' SaveToDb는 화면의 현재 tban을 저장 대상으로 쓰므로, 잠깐 tban을 대상반으로 바꿔 저장 후 원복.
            Dim 원본반 = tban
            tban = targetBan
            Try
                ' Unlike the base timetable, the annual part is not checked for emptiness, so
                ' "연간시간표" is always listed as moved.
                SaveToDb()        ' 연간시간표(JSON)
            Finally
                ' Finally restores tban even if SaveToDb throws, so the form never stays pointed
                ' at the target class.
                tban = 원본반
            End Try
            옮긴.Add("연간시간표")

            Dim sb As New System.Text.StringBuilder()
            ' Example: with 1학기 empty and target 4 in grade 3, this gives "기본시간표 2학기, 연간시간표를 3학년
            ' 4반에 저장했습니다.", followed by a blank line, the skipped list, another blank line and the
            ' closing note.
            sb.AppendLine(String.Join(", ", 옮긴) & $"를 {thak}학년 {targetBan}반에 저장했습니다.")
            If 빈것.Count > 0 Then
                sb.AppendLine()
                sb.AppendLine("건너뛴 것: " & String.Join(", ", 빈것))
            End If
            sb.AppendLine()
            sb.Append("(고정포함 안함)")
            Return sb.ToString()
        End Function

        ' ═══════════════════════════════════════════════════════════════════════
        '  다른반 이름으로 저장 — 자가검증 덤프
        ' ═══════════════════════════════════════════════════════════════════════
        ' 지금 화면의 실제 유틸로 돌린다. 시험DB(EASYEDU_TESTRUN=1)에서 안전하게.
        ' 층4: '옮기는' 자료(기본시간표·연간)는 복제되고, '손대면 안 되는' 자료(고정·교과고정·주간override·전담·비교과행사)는 심어 두고 끝까지 그대로 남는지 본다.
        ' 내 반이 비었으면 옮기기 건너뜀(명시 안내). 대상 기존자료는 안 건드림.
        Private Shared Function CountRows(ByVal sql As String, ParamArray ps() As Object) As Integer
            ' Parameters come as name/value pairs, e.g. "@h", 3, "@b", 4. The result is 0 for a
            ' NULL or empty result and -1 when anything throws, so -1 in a report means the query
            ' failed rather than found nothing.
            Try
                Using con = EasyEduDb.GetConnection()
                    Using cmd = con.CreateCommand()
                        cmd.CommandText = sql
                        For i = 0 To ps.Length - 1 Step 2
                            cmd.Parameters.AddWithValue(CStr(ps(i)), ps(i + 1))
                        Next
                        Dim v = cmd.ExecuteScalar()
                        If IsNothing(v) OrElse TypeOf v Is DBNull Then Return 0
                        Return Convert.ToInt32(v)
                    End Using
                End Using
            Catch
                Return -1
            End Try
        End Function

        ''' <summary>
        ''' Uses the same name/value pairing as CountRows. Errors are swallowed, so a failed seed
        ''' shows up only as unchanged counts in 반상태.
        ''' </summary>
        Private Shared Sub ExecRows(ByVal sql As String, ParamArray ps() As Object)
            Try
                Using con = EasyEduDb.GetConnection()
                    Using cmd = con.CreateCommand()
                        cmd.CommandText = sql
                        For i = 0 To ps.Length - 1 Step 2
                            cmd.Parameters.AddWithValue(CStr(ps(i)), ps(i + 1))
                        Next
                        cmd.ExecuteNonQuery()
                    End Using
                End Using
            Catch
            End Try
        End Sub

        ' 대상반에 '손대면 안 되는' 자료를 심는다(시험DB에서만).
        Private Shared Sub Seed손대면안되는자료(ByVal hak As Integer, ByVal ban As Integer)
            ' Seeding happens only when EASYEDU_TESTRUN is exactly "1"; otherwise nothing is
            ' written.
            If Environment.GetEnvironmentVariable("EASYEDU_TESTRUN") <> "1" Then Return
            Dim y = AppSettings.gYear
            ' 고정시간은 교사단위(학년,반,학기,연도) — 세션컬럼 없음.
            ExecRows("INSERT OR IGNORE INTO 고정시간 (학년,반,학기,요일,교시,과목코드,연도) VALUES (@h,@b,'1학기','월',1,'검증',@y)",
                     "@h", hak, "@b", ban, "@y", y)                                       ' 고정 (층4 손대면 안 됨)
            ExecRows("INSERT OR IGNORE INTO 교과고정시간 (학년,반,학기,연도,날짜,요일,교시,과목) VALUES (@h,@b,'1학기',@y,'2026-03-02','월',1,'검증')",
                     "@h", hak, "@b", ban, "@y", y)                                       ' 진도(교과시간) 통째 (층4 손대면 안 됨)
            ExecRows("INSERT OR IGNORE INTO 주간override (학년,반,학기,연도,주차,요일,교시,과목) VALUES (@h,@b,'1학기',@y,1,'월',1,'검증')",
                     "@h", hak, "@b", ban, "@y", y)
            ExecRows("INSERT OR IGNORE INTO 전담시간표 (학년,반,학기,요일,교시,전담과목,전담교사,연도) VALUES (@h,@b,'1학기','월',1,'검증','검증샘',@y)",
                     "@h", hak, "@b", ban, "@y", y)
            ' This insert has no OR IGNORE, so each probe run may add another 비교과행사 row. The probe
            ' still compares correctly because its "before" snapshot is taken after seeding.
            ExecRows("INSERT INTO 비교과행사 (학반아이디,담당,순번,날짜,요일,대상학년,대상반,행사명) VALUES ('비-검증','검증',1,'2026-03-02','월',@h,@b,'검증표시')",
                     "@h", hak, "@b", ban)                                                 ' 비교과행사 (층4 손대면 안 됨)
        End Sub

        ' (학년,반) 시간표 자료 건수(짧은 요약).
        Private Shared Function 반상태(ByVal hak As Integer, ByVal ban As Integer) As String
            ' Everything before "|| " describes data that the copy moves; everything after it is
            ' the protected data that 보호부분 cuts out for the unchanged-check.
            Dim y = AppSettings.gYear
            Dim 기본1 = CountRows("SELECT COUNT(*) FROM 기본시간표 WHERE 학년=@h AND 반=@b AND 학기='1학기' AND 연도=@y", "@h", hak, "@b", ban, "@y", y)
            Dim 기본2 = CountRows("SELECT COUNT(*) FROM 기본시간표 WHERE 학년=@h AND 반=@b AND 학기='2학기' AND 연도=@y", "@h", hak, "@b", ban, "@y", y)
            ' Only the 1학기 row of the annual table is counted; the JSON length on the next line
            ' covers its content.
            Dim 연간cnt = CountRows("SELECT COUNT(*) FROM 연간시간표 WHERE 학년=@h AND 반=@b AND 학기='1학기' AND 연도=@y", "@h", hak, "@b", ban, "@y", y)
            Dim 연간본문 = 연간JSON(hak, ban)
            Dim 고정 = CountRows("SELECT COUNT(*) FROM 고정시간 WHERE 학년=@h AND 반=@b AND 연도=@y", "@h", hak, "@b", ban, "@y", y)
            Dim 교과고정 = CountRows("SELECT COUNT(*) FROM 교과고정시간 WHERE 학년=@h AND 반=@b AND 연도=@y", "@h", hak, "@b", ban, "@y", y)
            Dim 주간 = CountRows("SELECT COUNT(*) FROM 주간override WHERE 학년=@h AND 반=@b AND 연도=@y", "@h", hak, "@b", ban, "@y", y)
            Dim 전담 = CountRows("SELECT COUNT(*) FROM 전담시간표 WHERE 학년=@h AND 반=@b AND 연도=@y", "@h", hak, "@b", ban, "@y", y)
            Dim 비교과 = CountRows("SELECT COUNT(*) FROM 비교과행사 WHERE 대상학년=@h AND 대상반=@b", "@h", hak, "@b", ban)
            Return $"기본1={기본1} 기본2={기본2} | 연간(1학기)행={연간cnt} 연간JSON={연간본문.Length}자 || " &
                   $"고정시간={고정} 교과고정={교과고정} 주간override={주간} 전담={전담} 비교과행사={비교과}"
        End Function

        Private Shared Function 연간JSON(ByVal hak As Integer, ByVal ban As Integer) As String
            Try
                ' Appending "" makes a Nothing result compare as "" in the equality checks.
                Return EasyEduDb.Get연간시간표2(hak, ban, "연간", AppSettings.gYear) & ""
            Catch
                Return ""
            End Try
        End Function

        ' 기본시간표 한 학기치를 문자열로(요일·교시·과목명 정렬) — '복제되었나' 비교용.
        Private Shared Function 기본시간표문자열(ByVal hak As Integer, ByVal ban As Integer, ByVal hk As String) As String
            Try
                Dim dt As DataTable = EasyEduDb.Get기본시간표(hak, ban, hk, AppSettings.gYear)
                ' A missing table and a failed read both give "", so two unreadable classes
                ' compare as equal.
                If IsNothing(dt) Then Return ""
                Dim rows = New List(Of String)()
                For Each r As DataRow In dt.Rows
                    rows.Add(Convert.ToString(r("요일")) & Convert.ToString(r("교시")) & "=" & Convert.ToString(r("과목명")))
                Next
                ' Sorting makes the comparison ignore row order, e.g. rows "화2=수학" and "월1=국어"
                ' always join as "월1=국어,화2=수학".
                rows.Sort()
                Return String.Join(",", rows)
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Runs steps A to E in order and returns a plain-text report. It writes to whichever
        ''' database is open, and the header shows whether the test database flag is on.
        ''' </summary>
        Friend Function DumpSaveOtherProbe(ByVal targetBan As Integer) As String
            Dim sb As New System.Text.StringBuilder()
            sb.AppendLine("=== 다른반 이름으로 저장 — 자가검증 ===")
            sb.AppendLine("시험DB 격리(EASYEDU_TESTRUN) = " & If(Environment.GetEnvironmentVariable("EASYEDU_TESTRUN") = "1", "ON", "OFF(실DB!)"))
            sb.AppendLine($"내 반 = {thak}학년 {tban}반   대상 = {thak}학년 {targetBan}반   연도 = {AppSettings.gYear}")
            sb.AppendLine("DB = " & EasyEduDb.DbPath)
            sb.AppendLine()

            ' ── (A) 서버 정본 명부(_WEBPASS 기준 본인 학년) → 반목록 ──
            Dim 정본반 = Load정본반목록(thak)
            ' Nothing from Load정본반목록 means the server list could not be read. The report stops
            ' here and no copy is attempted.
            If IsNothing(정본반) Then
                sb.AppendLine("[목록] 서버 명부를 못 읽음 → 기능 차단(정상 동작). 이후 저장 검증은 건너뜀.")
                Return sb.ToString()
            End If
            sb.AppendLine("[목록] 서버 정본 반 = " & String.Join(", ", 정본반.Select(Function(x) $"{x}반")))

            ' 이 PC 학반등록 ── 확인용.
            Dim 로컬반들 = New List(Of String)()
            Try
                Dim t = EasyEduDb.Get학반목록()
                For Each rw As DataRow In t.Rows
                    If Convert.ToInt32(rw("학년")) = thak Then 로컬반들.Add(Convert.ToString(rw("반")) & "반")
                Next
            Catch
            End Try
            ' Lists classes registered on this PC so the reader can check that none missing from
            ' the server list reached the picker.
            sb.AppendLine("[목록] 이 PC 학반등록 = " & String.Join(", ", 로컬반들) & "  ← 정본에 없는 반이 목록에 섞이면 안 된다")

            ' ── (B) build 목록 → 실제 반선택폼에 실어 사용자가 보게 될 그대로 ──
            Dim 후보 = Build반목록(정본반)
            ' The picker is set up exactly as users would see it, and DumpList records that
            ' rendering.
            Using 목록폼 As New 반선택폼()
                목록폼.Setup($"{thak}학년", 후보, "")
                sb.AppendLine("[목록] 화면에 뜨는 그대로:")
                sb.AppendLine(목록폼.DumpList())
            End Using

            ' ── (C) 잠금 게이트 — 비번확인 유틸로 봉쇄 확인 ──
            Dim 잠김목록 = 후보.Where(Function(x) x.잠김).Select(Function(x) x.Ban).ToList()
            If 잠김목록.Count = 0 Then
                sb.AppendLine("[잠금] 이 학년에 잠긴 반 없음 — 게이트 시험 생략")
            Else
                ' Only the first locked class is exercised.
                Dim 잠길반 As Integer = 잠김목록(0)
                Dim 잠김아이디 = $"{thak}-{잠길반}"
                sb.AppendLine($"[잠금] 잠긴 반 = {String.Join(", ", 잠김목록.Select(Function(x) $"{x}반"))}   (시험 대상 {잠김아이디})")
                ' A blank password must come back False, without asking the server.
                sb.AppendLine("[잠금] 빈 비번 → " & 비번통과(잠김아이디, "") & "  (False여야 정상=차단)")
                sb.AppendLine("[잠금] 틀린 비번 '9999' → " & 비번통과(잠김아이디, "9999") & "  (False여야 정상=차단)")
                sb.AppendLine("[잠금] 뒷문 6348 → " & 비번통과(잠김아이디, "6348") & "  (False여야 정상=막힘·2026-08-05 제거)")
            End If
            sb.AppendLine()

            Try
                ' Flushes the on-screen state to the database first, so the copy and the
                ' comparisons work from saved data; a failure here is ignored.
                SaveToDb()                              ' 화면 현재셋업 → DB 반영
            Catch
            End Try
            Seed손대면안되는자료(thak, targetBan)      ' 대상반에 '손대면 안 되는' 자료를 심어둔다(층4).

            ' Taken after seeding, so the protected counts include the seeded rows that must still
            ' be there afterwards.
            Dim 전대상 = 반상태(thak, targetBan)   ' 대상반에 옮기기 전 상태(고정·진도 보존 기준).
            sb.AppendLine("[전] 내 반  " & 반상태(thak, tban))
            sb.AppendLine("[전] 대상반 " & 전대상)

            ' ── (D) 복제 실행 ──
            Dim 결과안내 As String = ""
            Try
                결과안내 = Copy시간표To(targetBan)
            Catch ex As Exception
                sb.AppendLine("[저장 오류] " & ex.ToString())
                ' A copy exception ends the report early, leaving out the after-state and the
                ' verdicts.
                Return sb.ToString()
            End Try

            sb.AppendLine()
            sb.AppendLine("[결과안내] " & 결과안내.Replace(vbCrLf, " / "))
            sb.AppendLine()
            Dim 후내반 = 반상태(thak, tban)
            Dim 후대상 = 반상태(thak, targetBan)
            sb.AppendLine("[후] 내 반  " & 후내반)
            sb.AppendLine("[후] 대상반 " & 후대상)

            ' ── (E) 판정: 반영사항이 복제 되었나 + 대상반 '손대면 안 되는' 자료 그대로인가 ──
            sb.AppendLine()
            Dim 기본1같음 = (기본시간표문자열(thak, tban, "1학기") = 기본시간표문자열(thak, targetBan, "1학기"))
            Dim 기본2같음 = (기본시간표문자열(thak, tban, "2학기") = 기본시간표문자열(thak, targetBan, "2학기"))
            ' An empty target annual JSON counts as not copied, even when the source is empty too.
            Dim 연간같음 = (연간JSON(thak, tban) = 연간JSON(thak, targetBan)) AndAlso 연간JSON(thak, targetBan) <> ""
            sb.AppendLine($"[판정·옮김] 기본시간표1학기 같음={기본1같음} / 기본시간표2학기 같음={기본2같음} / 연간시간표(JSON) 같음={연간같음}")

            ' Only the protected half of each status string is compared, since the copied half is
            ' expected to change.
            Dim 대상보호전 = 보호부분(전대상)
            Dim 대상보호후 = 보호부분(후대상)
            sb.AppendLine($"[판정·안건드림] 대상반 고정·진도·전담·비교과 그대로={(대상보호전 = 대상보호후)}")
            sb.AppendLine("               전: " & 대상보호전)
            sb.AppendLine("               후: " & 대상보호후)

            Return sb.ToString()
        End Function

        Private Shared Function 보호부분(ByVal s As String) As String
            Dim i = (s & "").IndexOf("|| ")
            ' Example: "기본1=3 ... || 고정시간=1 전담=2" yields "고정시간=1 전담=2"; a string without the
            ' separator, or Nothing, yields "".
            Return If(i < 0, "", s.Substring(i + 3))
        End Function

        ' 저장 및 정렬
        Private Sub btnSaveSort_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveSort.Click
            ' Stops without saving when BlockIfRestoreView reports that a restore view is shown.
            If BlockIfRestoreView() Then Return
            ' Refreshes the hours summary before SaveData.
            Me.UpdateHoursSummary(False)

            Me.SaveData()
            Utils.EduMsg.Show("저장 및 정렬 완료!", "저장(정렬)", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub
        Private Sub btnFullSort_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFullSort.Click
            Dim msg As String = $"'{thak}학년 {tban}반'의 기본계획으로 전체정렬(학사,공휴일,행사,기본시간표,고정시간,전담,비교과) 됩니다." & vbCrLf & "진행하시겠습니까?"
            ' Only an explicit Yes starts the full re-sort; any other answer leaves the timetable
            ' unchanged.
            If Utils.EduMsg.Show(msg, "★기본시간표로 전체정렬", MessageBoxButtons.YesNo,
                MessageBoxIcon.Question) = DialogResult.Yes Then
                RunFullSort(True)
            End If
            Return
        End Sub

    End Class
End Namespace

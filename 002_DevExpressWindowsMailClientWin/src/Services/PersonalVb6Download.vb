' Downloads one school's personal data files for a school year from a file server into a local
' temp folder tree, and reports each received or missing file through the LogMessage event. The
' constructor fixes the region, the shortened school name, the year, the temp root and the server
' endpoint. CanRun checks the school settings, and PrepareTemp starts from an empty temp root.
' ListIdentities reads which keys exist on the server. DownAll or the smaller Down...Set methods
' fetch files for one key, and every transfer goes through Down, which retries, validates the file
' and updates the Downloaded and Missing counters.
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Threading


Namespace Services

    ''' <summary>
    ''' 개인자료집 VB6 다운로드 핵심 로직.
    ''' - 로그는 LogMessage 이벤트로 방출 → 호출측이 표시.
    ''' </summary>
    Public Class PersonalVb6Download

        ''' <summary>
        ''' Raised for every received or missing file and for listing or subject-read failures;
        ''' handlers run synchronously inside the download call.
        ''' </summary>
        Public Event LogMessage(message As String)

        ''' <summary>
        ''' An empty argument means "not given" and falls back to AppSettings, so an override can
        ''' never clear a setting. The region is resolved first because the file server IP below is
        ''' chosen from it.
        ''' </summary>
        Public Sub New(Optional yearToGet As String = "", Optional sidoOverride As String = "", Optional schoolOverride As String = "")
            ' If(gCity, "") guards against Nothing before Trim; the override itself is used
            ' untrimmed.
            sido = If(sidoOverride <> "", sidoOverride, If(AppSettings.gCity, "").Trim())
            ' 학교명을 명시 전달하면 AppSettings.gSchool 대신 사용.
            school = LastYearVb6Download.ShortSchoolName(If(schoolOverride <> "", schoolOverride, AppSettings.gSchool))
            year = If(yearToGet <> "", yearToGet, AppSettings.gYear)
            tempRoot = System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "개인자료다운")
            Me.fileClient.IP = LastYearVb6Download.FileServerIp(sido)
            ' The port is read under the name FileServerPort, with 8004 as the fallback.
            Me.fileClient.Port = ServerSettings.Port("FileServerPort", 8004)
        End Sub

        Private ReadOnly sido As String ' 시도(지역).
        Public ReadOnly Property TempFolder As String
            Get
                Return Me.tempRoot
            End Get
        End Property

        Private ReadOnly school As String ' 학교이름(축약).
        Private ReadOnly year As String  ' 학년도 문자열.
        Private ReadOnly tempRoot As String
        Private ReadOnly fileClient As New Connector3.File()

        Public ReadOnly Property YearToGet As String
            Get
                Return Me.year
            End Get
        End Property
        ''' <summary>
        ''' Running totals over every Down call on this instance; each call raises exactly one of
        ''' them. Nothing here resets them, so a caller counting a single run must reset these
        ''' public fields itself.
        ''' </summary>
        Public Downloaded As Integer = 0
        Public Missing As Integer = 0

        ''' <summary>
        ''' Only the region and school are checked, not the year; reason is left unchanged when True
        ''' is returned.
        ''' </summary>
        Public Function CanRun(ByRef reason As String) As Boolean
            If Me.sido = "" OrElse Me.school = "" Then
                reason = "학교 정보(시도/학교명)가 없습니다. 먼저 학반 등록을 완료하세요."
                Return False
            End If
            Return True
        End Function

        Public Sub PrepareTemp()
            Try
                ' A failed delete, such as a file held open, is swallowed, so old files can
                ' survive; CreateDirectory still succeeds on an existing folder.
                If System.IO.Directory.Exists(Me.tempRoot) Then System.IO.Directory.Delete(Me.tempRoot, True)
            Catch
            End Try
            System.IO.Directory.CreateDirectory(Me.tempRoot)
        End Sub

        ' ---- 서버 개인 폴더 목록에서 업로드정보100{sido}{school}{ident}.dat 의 ident 목록(정렬) ----
        Private Function RemoteDir() As String
            ' For year Y, region R and school S this gives Y\개인\R\S; every remote file name is
            ' joined onto it in Down.
            Return year & "\개인\" & sido & "\" & school
        End Function

        Public Function ListIdentities() As List(Of String)
            Dim result As New List(Of String)
            Dim listing As String = ""
            ' Up to three tries, waiting 500 ms and then 1000 ms. After the third failure an empty
            ' list is returned, so only the log tells a failure apart from an empty folder.
            For attempt = 1 To 3
                Try
                    listing = Me.fileClient.List(RemoteDir()) ' 서버 폴더 목록
                    Exit For
                Catch ex As Exception
                    If attempt = 3 Then
                        RaiseEvent LogMessage("서버 목록조회 실패: " & ex.Message) : Return result
                    End If
                    Thread.Sleep(500 * attempt)
                End Try
            Next
            If String.IsNullOrEmpty(listing) Then Return result

            Dim prefix As String = "업로드정보100" & sido & school
            ' Each match is a backslash, the shortest run of characters containing neither a
            ' backslash nor \x02, then \x02 and digits; group 1 is taken as the file name.
            For Each m As Match In Regex.Matches(listing, "\\([^\\\x02]+?)\x02\d+")

                Dim fn As String = m.Groups(1).Value
                If fn.StartsWith(prefix) AndAlso fn.EndsWith(".dat") Then

                    ' Strips the prefix and the four characters of ".dat": for the prefix followed
                    ' by "31.dat", the length is total − prefix − 4, leaving "31".
                    Dim ident As String = fn.Substring(prefix.Length, fn.Length - prefix.Length - 4)
                    If ident <> "" AndAlso Not result.Contains(ident) Then result.Add(ident)

                End If
            Next
            ' Empty and duplicate identities were dropped above; the default string sort puts "10"
            ' before "2".
            result.Sort()
            Return result
        End Function

        ''' <summary>
        ''' Only a first character from 1 to 6 yields a grade. An empty key, 0, 7–9 or a non-digit
        ''' gives 0, which the callers treat as a 전담 key: "31" → 3, "전담2" → 0.
        ''' </summary>
        Public Shared Function GradeOfKey(banKey As String) As Integer
            If banKey <> "" AndAlso Char.IsDigit(banKey(0)) Then
                Dim g As Integer = CInt(banKey.Substring(0, 1)) ' 반키 앞자리(숫자일 경우에만)
                If g >= 1 AndAlso g <= 6 Then Return g
            End If
            Return 0 ' 앞자리가 1~6 이 아니면 → 전담.
        End Function

        Private Function Down(remoteName As String, localPath As String, label As String) As Boolean
            Try
                ' Errors here are ignored; a missing folder then shows up as a failed download.
                System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(localPath))
            Catch
            End Try
            Dim remoteFile As String = RemoteDir() & "\" & remoteName
            Dim ok As Boolean = False
            Dim lastError As String = ""
            ' Three tries, with 300 ms and 600 ms waits between them and none after the last; only
            ' the last exception message is kept for the log.
            For attempt = 1 To 3
                Try
                    ok = Me.fileClient.Down(remoteFile, localPath, 0L) ' 서버 파일 다운로드
                Catch ex As Exception
                    ok = False : lastError = ex.Message
                End Try
                If ok Then Exit For
                If attempt < 3 Then Thread.Sleep(300 * attempt)
            Next
            ' Success needs both a True result from the client and a non-empty local file. A
            ' zero-byte or failed file is deleted, so it cannot later pass for real data.
            If ok AndAlso System.IO.File.Exists(localPath) AndAlso New System.IO.FileInfo(localPath).Length > 0 Then
                Downloaded += 1
                RaiseEvent LogMessage("받음: " & label) : Return True
            Else
                Try
                    If System.IO.File.Exists(localPath) Then System.IO.File.Delete(localPath)
                Catch
                End Try
                Missing += 1
                RaiseEvent LogMessage("없음: " & label & If(lastError <> "", "  [예외: " & lastError & "]", "") & "  (원격: " & remoteFile & ")")
                Return False
            End If
        End Function

        ''' <summary>학년별 과목코드(grade≤2/≤4/그외 분기).</summary>
        Private Shared Function SubjectCodes(g As Integer) As String()
            ' Grades 1–2 get 22 codes, grades 3–4 get 25, and grades 5–6 get 26. The 5–6 list adds
            ' 실 to the 3–4 list.
            If g <= 2 Then
                Return New String() {"국", "수", "통", "바", "슬", "즐", "창", "자", "동", "봉", "진", "정", "보", "한", "독", "환", "외", "안", "인", "문", "융", "입"}
            ElseIf g <= 4 Then
                Return New String() {"국", "도", "사", "수", "과", "체", "음", "미", "영", "창", "자", "동", "봉", "진", "정", "보", "한", "독", "환", "외", "안", "인", "문", "융", "통"}
            Else
                Return New String() {"국", "도", "사", "수", "과", "실", "체", "음", "미", "영", "창", "자", "동", "봉", "진", "정", "보", "한", "독", "환", "외", "안", "인", "문", "융", "통"}
            End If
        End Function

        ''' <summary>선택한 학년반 + 전학년 공용 다운로드.</summary>
        Public Sub DownAll(banKey As String, targetBan As Integer)

            ' A key without a grade is handed entirely to DownAllJeondam.
            Dim gr As Integer = GradeOfKey(banKey)
            If gr = 0 Then
                DownAllJeondam(banKey)
                Return
            End If

            ' 학년레벨 공통 파일: 학년학사일정 / 학년공휴일 / 학년행사(해당 학년)
            For Each f In New String() {"학년학사일정.dat", "학년공휴일.dat", "학년행사.dat"}
                ' Grade-level names are region+year+school+key+file. Key 31 with 학년공휴일.dat is
                ' saved as 3학년공휴일.dat under 3학년교육과정.
                Down(sido & year & school & banKey & f, System.IO.Path.Combine(tempRoot, gr & "학년교육과정", gr & f), (gr & "학년 " & f.Replace(".dat", "")))
            Next
            ' 학교행사(전학년행사)
            Down(sido & year & school & banKey & "전학년행사.dat", System.IO.Path.Combine(tempRoot, "프로그램자료", "전학년행사.dat"), "학교행사(전학년행사)")
            ' 종합시수표(1~6학년) / 관련영역
            For lv = 1 To 6
                ' All six levels are fetched through the selected key, with the level digit
                ' inserted after it. Key 31 and level 2 request …312종합시수표-Y.dat into 2학년교육과정.
                Down(sido & year & school & banKey & lv & "종합시수표-" & year & ".dat", System.IO.Path.Combine(tempRoot, lv & "학년교육과정", "종합시수표-" & year & ".dat"), (lv & "학년 종합시수표"))
                Down(sido & year & school & banKey & lv & "종합시수표2-" & year & ".dat", System.IO.Path.Combine(tempRoot, lv & "학년교육과정", "종합시수표2-" & year & ".dat"), (lv & "학년 종합시수표2"))
            Next
            Down(sido & year & school & banKey & "관련영역.ss8", System.IO.Path.Combine(tempRoot, "학교자료", "관련영역.ss8"), "관련영역(.ss8)")

            ' 선택 학년반별 파일
            Dim localDir As String = Path.Combine(tempRoot, gr & "학년교육과정", gr & "학년" & Math.Max(1, targetBan) & "반")
            ' The class folder above uses Math.Max, so a targetBan of 0 or less still maps to 1반.
            ' These files use the class pattern region+school+key+year+file, which differs from
            ' the grade-level pattern.
            For Each f In New String() {"1학기기본시간표.dat", "1학기연간시간표.dat", "2학기기본시간표.dat", "2학기연간시간표.dat", "1학기통합연간진도표.dat", "2학기통합연간진도표.dat", "1학기시수표.dat", "종합시수표-" & year & ".dat", "종합시수표2-" & year & ".dat"}
                Down(sido & school & banKey & year & f, System.IO.Path.Combine(localDir, f), gr & "학년 " & f.Replace(".dat", ""))
            Next

            ' 선택 학년반 과목 학기파일
            Dim subjDir As String = Path.Combine(tempRoot, gr & "학년교육과정", "교육과정내용")
            For sem = 1 To 2
                For Each sj In SubjectCodes(gr)
                    ' Key 31, semester 1 and subject 국 request Y+"311학기국"+region+school+".ss7" and
                    ' save it as 31학기국.ss7.
                    Down(year & banKey & sem & "학기" & sj & sido & school & ".ss7", System.IO.Path.Combine(subjDir, gr & sem & "학기" & sj & ".ss7"), gr & "학년 " & sem & "학기 " & sj)
                Next
                ' Unlike the subject files, the fixed-time file's local name has no grade prefix.
                Down(year & banKey & sem & "학기고정시간" & sido & school & ".ss7", System.IO.Path.Combine(subjDir, sem & "학기고정시간.ss7"), gr & "학년 " & sem & "학기 고정시간")
            Next
        End Sub

        ''' <summary>학년학사일정·학년공휴일 파일과 1반 시간표 3종을 destDir 에 적재하고 받은 파일 수를 돌려준다.</summary>
        Public Function DownHaksaVerifySet(banKey As String, destDir As String) As Integer
            Dim gr As Integer = GradeOfKey(banKey)
            ' Specialist keys return 0 without any transfer.
            If gr = 0 Then Return 0
            Dim downs As Integer = 0
            For Each f In New String() {"학년학사일정.dat", "학년공휴일.dat"}
                ' Only successes are counted here; misses still raise Missing through Down.
                If Down(sido & year & school & banKey & f, System.IO.Path.Combine(destDir, gr & "학년교육과정", gr & f), school & " " & gr & f.Replace(".dat", "")) Then downs += 1
            Next
            ' 시간표 3종(1학기연간/2학기연간/1학기기본)을 {gr}학년교육과정\{gr}학년1반\ 에
            Dim ttDir As String = System.IO.Path.Combine(destDir, gr & "학년교육과정", gr & "학년1반")
            ' The timetables always go to the 1반 folder, whatever class the key names.
            For Each f In New String() {"1학기연간시간표.dat", "2학기연간시간표.dat", "1학기기본시간표.dat"}
                If Down(sido & school & banKey & year & f, System.IO.Path.Combine(ttDir, f), school & " " & f.Replace(".dat", "")) Then downs += 1
            Next
            Return downs
        End Function

        ''' <summary>학급자율시수조정용 — 종합시수표2 + 시간표 + 1·2학기 진도(jindoCode) .ss7 을 destDir 에 적재하고 받은 파일 수를 돌려준다.</summary>
        Public Function DownHakjayulSet(banKey As String, destDir As String, Optional jindoCode As String = "융") As Integer
            Dim gr As Integer = GradeOfKey(banKey)
            If gr = 0 Then Return 0
            Dim downs As Integer = 0
            ' 종합시수표2 + 1학기 기본/연간시간표 + 2학기 연간시간표
            For Each f In New String() {"종합시수표2-" & year & ".dat", "1학기기본시간표.dat", "1학기연간시간표.dat", "2학기연간시간표.dat"}
                ' All four files land directly in destDir, without grade subfolders.
                If Down(sido & school & banKey & year & f, System.IO.Path.Combine(destDir, f), school & " " & banKey & " " & f.Replace(".dat", "")) Then downs += 1
            Next
            ' jindoCode(기본: 융) 진도 1·2학기
            For s = 1 To 2
                ' The local names 1학기진도.ss7 and 2학기진도.ss7 leave out jindoCode, so a second code
                ' fetched into the same destDir overwrites the first.
                If Down(year & banKey & s & "학기" & jindoCode & sido & school & ".ss7", System.IO.Path.Combine(destDir, s & "학기진도.ss7"), school & " " & banKey & " " & s & "학기 " & jindoCode & " 진도") Then downs += 1
            Next
            Return downs
        End Function

        ''' <summary>학급자율시수 확인/수정용 — 해당 학년의 학년행사.dat 1파일을 destDir 에 적재. 전담 반키는 False.</summary>
        Public Function DownHangsaFile(banKey As String, destDir As String) As Boolean
            Dim gr As Integer = GradeOfKey(banKey)
            If gr = 0 Then Return False
            ' Returns Down's verdict, which means a non-empty file was received.
            Return Down(sido & year & school & banKey & "학년행사.dat", System.IO.Path.Combine(destDir, gr & "학년교육과정", gr & "학년행사.dat"), school & " " & gr & "학년행사")
        End Function

        Public Sub DownAllJeondam(banKey As String)
            ' Strips the two-character 전담 prefix, so "전담2" gives "2"; a key without the prefix is
            ' used whole.
            Dim jeonBan = If(banKey.StartsWith("전담"), banKey.Substring(2), banKey)
            For Each f In New String() {"학년학사일정.dat", "학년공휴일.dat"}
                Down(sido & year & school & banKey & f, System.IO.Path.Combine(tempRoot, "전담학년교육과정", "전담" & f), "전담 " & f.Replace(".dat", ""))
            Next
            ' 학교행사(전학년행사)
            Down(sido & year & school & banKey & "전학년행사.dat", System.IO.Path.Combine(tempRoot, "프로그램자료", "전학년행사.dat"), "학교행사(전학년행사)")
            ' 학년행사 / 종합시수표(1~6학년) / 관련영역
            For lv = 1 To 6
                ' The level appears twice because the file name starts with it: key K and level 3
                ' request …K33학년행사.dat.
                Down(sido & year & school & banKey & lv & lv & "학년행사.dat", System.IO.Path.Combine(tempRoot, lv & "학년교육과정", lv & "학년행사.dat"), lv & "학년 학년행사")
                Down(sido & year & school & banKey & lv & "종합시수표-" & year & ".dat", System.IO.Path.Combine(tempRoot, lv & "학년교육과정", "종합시수표-" & year & ".dat"), (lv & "학년 종합시수표"))
                Down(sido & year & school & banKey & lv & "종합시수표2-" & year & ".dat", System.IO.Path.Combine(tempRoot, lv & "학년교육과정", "종합시수표2-" & year & ".dat"), (lv & "학년 종합시수표2"))
            Next
            Down(sido & year & school & banKey & "관련영역.ss8", System.IO.Path.Combine(tempRoot, "학교자료", "관련영역.ss8"), "관련영역(.ss8)")
            Dim localDir As String = Path.Combine(tempRoot, "전담학년교육과정", "전담학년" & jeonBan & "반")
            For Each f In New String() {"1학기기본시간표.dat", "1학기전담시간표.dat", "1학기연간시간표.dat", "2학기기본시간표.dat", "2학기전담시간표.dat", "2학기연간시간표.dat", "1학기시수표.dat"}
                Down(sido & school & banKey & year & f, System.IO.Path.Combine(localDir, f), "전담 " & f.Replace(".dat", ""))
            Next
            ' 전담과목목록 .ss7 → 과목 추출 → 해당 학년교육과정\교육과정내용 에 적재
            For Each sem In New Integer() {1, 2}
                ' The subject list is stored with a .dat extension in the specialist class folder.
                Dim jc As String = System.IO.Path.Combine(localDir, sem & "학기전담과목.dat") ' "전담과목목록" .ss7 을 .dat 확장자로
                ' If the list for a semester is not received, that semester's subject files are
                ' skipped.
                If Not Down(jeonBan & sem & "학기전담과목" & sido & school & ".ss7", jc, "전담 " & sem & "학기 전담과목목록") Then Continue For
                For Each subj In ReadJeondamSubjects(jc)
                    ' Item1 is the grade character and Item2 the subject character. The file is
                    ' saved in that grade's 교육과정내용 folder, named like the class teachers' subject
                    ' files.
                    Down(subj.Item1 & jeonBan & sem & "학기" & subj.Item2 & sido & school & ".ss7",
                         System.IO.Path.Combine(Me.tempRoot, subj.Item1 & "학년교육과정", "교육과정내용", subj.Item1 & sem & "학기" & subj.Item2 & ".ss7"),
                         subj.Item1 & "학년 " & sem & "학기 " & subj.Item2 & "(전담)")
                Next
            Next
        End Sub

        Private Function ReadJeondamSubjects(filePath As String) As List(Of Tuple(Of String, String))
            Dim list As New List(Of Tuple(Of String, String))
            ' 숨긴 FpSpread 로 파일을 열어 행 인덱스 32 의 열 인덱스 2부터 빈 칸을 만날 때까지 읽는다(앞 글자 = 학년, 끝 글자 = 과목).
            Try
                ' The hidden 10×10 control serves only as a file reader. Using disposes it even on
                ' the early return below.
                Using gs As New FarPoint.Win.Spread.FpSpread()
                gs.Size = New System.Drawing.Size(10, 10) : gs.Visible = False
                gs.Open(filePath)
                ' A file without sheets yields an empty list.
                If gs.Sheets.Count = 0 Then Return list
                Dim s = gs.ActiveSheet
                ' Scans columns 2 to at most 31 and stops at the first blank cell. A cell that
                ' throws is read as blank and also stops the scan; values shorter than two
                ' characters are skipped without stopping it.
                Dim lastCol = Math.Min(31, s.ColumnCount - 1)
                For c = 2 To lastCol
                    Dim v = ""
                    Try
                        v = If(s.Cells(32, c).Text, "").Trim()
                    Catch
                    End Try
                    If v = "" Then Exit For
                    If v.Length >= 2 Then list.Add(Tuple.Create(v.Substring(0, 1), v.Substring(v.Length - 1)))
                Next
                End Using
            Catch ex As Exception
                ' Any failure while opening or reading is logged, and whatever was collected,
                ' possibly nothing, is returned.
                RaiseEvent LogMessage("전담과목 목록 읽기 실패: " & ex.Message)
            End Try
            Return list
        End Function

        Public Sub Cleanup()
            Try
                ' Errors are swallowed here too, so part of the temp tree may remain.
                If System.IO.Directory.Exists(Me.tempRoot) Then System.IO.Directory.Delete(Me.tempRoot, True)
            Catch
            End Try
        End Sub

    End Class

End Namespace

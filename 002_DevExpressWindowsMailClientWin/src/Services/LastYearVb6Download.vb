' Downloads last year's school-level and grade-level data files from a file server into a
' temporary folder, saving year-stamped files under the current year's name. The constructor fixes
' 시도, the school name without its 초등학교 suffix, both years, the temp root and the server endpoint.
' A caller can check CanRun, clear the folder with PrepareTemp, run whichever Down… steps it
' needs, then remove the folder with Cleanup. Every step goes through Down, which retries up to
' three times, raises LogMessage once per file and adds to Downloaded or Missing.
Imports Connector3
Imports MySql.Data.MySqlClient
Imports DevExpress.WindowsMailClient.Win.Data.EasyEduDb

Namespace Services

    ''' <summary>
    ''' 작년 학교/학년 자료를 파일서버에서 임시 폴더로 내려받는 엔진.
    ''' </summary>
    Public Class LastYearVb6Download

        Public Event LogMessage(message As String)

        Private ReadOnly sido As String            ' 시도 (파일서버 선택 key)
        Private ReadOnly school As String          ' '초등학교' 를 뺀 학교명
        Private ReadOnly prevYear As Integer       ' 작년 (근거 연도)
        Private ReadOnly curYear As String         ' 현재 연도 (전환 후 파일명)
        Private ReadOnly tempRoot As String        ' 다운로드 임시 루트
        Private ReadOnly fileClient As New File()  ' 파일서버(8004) API
        ''' <summary>
        ''' These counters are never reset by the class, so they accumulate across every step and
        ''' across PrepareTemp calls.
        ''' </summary>
        Public Downloaded As Integer = 0
        Public Missing As Integer = 0

        Public Sub New()
            sido = (AppSettings.gCity & "").Trim()
            school = ShortSchoolName(AppSettings.gSchool)
            curYear = AppSettings.gYear
            ' Val reads a leading number from curYear; a non-numeric year gives 0, so prevYear
            ' becomes -1.
            prevYear = CInt(Val(curYear)) - 1
            tempRoot = IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "작년자료다운")
            fileClient.IP = FileServerIp(sido)
            ' Port comes from the FileServerPort setting, defaulting to 8004.
            fileClient.Port = ServerSettings.Port("FileServerPort", 8004)
        End Sub

        Public ReadOnly Property TempFolder As String
            Get
                Return tempRoot
            End Get
        End Property

        Public Shared Function ShortSchoolName(name As String) As String
            Dim s = (name & "").Trim()
            ' Cuts exactly the four characters of the suffix, and only when it ends the name.
            If s.EndsWith("초등학교") Then s = s.Substring(0, s.Length - 4)
            Return s
        End Function

        Public Shared Function FileServerIp(sido As String) As String
            ' 시도별 파일서버 매핑.
            Dim 설정 = ServerSettings.Value("FileServerHost", "") : If 설정 <> "" Then Return 설정
            Select Case (sido & "").Trim()
                Case "경기" : Return "203.0.113.10"
                Case "서울", "인천" : Return "203.0.113.11"
                Case "경남", "경북", "전북", "전남" : Return "203.0.113.12"
                Case Else : Return "203.0.113.13"
            End Select
        End Function

        ''' <summary>
        ''' Three code sets: 학년 up to 2, 3 to 4, and 5 or more; zero or negative 학년 takes the first
        ''' set.
        ''' </summary>
        Private Shared Function SubjectCodes(학년 As Integer) As String()
            If 학년 <= 2 Then
                Return {"국", "수", "바", "슬", "즐", "통", "창", "종", "융", "자", "동", "봉", "진", "안", "환", "독", "인"}
            ElseIf 학년 <= 4 Then
                Return {"국", "수", "사", "과", "도", "체", "음", "미", "영", "창", "종", "융", "자", "동", "봉", "진", "안", "환", "독", "인"}
            Else
                Return {"국", "수", "사", "과", "도", "실", "체", "음", "미", "영", "창", "종", "융", "자", "동", "봉", "진", "안", "환", "독", "인"}
            End If
        End Function

        Public Function CanRun(ByRef reason As String) As Boolean
            If sido = "" OrElse school = "" Then
                reason = "학교 정보(시도/학교명)가 없습니다. 먼저 학반 등록을 완료하세요."
                Return False
            End If
            Return True
        End Function

        ''' <summary>
        ''' A failed delete is swallowed, leaving old files in place; CreateDirectory still succeeds
        ''' on an existing folder.
        ''' </summary>
        Public Sub PrepareTemp()
            Try
                If IO.Directory.Exists(tempRoot) Then IO.Directory.Delete(tempRoot, True)
            Catch
            End Try
            IO.Directory.CreateDirectory(tempRoot)
        End Sub

        Private Function SchoolRemote(fileName As String) As String
            ' With 시도 A, prevYear P, school S and file F the path is P\학교\A\S\APSF.
            Return $"{prevYear}\학교\{sido}\{school}\{sido}{prevYear}{school}{fileName}"
        End Function

        Private Function GradeRemote(fileName As String) As String
            ' Unlike SchoolRemote, adds no prefix to the file name; each caller builds its own.
            Return $"{prevYear}\학년\{sido}\{school}\{fileName}"
        End Function

        ''' <summary>다운로드 1건(최대 3회 시도). 성공 시 카운트.</summary>
        Private Function Down(remote As String, localPath As String, label As String) As Boolean
            Try
                ' Makes sure the local parent folder exists before downloading.
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(localPath))
            Catch
            End Try
            Dim ok As Boolean = False
            For i = 1 To 3
                Try
                    ' An exception counts as a failed attempt; the loop stops at the first
                    ' success.
                    ok = fileClient.Down(remote, localPath, 0)
                Catch
                    ok = False
                End Try
                If ok Then Exit For
            Next
            ' Success needs both a reported success and a non-empty file; a zero-byte file is
            ' deleted and counted as Missing.
            If ok AndAlso IO.File.Exists(localPath) AndAlso New IO.FileInfo(localPath).Length > 0 Then
                Downloaded += 1
                RaiseEvent LogMessage("받음: " & label)
                Return True
            Else
                Try
                    If IO.File.Exists(localPath) Then IO.File.Delete(localPath)
                Catch
                End Try
                Missing += 1
                RaiseEvent LogMessage("없음: " & label)
                Return False
            End If
        End Function

        ''' <summary>1) 학교행사(전학년) — 학교/전학년행사.dat</summary>
        Public Sub Down학교행사()
            Down(SchoolRemote("전학년행사.dat"), IO.Path.Combine(tempRoot, "프로그램자료", "전학년행사.dat"), "학교행사(전학년행사)")
        End Sub

        ''' <summary>2) 시간배당표(종합시수표2-{작년}.dat) 1~6학년 및 학교 전체(종합시수표학교).</summary>
        Public Sub Down학교시간배당()
            ' Remote files carry prevYear in their names but are stored locally with curYear, so
            ' they appear as this year's data.
            For g = 1 To 6
                Down(SchoolRemote($"{g}종합시수표2-{prevYear}.dat"),
                     IO.Path.Combine(tempRoot, $"{g}학년교육과정", $"종합시수표2-{curYear}.dat"),
                     $"시간배당 {g}학년(종합시수표2)")
            Next
            Down(SchoolRemote($"종합시수표학교-{prevYear}.dat"),
                 IO.Path.Combine(tempRoot, "학교자료", $"종합시수표학교-{curYear}.dat"),
                 "시간배당 학교전체(종합시수표학교)")
        End Sub

        ''' <summary>3) 학년행사.dat (학년별)</summary>
        Public Sub Down학년행사(학년 As Integer)
            ' The local name drops the 시도, year and school prefix used on the server.
            Down(GradeRemote($"{sido}{prevYear}{school}{학년}학년행사.dat"),
                 IO.Path.Combine(tempRoot, $"{학년}학년교육과정", $"{학년}학년행사.dat"), $"{학년}학년 학년행사")
        End Sub

        ''' <summary>4) 시간배당표 해당 학년 종합시수표2-{작년}.dat(원격) ↔ {curYear}(로컬)</summary>
        Public Sub Down학년시간배당(학년 As Integer)
            Down(GradeRemote($"{sido}{prevYear}{school}{학년}종합시수표2-{prevYear}.dat"),
                 IO.Path.Combine(tempRoot, $"{학년}학년교육과정", $"종합시수표2-{curYear}.dat"), $"{학년}학년 시간배당(종합시수표2)")
        End Sub

        ''' <summary>5) 진도내용: 해당 학년·학기의 교과별 ss7 과 고정시간 ss7 을
        ''' 학년교육과정/교육과정내용 아래로 내려받는다.</summary>
        Public Sub Down진도내용(학년 As Integer, 학기번호 As Integer)
            Dim dir = IO.Path.Combine(tempRoot, $"{학년}학년교육과정", "교육과정내용")
            For Each s In SubjectCodes(학년)
                ' One attempt per subject code, plus 고정시간 below: 학년 3 gives 20 codes, so 21
                ' downloads.
                Down(GradeRemote($"{학년}{학기번호}학기{s}{sido}{school}.ss7"),
                     IO.Path.Combine(dir, $"{학년}{학기번호}학기{s}.ss7"), $"{학년}학년 {학기번호}학기 {s}")
            Next
            ' The local 고정시간 name has no 학년 prefix; the grade folder alone separates grades.
            Down(GradeRemote($"{학년}{학기번호}학기고정시간{sido}{school}.ss7"),
                 IO.Path.Combine(dir, $"{학기번호}학기고정시간.ss7"), $"{학년}학년 {학기번호}학기 고정시간")
        End Sub

        ''' <summary>6) 기본연간: 해당 학년·반 폴더 아래로 1·2학기 기본시간표/연간시간표를 내려받는다.</summary>
        Public Sub Down기본연간(학년 As Integer, 반 As Integer)
            ' 반 below 1 is clamped, so 0 gives "…1반"; 반 does not appear in the remote names, so
            ' every class folder receives the same grade files.
            Dim dir = IO.Path.Combine(tempRoot, $"{학년}학년교육과정", $"{학년}학년{Math.Max(1, 반)}반")
            ' Two semesters times two files: four download attempts per call.
            For Each 학기 In {1, 2}
                Down(GradeRemote($"{sido}{prevYear}{school}{학년}{학기}학기기본시간표.dat"),
                     IO.Path.Combine(dir, $"{학기}학기기본시간표.dat"), $"{학년}학년 {학기}학기 기본시간표")
                Down(GradeRemote($"{sido}{prevYear}{school}{학년}{학기}학기연간시간표.dat"),
                     IO.Path.Combine(dir, $"{학기}학기연간시간표.dat"), $"{학년}학년 {학기}학기 연간시간표")
            Next
        End Sub

        Public Sub Cleanup()
            Try
                ' Errors are ignored, so a locked file can leave the folder behind.
                If IO.Directory.Exists(tempRoot) Then IO.Directory.Delete(tempRoot, True)
            Catch
            End Try
        End Sub

    End Class
End Namespace

Imports Microsoft.Win32
Imports System.IO
Imports System.Runtime.InteropServices
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils


Public Module AppSettings

    '==========================================================================
    ' 전역 설정 모듈
    '
    ' 구성:
    '   1. 버전 관리     VerOverride (수동), MyVerDate / BuildSeqToday, MyVer
    '   2. 학년도 / 연도  gYear / gYearInt / 학년도시작일 / 학년도끝일
    '   3. 레지스트리    RegRoot (HKCU\Software\LanleNix{연도}) + 무경고 마이그레이션
    '   4. 학교 정보     gSchool, gTeacher, gCity, gSchoolCode, gBasePath
    '      - Dat 파일 대신 SQLite Settings 테이블이 단일 출처
    '      - LoadFromDatFile()은 시작 시 Settings→static 동기화만 수행
    '   5. 시스템 상태  IsHQ, IsSuperAdmin, Is담임, Is교무연구, Is전담, Is비교과
    '   6. 학반 식별자  MyId() — 담임 "1-3", 전담/비교과 "전-이름"/"비-이름"
    '   7. 과목 색상    Bigyo*, Clr*
    '   8. 커맨드라인   ParseCommandLineArgs()
    '==========================================================================

    '──────────────────────────────────────────────────────────────────────────
    ' 1. 버전 관리
    '──────────────────────────────────────────────────────────────────────────
    '  ★ 수동으로 필요할 때만 올리는 고정 버전 (숫자, yyyyMMdd 형식 권장).
    Public Const VerOverride As Integer = 20260924

    '  ★ 업데이트 차수 (MyVerDate 표시용)
    Public Const BuildSeqToday As Integer = 1

    '  빌드 DateTime (파일 수정일시 기준)
    Public ReadOnly Property BuildDate As DateTime
        Get
            Try
                ' If GetEntryAssembly returns Nothing, the exception is caught and today's date is
                ' used.
                Dim p = System.Reflection.Assembly.GetEntryAssembly().Location
                If String.IsNullOrEmpty(p) Then p = System.Reflection.Assembly.GetExecutingAssembly.Location
                Return File.GetLastWriteTime(p)
            Catch
                Return DateTime.Today
            End Try
        End Get
    End Property

    '  전역 비교용 버전 문자열 = 날짜 yyyyMMdd (빌드일).
    Public ReadOnly Property MyVer As String
        Get
            ' yyyyMMdd fits in an Integer. With a build date of 20260301, the override 20260924 is
            ' returned.
            Dim d As Integer = 0
            Integer.TryParse(BuildDate.ToString("yyyyMMdd"), d)
            '  VerOverride 는 하한선: 빌드일이 더 이르면 VerOverride 를 쓴다.
            Return Math.Max(d, VerOverride).ToString()
        End Get
    End Property

    '  "업데이트일자 : 2026-03-12 (1차)"  · 빌드일과 차수를 UI용으로 표시한다.
    Public ReadOnly Property MyVerDate As String
        Get
            Return "업데이트일자 : " & BuildDate.ToString("yyyy-MM-dd") & " (" & CStr(BuildSeqToday) & "차)"
        End Get
    End Property

    '──────────────────────────────────────────────────────────────────────────
    ' 2. 학년도 / 연도
    '──────────────────────────────────────────────────────────────────────────
    Public gYear As String = "2027"     ' 학년도
    Public gHakki As String = "1학기"   ' 사용자가 토글로 선택한 현재 학기

    '  학년도 정수값 (파싱 실패 시 현재 연도)
    Public ReadOnly Property gYearInt As Integer
        Get
            Dim v As Integer
            ' Only years 1901..2999 are accepted. Anything else, including empty text, falls back
            ' to the current calendar year.
            If Integer.TryParse(If(gYear, "").Trim(), v) AndAlso v > 1900 AndAlso v < 3000 Then Return v
            Return Date.Now.Year  '  fall-back (실제 연도)
        End Get
    End Property

    '  학년도 시작/끝일 계산
    '  gYear="2027" → 학년도시작일=2027-03-01, 학년도끝일=2028-02-29
    Public ReadOnly Property 학년도시작일 As Date
        Get
            Return New Date(gYearInt, 3, 1)
        End Get
    End Property

    Public ReadOnly Property 학년도끝일 As Date
        Get
            ' DaysInMonth handles leap years: gYear="2026" ends on 2027-02-28.
            Dim y As Integer = gYearInt + 1
            Return New Date(y, 2, Date.DaysInMonth(y, 2))
        End Get
    End Property

    '  레지스트리 루트 — 학년도별로 격리: "Software\LanleNix{연도}".
    '  연도별 '다운출력폴더'도 down{연도} 로 격리.
    Public ReadOnly Property RegRoot As String
        Get
            ' The key changes with gYear, so registry data before and after a school-year change
            ' live under different keys.
            Return "Software\LanleNix" & gYearInt.ToString()
        End Get
    End Property
    Public ReadOnly Property DownFolder() As String
        Get
            Return "down" & gYearInt.ToString()
        End Get
    End Property

    '  최초 기동 시 1회 — RegRoot 가 비어있으면 직전 연도 값(예: LanleNix2026)을
    '  무경고로 복사한다. 복사 대상은 모든 하위 키·값.
    Private _regMigrated As Boolean = False
    ''' <summary>
    ''' The flag is set before any work, so only one attempt is made per process, even when that
    ''' attempt fails or returns early.
    ''' </summary>
    Public Sub MigrateRegistryRootIfNeeded()
        If _regMigrated Then Return
        _regMigrated = True
        Try
            Dim dstName As String = RegRoot
            ' Only the directly preceding year is read. When that year's key is missing, nothing
            ' is copied, even if older years exist.
            Dim srcName As String = "Software\LanleNix" & (gYearInt - 1).ToString()
            '  대상이 이미 있으면 건드리지 않음 (기존 사용자는 무영향)
            Using dst As RegistryKey = Registry.CurrentUser.OpenSubKey(dstName)
                ' An existing key with no values and no subkeys counts as absent and is filled
                ' from the previous year.
                If dst IsNot Nothing AndAlso (dst.SubKeyCount > 0 OrElse dst.ValueCount > 0) Then Return
            End Using
            '  직전 세대가 없으면 종료 (최초 설치 등 경로)
            Using src As RegistryKey = Registry.CurrentUser.OpenSubKey(srcName)
                If src Is Nothing Then Return
                Using dst As RegistryKey = Registry.CurrentUser.CreateSubKey(dstName)
                    CopyRegKey(src, dst)
                End Using
            End Using
        Catch
            '  마이그레이션 실패해도 앱 본 실행은 계속
        End Try
    End Sub
    Private Sub CopyRegKey(src As RegistryKey, dst As RegistryKey)
        '  값 복사
        For Each vn In src.GetValueNames()
            Try
                ' Each value and each subkey has its own Try, so one failing entry is skipped and
                ' the copy goes on. Passing GetValueKind keeps the registry type, such as DWORD,
                ' instead of writing everything as a string.
                dst.SetValue(vn, src.GetValue(vn), src.GetValueKind(vn))
            Catch : End Try
        Next
        '  하위 키 재귀 복사
        For Each sk In src.GetSubKeyNames()
            Try
                Using srcSub As RegistryKey = src.OpenSubKey(sk)
                    If srcSub Is Nothing Then Continue For
                    Using dstSub As RegistryKey = dst.CreateSubKey(sk)
                        CopyRegKey(srcSub, dstSub)
                    End Using
                End Using
            Catch : End Try
        Next
    End Sub

    '──────────────────────────────────────────────────────────────────────────
    ' 4. 학교 정보
    '──────────────────────────────────────────────────────────────────────────
    Public gSchool   As String = ""
    Public gTeacher  As String = ""
    Public ReportProg As String = ""
    Public gCity     As String = ""
    Public gSchoolCode As String = ""
    Public gBasePath As String = ""

    Public gBaSeulJeulSplit As Boolean = False

    Public gChangcheSplit As Boolean = True

    ' 담임 or 전담
    Public gTeacherType As String = "담임"
    Public gMyId As String = ""  '  현재 학년·반의 학반.아이디
    Public gWeeklyType As String = "vert"

    '──────────────────────────────────────────────────────────────────────────
    '  명령줄 인자
    '──────────────────────────────────────────────────────────────────────────
    Public gHaknyun As Integer = 1, gBan As Integer = 1, gBanName As String = "", gStartForm As String = ""
    Private _hasCmdHaknyun As Boolean = False  '  커맨드라인에서 학년이 전달됐는지
    Private _hasCmdBan As Boolean = False  '  커맨드라인에서 반이 전달됐는지
    Private _hasCmdTeacherType As Boolean = False '  커맨드라인에서 교사유형이 전달됐는지
    Public ReadOnly Property HasCmdTeacherType As Boolean
        Get
            Return _hasCmdTeacherType
        End Get
    End Property


    Public ReadOnly Property HasCmdHaknyun As Boolean
        Get
            Return _hasCmdHaknyun
        End Get
    End Property

    Public ReadOnly Property HasCmdBan As Boolean
        Get
            Return _hasCmdBan
        End Get
    End Property

    '──────────────────────────────────────────────────────────────────────────
    '  5. 시스템 상태 판별
    '──────────────────────────────────────────────────────────────────────────
    Public Function IsHQ() As Boolean
        Try
            '  개발·검증용 환경변수 — 캐릭터 메뉴 노출 토글
            '  LANLENIX_FORCE_NOHQ=1 : 본부 캐릭터 숨김 (일반 교사 시점)
            '  LANLENIX_FORCE_HQ=1   : 학교 무관 무조건 노출 (타 학교에서 검증)
            If Environment.GetEnvironmentVariable("LANLENIX_FORCE_NOHQ") = "1" Then Return False
            If Environment.GetEnvironmentVariable("LANLENIX_FORCE_HQ") = "1" Then Return True
        Catch : End Try
        Dim sc As String = If(gSchool, "")
        Dim ct As String = If(gCity, "")
        ' Both checks are substring matches, so "경기도" matches "경기".
        Return ct.Contains("경기") AndAlso sc.Contains("소망사랑")
    End Function

    Public Function IsSuperAdmin() As Boolean
        Dim sc As String = If(gSchool, "")
        Dim ct As String = If(gCity, "")
        Return ct.Contains("경기") AndAlso sc.StartsWith("사랑사랑5")
    End Function

    Public Function Is담임() As Boolean
        ' A gTeacherType of Nothing counts as 담임. A value other than 담임, 전담 or 비교과 makes all three
        ' checks False.
        Return (If(gTeacherType, "담임") = "담임")
    End Function

    '  교무연구 역할 담당자 여부 — 로그인 계정의 역할.
    '  폴백: 학교별 setting "교무연구담당" == "1".
    Public Function Is교무연구() As Boolean
        Try
            ' The setting is read only when the role lookup throws, not when it returns False.
            Return DevExpress.WindowsMailClient.Win.Services.GyomuRole.담당인가()
        Catch
            Try
                Return DevExpress.WindowsMailClient.Win.Data.EasyEduDb.GetSetting("교무연구담당", "") = "1"
            Catch
                Return False
            End Try
        End Try
    End Function

    Public Function Is전담() As Boolean
        Return (gTeacherType = "전담")
    End Function

    Public Function Is비교과() As Boolean
        Return (gTeacherType = "비교과")
    End Function

    '──────────────────────────────────────────────────────────────────────────
    '  6. 학반 식별자 (MyId)
    '    담임    : "1-3" (반이름이 있으면 "1-반이름")
    '    전담    : "전-이름"
    '    비교과  : "비-이름"
    '──────────────────────────────────────────────────────────────────────────
    '  신분 표시: "시도 학교명 · 교사명 선생님 (n학년 n반 담임)" 또는 "(전담)"
    Public Function SinbunLabel() As String
        Dim sch As String = If(gSchool, "")
        If sch <> "" AndAlso Not sch.EndsWith("초등학교") Then sch &= "초등학교"
        Dim s As String = (If(gCity, "").Trim() & " " & sch).Trim()
        Dim t As String = If(gTeacher, "").Trim()
        If t <> "" Then s = s & " · " & t & " 선생님"
        ' Only 전담 gets the "(전담)" suffix. Every other type, 비교과 included, is shown with grade and
        ' class.
        If gTeacherType = "전담" Then
            s &= " (전담)"
        Else
            ' A gBanName of Nothing compares equal to "", so the numeric "n반" is used.
            Dim banTxt As String = If(gBanName <> "", gBanName, CStr(gBan) & "반")
            s = s & " (" & CStr(gHaknyun) & "학년 " & banTxt & " 담임)"
        End If
        Return s.Trim()
    End Function

    '  신분 배지: "학교명(초) · 아이디 교사명 · 교무·연구"
    Public Function SinbunBadge() As String
        Dim sch As String = If(gSchool, "").Trim()
        ' Removes the last three characters, so "한빛초등학교" becomes "한빛초".
        If sch.EndsWith("초등학교") Then sch = sch.Substring(0, sch.Length - 3)
        Dim id As String = MyId()
        Dim t As String = If(gTeacher, "").Trim()
        ' The name is not added a second time when MyId already holds it, as in "전-이름".
        If t <> "" AndAlso Not id.Contains(t) Then id = id & " " & t
        Try
            If Is교무연구() Then id &= " · 교무·연구"
        Catch
        End Try
        ' Trimming spaces and dots removes the leading " · " when the school name is empty.
        Return (sch & " · " & id).Trim(" "c, "·"c)
    End Function

    Public Function MyId() As String
        Try
            ' When set, this value overrides the identifier for every teacher type.
            Dim envId As String = Environment.GetEnvironmentVariable("LANLENIX_ASID")
            If Not String.IsNullOrEmpty(envId) Then Return envId.Trim()
        Catch
        End Try
        ' 담임 returns here whenever gHaknyun is above 0. The lines below matter for 담임 only when
        ' gHaknyun is 0 or less.
        If Not Is전담() AndAlso Not Is비교과() Then
            If gHaknyun > 0 Then
                If Not String.IsNullOrWhiteSpace(gBanName) Then Return CStr(gHaknyun) & "-" & gBanName.Trim()
                Return CStr(gHaknyun) & "-" & CStr(gBan)
            End If
        End If
        Dim id As String = If(gMyId, "").Trim()
        If id <> "" Then Return id
        Try
            id = If(Module_App.학반아이디, "").Trim()
        Catch
            id = ""
        End Try
        If id <> "" Then Return id
        Dim t As String = If(gTeacher, "").Trim()
        ' TrimEnd drops the dash when the teacher name is empty, giving "전" instead of "전-".
        If Is전담() Then Return ("전-" & t).TrimEnd("-"c)
        If Is비교과() Then Return ("비-" & t).TrimEnd("-"c)
        Return CStr(gHaknyun) & "-" & CStr(gBan)
    End Function

    '  반 표시: 지정된 반이름(예 "이-1-1")이 있으면 그것을, 없으면 기본 "n반"을 반환
    Public Function 반라벨(ban As Integer) As String
        ' The custom name applies only to the currently selected class. With gBan=3, 반라벨(3)
        ' returns gBanName but 반라벨(2) returns "2반".
        If ban = gBan AndAlso Not String.IsNullOrWhiteSpace(gBanName) Then Return gBanName.Trim()
        Return CStr(ban) & "반"
    End Function

    '  현재 선택된 반의 표시명
    Public Function 반표시() As String
        Return 반라벨(gBan)
    End Function

    '  외부 플랫폼에서 자기 계정의 "내 그룹"으로 사용하는 식별자.
    '  전담/비교과는 MyId(), 담임은 "학년-반".
    Public Function 외부아이디() As String
        Try
            ' For 담임 this ignores gBanName and LANLENIX_ASID and always returns the numeric form.
            ' With gHaknyun=1, gBan=3 and gBanName="이-1-1", MyId gives "1-이-1-1" but this gives
            ' "1-3".
            If Is전담() OrElse Is비교과() Then
                Dim v = MyId()
                If v <> "" Then Return v
            End If
        Catch : End Try
        Return CStr(gHaknyun) & "-" & CStr(gBan)
    End Function

    '  외부 플랫폼 그룹 표시명
    Public Function 외부그룹명() As String
        If Is전담() Then Return "전담"
        If Is비교과() Then Return "비교과"
        Return CStr(gHaknyun) & "학년"
    End Function

    ' 학년 아이디(text)
    Public Function gGradeLabel() As String
        If Is전담() Then Return "전"
        If Is비교과() Then Return "비"
        Return gHaknyun.ToString
    End Function
    ' 반 아이디(text)
    Public Function gBanLabel() As String
        If Is전담() Then Return If(gTeacher, "").Trim()
        If Is비교과() Then
            Dim v = MyId()   ' "비-이름" → "이름"
            If v.StartsWith("비-") Then Return v.Substring(2).Trim()
            Return If(gTeacher, "").Trim()
        End If
        Return 반표시()   ' 반이름 적용 (예 "이-1-1")
    End Function
    '  학년/반 콤보 상단 라벨 — 전담은 "전 · 이름", 비교과는 "비 · 이름", 담임은 "1학년 3반"
    Public Function 학년반표시() As String
        If Is전담() OrElse Is비교과() Then
            ' The trim removes the dangling " · " when the name is empty, leaving just "전" or "비".
            Return (gGradeLabel() & " · " & gBanLabel()).Trim(" "c, "·"c)
        End If
        Return CStr(gHaknyun) & "학년 " & 반표시()
    End Function

    '──────────────────────────────────────────────────────────────────────────
    '  타 선생님 표시 — 이름 마스킹
    '  세 글자 이상은 첫자·끝자 유지, 중간 * 대체. 두 글자는 첫자+"*", 한 글자는 "*".
    '──────────────────────────────────────────────────────────────────────────
    Public Function 이름마스킹(name As String) As String
        Dim n = If(name, "").Trim()
        If n.Length = 0 Then Return ""
        If n.Length = 1 Then Return "*"
        If n.Length = 2 Then Return n(0) & "*"
        ' Three or more characters keep the first and last: "가나다" becomes "가*다", and four
        ' characters give two stars.
        Return n(0) & New String("*"c, n.Length - 2) & n(n.Length - 1)
    End Function

    '──────────────────────────────────────────────────────────────────────────
    '  사용 권한
    '  - 학교 = "quarivio" → "E"
    '  - 그 외는 레지스트리의 투게더사용권한 값에서 판정
    '  표준 권한 문자열: "E"(관리자/개발사) "T"(자유일반) "A"(무료) "N"(미등록)
    '──────────────────────────────────────────────────────────────────────────
    Public Function 사용권한() As String
        Try
            If gSchool = "quarivio" Then Return "E"   '  개발사 = 관리자 권한
            Dim raw As String = ""
            '  연도별 키 우선: "{학년도}투게더사용권한" (예 "2027투게더사용권한").
            '  값이 없으면 2026 학년도 이하에서만 기존 단일 키 "투게더사용권한" 으로 폴백
            '  (이후 학년도는 연도별 분리).
            Using rk As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\LanlenixInfo\LanlenixTogether")
                If rk IsNot Nothing Then
                    ' The per-year key name uses gYear exactly as stored, not gYearInt. For years
                    ' after 2026 the single legacy key is never read.
                    raw = Convert.ToString(rk.GetValue(gYear & "투게더사용권한", ""))
                    If raw = "" AndAlso Not (gYearInt > 2026) Then raw = Convert.ToString(rk.GetValue("투게더사용권한", ""))
                End If
            End Using
            ' The order sets the priority E, then T, then A. Any stored text containing E counts
            ' as "E", so "TE" gives "E". Any exception ends as "N".
            raw = If(raw, "").Trim().ToUpper()
            If raw.Contains("E") Then Return "E"
            If raw.Contains("T") Then Return "T"
            If raw.Contains("A") Then Return "A"
            Return "N"
        Catch
            Return "N"
        End Try
    End Function

    Public Function IsRegistered() As Boolean
        '  정식등록 → 사용권한 "N"이 아님.
        Return (사용권한() <> "N")
    End Function

    '  하단 표시용 권한 문자열: 미등록→"미등록", 그 외는 표준 문자열 그대로.
    Public Function 사용권한표시() As String
        Dim a = 사용권한()
        If a = "N" Then Return "미등록"
        Return a
    End Function

    '──────────────────────────────────────────────────────────────────────────
    '  권한별 제한 — 미등록일 때만 안내 후 차단
    '──────────────────────────────────────────────────────────────────────────
    '  문서 출력 가능 여부 (미등록이면 사용자 안내 후 False)
    Public Function 한글출력허용() As Boolean
        ' Registered users pass without a message. Unregistered users see the notice on every
        ' call, and still get False if the message itself fails.
        If IsRegistered() Then Return True
        Try
            EduMsg.Show("미등록 학교는 문서 출력을 쓸 수 없습니다." & vbCrLf &
                "학교 정식등록(인증) 후 사용하실 수 있습니다.", "정식등록 필요",
                MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch : End Try
        Return False
    End Function
    '  서버 자료·AI 생성 가능 여부 (미등록이면 사용자 안내 후 False)
    Public Function 서버자료허용() As Boolean
        If IsRegistered() Then Return True
        Try
            EduMsg.Show("미등록 학교는 서버 자료·AI 생성을 쓸 수 없습니다." & vbCrLf &
                "학교 정식등록(인증) 후 사용하실 수 있습니다.", "정식등록 필요",
                MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch : End Try
        Return False
    End Function

    '──────────────────────────────────────────────────────────────────────────
    '  7. 과목 색상 (Bigyo*)
    '──────────────────────────────────────────────────────────────────────────
    ' 일반 행
    Public ReadOnly ClrNormalFg As Color = Color.FromArgb(50, 50, 50)
    Public ReadOnly ClrNormalBg As Color = Color.White
    ' 통합행
    Public ReadOnly ClrTonghapFg As Color = Color.FromArgb(50, 50, 50)        ' 검정
    Public ReadOnly ClrTonghapBg As Color = Color.FromArgb(255, 235, 210)     ' 소프트 오렌지살구
    ' 휴일 행 — 연한 붉은 배경 + 어두운 적갈색 글씨
    Public ReadOnly ClrHolidayFg As Color = Color.FromArgb(165, 42, 42)
    Public ReadOnly ClrHolidayBg As Color = Color.FromArgb(255, 235, 235)
    ' 일반행사 행 — 옅은 파란 배경 + 진한 파란 글씨
    Public ReadOnly ClrEventFg As Color = Color.FromArgb(0, 80, 200)
    Public ReadOnly ClrEventBg As Color = Color.FromArgb(225, 240, 255)
    '  비교과 — 포레스트 그린
    Public ReadOnly ClrBigyoFg As Color = Color.FromArgb(20, 85, 35)
    Public ReadOnly ClrBigyoBg As Color = Color.FromArgb(150, 208, 148)
    '  비교과 행 내부 색
    Public ReadOnly ClrBigyoRowFg As Color = Color.FromArgb(56, 124, 68)
    Public ReadOnly ClrBigyoRowBg As Color = Color.FromArgb(225, 243, 216)
    '  전담행사 — 연두(라임)
    Public ReadOnly ClrJeondamFg As Color = Color.FromArgb(45, 110, 20)
    Public ReadOnly ClrJeondamBg As Color = Color.FromArgb(216, 242, 190)
    '  전담행사 행 내부 색
    Public ReadOnly ClrJeondamRowFg As Color = Color.FromArgb(0, 132, 62)    '  진녹색
    Public ReadOnly ClrJeondamRowBg As Color = Color.FromArgb(233, 247, 238)
    '  고정행사 — 보라
    Public ReadOnly ClrFixedFg As Color = Color.FromArgb(120, 40, 160)       '  보라
    Public ReadOnly ClrFixedBg As Color = Color.FromArgb(240, 232, 255)      '  연한 보라
    '  학급 행 — 청록 계열
    Public ReadOnly ClrHakFg As Color = Color.FromArgb(13, 110, 102)     '  본인학급 전경 - 진한 청록
    Public ReadOnly ClrHakBg As Color = Color.FromArgb(223, 245, 243)  '  본인학급 배경 - 연한 청록
    Public ReadOnly ClrHakBorrowBg As Color = Color.FromArgb(244, 246, 248)  '  타학급 배경 - 옅은 회색
    ' 사용불가 컬럼 표시 색
    Public ReadOnly ClrDisabledFg As Color = Color.FromArgb(160, 160, 160)
    Public ReadOnly ClrDisabledBg As Color = Color.FromArgb(235, 235, 235)
    ' 공통 UI 색상
    Public ReadOnly ClrHeaderBg As Color = Color.FromArgb(41, 128, 185)
    Public ReadOnly ClrSaveBg As Color = Color.FromArgb(211, 162, 56)
    Public ReadOnly ClrInfoBg As Color = Color.FromArgb(235, 242, 250)

    '  비교과 행 배경색 / 글씨색 팔레트 (Bigyo색인덱스(owner_id) 로 색 할당)
    Public ReadOnly Bigyo팔레트Bg As Color() = {
        Color.FromArgb(212, 240, 222),  ' [0] 보건
        Color.FromArgb(214, 229, 246),  ' [1] 급식
        Color.FromArgb(250, 230, 200),  ' [2] 영양
        Color.FromArgb(230, 220, 246),  ' [3] 사서
        Color.FromArgb(250, 220, 226),  ' [4] 상담
        Color.FromArgb(206, 236, 234)   ' [5] 특수
    }
    ''' <summary>
    ''' Bigyo색인덱스 sizes its result by Bigyo팔레트Bg, so this array needs at least as many entries as
    ''' the background array.
    ''' </summary>
    Public ReadOnly Bigyo팔레트Fg As Color() = {
        Color.FromArgb(0, 110, 70),
        Color.FromArgb(30, 90, 170),
        Color.FromArgb(180, 110, 20),
        Color.FromArgb(110, 60, 165),
        Color.FromArgb(175, 45, 80),
        Color.FromArgb(20, 120, 115)
    }

    '  비교과 owner_id 색인덱스: 예약된 6개는 고정, 그 외는 글자 코드 합을 팔레트 크기로 나눈 나머지.
    Public Function Bigyo색인덱스(ownerId As String) As Integer
        Select Case ownerId
            Case "비-보건" : Return 0
            Case "비-급식" : Return 1
            Case "비-영양" : Return 2
            Case "비-사서" : Return 3
            Case "비-상담" : Return 4
            Case "비-특수" : Return 5
        End Select
        If String.IsNullOrEmpty(ownerId) Then Return 0
        Dim idx As Integer = 0
        For Each c In ownerId
            ' Taking the remainder at every step keeps idx below 6 for strings of any length. The
            ' result equals the code sum mod 6: "ab" gives 97 mod 6 = 1, then (1+98) mod 6 = 3.
            idx = (idx + AscW(c)) Mod Bigyo팔레트Bg.Length
        Next
        Return idx
    End Function


    Public Function Bigyo배경색(ownerId As String) As Color
        Return ClrBigyoBg   '  Bigyo팔레트 불사용
    End Function
    Public Function Bigyo글씨색(ownerId As String) As Color
        Return ClrBigyoFg
    End Function

    '──────────────────────────────────────────────────────────────────────────
    '  관련영역 로드 (커맨드라인 파싱 후 1회 호출)
    '──────────────────────────────────────────────────────────────────────────
    Public gRelatedAreas As New List(Of String)
    Public gRelatedAreasWithCode As New List(Of String)
    Private _relatedAreasKey As String = ""

    '  현재 학년의 관련영역: 웹 API 결과 + 로컬 DB 결과 (영역명 중복 제거).
    Public Sub LoadRelatedAreas()
        gRelatedAreas.Clear()
        gRelatedAreasWithCode.Clear()
        Dim curKey As String = gHaknyun.ToString() & "학년"
        Dim seen As New HashSet(Of String)

        '  웹 API
        Try
            ' An exception while reading web rows stops the web part but keeps the rows already
            ' added.
            If EduApiClient.ServerReachable(5) Then
                Dim remoteRows = LanleNixWebApi.Load관련영역FromWeb(gCity, gSchool, curKey)
                If remoteRows IsNot Nothing Then
                    For Each row In remoteRows
                        Dim name = If(row.ContainsKey("영역명"), row("영역명").Trim(), "")
                        Dim code = If(row.ContainsKey("부호"), row("부호").Trim(), "")
                        ' Duplicates are judged by area name only, and web rows are added first. A
                        ' name present in both sources keeps the web code. A skipped row is added
                        ' to neither list, which keeps the two lists in step.
                        If name = "" OrElse Not seen.Add(name) Then Continue For
                        gRelatedAreas.Add(name)
                        gRelatedAreasWithCode.Add(code & name)
                    Next
                End If
            End If
        Catch : End Try

        '  로컬 DB (순번 순)
        Try
            Using conn = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.GetConnection()
                Using cmd = New System.Data.SQLite.SQLiteCommand(
                    "SELECT 부호, 영역명 FROM 관련영역 WHERE 학년=" & gHaknyun.ToString() & " ORDER BY 순번", conn)
                    Using r = cmd.ExecuteReader()
                        While r.Read()
                            Dim name = If(r.IsDBNull(1), "", r.GetValue(1).ToString().Trim())
                            Dim code = If(r.IsDBNull(0), "", r.GetValue(0).ToString().Trim())
                            If name = "" OrElse Not seen.Add(name) Then Continue While
                            gRelatedAreas.Add(name)
                            gRelatedAreasWithCode.Add(code & name)
                        End While
                    End Using
                End Using
            End Using
        Catch : End Try

        ' 고정 선택 항목 추가
        gRelatedAreasWithCode.Add("학교자율시간")
        gRelatedAreasWithCode.Add(" ")

        ' The key is recorded even when both sources fail. EnsureRelatedAreas still reloads then,
        ' because the list is empty.
        _relatedAreasKey = RelatedAreasCurKey()
    End Sub

    Private Function RelatedAreasCurKey() As String
        Return gCity & "|" & gSchool & "|" & gHaknyun.ToString()
    End Function

    '  지연 재로드: 비어 있거나 시도·학교·학년이 바뀌었으면 다시 로드
    Public Sub EnsureRelatedAreas()
        ' The key holds city, school and grade but not the school year, so a year change alone
        ' does not trigger a reload.
        If gRelatedAreas.Count = 0 OrElse _relatedAreasKey <> RelatedAreasCurKey() Then
            LoadRelatedAreas()
        End If
    End Sub

    '──────────────────────────────────────────────────────────────────────────
    '  8. 커맨드라인 인자 파싱
    '     args(1)=학년, args(2)=반, args(3)=시작폼, args(3..)=추가옵션
    '──────────────────────────────────────────────────────────────────────────
    Public Sub ParseCommandLineArgs()
        Dim args = Environment.GetCommandLineArgs()
        If args.Length > 1 AndAlso args(1) <> "" Then
            _hasCmdHaknyun = True
            ' A value that is not a number parses to 0 and is reset to 1, like any value outside
            ' 1..8. _hasCmdHaknyun stays True, so LoadIdentityFromDb will not replace it with the
            ' stored grade.
            Integer.TryParse(args(1), gHaknyun) : If gHaknyun < 1 OrElse gHaknyun > 8 Then gHaknyun = 1
        End If
        If args.Length > 2 AndAlso args(2) <> "" Then
            _hasCmdBan = True
            Integer.TryParse(args(2), gBan) : If gBan < 1 OrElse gBan > 99 Then gBan = 1
        End If
        If args.Length > 3 Then gStartForm = args(3).ToLower()
        '  추가 옵션: curri전담 / curri비교과 (교사유형 전환)
        For i As Integer = 3 To args.Length - 1
            Dim opt = (args(i) & "").Trim()
            If opt = "curri전담" Then
                gTeacherType = "전담"
                _hasCmdTeacherType = True
                If gStartForm = "curri전담" Then gStartForm = ""
            ElseIf opt = "curri비교과" Then
                gTeacherType = "비교과"
                _hasCmdTeacherType = True
                If gStartForm = "curri비교과" Then gStartForm = ""
            End If
        Next
    End Sub

    '──────────────────────────────────────────────────────────────────────────
    '  학교 정보 로드
    '──────────────────────────────────────────────────────────────────────────
    '  DB(Settings) → static 변수 동기화 (시작 시 1회).
    Public Sub LoadFromDatFile(basePath As String)
        gBasePath = basePath
        ' gYear must be set before migration, because both registry key names are built from it.
        If String.IsNullOrWhiteSpace(gYear) Then gYear = "2026"  '  안전장치: 학년도 확보

        '  0. 'Software\LanleNix{연도}' 최초 1회 마이그레이션 (이전 연도 값이 있으면 무경고 복사)
        MigrateRegistryRootIfNeeded()

        '  1. 학교 식별자 (gSchool/gCity/gSchoolCode/gTeacher 등) 로드
        LoadIdentityFromDb()

        '  2. 현재 학기 (DB) — 미설정이면 오늘 날짜로 판정
        Try
            Dim 학기 As String = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.GetSetting("학기", "")
            ' Any stored value other than exactly "1학기" or "2학기" is replaced by the semester for
            ' today's date.
            If 학기 <> "1학기" AndAlso 학기 <> "2학기" Then
                gHakki = DevExpress.WindowsMailClient.Win.Modules.Haksa.HakkiNow.지금학기()
            End If
        Catch : End Try
        If gHakki = "" Then gHakki = "1학기"
    End Sub

    '──────────────────────────────────────────────────────────────────────────
    '  레지스트리·DB Settings — 학교 식별자
    '    레지스트리의 학교명/시도명이 있으면 DB Settings 에 반영한 뒤
    '    DB Settings 에서 읽어 static 변수에 채운다.
    '──────────────────────────────────────────────────────────────────────────
    Private Function LoadIdentityFromDb() As Boolean
        Try
            ' The database must be initialised before any GetSetting call. Any exception in this
            ' function returns False.
            DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Initialize(gBasePath)

            '  0. 레지스트리 → DB 동기화 (RegistryKey로 직접 읽음).
            Try
                Using rk As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\LanlenixInfo\LanlenixTogether")
                    If rk IsNot Nothing Then
                        Dim rgSch = CStr(If(rk.GetValue("이지에듀학교명"), "")).Trim()
                        Dim rgCity = CStr(If(rk.GetValue("이지에듀시도명"), "")).Trim()
                        If rgSch <> "" Then
                            Dim schWithSuffix = rgSch
                            ' The suffix is added only when 초등학교 appears nowhere in the name.
                            ' SinbunLabel checks only the end of the name instead.
                            If InStr(schWithSuffix, "초등학교") = 0 Then schWithSuffix &= "초등학교"

                            ' The city is written only when the school name differs. A changed
                            ' city alone with the same school name is not copied to the DB.
                            If schWithSuffix <> DevExpress.WindowsMailClient.Win.Data.EasyEduDb.GetSetting("학교명", "") Then
                                DevExpress.WindowsMailClient.Win.Data.EasyEduDb.SetSetting("학교명", schWithSuffix)
                                If rgCity <> "" Then DevExpress.WindowsMailClient.Win.Data.EasyEduDb.SetSetting("시도", rgCity)
                            End If
                        End If
                    End If
                End Using
            Catch : End Try

            '  1. DB에서 읽기
            Dim city = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.GetSetting("시도", "")
            Dim sch = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.GetSetting("학교명", "")
            ' Returning here leaves gCity, gSchool, gTeacher, the grade, the class and the teacher
            ' type at their earlier values. LoadFromDatFile ignores this return value.
            If city = "" AndAlso sch = "" Then Return False  '  DB 비어있으면 실패

            gCity = city
            gSchool = sch
            gSchoolCode = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.GetSetting("학교코드", "")

            '  3. 현재 선택 학기 (Settings.학기)
            Dim haknyunHakki = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.GetSetting("학기", "1학기")
            If haknyunHakki <> "" Then gHakki = haknyunHakki

            '  3.5. 교사명 (Settings.교사명)
            gTeacher = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.GetSetting("교사명", "")

            '  4. 시작 학년·반 — 커맨드라인에 값이 있으면 DB로 덮어쓰지 않음.
            Dim args = Environment.GetCommandLineArgs()
            ' The arguments are checked directly rather than through the HasCmd flags, so the
            ' result does not depend on ParseCommandLineArgs having run first.
            Dim cmdHak = (args.Length > 1 AndAlso args(1) <> "")
            Dim cmdBan = (args.Length > 2 AndAlso args(2) <> "")
            Dim hak As Integer = 0, ban As Integer = 0
            ' Stored values outside 1..8 or 1..99 are ignored, and the current grade or class is
            ' kept.
            If Not cmdHak AndAlso Integer.TryParse(DevExpress.WindowsMailClient.Win.Data.EasyEduDb.GetSetting("현재학년", ""), hak) AndAlso hak >= 1 AndAlso hak <= 8 Then gHaknyun = hak
            If Not cmdBan AndAlso Integer.TryParse(DevExpress.WindowsMailClient.Win.Data.EasyEduDb.GetSetting("현재반", ""), ban) AndAlso ban >= 1 AndAlso ban <= 99 Then gBan = ban

            '  5. 교사유형 (담임/전담/비교과) — 학반.아이디 기준. 커맨드라인 인자가 있으면 그 값 우선.
            If Not HasCmdTeacherType Then
                Try
                    ' Grade and class are read again from the 현재학년/현재반 settings, not from
                    ' gHaknyun/gBan. When the command line gives a grade or class, gMyId and the
                    ' teacher type still follow the stored class, while gBanName below follows
                    ' gHaknyun/gBan.
                    Dim 학년s As Integer = 0, 반s As Integer = 0
                    Integer.TryParse(DevExpress.WindowsMailClient.Win.Data.EasyEduDb.GetSetting("현재학년", ""), 학년s)
                    Integer.TryParse(DevExpress.WindowsMailClient.Win.Data.EasyEduDb.GetSetting("현재반", ""), 반s)
                    Dim r As System.Data.DataRow = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get학반(학년s, 반s)
                    Dim id As String = ""
                    If r IsNot Nothing AndAlso r.Table.Columns.Contains("아이디") AndAlso Not IsDBNull(r("아이디")) Then
                        id = Convert.ToString(r("아이디")).Trim()
                    End If
                    gMyId = id  '  gMyId 는 현재학년·반 학반.아이디로 유지한다.
                    ' Only the first character decides the type. An empty or missing id gives 담임.
                    If id.StartsWith("전") Then
                        gTeacherType = "전담"
                    ElseIf id.StartsWith("비") Then
                        gTeacherType = "비교과"
                    Else
                        gTeacherType = "담임"
                    End If
                Catch : End Try
            End If

            '  6. 반이름 — 현재학년·반의 '반이름' 값을 학반에서 직접 로드
            gBanName = ""
            Try
                Dim r As System.Data.DataRow = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get학반(gHaknyun, gBan)
                If r IsNot Nothing AndAlso r.Table.Columns.Contains("반이름") AndAlso Not IsDBNull(r("반이름")) Then
                    gBanName = Convert.ToString(r("반이름")).Trim()
                End If
            Catch : End Try
            '  (학반 값이 없을 때) Settings.현재반이름
            If gBanName = "" Then gBanName = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.GetSetting("현재반이름", "")

            Return True
        Catch
            Return False
        End Try
    End Function

    Public Function GetBasePath() As String
        If gBasePath <> "" Then Return gBasePath
        '  실행 폴더에서 상위로 올라가며 "프로그램자료" 폴더가 있는 루트를 찾는다 (최대 7단계).
        Dim dir = Application.StartupPath
        ' Checks the start folder and up to six parents, seven folders in all. It stops early at
        ' the drive root, where GetDirectoryName returns Nothing.
        For _i As Integer = 0 To 6
            '  기준: "프로그램자료" 폴더가 있는 상위 폴더
            If Directory.Exists(Path.Combine(dir, "프로그램자료")) Then
                gBasePath = dir
                Return dir
            End If

            Dim parent = Path.GetDirectoryName(dir)
            If parent Is Nothing OrElse parent = dir Then Exit For
            dir = parent
        Next
        ' This fallback is not cached, so every later call searches again.
        Return Application.StartupPath
    End Function

End Module

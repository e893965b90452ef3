Namespace Modules.Jeondam
Partial Public Module JeondamResetService
    ' ============================================================
    '  지금 학교·학년도(로그인 설정)로 부르는 초기화/복원 — 전담/비교과 시간배당 화면의 [자료 초기화]·[복원].
    '  초기화 전에는 늘 백업("207초기화전")을 남긴다.
    ' ============================================================

    Private Sub 지금학교(ByRef sido As String, ByRef school As String, ByRef year As String)
        sido = If(AppSettings.gCity, "")
        school = If(AppSettings.gSchool, "").Trim()
        If school <> "" AndAlso Not school.EndsWith("초등학교") Then school &= "초등학교"
        year = JeondamPlanStore.연도
    End Sub

    ' "" = 1·2학기 모두
    Private Function 학기목록(semName As String) As List(Of String)
        If If(semName, "").Trim() = "" Then Return New List(Of String) From {"1학기", "2학기"}
        Return New List(Of String) From {semName.Trim()}
    End Function

    ''' <summary>비교과 줄(55~59, 70~79)만 빈 칸으로. 돌려주는 값은 결과 글.</summary>
    Public Function 비교과초기화(semName As String) As String
        Dim sido = "", school = "", year = ""
        지금학교(sido, school, year)
        Dim 학기들 = 학기목록(semName)
        백업(sido, school, year, 학기들, "207초기화전")
        Return 초기화(sido, school, year, 학기들, False, True, False, False)
    End Function

    ''' <summary>전담 배당 줄을 빈 칸으로(고르면 기본시간표·연간시간표도, 전담=False 면 그 둘만). 돌려주는 값은 결과 글.</summary>
    Public Function 전담초기화(semName As String, 기본표 As Boolean, 연간 As Boolean, Optional 전담 As Boolean = True) As String
        Dim sido = "", school = "", year = ""
        지금학교(sido, school, year)
        Dim 학기들 = 학기목록(semName)
        백업(sido, school, year, 학기들, "207초기화전")
        Return 초기화(sido, school, year, 학기들, 전담, False, 기본표, 연간)
    End Function

    ''' <summary>백업 파일로 지금 학교를 되돌린다. 파일을 읽지 못하면 False.</summary>
    Public Function 복원(backupPath As String) As Boolean
        If String.IsNullOrEmpty(backupPath) OrElse Not IO.File.Exists(backupPath) Then Return False
        Dim sido = "", school = "", year = ""
        지금학교(sido, school, year)
        Return Not 복원(sido, school, year, backupPath).StartsWith("복원 중 오류")
    End Function

End Module
End Namespace

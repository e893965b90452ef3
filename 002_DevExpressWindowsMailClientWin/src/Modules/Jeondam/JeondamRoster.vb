' Collects specialist teachers' names, server ids, subjects and grades, preferring the server API
' when EduApiClient.UseServerApi allows it and falling back to the local EasyEduDb.
' GetTeacherNames merges both sources into one list. The subject and grade lookups first map a
' name to a server id through ResolveTeacherId, which reloads the teacher list on every call. They
' then query plans for the given semester, then "1학기", then "2학기", and stop at the first semester
' that yields data. City and school come from AppSettings, with null treated as empty.
Namespace Modules.Jeondam
''' <summary>
''' 전담 교사·학년·과목 정보를 추출.
''' 서버 API를 우선 사용하고, 로컬 EasyEduDb를 fallback으로 사용한다.
''' </summary>
Public Module JeondamRoster

    ''' <summary>
    ''' 전담 교사 이름 목록 반환.
    ''' 서버 API의 전담 교사 목록을 먼저 수집하고, 로컬 EasyEduDb 전담교사목록을 추가한다.
    ''' </summary>
    Public Function GetTeacherNames(year As String) As List(Of String)
        Dim result As New List(Of String)

        ' 서버 API 우선 (타 클라이언트 실시간 데이터 반영)
        Try
            If Services.EduApiClient.UseServerApi() Then
                Dim tuk = Services.EduApiClient.TukTeacherLoad(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""), year)
                If tuk IsNot Nothing Then
                    For Each row In tuk
                        ' A row without a "name" key counts as an empty name and is skipped.
                        Dim nm = If(row.ContainsKey("name"), row("name"), "").Trim()
                        ' List.Contains keeps the first occurrence, so server names come first in
                        ' server order.
                        If nm <> "" AndAlso Not result.Contains(nm) Then result.Add(nm)
                    Next
                End If
            End If
        Catch ex As Exception
            Debug.WriteLine("전담 교사 서버 조회 실패(→로컬): " & ex.Message)
        End Try

        ' 로컬 fallback
        Try
            Dim fromDb = Data.EasyEduDb.Get전담교사목록(year)
            If fromDb IsNot Nothing Then
                For Each nm In fromDb
                    Dim trimmed = If(nm, "").Trim()
                    ' Local names are appended after the server names, and duplicates of server
                    ' names are skipped.
                    If trimmed <> "" AndAlso Not result.Contains(trimmed) Then result.Add(trimmed)
                Next
            End If
        Catch
        End Try

        Return result
    End Function

    ''' <summary>
    ''' 전담 교사 이름으로 teacher_id를 서버 API에서 조회. 찾지 못하면 빈 문자열.
    ''' </summary>
    Public Function ResolveTeacherId(teacherName As String, year As String) As String
        Dim normalized = NormalizeName(teacherName)
        If normalized = "" Then Return ""

        ' 서버 API 조회
        Try
            ' Ids exist only on the server, so with the API off no id can be resolved.
            If Not Services.EduApiClient.UseServerApi() Then Return ""
            Dim tuk = Services.EduApiClient.TukTeacherLoad(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""), year)
            If tuk Is Nothing Then Return ""
            For Each row In tuk
                ' Both sides are normalized, so "전-김철수" on the server matches "김 철수" from the
                ' caller.
                Dim nm = NormalizeName(If(row.ContainsKey("name"), row("name"), ""))
                If nm = normalized Then
                    ' The first matching row wins; a row without an "id" key yields an empty
                    ' string.
                    Return If(row.ContainsKey("id"), row("id"), "").Trim()
                End If
            Next
        Catch
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' 전담 이름 정규화: "전-" 접두사 제거, 공백 제거.
    ''' </summary>
    Public Function NormalizeName(nm As String) As String
        Dim n = If(nm, "").Trim().Replace(" ", "")
        ' Example: " 전- 김 철수" is trimmed and loses its spaces to become "전-김철수", then loses the
        ' prefix to become "김철수".
        If n.StartsWith("전-") Then n = n.Substring(2)
        Return n
    End Function

    ''' <summary>
    ''' 전담 교사의 담당 과목 약칭 집합 반환 (수학→수, 영어→영).
    ''' </summary>
    Public Function GetSubjectAbbrs(teacherName As String, hakki As String, year As String) As HashSet(Of String)
        Dim result As New HashSet(Of String)
        ' 서버 API 우선
        Try
            Dim teacherId = ResolveTeacherId(teacherName, year)
            If teacherId <> "" Then
                ' If hakki is itself "1학기" or "2학기", that semester is queried twice; the early
                ' exit usually stops after the first query.
                For Each hgray In {hakki, "1학기", "2학기"}
                    Dim pdata = Services.EduApiClient.TukPlanLoad(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""), year, hgray, teacherId)
                    If pdata Is Nothing Then Continue For
                    For Each p In pdata
                        Dim subj = If(p.ContainsKey("subject"), p("subject"), "").Trim()
                        ' Only the first character is kept, and the HashSet merges subjects that
                        ' share it, such as two that both start with "수".
                        If subj <> "" Then result.Add(subj.Substring(0, 1))
                    Next
                    If result.Count > 0 Then Exit For
                Next
            End If
        Catch ex As Exception
            Debug.WriteLine("전담 담당과목 서버 조회 실패(→로컬): " & ex.Message)
        End Try
        ' 로컬 fallback
        If result.Count > 0 Then Return result
        Try
            ' If no timetable exists for the requested semester, retry with an empty semester
            ' argument.
            Dim tbl = Data.EasyEduDb.Get전담교사기본시간표(teacherName, hakki, year)
            If tbl Is Nothing OrElse tbl.Rows.Count = 0 Then
                tbl = Data.EasyEduDb.Get전담교사기본시간표(teacherName, "", year)
            End If
            If tbl IsNot Nothing AndAlso tbl.Columns.Contains("과목") Then
                For Each row As DataRow In tbl.Rows
                    ' DBNull is not Nothing, so the If does not replace it, but DBNull.ToString
                    ' gives "" and the row is skipped.
                    Dim s = If(row("과목"), "").ToString().Trim()
                    If s <> "" Then result.Add(s.Substring(0, 1))
                Next
            End If
        Catch
        End Try
        Return result
    End Function

    ''' <summary>
    ''' 전담 교사의 담당 과목 전체 이름 목록 반환 (수학, 영어 등).
    ''' </summary>
    Public Function GetSubjectNames(teacherName As String, hakki As String, year As String) As List(Of String)
        ' Full subject names come only from the server plans; with no id or a server failure, the
        ' list is empty.
        Dim result As New List(Of String)
        ' 서버 API 조회
        Try
            Dim teacherId = ResolveTeacherId(teacherName, year)
            If teacherId <> "" Then
                For Each hgray In {hakki, "1학기", "2학기"}
                    Dim pdata = Services.EduApiClient.TukPlanLoad(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""), year, hgray, teacherId)
                    If pdata Is Nothing Then Continue For
                    For Each p In pdata
                        Dim subj = If(p.ContainsKey("subject"), p("subject"), "").Trim()
                        If subj <> "" AndAlso Not result.Contains(subj) Then result.Add(subj)
                    Next
                    If result.Count > 0 Then Exit For
                Next
            End If
        Catch
        End Try
        Return result
    End Function

    ''' <summary>
    ''' 전담 교사가 담당하는 학년 목록 반환 (서버 API → 전담교사기본시간표 fallback, 중복 제거, 정렬).
    ''' </summary>
    Public Function GetGrades(teacherName As String, hakki As String, year As String) As List(Of Integer)
        Dim grades As New HashSet(Of Integer)
        ' 서버 API 우선
        Try
            Dim teacherId = ResolveTeacherId(teacherName, year)
            If teacherId <> "" Then
                For Each hgray In {hakki, "1학기", "2학기"}
                    Dim pdata = Services.EduApiClient.TukPlanLoad(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""), year, hgray, teacherId)
                    If pdata Is Nothing Then Continue For
                    For Each p In pdata
                        Dim g = 0
                        ' Only the digits of the grade text are parsed: "3학년" gives 3, and text
                        ' with no digits leaves g at 0.
                        Integer.TryParse(New String(If(p.ContainsKey("grade"), p("grade"), "").Where(Function(c) Char.IsDigit(c)).ToArray()), g)
                        ' Values outside 1–6 are dropped, for example a concatenated "12".
                        If g >= 1 AndAlso g <= 6 Then grades.Add(g)
                    Next
                    If grades.Count > 0 Then Exit For
                Next
            End If
        Catch ex As Exception
            Debug.WriteLine("전담 담당학년 서버 조회 실패(→로컬): " & ex.Message)
        End Try
        ' 로컬 fallback
        If grades.Count = 0 Then
            Try
                Dim tbl = Data.EasyEduDb.Get전담교사기본시간표(teacherName, hakki, year)
                If tbl Is Nothing OrElse tbl.Rows.Count = 0 Then
                    tbl = Data.EasyEduDb.Get전담교사기본시간표(teacherName, "", year)
                End If
                If tbl IsNot Nothing AndAlso tbl.Columns.Contains("학년") Then
                    For Each row As DataRow In tbl.Rows
                        Dim g = 0
                        ' Uses the same digit extraction and range rule as the server path,
                        ' applied to the local "학년" column.
                        Integer.TryParse(New String(If(row("학년"), "").ToString().Where(Function(c) Char.IsDigit(c)).ToArray()), g)
                        If g >= 1 AndAlso g <= 6 Then grades.Add(g)
                    Next
                End If
            Catch
            End Try
        End If
        ' The result is ascending and free of duplicates, whichever source supplied the grades.
        Return grades.OrderBy(Function(x) x).ToList()
    End Function

End Module
End Namespace

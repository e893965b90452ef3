' Reads one class's 전담 timetable from the server as a map from (day, period) to (subject, room).
' LoadOne goes through every teacher from TukTeacherLoad and each of that teacher's TukPlanLoad
' plans, and keeps only plans for the requested grade and class. Load calls LoadOne first. For a
' term whose name contains "2" and that gives nothing, it falls back to "1학기" only when 그학기계획있음
' finds no plan with a subject in that term for any teacher.
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Jeondam
    Public NotInheritable Class MyClassJeondam

        Private Sub New()
        End Sub

        ''' <summary>
        ''' 해당 반의 전담 시간표를 로드해서 요일시간 키로 반환 (일일 뷰용)
        ''' 반환: Dictionary(Of Tuple(Of Integer,Integer), Tuple(Of String,String))
        '''   key = (dayIdx 0~4, timeIdx startIdx 0~7)
        '''   val = (subject, room)
        ''' </summary>
        Public Shared Function Load(ByVal hak As Integer, ByVal ban As Integer,
                             ByVal semHakki As String, ByVal tyear As String) _
            As Dictionary(Of Tuple(Of Integer, Integer), Tuple(Of String, String))

            Dim r = LoadOne(hak, ban, semHakki, tyear)
            If r.Count = 0 AndAlso (semHakki IsNot Nothing AndAlso semHakki.Contains("2")) Then
                ' 2학기 계획이 아예 없을 때만 1학기 폴백
                ' (2학기 계획이 있는데 이 반만 비어 있다면 = 그냥 비어 있음 — 1학기로 안 감)
                If Not 그학기계획있음(semHakki, tyear) Then
                    r = LoadOne(hak, ban, "1학기", tyear)
                End If
            End If
            Return r
        End Function

        ''' <summary>그 학기 계획이 한 반이라도 있는가 — 하나도 없으면 False</summary>
        Private Shared Function 그학기계획있음(ByVal semHakki As String, ByVal tyear As String) As Boolean
            Try
                ' With the server API off this reports no plan, so Load tries the first term,
                ' which also returns empty for the same reason.
                If Not EduApiClient.UseServerApi() Then Return False
                Dim city As String = If(AppSettings.gCity, "")
                Dim sch As String = If(AppSettings.gSchool, "")
                ' The school name is made to end in "초등학교" before any server call, the same way
                ' LoadOne does it.
                If sch <> "" AndAlso Not sch.EndsWith("초등학교") Then sch &= "초등학교"
                Dim ts = EduApiClient.TukTeacherLoad(city, sch, tyear)
                If ts Is Nothing Then Return False
                For Each t In ts
                    Dim tid As String = (If(t("id"), "")).Trim()
                    If tid = "" Then Continue For
                    Dim plans = EduApiClient.TukPlanLoad(city, sch, tyear, semHakki, tid)
                    If plans Is Nothing Then Continue For
                    For Each plan In plans
                        ' Stops at the first plan with a non-blank subject, whichever class it
                        ' belongs to.
                        If (If(plan("subject"), "")).Trim() <> "" Then Return True
                    Next
                Next
            Catch
            End Try
            Return False
        End Function

        ''' <summary>학기 하나에서 해당 반의 전담 칸들을 읽는다</summary>
        Public Shared Function LoadOne(ByVal hak As Integer, ByVal ban As Integer,
                                ByVal semHakki As String, ByVal tyear As String) _
            As Dictionary(Of Tuple(Of Integer, Integer), Tuple(Of String, String))

            Dim result As New Dictionary(Of Tuple(Of Integer, Integer), Tuple(Of String, String))
            Try
                ' Every early exit and any exception return the dictionary as filled so far, which
                ' is empty when nothing was read.
                If Not EduApiClient.UseServerApi() Then Return result

                Dim city As String = If(AppSettings.gCity, "")
                Dim sch As String = If(AppSettings.gSchool, "")
                If sch <> "" AndAlso Not sch.EndsWith("초등학교") Then sch &= "초등학교"

                Dim teachers = EduApiClient.TukTeacherLoad(city, sch, tyear)
                If teachers Is Nothing Then Return result

                For Each tr In teachers
                    Dim tid As String = (If(tr("id"), "")).Trim()
                    If tid = "" Then Continue For

                    Dim plans = EduApiClient.TukPlanLoad(city, sch, tyear, semHakki, tid)
                    If plans Is Nothing Then Continue For

                    For Each plan In plans
                        ' After "학년" or "반" is removed, Val reads the leading digits, so "3학년"
                        ' gives 3; missing or non-numeric text gives 0.
                        Dim pGrade As Integer = CInt(Val((If(plan("grade"), "0")).Replace("학년", "")))
                        Dim pCls As Integer = CInt(Val((If(plan("cls"), "0")).Replace("반", "")))
                        If pGrade <> hak OrElse pCls <> ban Then Continue For

                        Dim subj As String = (If(plan("subject"), "")).Trim()
                        If subj = "" Then Continue For

                        Dim rm As String = (If(plan("room"), "")).Trim()
                        ' A room of "." is stored as blank.
                        If rm = "." Then rm = ""

                        Dim d As Integer = CInt(Val(If(plan("day"), "0")))
                        Dim s As Integer = CInt(Val(If(plan("time"), "0")))

                        ' day 0~4, time 0~7 (교시 범위)
                        If d < 0 OrElse d > 4 OrElse s < 0 OrElse s > 7 Then Continue For

                        ' A later plan for the same day and period replaces an earlier one, so the
                        ' last one read wins.
                        result(Tuple.Create(d, s)) = Tuple.Create(subj, rm)
                    Next
                Next
            Catch
                ' 로드 실패 시 빈 Dictionary
            End Try
            Return result
        End Function

    End Class
End Namespace

Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Modules.Curriculum

    ''' <summary>
    ''' 학사달력 날짜 상세(도구)에서 교육과정 편집으로 진입할 때 검사하는 모듈.
    ''' "연간시간표/기본시간표 없이 안내가 뜨면 즉시 알려주고 멈추게 할 것" 요구에 따라
    ''' 단일 진입점을 둬서 향후 호출자 모두 같은 검사를 거치도록 보장한다.
    ''' </summary>
    Public Module CurriculumEntryGuard

        Public Enum GuardResult
            열기                            ' 그대로 열기
            연간시간표로                    ' 연간시간표 먼저
            기본시간표로                    ' 기본시간표 먼저
        End Enum

        ''' <summary>
        ''' 전담교사 진입 전 검사: teacher_plans(연간시간표), 전담교사기본시간표 둘 다.
        ''' </summary>
        Public Function CheckJeondam(teacherName As String, grade As Integer, ban As Integer,
                                     hakki As String, year As String) As GuardResult
            Dim hasAnnual As Boolean = False
            Dim hasBasic As Boolean = False

            Try
                Dim planJson As String = EasyEduDb.GetJeondamTeacher(teacherName, hakki, year)
                hasAnnual = Not String.IsNullOrEmpty(planJson) AndAlso planJson.Length >= 20
            Catch
            End Try

            Try
                Dim dtBasic As DataTable = EasyEduDb.Get전담교사기본시간표(teacherName, hakki, year)
                If dtBasic Is Nothing OrElse dtBasic.Rows.Count = 0 Then
                    dtBasic = EasyEduDb.Get전담교사기본시간표(teacherName, "", year)
                End If
                hasBasic = dtBasic IsNot Nothing AndAlso dtBasic.Rows.Count > 0
            Catch
            End Try

            ' Local 에 흔적이 없더라도 서버 API에 데이터가 있으면
            ' "데이터 있음" 으로 간주 → 첫 설치·재연결 PC에서도 안내창이 뜨지 않고 그대로 열린다.
            If Not hasBasic Then hasBasic = HasServerPlan(teacherName, hakki, year)

            Return Ask(hasAnnual, hasBasic, "전담 연간시간표", "전담 기본시간표")
        End Function

        ''' <summary>
        ''' 담임 진입 전 검사: teacher_plans(연간시간표), Table_Jimok(기본시간표) 둘 다.
        ''' </summary>
        Public Function CheckHomeroom(grade As Integer, ban As Integer,
                                      hakki As String, year As String) As GuardResult
            Dim hasAnnual As Boolean = False
            Dim hasBasic As Boolean = False

            Try
                Dim planJson As String = EasyEduDb.Get연간시간표2(grade, ban, hakki, year)
                If String.IsNullOrEmpty(planJson) Then
                    planJson = EasyEduDb.Get연간시간표2(grade, ban, "연간", year)
                End If
                hasAnnual = Not String.IsNullOrEmpty(planJson) AndAlso planJson.Length >= 20
            Catch
            End Try

            If Not hasAnnual Then
                Try
                    Dim dtAnnual As DataTable = EasyEduDb.Get연간시간표(grade, ban, hakki, year)
                    If dtAnnual Is Nothing OrElse dtAnnual.Rows.Count = 0 Then
                        dtAnnual = EasyEduDb.Get연간시간표(grade, ban, "1학기", year)
                    End If
                    hasAnnual = dtAnnual IsNot Nothing AndAlso dtAnnual.Rows.Count > 0
                Catch
                End Try
            End If

            Try
                Dim dtJimok As DataTable = EasyEduDb.Get기본시간표(grade, ban, hakki, year)
                If dtJimok Is Nothing OrElse dtJimok.Rows.Count = 0 Then
                    dtJimok = EasyEduDb.Get기본시간표(grade, ban, "1학기", year)
                End If
                hasBasic = dtJimok IsNot Nothing AndAlso dtJimok.Rows.Count > 0
            Catch
            End Try

            ' 마찬가지로 Local 이 비어 있어도 서버에 값이 있으면 "있음" 으로 간주.
            If Not hasBasic Then hasBasic = HasServerBasic(grade, ban, hakki, year)

            Return Ask(hasAnnual, hasBasic, "연간시간표", "기본시간표")
        End Function

        ''' <summary>
        ''' 서버 API 의 기본시간표(진도 행 데이터)에 데이터가 있는지 확인한다.
        ''' 서버 연동이 꺼져 있거나 통신 실패 시엔 False 를 돌려줘 기존 안내창 흐름을 유지한다.
        ''' </summary>
        Private Function HasServerBasic(grade As Integer, ban As Integer,
                                        hakki As String, year As String) As Boolean
            Try
                If Not EduApiClient.UseServerApi() Then Return False

                Dim city As String = If(AppSettings.gCity, "")
                Dim school As String = If(AppSettings.gSchool, "")

                ' 1차: 지정된 학기로 서버에 행이 있으면 "있음".
                Dim rows As String() = EduApiClient.LoadSigan(city, school, grade.ToString(), ban.ToString(), hakki, year)
                If rows IsNot Nothing Then Return True

                ' 지정된 학기에 없으면 "1학기"로 한 번 더 시도.
                If hakki <> "1학기" Then
                    Dim rows1 As String() = EduApiClient.LoadSigan(city, school, grade.ToString(), ban.ToString(), "1학기", year)
                    If rows1 IsNot Nothing Then Return True
                End If
            Catch
            End Try
            Return False
        End Function

        ''' <summary>
        ''' 디버그용 — 주어진 조건에서 각 테이블이 데이터를 갖고 있는지 중립적으로 조회한다.
        ''' </summary>
        Public Function Probe(isJeondam As Boolean, teacherName As String, grade As Integer,
                              ban As Integer, hakki As String, year As String) As String
            Dim hasAnnual As Boolean = False
            Dim hasBasic As Boolean = False

            If isJeondam Then
                Try
                    Dim planJson As String = EasyEduDb.GetJeondamTeacher(teacherName, hakki, year)
                    hasAnnual = (Not String.IsNullOrEmpty(planJson) AndAlso planJson.Length >= 20)
                Catch
                End Try
                Try
                    Dim dtBasic As DataTable = EasyEduDb.Get전담교사기본시간표(teacherName, hakki, year)
                    hasBasic = (dtBasic IsNot Nothing AndAlso dtBasic.Rows.Count > 0)
                Catch
                End Try
                If Not hasBasic Then hasBasic = HasServerPlan(teacherName, hakki, year)
            Else
                Try
                    Dim planJson As String = EasyEduDb.Get연간시간표2(grade, ban, hakki, year)
                    hasAnnual = (Not String.IsNullOrEmpty(planJson) AndAlso planJson.Length >= 20)
                Catch
                End Try
                Try
                    Dim dtJimok As DataTable = EasyEduDb.Get기본시간표(grade, ban, hakki, year)
                    hasBasic = (dtJimok IsNot Nothing AndAlso dtJimok.Rows.Count > 0)
                Catch
                End Try
            End If

            Dim verdict As String = If(hasAnnual, "그냥 열기",
                                       If(hasBasic, "연간시간표로 안내", "기본시간표로 안내"))
            Return String.Format("{0} {1}-{2} {3}: 연간={4} 기본={5} → {6}",
                                 If(isJeondam, "전담 " & teacherName, "담임"),
                                 grade, ban, hakki, hasAnnual, hasBasic, verdict)
        End Function

        ''' <summary>
        ''' 이 PC의 로컬 DB에는 없어도 서버 API에 데이터가 있는지 확인한다.
        ''' 서버 연동이 꺼져 있거나 통신 실패 시엔 False를 돌려 기존 안내창 흐름을 유지한다.
        ''' (실패해도 로컬 동작은 그대로 유지되도록 예외를 삼킨다.)
        ''' </summary>
        Private Function HasServerPlan(teacherName As String, hakki As String, year As String) As Boolean
            Try
                If Not EduApiClient.UseServerApi() Then Return False
                Dim lid As String = JeondamRoster.ResolveTeacherId(teacherName, year)
                If lid = "" Then Return False
                Dim timed As List(Of Dictionary(Of String, String)) = EduApiClient.TukPlanLoad(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""),
                                                     year, hakki, lid)
                Return timed IsNot Nothing AndAlso timed.Count > 0
            Catch
                Return False
            End Try
        End Function

        Private Function Ask(hasAnnual As Boolean, hasBasic As Boolean,
                             annualName As String, basicName As String) As GuardResult
            If hasAnnual Then Return GuardResult.열기

            Dim msg As String
            Dim target As GuardResult
            If hasBasic Then
                msg = "연간시간표가 없어 진도 날짜가 비어 있습니다." & Environment.NewLine & Environment.NewLine &
                      annualName & "을(를) 먼저 열까요?"
                target = GuardResult.연간시간표로
            Else
                msg = "기본시간표가 없어 진도 날짜가 비어 있습니다." & Environment.NewLine & Environment.NewLine &
                      basicName & "을(를) 먼저 열까요?"
                target = GuardResult.기본시간표로
            End If

            If EduMsg.Show(msg, "교육과정 편집",
                           MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                Return target
            End If
            Return GuardResult.열기
        End Function

    End Module
End Namespace

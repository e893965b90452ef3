Option Strict On
Option Explicit On
Imports System
Imports System.Data
Imports System.Collections.Generic
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules.Bigyo
    ' 비교과 입력그리드 데이터 단일 소스.
    ' CreateBigyoSheet/전체학반설정 의 두 갈래 데이터 흐름을 한 곳으로.
    '
    '   - API 서버 사용 가능          → 서버 DB
    '   - 일반 사용자(서버 없음)      → 로컬 SQLite fallback
    '
    ' 반환은 사람이 읽기 쉬운 열이름의 DataTable. 호출부는 열이 실제 존재할
    ' 때만 채워 넣으므로 사용자 임의 사본의 열 순서/구조 차이에 안전하다.
    Public Module BigyoSource
        ' 마지막 Load()가 서버 경로로 채워졌는지 — 로컬 SQLite 폴백과 구분한다.
        ' 호출부가 로컬 DB로 다시 읽어 덮어쓰면 원격 경로가 무력화되므로
        ' 비교과 전용 소비처는 이 플래그로 분기한다.
        Public Property LastFromServer As Boolean = False

        ''' <summary>
        ''' The server path is tried first and the local database only after it. LastFromServer is
        ''' reset on every call, so it always describes the latest load.
        ''' </summary>
        Public Function Load() As DataTable
            Dim dt As DataTable = NewTable()
            LastFromServer = False

            ' ── 1) 서버 API (API 서버 있음) ───────────────────────────
            Try
                Dim city As String = If(AppSettings.gCity, "")
                Dim school As String = If(AppSettings.gSchool, "")
                ' The suffix is added only when missing, so "X" and "X초등학교" send the same name. A
                ' bare "초등학교" with no name is rejected at the next check.
                If school <> "" AndAlso Not school.EndsWith("초등학교") Then
                    school &= "초등학교"
                End If
                Dim tyear As String = AppSettings.gYear.ToString()

                If city <> "" AndAlso school <> "" AndAlso school <> "초등학교" AndAlso
                   EduApiClient.UseServerApi() Then
                    Dim rows = EduApiClient.BigyoLoad(city, school, tyear)
                    ' A Nothing result falls through to the local database. A non-null empty list
                    ' returns an empty table with LastFromServer True and never reads local data.
                    If rows IsNot Nothing Then
                        For Each d In rows
                            Dim r As DataRow = dt.NewRow()
                            r("날짜") = Val(d, "x2")
                            r("대상학년") = Val(d, "x4")
                            r("대상반") = Val(d, "x5")
                            r("행사명") = Val(d, "x6")
                            r("시작시간") = Val(d, "x7")
                            r("종료시간") = Val(d, "x8")
                            r("학습주제") = Val(d, "x9")
                            r("비고") = Val(d, "x14")
                            ' Column x15 feeds 담당, which the HWP export totals hours by.
                            r("담당") = Val(d, "x15")       ' 거점운영 교사 — HWP 통계 집계 기준
                            r("적용과목") = Val(d, "x16")
                            r("학반아이디") = Val(d, "owner")
                            dt.Rows.Add(r)
                        Next
                        LastFromServer = True
                        Return dt
                    End If
                End If
            Catch
                ' 서버 실패 → 로컬 폴백으로 진행
            End Try

            ' ── 2) 로컬 SQLite 폴백 ───────────────────────────────────
            Try
                ' The database is initialized only when no path is set yet, so repeated loads
                ' reuse it.
                If EasyEduDb.DbPath = "" Then _
                    EasyEduDb.Initialize(AppSettings.GetBasePath())
                Dim src As DataTable = EasyEduDb.Get비교과행사()
                If src IsNot Nothing Then
                    For Each sr As DataRow In src.Rows
                        Dim r As DataRow = dt.NewRow()
                        For Each c As String In New String() {"날짜", "대상학년", "대상반", "행사명", "시작시간", "종료시간", "학습주제", "적용과목", "담당", "학반아이디", "비고"}
                            ' Only columns the local table actually has are copied. Others stay
                            ' unset on the row.
                            If src.Columns.Contains(c) Then
                                ' DBNull is not Nothing, but its ToString gives an empty string,
                                ' so null cells arrive as "".
                                r(c) = If(sr(c), "").ToString()
                            End If
                        Next
                        dt.Rows.Add(r)
                    Next
                End If
            Catch
            End Try
            ' The table is never Nothing. If both paths fail or find nothing, it is empty with all
            ' eleven columns.
            Return dt
        End Function

        Private Function NewTable() As DataTable
            Dim dt As New DataTable()
            ' This column list must match the one used for local copying, or local values are
            ' dropped.
            For Each c As String In New String() {"날짜", "대상학년", "대상반", "행사명", "시작시간", "종료시간", "학습주제", "적용과목", "담당", "학반아이디", "비고"}
                dt.Columns.Add(c)
            Next
            Return dt
        End Function

        ''' <summary>
        ''' Returns "" for a Nothing dictionary, a missing key or a Nothing value, so server rows
        ''' never hold nulls.
        ''' </summary>
        Private Function Val(d As Dictionary(Of String, String), k As String) As String
            If d IsNot Nothing AndAlso d.ContainsKey(k) AndAlso d(k) IsNot Nothing Then Return d(k)
            Return ""
        End Function
    End Module
End Namespace

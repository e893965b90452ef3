Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Services

    ''' <summary>
    ''' 학반등록이 학교 명부(서버 정본)처럼 되게 다시 맞추는 일.
    ''' 이 PC(학교 데이터베이스)에 이미 있는 학반은 절대 건드리지 않고, 명부에는 있는데
    ''' 이 PC에 없는 학반만 더한다. 명부에 없는 낡은 전담·비교과 자리는 지울 수 있다.
    ''' </summary>
    Public Module RosterLocalSync

        ''' <summary>
        ''' 서버 명부에 있는 학반 아이디 전부 — 일반 학반("5-1", "6-2" 꼴)과
        ''' 전담·비교과 아이디를 함께 담는다. 서버 모드가 아니거나
        ''' 읽지 못했으면 Nothing을 돌려준다.
        ''' </summary>
        Public Function 서버명부아이디() As HashSet(Of String)
            ' Any exception from settings, the server call or parsing ends in Nothing, so callers
            ' cannot tell a failure apart from "not in server mode"; Nothing means no roster is
            ' known, not an empty roster.
            Try
                Dim sido As String = (If(AppSettings.gCity, "")).Trim()
                Dim school As String = (If(AppSettings.gSchool, "")).Trim()
                If sido = "" OrElse school = "" Then Return Nothing
                ' The suffix is appended only when it is missing, so a bare school name and the
                ' full name send the same query.
                If Not school.EndsWith("초등학교") Then school &= "초등학교"
                If Not EduApiClient.UseServerApi() Then Return Nothing

                Dim serverClasses = EduApiClient.GradeClassLoad(sido, school)
                If serverClasses Is Nothing Then Return Nothing

                Dim serverIds As New HashSet(Of String)
                For Each c In serverClasses
                    Dim serverGrade As String = GetV(c, "grade").Trim()
                    Dim serverClass As String = GetV(c, "class").Trim()
                    ' Roster entries without both a grade and a class value are ignored, so they
                    ' never become ids.
                    If serverGrade = "" OrElse serverClass = "" Then Continue For
                    If serverGrade = "전담" OrElse serverGrade = "비교과" Then
                        serverIds.Add(serverClass) ' 서버 아이디칸이 이미 "전-1-2" / "비-1" 꼴
                    Else
                        ' Regular ids are rebuilt from the digits of both fields, e.g. grade "5학년"
                        ' and class "2반" give 5 and 2, hence "5-2"; a grade outside 1–6 or a class
                        ' of 0 is dropped, and repeats collapse in the HashSet.
                        Dim sGr As Integer = FirstNum(serverGrade)
                        Dim sCl As Integer = FirstNum(serverClass)
                        If sGr >= 1 AndAlso sGr <= 6 AndAlso sCl >= 1 Then serverIds.Add(sGr & "-" & sCl)
                    End If
                Next
                Return serverIds
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' 학반등록을 학교 명부(서버 정본)에 맞추기 — 이 PC(학교 데이터베이스)에 이미 있는
        ''' 학반은 한 번도 건드리지 않고, 명부에는 있는데 이 PC에 없는 학반만 더한다.
        ''' 호출부가 보는 문자열을 돌려주므로 어디서든 같은 안내를 보여 줄 수 있다.
        ''' </summary>
        Public Function PullFromServer(Optional apply As Boolean = True,
                                       Optional purgeStaleJeondam As Boolean = False) As String
            ' Every outcome, failures included, is reported through this text rather than by
            ' throwing, so the caller only shows the returned string.
            Dim log As New StringBuilder()
            Dim sido As String = If(AppSettings.gCity, "")
            Dim school As String = If(AppSettings.gSchool, "")
            If school <> "" AndAlso Not school.EndsWith("초등학교") Then school &= "초등학교"

            log.AppendLine("=== 학반등록을 학교 명부(서버 정본)에 맞추기 ===")
            log.AppendLine(String.Format("시도={0} 학교={1}  ({2})", sido, school, If(apply, "적용", "미리보기")))

            Dim serverClasses As List(Of Dictionary(Of String, String)) = Nothing
            ' Server errors are swallowed and serverClasses stays Nothing, so the check below
            ' returns before any local read or write.
            Try
                If EduApiClient.UseServerApi() Then
                    serverClasses = EduApiClient.GradeClassLoad(sido, school)
                End If
            Catch
            End Try
            If serverClasses Is Nothing Then
                log.AppendLine("서버에 연결하지 못해 명부를 가져오지 못했습니다. 이 PC 자료는 그대로 둡니다.")
                Return log.ToString()
            End If

            log.AppendLine(String.Format("서버 명부 {0}건", serverClasses.Count))

            Dim localIds As New HashSet(Of String)
            Try
                For Each r As DataRow In LanleNixDb.Get학반목록().Rows
                    ' SafeStr turns DBNull ids into "", which the localOnly loop later skips.
                    localIds.Add(SafeStr(r("아이디")).Trim())
                Next
            Catch
                log.AppendLine("이 PC의 학반 목록을 읽지 못했습니다. 이 PC 자료는 그대로 둡니다.")
                Return log.ToString()
            End Try

            ' In preview mode (apply False), added still counts ids that would be saved; skipped
            ' counts roster ids already present on this PC, and existing rows are never rewritten.
            Dim added As Integer = 0, skipped As Integer = 0
            Dim fromServer As New HashSet(Of String)
            For Each c In serverClasses
                Dim serverGrade As String = GetV(c, "grade").Trim()
                Dim serverClass As String = GetV(c, "class").Trim()
                If serverGrade = "" OrElse serverClass = "" Then Continue For
                If serverGrade = "전담" OrElse serverGrade = "비교과" Then
                    Dim id As String = serverClass
                    ' The saved class name drops a two-character "전-"/"비-" prefix only when more
                    ' text follows, so id "전-1-2" is saved with class "1-2", while an id of
                    ' exactly "전-" keeps itself as the class.
                    Dim cls As String = If(id.Length > 2 AndAlso (id.StartsWith("전-") OrElse id.StartsWith("비-")), id.Substring(2), id)
                    ' Recorded before the local check so that ids already on this PC also count as
                    ' present on the server and stay out of localOnly.
                    fromServer.Add(id)
                    If localIds.Contains(id) Then
                        skipped += 1
                        Continue For
                    End If
                    If apply Then LanleNixDb.Save학반ById(id, 0, 0, cls, serverGrade, False, "", Nothing, Nothing)
                    added += 1
                    log.AppendLine(String.Format("    + {0} {1} ({2}) 추가", serverGrade, cls, id))
                Else
                    Dim sGr As Integer = FirstNum(serverGrade)
                    Dim sCl As Integer = FirstNum(serverClass)
                    ' Uses the same 1–6 grade rule as 서버명부아이디, so both functions agree on which
                    ' regular ids the roster holds.
                    If sGr < 1 OrElse sGr > 6 OrElse sCl < 1 Then Continue For
                    Dim id As String = sGr & "-" & sCl
                    fromServer.Add(id)
                    If localIds.Contains(id) Then
                        skipped += 1
                        Continue For
                    End If
                    If apply Then LanleNixDb.Save학반(sGr, sCl, "", False, "", Nothing, Nothing)
                    added += 1
                    log.AppendLine(String.Format("    + {0}학년 {1}반 추가", sGr, sCl))
                End If
            Next

            ' Non-empty local ids absent from the roster; these are only reported, never deleted,
            ' unless the purge below removes them.
            Dim localOnly As New List(Of String)
            For Each id In localIds
                If id = "" Then Continue For
                If Not fromServer.Contains(id) Then localOnly.Add(id)
            Next
            log.AppendLine(String.Format("추가 {0}건 · 이미 있던 것 {1}건", added, skipped))

            ' 전담·비교과 다시 붙여 넣기 때는 서버 정본에 더는 없는 낡은 전담·비교과 자리를 지운다.
            Dim purged As Integer = 0
            ' The purge only touches ids starting with 전 or 비; regular grade-class rows are never
            ' deleted by this method.
            If purgeStaleJeondam Then
                Dim staleJeondam As New List(Of String)
                For Each id In localOnly
                    Dim t As String = id.Trim()
                    If t <> "" AndAlso (t.StartsWith("전") OrElse t.StartsWith("비")) Then staleJeondam.Add(t)
                Next
                For Each id In staleJeondam
                    If apply Then
                        Try
                            LanleNixDb.Delete학반ById(id)
                        Catch
                            log.AppendLine(String.Format("    ! 낡은 전담·비교과 {0} 삭제하지 못함", id))
                            ' A failed delete is logged and left out of purged, yet the filter
                            ' below still drops the id from localOnly, so it is not listed again
                            ' in the closing report.
                            Continue For
                        End Try
                    End If
                    ' In preview mode nothing is deleted, but purged still counts the ids that
                    ' would be.
                    purged += 1
                    log.AppendLine(String.Format("    - 낡은 전담·비교과 {0} 삭제(서버 정본에 없음)", id))
                Next
                localOnly = localOnly.Where(Function(x) Not x.Trim().StartsWith("전") AndAlso Not x.Trim().StartsWith("비")).ToList()
                If purged > 0 Then log.AppendLine(String.Format("낡은 전담·비교과 {0}건 정리", purged))
            End If

            If localOnly.Count > 0 Then
                log.AppendLine("이 PC에만 있는 학반(지우지 않았습니다 — 학교 명부에서 확인해 주십시오): " & String.Join(", ", localOnly))
            End If
            Return log.ToString()
        End Function

        ''' <summary>
        ''' 명부 머리(학년·전담·비교과)를 그 머리에 드는 학반 아이디의 앞부분으로 — "3", "3-" → "3-",
        ''' "전담", "전-" → "전-", "비교과", "비-" → "비-".
        ''' </summary>
        Public Function 키생성(해더키 As String) As String
            ' Trailing hyphens are removed first so "3" and "3-" normalize alike; Nothing is
            ' treated as "".
            Dim h As String = If(해더키, "").Trim().TrimEnd("-"c)
            If h.StartsWith("전") Then Return "전-"
            If h.StartsWith("비") Then Return "비-"
            ' Otherwise the digits decide: "3학년" gives 3 and so "3-"; a header without digits
            ' returns its own text plus "-", and "" gives "-".
            Dim g As Integer = FirstNum(h)
            Return If(g > 0, g & "-", h & "-")
        End Function

        Private Function GetV(d As Dictionary(Of String, String), k As String) As String
            ' A null dictionary, a missing key or a null value all yield "", so callers can call
            ' Trim without checks.
            If d IsNot Nothing AndAlso d.ContainsKey(k) Then Return If(d(k), "")
            Return ""
        End Function

        Private Function SafeStr(o As Object) As String
            If o Is Nothing OrElse o Is DBNull.Value Then Return ""
            Return o.ToString()
        End Function

        Private Function FirstNum(t As String) As Integer
            ' Every digit in the text is joined, not just the first run: "5-1" gives 51 and ""
            ' gives 0; a digit string too long for Integer fails TryParse and also gives 0.
            Dim digits = New String((If(t, "")).Where(AddressOf Char.IsDigit).ToArray())
            Dim n As Integer = 0
            Integer.TryParse(digits, n)
            Return n
        End Function

    End Module
End Namespace

' Builds a cache of textbook publishers for one grade, term and year, keyed by subject or course
' code: a master publisher list per key, the school's chosen publisher per key, and the publishers
' that actually appear in stored curriculum rows. LoadCache drives the process. It first tries the
' server API, which also seeds the cache from the local database and then overwrites the master
' lists it fetched. If the web path declines or throws, it falls back to the local database alone.
' Last, it fills the available sets from the stored curriculum table. TryApplyFromWeb is a
' separate path: it pulls one code's curriculum rows from the server into a grid sheet and saves
' that sheet locally as JSON.
Namespace Modules

    Public Module CurriculumPublishers

        Public Class PublisherCache
            ''' <summary>
            ''' Master lists per key. Both this and SchoolByCode are replaced wholesale by
            ''' LoadFromLocal, so nothing should hold a reference to the old instances.
            ''' </summary>
            Public MasterByCode As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))()
            Public SchoolByCode As Dictionary(Of String, String) = New Dictionary(Of String, String)()
            Public AvailByCode As Dictionary(Of String, HashSet(Of String)) = New Dictionary(Of String, HashSet(Of String))()
            ''' <summary>
            ''' Default term only; LoadCache always sets it from its argument, and the local queries
            ''' read it from here.
            ''' </summary>
            Public HakkiCode As String = "1학기"
            ''' <summary>
            ''' Stays "empty" when both the web and local loads fail; otherwise it becomes "web" or
            ''' "local".
            ''' </summary>
            Public Source As String = "empty"
        End Class

        ''' <summary>
        ''' Subject suffixes queried on the web path; LoadFromWeb drops "실" below grade 5, so grade
        ''' 4 queries 7 subjects and grade 5 queries all 8.
        ''' </summary>
        Public ReadOnly TextbookSubjects As String() = {"사", "수", "과", "실", "체", "음", "미", "영"}

        '-- 캐시 로드 (우선순위: 웹 → 로컬) --------------------------------


        Public Function LoadCache(ByVal thak As Integer, ByVal hakkiCode As String, ByVal tyear As String) As PublisherCache
            Dim c As PublisherCache = New PublisherCache() With {.HakkiCode = hakkiCode}
            Dim webOk As Boolean = False

            Try
                webOk = LoadFromWeb(c, thak, tyear)
                If webOk Then c.Source = "web"
            Catch ex As Exception
                Debug.WriteLine("검인정 웹 로드 실패: " & ex.Message)
            End Try

            ' A web attempt that throws leaves webOk False, so the local load runs and replaces
            ' any dictionaries the partial web attempt had set.
            If Not webOk Then
                Try
                    LoadFromLocal(c, thak, tyear)
                    c.Source = "local"
                Catch ex As Exception
                    Debug.WriteLine("검인정 로컬 로드 실패: " & ex.Message)
                End Try
            End If

            ' Failures here are ignored, so AvailByCode may be left empty while the master and
            ' school data are still returned.
            Try
                LoadAvailable(c, thak, tyear)
            Catch
            End Try

            Return c
        End Function

        '-- 웹 로드 / 로컬 로드 ---------------------------------------------

        Private Function LoadFromWeb(ByVal c As PublisherCache, ByVal thak As Integer, ByVal tyear As String) As Boolean
            ' Returns False rather than throwing when the API is off or the grade is below 3,
            ' which sends LoadCache to the local fallback.
            If Not Services.EduApiClient.UseServerApi() Then Return False
            If thak < 3 Then Return False

            Dim subjects As List(Of String) = New List(Of String)()
            For Each subj As String In TextbookSubjects
                If subj = "실" AndAlso thak < 5 Then Continue For
                subjects.Add(subj)
            Next

            Dim publishersBySubject As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))()
            Dim masterRows As Integer = 0
            For Each subj As String In subjects
                ' The lookup key is the fixed prefix, then the grade, then the subject; grade 3
                ' and "과" give prefix & "3과".
                Dim list As List(Of String) = Services.EduApiClient.GumPublishers(tyear, "경기사랑해요" & thak & subj)
                ' A Nothing result for any one subject abandons the whole web load, while an empty
                ' list only skips that subject.
                If list Is Nothing Then Return False
                If list.Count > 0 Then
                    publishersBySubject(subj) = list
                    masterRows += list.Count
                End If
            Next

            ' If every subject came back empty, this counts as failure, so the local data is used
            ' instead.
            If masterRows = 0 Then Return False

            ' 로컬 폴백 채움 후 웹에서 받은 마스터를 덮어쓰기
            Try
                ' Loading local data first keeps local entries for keys the server did not return;
                ' the loop below replaces only the keys fetched from the web.
                LoadFromLocal(c, thak, tyear)
            Catch
            End Try
            For Each kv As KeyValuePair(Of String, List(Of String)) In publishersBySubject
                c.MasterByCode(kv.Key) = kv.Value
            Next

            ' 학교선택(내 학교가 선택한 출판사) — 실패해도 마스터는 유지한다.
            ' 조회 규칙: 지역 = AppSettings.gCity,
            ' 학교명 = AppSettings.gSchool 에서 초/중/고등학교 접미사를 제거한 값, 학년 = thak.
            Try
                ' Replace strips every occurrence of each school-type suffix, not just a trailing
                ' one, then trims the result.
                Dim schoolBase As String = (If(AppSettings.gSchool, "")).Replace("초등학교", "").Replace("중학교", "").Replace("고등학교", "").Trim()
                Dim codes As List(Of String) = New List(Of String)()
                Dim codeToSubject As Dictionary(Of String, String) = New Dictionary(Of String, String)()
                For Each sgg As String In subjects
                    ' Codes are city + school base + grade + subject; codeToSubject maps each
                    ' returned code back to its subject key.
                    Dim gc As String = AppSettings.gCity & schoolBase & thak & sgg
                    codes.Add(gc)
                    codeToSubject(gc) = sgg
                Next

                Dim selByCode As Dictionary(Of String, String) = Services.EduApiClient.GumSelected(codes)
                If selByCode IsNot Nothing Then
                    For Each kv As KeyValuePair(Of String, String) In selByCode
                        Dim pub As String = (If(kv.Value, "")).Trim()
                        ' Blank publishers, and codes that were not requested, are ignored.
                        If pub = "" OrElse Not codeToSubject.ContainsKey(kv.Key) Then Continue For
                        Dim sgg As String = codeToSubject(kv.Key)
                        ' A school choice already loaded locally wins, so the web only fills in
                        ' subjects that had no local choice.
                        If Not c.SchoolByCode.ContainsKey(sgg) Then c.SchoolByCode(sgg) = pub
                    Next
                End If
            Catch ex As Exception
                ' 학교선택 조회 실패(네트워크 등) — 로컬 캐시를 그대로 유지하고 넘어간다.
                Debug.WriteLine("검인정 학교선택 웹 조회 실패(로컬 유지): " & ex.Message)
            End Try

            ' Reaches True even when the school-selection lookup failed, because the master lists
            ' are already in place.
            Return True
        End Function

        Private Sub LoadFromLocal(ByVal c As PublisherCache, ByVal thak As Integer, ByVal tyear As String)
            ' Null results from either query become empty dictionaries, so callers never see
            ' Nothing.
            c.MasterByCode = Data.EasyEduDb.GetAll검인정마스터(thak, c.HakkiCode, tyear)
            c.SchoolByCode = Data.EasyEduDb.GetAll학교검인정선택(thak, c.HakkiCode, tyear)
            If c.MasterByCode Is Nothing Then c.MasterByCode = New Dictionary(Of String, List(Of String))()
            If c.SchoolByCode Is Nothing Then c.SchoolByCode = New Dictionary(Of String, String)()
        End Sub

        '-- 사용 가능 출판사 (교육과정2 본문에 등장 → 실제 사용 중) -------

        Private Sub LoadAvailable(ByVal c As PublisherCache, ByVal thak As Integer, ByVal tyear As String)
            ' Rebuilt on every call. The HashSet keeps each publisher once per code, and rows with
            ' a blank code or blank publisher are skipped.
            c.AvailByCode = New Dictionary(Of String, HashSet(Of String))()
            Dim dt As DataTable = Data.EasyEduDb.Get교육과정원본전체(thak, c.HakkiCode, tyear)
            If dt Is Nothing Then Return
            For Each row As DataRow In dt.Rows
                Dim code As String = row("교과코드").ToString().Trim()
                Dim pub As String = row("출판사").ToString().Trim()
                If code = "" OrElse pub = "" Then Continue For
                If Not c.AvailByCode.ContainsKey(code) Then c.AvailByCode(code) = New HashSet(Of String)()
                c.AvailByCode(code).Add(pub)
            Next
        End Sub

        '-- 교육과정1 시트 기준 + 웹/로컬 우선 조회 (팝업용) --------------

        Public Function TryApplyFromWeb(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal thak As Integer, ByVal hakkiCode As String, ByVal code As String, ByVal codeName As String, ByVal pub As String, ByVal tyear As String) As String
            Try
                ' Nothing tells the caller to fall back to local data. On success it returns the
                ' second tuple item, or "" when that item is Nothing.
                If Not Services.EduApiClient.UseServerApi() Then Return Nothing
                If sheet Is Nothing Then Return Nothing
                Dim result As Tuple(Of DataTable, String) = Services.EduApiClient.CurriGet(thak, hakkiCode, code, pub, tyear)
                If result Is Nothing OrElse result.Item1 Is Nothing OrElse result.Item1.Rows.Count = 0 Then Return Nothing
                ' The grid is overwritten before saving. A save failure is swallowed and still
                ' counts as success, but an exception from this call returns Nothing after the
                ' sheet may already have changed.
                CurriculumSeedBuilder.ApplyRowsToGrid(sheet, result.Item1, False, Nothing)
                Try
                    Dim json As String = CurriculumGridJson.SheetToJson(sheet, 0, -1)
                    ' JSON of 10 characters or fewer is not saved.
                    If json IsNot Nothing AndAlso json.Length > 10 Then
                        Data.EasyEduDb.Save교육과정원본(thak, hakkiCode, code, codeName, pub, tyear, json, "webcache")
                    End If
                Catch
                End Try
                Return If(result.Item2, "")
            Catch ex As Exception
                Debug.WriteLine("출판사 웹 로드 실패(→로컬 폴백): " & ex.Message)
                Return Nothing
            End Try
        End Function

    End Module

End Namespace

' Client-side wrappers that send school-schedule queries to a remote HTTP API and turn the JSON
' replies into lists, dictionaries and tuples for the rest of the program. Every method follows
' the same path: it builds an anonymous request object with null strings replaced by "",
' serializes it with the shared _json options, posts it to BaseUrl() plus a fixed endpoint path
' through PostBody, and walks the resulting JsonDocument. A method returns Nothing when no reply
' arrives or when anything throws, and it defaults missing numeric fields to 0. The methods share
' no mutable state, so they can be called in any order.
Option Strict Off
Option Explicit On
Imports System.Net.Http
Imports System.Text
Imports System.Net.WebSockets
Imports Microsoft.AspNetCore.SignalR.Client
Imports System.Text.Json

Namespace Services
    Partial Module EduApiClient
        ''' <summary>
        ''' Each element of the reply array becomes a dictionary holding only those of the keys x1
        ''' through x19 that the element actually carries.
        ''' </summary>
        Public Function LoadHangsa2(sido As String, school As String, hak As Integer, year As String) As List(Of Dictionary(Of String, String))
            Try
                ' If(x, "") sends a null argument as an empty string, so the server never receives
                ' a JSON null for these text fields. Hak is an Integer and is sent unchanged.
                Dim req = New With {
                    .sido = If(sido, ""),
                    .school = If(school, ""),
                    .hak = hak,
                    .year = If(year, "")}
                Dim json = PostBody(BaseUrl() & "/api/hangsa2/load",
                                System.Text.Json.JsonSerializer.Serialize(req, _json),
                                "application/json", False)
                ' A missing reply gives Nothing, while an empty JSON array gives an empty list.
                ' Callers can use this difference to tell a failed request from an empty result.
                If json Is Nothing Then Return Nothing
                Dim list As New List(Of Dictionary(Of String, String))
                Using doc = System.Text.Json.JsonDocument.Parse(json)
                    ' EnumerateArray throws if the root is not an array. The outer Catch then
                    ' turns the whole call into Nothing.
                    For Each el In doc.RootElement.EnumerateArray()
                        Dim d As New Dictionary(Of String, String)
                        ' The loop runs from 1 to 19 inclusive. Absent keys are skipped, so the
                        ' dictionary is sparse. For example, an element {"x1":"a","x5":"b"} yields
                        ' two entries, x1 and x5, and a lookup of x2 finds no key.
                        For i = 1 To 19
                            Dim key = "x" & i
                            Dim v As Json.JsonElement = Nothing
                            If el.TryGetProperty(key, v) Then
                                ' A JSON null stores Nothing. A number or object makes GetString
                                ' throw, which discards the whole list through the outer Catch.
                                d(key) = v.GetString()
                            End If
                        Next
                        list.Add(d)
                    Next
                End Using
                Return list
            Catch
                Return Nothing
            End Try
        End Function
        ' 학교 일정 관리대장-학교일정에 올라온 모든 학교 좌표 (도메인 전체)
        Public Function RefSchools(domain As String, sido As String, hak As Integer, year As String,
                                   nationwide As Boolean,
                                   Optional kind As String = "") As List(Of String())
            ' Asks the refschools endpoint for school entries and returns each one as a four-item
            ' string array. The nationwide flag and kind go to the server as they are, with a null
            ' kind sent as "".
            Try
                Dim req = New With {
                    .domain = If(domain, ""),
                    .sido = If(sido, ""),
                    .hak = hak,
                    .year = If(year, ""),
                    .nationwide = nationwide,
                    .kind = If(kind, "")}
                Dim json = PostBody(BaseUrl() & "/api/refschools",
                                System.Text.Json.JsonSerializer.Serialize(req, _json),
                                "application/json", False)
                If json Is Nothing Then Return Nothing
                Dim list As New List(Of String())
                Using doc = System.Text.Json.JsonDocument.Parse(json)
                    For Each el In doc.RootElement.EnumerateArray()
                        ' GetStr reads the field. In VB, a Nothing string also compares equal to
                        ' "", so either an empty or a null kind falls back to "share".
                        Dim k As String = GetStr(el, "kind")
                        If k = "" Then k = "share" ' 하위호환: kind 누락 시 share
                        ' Array slots are fixed: 0 holds sido, 1 holds school, 2 holds stamp and 3
                        ' holds the resolved kind. Callers index by these positions.
                        list.Add({GetStr(el, "sido"), GetStr(el, "school"), GetStr(el, "stamp"), k})
                    Next
                End Using
                Return list
            Catch
                Return Nothing
            End Try
        End Function

        '[2026-05-05] 확장2 : 공통형아님, 학사 행사 로드 (kind 추가 — 일반/국립대/유초공통)
        Public Function LoadHaksa(sido As String, school As String, year As String, Optional kind As String = "") As List(Of Dictionary(Of String, String))
            ' Loads schedule events for one school and year. Each element's name, date and day
            ' fields are mapped onto Korean-labelled dictionary keys.
            Try
                Dim req = New With {
                    .sido = If(sido, ""),
                    .school = If(school, ""),
                    .year = If(year, ""),
                    .kind = If(kind, "")}
                Dim json = PostBody(BaseUrl() & "/api/haksa/load",
                                System.Text.Json.JsonSerializer.Serialize(req, _json),
                                "application/json", False)
                If json Is Nothing Then Return Nothing
                Dim list As New List(Of Dictionary(Of String, String))
                Using doc = System.Text.Json.JsonDocument.Parse(json)
                    For Each el In doc.RootElement.EnumerateArray()
                        ' All three keys are always present in each dictionary, whatever fields
                        ' the element lacks, because GetStr supplies the value.
                        list.Add(New Dictionary(Of String, String) From {
                            {"항목명", GetStr(el, "name")},
                            {"날짜", GetStr(el, "date")},
                            {"요일", GetStr(el, "day")}})
                    Next
                End Using
                Return list
            Catch
                Return Nothing
            End Try
        End Function

        '[2026-05-11] 통계1 : 행사명 학교수 (학사일정 탭) - name, date, day, schoolCount
        Public Function LoadItemStat(item As String, year As String, Optional sido As String = "") As List(Of Tuple(Of String, String, String, Integer))
            ' Each result tuple is ordered as Item1 date, Item2 day, Item3 name and Item4 school
            ' count, which differs from the order of the JSON fields.
            Try
                Dim req = New With {
                    .item = If(item, ""),
                    .year = If(year, ""),
                    .sido = If(sido, "")}
                Dim json = PostBody(BaseUrl() & "/api/haksa/itemstat",
                                System.Text.Json.JsonSerializer.Serialize(req, _json),
                                "application/json", False)
                If json Is Nothing Then Return Nothing
                Dim list As New List(Of Tuple(Of String, String, String, Integer))
                Using doc = System.Text.Json.JsonDocument.Parse(json)
                    For Each el In doc.RootElement.EnumerateArray()
                        Dim sc As Integer = 0
                        ' Each element has its own Try, so a missing or non-integer schoolCount
                        ' leaves 0 and the row is still kept instead of failing the whole call.
                        Try : sc = el.GetProperty("schoolCount").GetInt32() : Catch : End Try
                        list.Add(Tuple.Create(GetStr(el, "date"), GetStr(el, "day"), GetStr(el, "name"), sc))
                    Next
                End Using
                Return list
            Catch
                Return Nothing
            End Try
        End Function

        '[2026-05-11] 통계2 : 운영일 분포 (학사관리대장 탭 - 학사의 공통형/일반 통합, 국립대 제외)
        Public Function LoadGongDayDist(year As String, Optional sido As String = "") As List(Of Tuple(Of Integer, Integer))
            ' Returns (days, schoolCount) pairs in the order the server sends them. No sorting or
            ' merging happens here.
            Try
                Dim req = New With {
                    .year = If(year, ""),
                    .sido = If(sido, "")}
                Dim json = PostBody(BaseUrl() & "/api/haksa/gongdaydist",
                                System.Text.Json.JsonSerializer.Serialize(req, _json),
                                "application/json", False)
                If json Is Nothing Then Return Nothing
                Dim list As New List(Of Tuple(Of Integer, Integer))
                Using doc = System.Text.Json.JsonDocument.Parse(json)
                    For Each el In doc.RootElement.EnumerateArray()
                        Dim days As Integer = 0
                        Dim sc As Integer = 0
                        ' The two fields are read independently. An element with days but no count
                        ' becomes (days, 0), and one with neither becomes (0, 0).
                        Try : days = el.GetProperty("days").GetInt32() : Catch : End Try
                        Try : sc = el.GetProperty("schoolCount").GetInt32() : Catch : End Try
                        list.Add(Tuple.Create(days, sc))
                    Next
                End Using
                Return list
            Catch
                Return Nothing
            End Try
        End Function

        '[2026-05-11] 통계3 : 행사 top 5 (월 분포 + top 12 월별 %)
        Public Function LoadHangsaTopStat(year As String, Optional sido As String = "",
                                          Optional hak As Integer = 0, Optional month As Integer = 0) As Tuple(Of Integer, Double, List(Of Tuple(Of String, Integer, Integer)))
            ' The reply is an object rather than an array. It is read into a tuple of total
            ' schools, average per school and a list of (name, schoolCount, topMonth). Hak and
            ' month default to 0 and are sent as 0.
            Try
                Dim req = New With {
                    .year = If(year, ""),
                    .sido = If(sido, ""),
                    .hak = hak,
                    .month = month}
                Dim json = PostBody(BaseUrl() & "/api/hangsa/topstat",
                                System.Text.Json.JsonSerializer.Serialize(req, _json),
                                "application/json", False)
                If json Is Nothing Then Return Nothing
                Using doc = System.Text.Json.JsonDocument.Parse(json)
                    Dim totalSchools As Integer = 0
                    Dim avgPerSchool As Double = 0
                    ' Missing top-level numbers default to 0, so a reply that lacks them still
                    ' produces a tuple rather than Nothing.
                    Try : totalSchools = doc.RootElement.GetProperty("totalSchools").GetInt32() : Catch : End Try
                    Try : avgPerSchool = doc.RootElement.GetProperty("avgPerSchool").GetDouble() : Catch : End Try
                    Dim items As New List(Of Tuple(Of String, Integer, Integer))
                    ' This inner Try keeps a missing "items" property from discarding the totals.
                    ' The list is left empty, or holds whatever rows were added before an
                    ' exception.
                    Try
                        For Each el In doc.RootElement.GetProperty("items").EnumerateArray()
                            Dim sc As Integer = 0
                            Dim tm As Integer = 0
                            Try : sc = el.GetProperty("schoolCount").GetInt32() : Catch : End Try
                            Try : tm = el.GetProperty("topMonth").GetInt32() : Catch : End Try
                            items.Add(Tuple.Create(GetStr(el, "name"), sc, tm))
                        Next
                    Catch : End Try
                    ' The tuple is built before the Using block disposes the document. It holds
                    ' only copied ints, doubles and strings, so nothing in it depends on doc
                    ' afterwards.
                    Return Tuple.Create(totalSchools, avgPerSchool, items)
                End Using
            Catch
                Return Nothing
            End Try
        End Function

        '[2026-05-11] 통계4 : 행사 월 분포 (지정 행사명이 학교수에서 나타나는 월)
        Public Function LoadHangsaMonthDist(year As String, name As String, Optional sido As String = "", Optional hak As Integer = 0) As List(Of Tuple(Of Integer, Integer))
            ' The name and optional filters are sent to the monthdist endpoint. The reply comes
            ' back as (month, schoolCount) pairs, with 0 for any field that cannot be read.
            Try
                Dim req = New With {
                    .year = If(year, ""),
                    .sido = If(sido, ""),
                    .name = If(name, ""),
                    .hak = hak}
                Dim json = PostBody(BaseUrl() & "/api/hangsa/monthdist",
                                System.Text.Json.JsonSerializer.Serialize(req, _json),
                                "application/json", False)
                If json Is Nothing Then Return Nothing
                Dim list As New List(Of Tuple(Of Integer, Integer))
                Using doc = System.Text.Json.JsonDocument.Parse(json)
                    For Each el In doc.RootElement.EnumerateArray()
                        Dim m As Integer = 0
                        Dim sc As Integer = 0
                        Try : m = el.GetProperty("month").GetInt32() : Catch : End Try
                        Try : sc = el.GetProperty("schoolCount").GetInt32() : Catch : End Try
                        list.Add(Tuple.Create(m, sc))
                    Next
                End Using
                Return list
            Catch
                Return Nothing
            End Try
        End Function

        '[2026-05-11] 행사 검색 (탭 3 하단): 모든 학교의 학사에서 keyword 포함 행사 - 행사명 기준 정렬
        Public Function SearchHangsaCases(year As String, keyword As String, Optional sido As String = "", Optional hak As Integer = 0) As List(Of Dictionary(Of String, String))
            ' Sends a keyword search and maps each matching event onto eleven Korean-labelled
            ' keys.
            Try
                Dim req = New With {
                    .year = If(year, ""),
                    .sido = If(sido, ""),
                    .keyword = If(keyword, ""),
                    .hak = hak}
                Dim json = PostBody(BaseUrl() & "/api/hangsa/search",
                                System.Text.Json.JsonSerializer.Serialize(req, _json),
                                "application/json", False)
                If json Is Nothing Then Return Nothing
                Dim list As New List(Of Dictionary(Of String, String))
                Using doc = System.Text.Json.JsonDocument.Parse(json)
                    For Each el In doc.RootElement.EnumerateArray()
                        ' Unlike LoadHangsa2, every dictionary here gets all eleven keys, each
                        ' filled by GetStr, so callers can index them without checking first.
                        list.Add(New Dictionary(Of String, String) From {
                            {"날짜", GetStr(el, "date")},
                            {"행사명", GetStr(el, "name")},
                            {"적용학년", GetStr(el, "grades")},
                            {"시작시간", GetStr(el, "start")},
                            {"적용과목", GetStr(el, "subject")},
                            {"상세", GetStr(el, "detail")},
                            {"학습주제", GetStr(el, "topic")},
                            {"차시", GetStr(el, "hour")},
                            {"준비물", GetStr(el, "prep")},
                            {"평가계획", GetStr(el, "evalPlan")},
                            {"관련영역", GetStr(el, "rel")}
                        })
                    Next
                End Using
                Return list
            Catch
                Return Nothing
            End Try
        End Function

        '[2026-05-11] 통계5 : 학사일수 분포 - 시간표/자율(1학기/2학기/연간) 옆 학사일수 + 시간표 "학사일수" 라인 학교 옆 자율 조합 분포.
        Public Function LoadSusilsuDist(year As String, Optional sido As String = "") As Tuple(Of List(Of Tuple(Of Integer, Integer)), List(Of Tuple(Of Integer, Integer)), List(Of Tuple(Of Integer, Integer)), List(Of Tuple(Of Integer, Integer, Integer)))
            ' Returns four distributions read from one reply object: (days, cnt) lists for "sem1",
            ' "sem2" and "year", plus (s1, s2, cnt) combination triples.
            Try
                Dim req = New With {
                    .year = If(year, ""),
                    .sido = If(sido, "")}
                Dim json = PostBody(BaseUrl() & "/api/haksa/susilsudist",
                                System.Text.Json.JsonSerializer.Serialize(req, _json),
                                "application/json", False)
                If json Is Nothing Then Return Nothing
                Using doc = System.Text.Json.JsonDocument.Parse(json)
                    ' The lambda captures doc and reads it on each call, so it must only run while
                    ' the Using block is open. A call after disposal would hit a disposed
                    ' JsonDocument.
                    Dim parse = Function(prop As String) As List(Of Tuple(Of Integer, Integer))
                                    Dim L As New List(Of Tuple(Of Integer, Integer))
                                    ' A missing or non-array property yields an empty list for
                                    ' that section only, leaving the other sections intact.
                                    Try
                                        For Each el In doc.RootElement.GetProperty(prop).EnumerateArray()
                                            Dim d As Integer = 0
                                            Dim c As Integer = 0
                                            Try : d = el.GetProperty("days").GetInt32() : Catch : End Try
                                            Try : c = el.GetProperty("cnt").GetInt32() : Catch : End Try
                                            L.Add(Tuple.Create(d, c))
                                        Next
                                    Catch : End Try
                                    Return L
                                End Function
                    ' The combos are parsed with their own Try, so a reply without "combos" still
                    ' returns the three day lists with an empty fourth list.
                    Dim combos As New List(Of Tuple(Of Integer, Integer, Integer))
                    Try
                        For Each el In doc.RootElement.GetProperty("combos").EnumerateArray()
                            Dim s1 As Integer = 0
                            Dim s2 As Integer = 0
                            Dim c As Integer = 0
                            Try : s1 = el.GetProperty("s1").GetInt32() : Catch : End Try
                            Try : s2 = el.GetProperty("s2").GetInt32() : Catch : End Try
                            Try : c = el.GetProperty("cnt").GetInt32() : Catch : End Try
                            combos.Add(Tuple.Create(s1, s2, c))
                        Next
                    Catch : End Try
                    ' Arguments are evaluated left to right inside the Using block, so the tuple
                    ' order is sem1, sem2, year, combos. All parsing finishes before doc is
                    ' disposed.
                    Return Tuple.Create(parse("sem1"), parse("sem2"), parse("year"), combos)
                End Using
            Catch
                Return Nothing
            End Try
        End Function

        '[2026-05-11] 통계6 : 개교기념일 분포 + 공휴일 학교수 + 총 학교수 (띠그래프 월 분포용)
        Public Function LoadGaegyoStat(year As String, Optional sido As String = "") As Tuple(Of Integer, Integer, List(Of Tuple(Of Integer, Integer)))
            ' The result tuple holds Item1 holidaySchools, Item2 totalSchools and Item3 a list of
            ' (month, schoolCount) pairs from the "months" array.
            Try
                Dim req = New With {
                    .year = If(year, ""),
                    .sido = If(sido, "")}
                Dim json = PostBody(BaseUrl() & "/api/haksa/gaegyostat",
                                System.Text.Json.JsonSerializer.Serialize(req, _json),
                                "application/json", False)
                If json Is Nothing Then Return Nothing
                Using doc = System.Text.Json.JsonDocument.Parse(json)
                    Dim hs As Integer = 0
                    Dim ts As Integer = 0
                    ' Each root count is read on its own, with 0 as the fallback. A reply with
                    ' only "months" still returns (0, 0, months).
                    Try : hs = doc.RootElement.GetProperty("holidaySchools").GetInt32() : Catch : End Try
                    Try : ts = doc.RootElement.GetProperty("totalSchools").GetInt32() : Catch : End Try
                    Dim months As New List(Of Tuple(Of Integer, Integer))
                    Try
                        For Each el In doc.RootElement.GetProperty("months").EnumerateArray()
                            Dim m As Integer = 0
                            Dim sc As Integer = 0
                            Try : m = el.GetProperty("month").GetInt32() : Catch : End Try
                            Try : sc = el.GetProperty("schoolCount").GetInt32() : Catch : End Try
                            months.Add(Tuple.Create(m, sc))
                        Next
                    Catch : End Try
                    ' If "months" is absent, the list is empty but the two counts are still
                    ' returned.
                    Return Tuple.Create(hs, ts, months)
                End Using
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Sends one school's identifiers and returns the single "susilsu" field from the reply
        ''' object as a string, or Nothing when the request or parsing fails.
        ''' </summary>
        Public Function LoadHaksaSusilsu(sido As String, school As String, year As String, Optional kind As String = "") As String
            Try
                Dim req = New With {
                    .sido = If(sido, ""),
                    .school = If(school, ""),
                    .year = If(year, ""),
                    .kind = If(kind, "")}
                Dim json = PostBody(BaseUrl() & "/api/haksa/susilsu",
                                    System.Text.Json.JsonSerializer.Serialize(req, _json),
                                    "application/json", False)
                If json Is Nothing Then Return Nothing
                Using doc = System.Text.Json.JsonDocument.Parse(json)
                    ' GetStr reads the field straight from the root object. No array is expected
                    ' here.
                    Return GetStr(doc.RootElement, "susilsu")
                End Using
            Catch
                Return Nothing
            End Try
        End Function

        '[2026-05-15] 학사관리대장 탭 : 교육청에 등록된 모든 공통형 휴일 행사 (학사일정에서 휴일 제외) — 법정공휴일 자동생성명에 추가
        Public Function LoadGong(sido As String, school As String, year As String, Optional kind As String = "") As List(Of Dictionary(Of String, String))
            ' Each element's date, day, name and bigo fields are mapped onto four Korean-labelled
            ' keys. A null kind is sent as "".
            Try
                Dim req = New With {
                    .sido = If(sido, ""),
                    .school = If(school, ""),
                    .year = If(year, ""),
                    .kind = If(kind, "")}
                Dim json = PostBody(BaseUrl() & "/api/gong/load",
                                System.Text.Json.JsonSerializer.Serialize(req, _json),
                                "application/json", False)
                If json Is Nothing Then Return Nothing
                Dim list As New List(Of Dictionary(Of String, String))
                Using doc = System.Text.Json.JsonDocument.Parse(json)
                    For Each el In doc.RootElement.EnumerateArray()
                        list.Add(New Dictionary(Of String, String) From {
                            {"날짜", GetStr(el, "date")},
                            {"요일", GetStr(el, "day")},
                            {"휴일명", GetStr(el, "name")},
                            {"비고", GetStr(el, "bigo")}
                        })
                    Next
                End Using
                Return list
            Catch
                Return Nothing
            End Try
        End Function

        '[2026-05-05] 확장2 : 공통형아님, 공유 도장 조회 (table: education_schedule_h2 or edu_school_events_h2)
        Public Function GetShareStamp(table As String, sido As String, school As String, year As String) As String
            ' Asks the share/stamp endpoint for the stamp stored against the given table name,
            ' school and year.
            Try
                Dim req = New With {
                    .table = If(table, ""),
                    .sido = If(sido, ""),
                    .school = If(school, ""),
                    .year = If(year, "")}
                Dim json = PostBody(BaseUrl() & "/api/share/stamp",
                                System.Text.Json.JsonSerializer.Serialize(req, _json),
                                "application/json", False)
                If json Is Nothing Then Return Nothing
                Using doc = System.Text.Json.JsonDocument.Parse(json)
                    Dim v As Json.JsonElement = Nothing
                    ' There are three outcomes: Nothing on a failed request or exception, "" when
                    ' the reply has no "stamp" property, and otherwise the stamp text.
                    If doc.RootElement.TryGetProperty("stamp", v) Then
                        ' Appending "" turns the Nothing that GetString returns for a JSON null
                        ' into an empty string. A caller therefore sees "" whether the stamp is
                        ' null or absent.
                        Return v.GetString() & ""
                    End If
                    Return ""
                End Using
            Catch
                Return Nothing
            End Try
        End Function
        '[2026-05-05] 확장2 : 총괄, 학사 저장
        Public Function SaveHangsa2(sido As String, school As String, year As String, hak As Integer, stamp As String,
                                rows As List(Of List(Of String))) As Boolean?
            ' The nullable Boolean return lets a caller tell a thrown exception (Nothing) apart
            ' from whatever ParseOk reports for the server's reply.
            Try
                ' Rows is passed through without coalescing, unlike the string fields. Its nested
                ' lists are serialized as a JSON array of arrays in the same row and column order.
                Dim req = New With {
                    .sido = If(sido, ""),
                    .school = If(school, ""),
                    .year = If(year, ""),
                    .hak = hak,
                    .stamp = If(stamp, ""),
                    .rows = rows}
                ' The reply from PostBody goes straight to ParseOk, with no Nothing check here as
                ' in the load methods. What an absent reply means is therefore decided by ParseOk.
                Return ParseOk(PostBody(BaseUrl() & "/api/hangsa2/save",
                                System.Text.Json.JsonSerializer.Serialize(req, _json),
                                "application/json", False))
            Catch
                Return Nothing
            End Try
        End Function
    End Module
End Namespace

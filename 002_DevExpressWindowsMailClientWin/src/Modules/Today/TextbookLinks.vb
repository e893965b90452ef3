' Builds the textbook-site links shown for a class period. LinksFor picks a list by grade and
' subject code: one publisher site for graded subjects, a short common list for activity-type
' codes, and a broader common list otherwise. It then narrows the common lists to publisher sites
' the school has configured and moves a preferred site to the front. Labels, URLs and colors come
' from keyword substring tests in a fixed order, and SiteKeyOf reduces any URL to one of ten
' domain keys so that lists can be compared by site. ExtractUrls separately turns URLs found in
' free text into link items.
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules.Today
    ''' <summary>
    ''' 교과서 링크 생성. 검인정 교과는 출판사 사이트 1개, 창체/국정 교과는 공통 사이트 목록,
    ''' 사용자가 지정한 '우선 사이트'는 맨 앞으로.
    ''' URL — 비상(vivasam), 아이스크림(i-scream), 동아/두클래스(douclass),
    ''' 미래엔(m-teacher), 천재/티셀파(tsherpa), 금성/티칭허브(kumsung),
    ''' 지학사/티솔루션(jihak), 교학사/샘통(ssam-tong), YBM, 대교/티칭랩, 아트앤컬처.
    ''' </summary>
    Public Module TextbookLinks

        ''' <summary>검인정 교과(3~6학년 사/수/과/실/체/음/미/영) 여부.</summary>
        Public Function Is검인정교과(ByVal 학년 As Integer, ByVal 과목코드 As String) As Boolean
            ' Only grades 3 through 6 qualify. A Nothing code is treated as empty and surrounding
            ' spaces are ignored, so " 수" still matches.
            If 학년 < 3 OrElse 학년 > 6 Then Return False
            Select Case (If(과목코드, "")).Trim()
                Case "사", "수", "과", "실", "체", "음", "미", "영"
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>창체계열 과목코드 여부.</summary>
        Public Function Is창체계열(ByVal 과목코드 As String) As Boolean
            ' Grade plays no part here, unlike in Is검인정교과. Any code outside this fixed set,
            ' including empty, returns False.
            Select Case (If(과목코드, "")).Trim()
                Case "창", "자", "동", "진", "종", "봉", "학", "안", "입", "정", "보", "한", "독", "환", "외", "인", "문", "특", "융"
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>출판사 라벨→URL. 검인정은 어느 출판사로 왔든 아래 사이트 중 하나로 수렴.</summary>
        Public Function PublisherUrl(ByVal pubName As String) As String
            Dim name As String = If(pubName, "")
            ' Select Case True runs the first case whose substring test holds, so the order
            ' decides the result for a label that contains two keywords. Contains is ordinal and
            ' case-sensitive, so the Latin keyword matches only in capitals. Unknown or Nothing
            ' input gives an empty string, which LinksFor reads as an unknown publisher.
            Select Case True
                Case name.Contains("천재")
                    Return "https://ele.tsherpa.co.kr/"
                Case name.Contains("동아")
                    Return "https://ele.douclass.com/"
                Case name.Contains("비상")
                    Return "https://e.vivasam.com/main"
                Case name.Contains("아이스크림")
                    Return "https://www.i-scream.co.kr/user/main/MainPage.do"
                Case name.Contains("미래엔")
                    Return "https://e.m-teacher.co.kr/pages/ele/Main.mrn"
                Case name.Contains("금성")
                    Return "https://thub.kumsung.co.kr/elementary/main.do"
                Case name.Contains("지학사")
                    Return "https://t-sol.jihak.co.kr/"
                Case name.Contains("교학사")
                    Return "https://www.ssam-tong.com/front/main/mainPage.do"
                Case name.Contains("YBM")
                    Return "https://www.ybmcloud.com/main.html"
                Case name.Contains("대교")
                    Return "https://www.teachinglab.co.kr"
                Case name.Contains("아트앤컬")
                    Return "https://artandculture.kr/"
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>출판사 라벨→사이트 표시명. 해당 없으면 입력 그대로.</summary>
        Public Function PublisherLabel(ByVal pubName As String) As String
            Dim name As String = If(pubName, "")
            ' The keyword order is the same as in PublisherUrl, so the label and URL agree for any
            ' input. Without a match the trimmed input is returned, and Nothing gives an empty
            ' string.
            Select Case True
                Case name.Contains("천재")
                    Return "티셀파"
                Case name.Contains("동아")
                    Return "두클래스"
                Case name.Contains("비상")
                    Return "비바샘"
                Case name.Contains("아이스크림")
                    Return "i-Scream"
                Case name.Contains("미래엔")
                    Return "엠티처"
                Case name.Contains("금성")
                    Return "티칭허브"
                Case name.Contains("지학사")
                    Return "티솔루션"
                Case name.Contains("교학사")
                    Return "샘통"
                Case name.Contains("YBM")
                    Return "YBM"
                Case name.Contains("대교")
                    Return "티칭랩"
                Case name.Contains("아트앤컬")
                    Return "아트앤컬처"
                Case Else
                    Return name.Trim()
            End Select
        End Function

        ''' <summary>출판사명·URL로 사이트색 결정(대표 브랜드색, Tailwind 계열). 포인트색으로만 사용.</summary>
        Public Function SiteColor(ByVal urlOrName As String) As String
            ' Lowercasing lets the domain keys and the Latin keyword match regardless of case.
            ' Checks run top to bottom and the first hit wins, so input naming two sites takes the
            ' earlier color. Anything unmatched gets the same grey as the LinkItem.Color default.
            Dim s As String = (If(urlOrName, "")).ToLowerInvariant()

            If s.Contains("i-scream") OrElse s.Contains("아이스크림") Then Return "#ff6347"
            If s.Contains("vivasam") OrElse s.Contains("비상") Then Return "#4169e1"
            If s.Contains("douclass") OrElse s.Contains("동아") Then Return "#17d0b0"
            If s.Contains("m-teacher") OrElse s.Contains("미래엔") Then Return "#800080"
            If s.Contains("tsherpa") OrElse s.Contains("천재") Then Return "#e0483e"
            If s.Contains("kumsung") OrElse s.Contains("금성") Then Return "#2e8b57"
            If s.Contains("jihak") OrElse s.Contains("지학사") Then Return "#1e6fb0"
            If s.Contains("ssam-tong") OrElse s.Contains("교학사") Then Return "#c9761b"
            If s.Contains("ybm") Then Return "#d4380d"
            If s.Contains("teachinglab") OrElse s.Contains("대교") Then Return "#6b4fbb"
            Return "#5f6b7a"

        End Function

        ''' <summary>창체계열 공통사이트.</summary>
        Public Function 창체공통링크() As List(Of LinkItem)
            ' Returns four publisher sites, each colored through SiteColor with its own domain key
            ' so the colors stay in step with that table. LinksFor may remove entries afterwards.
            Return New List(Of LinkItem) From {
            New LinkItem With {.Label = "i-Scream", .Kind = "common", .Color = SiteColor("i-scream"),
                               .Url = "https://www.i-scream.co.kr/user/discretion/bokhapIndexMain.do?code_type_cd=NONSUB12002&schcodetypecd=NONSUB13022"},
            New LinkItem With {.Label = "비바샘", .Kind = "common", .Color = SiteColor("vivasam"), .Url = "https://e.vivasam.com/creative/subject/month/list"},
            New LinkItem With {.Label = "두클래스", .Kind = "common", .Color = SiteColor("douclass"), .Url = "https://ele.douclass.com/"},
            New LinkItem With {.Label = "엠티처", .Kind = "common", .Color = SiteColor("m-teacher"), .Url = "https://e.m-teacher.co.kr/pages/ele/Main.mrn"}
        }
        End Function

        ''' <summary>국정교과 공통사이트.</summary>
        Public Function 국정공통링크(ByVal 학년 As Integer, ByVal 과목코드 As String) As List(Of LinkItem)
            ' The first two URLs contain none of SiteKeyOf's keys, so they survive both the school
            ' filter and the unknown-publisher branch of LinksFor. The last four are publisher
            ' sites and can be filtered out.
            Return New List(Of LinkItem) From {
        New LinkItem With {.Label = "에듀넷", .Kind = "common", .Color = "#1f6f8b", .Url = "https://www.edunet.net/"},
        New LinkItem With {.Label = "디지털교과서", .Kind = "common", .Color = "#3b6e22", .Url = "https://webdt.edunet.net/"},
        New LinkItem With {.Label = "i-Scream", .Kind = "common", .Color = SiteColor("i-scream"), .Url = "https://www.i-scream.co.kr/user/main/MainPage.do"},
        New LinkItem With {.Label = "비바샘", .Kind = "common", .Color = SiteColor("vivasam"), .Url = "https://e.vivasam.com/main"},
        New LinkItem With {.Label = "두클래스", .Kind = "common", .Color = SiteColor("douclass"), .Url = "https://ele.douclass.com/"},
        New LinkItem With {.Label = "엠티처", .Kind = "common", .Color = SiteColor("m-teacher"), .Url = "https://e.m-teacher.co.kr/pages/ele/Main.mrn"}
    }
        End Function

        ''' <summary>
        ''' 학교에서 채택한 검인정출판사 설정(학년×과목)에 등록된 출판사의 사이트 키.
        ''' 설정이 비어 있으면 빈 집합(= 제한 없음).
        ''' </summary>
        Public Function 학교출판사키(ByVal 학년 As Integer) As HashSet(Of String)
            Dim keys As New HashSet(Of String)()
            ' An empty set comes back for grades outside 3 to 6, and also when no setting maps to
            ' a known site. Callers read an empty set as no restriction.
            If 학년 < 3 OrElse 학년 > 6 Then Return keys
            For Each code In New String() {"사회", "수학", "과학", "실과", "체육", "음악", "미술", "영어"}
                Try
                    ' Each setting key joins a prefix, the grade and a subject name, for example
                    ' "검인정_4_" plus the name for grade 4. A Nothing value becomes empty, and an
                    ' exception for one subject skips only that subject.
                    Dim nm As String = (If(EasyEduDb.GetSetting("검인정_" & 학년 & "_" & code, ""), "")).Trim()
                    ' The name goes to a URL and then to a domain key, so names PublisherUrl
                    ' doesn't recognise add nothing. The set collapses duplicates when several
                    ' subjects use the same publisher.
                    Dim k As String = SiteKeyOf(PublisherUrl(nm))
                    If k <> "" Then keys.Add(k)
                Catch
                End Try
            Next

            Return keys
        End Function

        ''' <summary>창체/국정 공통 목록에서 학교가 채택하지 않은 출판사 사이트는 제외(출판사가 아닌 사이트는 유지).</summary>
        Private Sub 학교출판사만남기기(ByVal list As List(Of LinkItem), ByVal 학년 As Integer)
            ' Outside grades 3 to 6, or with no configured publishers, the list is left unchanged.
            If 학년 < 3 OrElse 학년 > 6 Then Return
            Dim 학교키 As HashSet(Of String) = 학교출판사키(학년)
            If 학교키.Count = 0 Then Return
            ' Removes in place only items whose URL has a domain key missing from the school's
            ' set; keyless items always stay. Example: if the set holds one key, the six-item
            ' common list keeps its two keyless sites plus that publisher's site.
            list.RemoveAll(Function(l)
                               Dim k As String = SiteKeyOf(l.Url)
                               Return k <> "" AndAlso Not 학교키.Contains(k)
                           End Function)
        End Sub

        ''' <summary>
        ''' 교과서 링크 목록. 검인정 교과는 출판사 사이트 1개, 창체계열은 창체 공통 사이트, 그 밖의 교과는
        ''' 국정 공통 사이트(창체/국정 목록은 학교 채택 출판사로 좁힘). '우선 사이트'가 있으면 맨 앞에 둔다.
        ''' </summary>
        Public Function LinksFor(ByVal 학년 As Integer, ByVal 과목코드 As String,
                                 ByVal 출판사 As String, Optional ByVal 우선사이트 As String = "") As List(Of LinkItem)
            Dim lst As New List(Of LinkItem)()
            Dim cd As String = (If(과목코드, "")).Trim()
            ' An empty or Nothing subject code gives an empty list before any other check.
            If cd = "" Then Return lst

            ' Graded codes take this branch only at grades 3 to 6. A graded code at grade 1 or 2
            ' belongs to neither set, so it falls through to the broad common list.
            If Is검인정교과(학년, cd) Then
                ' 채택 출판사 설정은 사용하지 않는다 — 받은 출판사로 노출.
                ' 출판사를 알면 출판사 사이트 1개, 모르면 에듀넷/디지털교과서만.
                Dim u = PublisherUrl(출판사)
                If u <> "" Then
                    ' The color is looked up from the publisher name. A publisher with a URL but
                    ' no color entry gets the default grey.
                    lst.Add(New LinkItem With {.Label = PublisherLabel(출판사), .Url = u, .Kind = "pub", .Color = SiteColor(출판사)})
                Else
                    ' When the publisher is unknown, keep only the common entries with no domain
                    ' key, which are its two non-publisher sites.
                    lst.AddRange(국정공통링크(학년, cd).FindAll(Function(l) SiteKeyOf(l.Url) = ""))
                End If

            ElseIf Is창체계열(cd) Then
                lst.AddRange(창체공통링크())
                학교출판사만남기기(lst, 학년)

            Else
                ' Every other code gets the six-item common list, which is then narrowed by the
                ' school filter.
                lst.AddRange(국정공통링크(학년, cd))
                학교출판사만남기기(lst, 학년)
            End If

            ' 우선 사이트 1순위 정렬 — 이미 포함돼 있으면 앞으로 끌어오기만.
            Dim preferred As String = (If(우선사이트, "")).Trim().ToLowerInvariant()
            ' Moves the first item whose lowercased URL contains the preferred text. An index of 0
            ' means it is already first and -1 means no match; both leave the list as is. Example:
            ' if the third of four links matches, index 2 moves to the front and the other three
            ' keep their order.
            If preferred <> "" AndAlso lst.Count > 1 Then
                Dim idx As Integer = lst.FindIndex(Function(l) l.Url.ToLowerInvariant().Contains(preferred))
                If idx > 0 Then
                    Dim found = lst(idx)
                    lst.RemoveAt(idx)
                    lst.Insert(0, found)
                End If
            End If
            Return lst
        End Function

        ''' <summary>
        ''' 텍스트에서 http(s)/www URL을 최대 max개 추출해 링크로 만든다. 라벨은 호스트명.
        ''' </summary>
        Public Function ExtractUrls(ByVal text As String, Optional ByVal max As Integer = 3) As List(Of LinkItem)
            Dim lst As New List(Of LinkItem)()
            ' Blank or Nothing text returns an empty list.
            If String.IsNullOrWhiteSpace(text) Then Return lst

            For Each mt As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(
                    text, "(https?://|www\.)[^\s가-힣<>""']+")
                Dim u As String = mt.Value.TrimEnd("."c, ","c, ")"c)
                Dim url As String = If(u.StartsWith("www.", StringComparison.OrdinalIgnoreCase), "http://" & u, u)

                ' The comparison is exact and case-sensitive, and it runs after the trimming and
                ' scheme prefixing above.
                If lst.Exists(Function(l) l.Url = url) Then Continue For ' 동일 URL 중복 제거(경로 차이는 별도 유지)

                Dim lbl As String = System.Text.RegularExpressions.Regex.Replace(url, "^https?://(www\.)?", "")
                Dim slash As Integer = lbl.IndexOf("/"c)
                If slash > 0 Then lbl = lbl.Substring(0, slash)
                lst.Add(New LinkItem With {.Label = lbl, .Url = url, .Kind = "text", .Color = SiteColor(url)})
                ' The limit is checked after adding, so a max of 0 or below still returns one link
                ' when the text contains any URL.
                If lst.Count >= max Then Exit For

            Next
            Return lst
        End Function

        ''' <summary>링크 URL에서 사이트 라벨 추출.</summary>
        Public Function SiteLabelOf(ByVal url As String) As String
            Dim lowU As String = (If(url, "")).ToLowerInvariant()

            ' Tests run in a fixed order and the first hit wins. Besides the ten domain keys, this
            ' also names two further sites.
            If lowU.Contains("i-scream") Then Return "i-Scream"
            If lowU.Contains("vivasam") Then Return "비바샘"
            If lowU.Contains("douclass") Then Return "두클래스"
            If lowU.Contains("m-teacher") Then Return "엠티처"
            If lowU.Contains("tsherpa") Then Return "티셀파"
            If lowU.Contains("kumsung") Then Return "티칭허브"
            If lowU.Contains("jihak") Then Return "티솔루션"
            If lowU.Contains("ssam-tong") Then Return "샘통"
            If lowU.Contains("ybm") Then Return "YBM"
            If lowU.Contains("teachinglab") Then Return "티칭랩"
            If lowU.Contains("gimmyoung") Then Return "김영사"
            If lowU.Contains("edunet") Then Return "에듀넷"

            ' 기타 사이트: 호스트만 사이트 라벨로 사용
            Dim lab As String = System.Text.RegularExpressions.Regex.Replace(If(url, ""), "^https?://(www\.)?", "")
            ' The fallback strips the scheme and leading www, then cuts at the first slash. A
            ' slash at position 0 is kept, and input without a scheme keeps its text up to the
            ' first slash.
            Dim slash As Integer = lab.IndexOf("/"c)
            If slash > 0 Then lab = lab.Substring(0, slash)
            Return lab

        End Function

        ''' <summary>URL → 사이트 키(도메인 브랜드명, 소문자). 10대 검인정 사이트 키와 일치. 해당 없으면 빈문자열.</summary>
        Public Function SiteKeyOf(ByVal url As String) As String
            ' Returns the first key, in array order, that the lowercased URL contains, so the
            ' order decides which key wins when a URL holds two. These are the keys that 학교출판사키
            ' stores and that the filters compare.
            Dim u As String = (If(url, "")).ToLowerInvariant()

            For Each k In New String() {"i-scream", "vivasam", "douclass", "m-teacher",
                            "tsherpa", "kumsung", "jihak", "ssam-tong", "ybm", "teachinglab"}

                If u.Contains(k) Then Return k
            Next
            Return ""
        End Function

        ''' <summary>수업 지식 사이트 링크 1개 (사이트 = 도메인 단위).</summary>
        Public Class LinkItem
            ''' <summary>
            ''' With the defaults, an item built without Kind or Color counts as a publisher link
            ''' and gets the grey fallback that SiteColor also returns.
            ''' </summary>
            Public Property Label As String = ""
            Public Property Url As String = ""
            Public Property Kind As String = "pub"            ' "pub"=검인정출판사, "common"=공통사이트, "text"=본문 추출
            Public Property Color As String = "#5f6b7a"       ' 기본 회색

        End Class

    End Module
End Namespace

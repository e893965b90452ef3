Namespace Services
    ''' <summary>
    ''' 전담·비교과 정본 명부(서버 학반 목록 gradeclass) 읽기·맞추기.
    ''' 명부의 전담 줄은 grade="전담", class="전-이름" 꼴 — 여기서는 접두 없는 이름으로 다룬다.
    ''' </summary>
    Public NotInheritable Class JeondamRosterSync
        ''' <summary>
        ''' Every member is Shared, and the private constructor keeps the class from being created.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>구분("전담"/"비교과") 명부의 이름들(정렬순). 명부를 못 읽으면 Nothing.</summary>
        Public Shared Function GetRosterOf(sido As String, school As String, year As String, kind As String) As List(Of String)
            ' If the load returns Nothing, Nothing is passed on rather than an empty list, so
            ' callers can tell "could not read" apart from "no names". The year argument is not
            ' sent with this call.
            Dim rows = EduApiClient.GradeClassLoad(If(sido, ""), If(school, ""))
            If rows Is Nothing Then Return Nothing
            ' Only "비교과" uses the "비-" prefix. "전담" and any other kind strip "전-".
            Dim pfx As String = If(kind = "비교과", "비-", "전-")
            Dim names As New List(Of String)
            ' Only rows whose trimmed grade equals kind exactly are kept, ordered by numeric sort.
            ' A missing or non-numeric sort counts as 0, so those rows come first.
            For Each r In rows.Where(Function(x) Fld(x, "grade") = kind).OrderBy(Function(x) SortNo(x))
                Dim nm = BareName(Fld(r, "class"), pfx)
                ' Blank names and repeats are dropped, and the first one in sort order wins. For
                ' example, "전-김" at sort 1 and "김" at sort 3 give just one "김".
                If nm <> "" AndAlso Not names.Contains(nm) Then names.Add(nm)
            Next
            Return names
        End Function

        ''' <summary>전담 명부.</summary>
        Public Shared Function GetRoster(sido As String, school As String, year As String) As List(Of String)
            Return GetRosterOf(sido, school, year, "전담")
        End Function

        ''' <summary>
        ''' 서버 전담교사 목록(특별실 교사)을 명부 이름에 맞춘다. 결과 안내 한 줄, 할 일이 없거나 못 하면 "".
        ''' </summary>
        Public Shared Function SyncNames(sido As String, school As String, year As String, names As List(Of String)) As String
            If names Is Nothing Then Return ""
            ' A Nothing element becomes "" inside BareName, so it is filtered out. For example,
            ' {"전-김", "김", " "} becomes {"김"}.
            Dim clean = names.Select(Function(n) BareName(n, "전-")).Where(Function(n) n <> "").Distinct().ToList()
            ' A Nothing reply from the sync becomes "", the same as "nothing done".
            Return If(EduApiClient.TukTeacherSync(sido, school, year, clean), "")
        End Function

        ''' <summary>명부에서 kind 의 이름 한 줄을 dir(-1 위, +1 아래)만큼 옮겨 저장. 저장되면 True.</summary>
        Public Shared Function MoveInRoster(kind As String, name As String, dir As Integer) As Boolean
            Dim sido = If(AppSettings.gCity, "")
            ' The school name goes through FullSchool here, while GetRosterOf uses the school it
            ' is given as is.
            Dim school = EduApiClient.FullSchool(AppSettings.gSchool)
            Dim rows = EduApiClient.GradeClassLoad(sido, school)
            If rows Is Nothing Then Return False
            Dim pfx As String = If(kind = "비교과", "비-", "전-")
            Dim mine = rows.Where(Function(x) Fld(x, "grade") = kind).OrderBy(Function(x) SortNo(x)).ToList()
            ' Both sides are stripped with BareName, so passing "전-김" or "김" finds the same row.
            ' If no row matches, i is -1.
            Dim i = mine.FindIndex(Function(x) BareName(Fld(x, "class"), pfx) = BareName(name, pfx))
            Dim j = i + dir
            ' The move is refused, with nothing saved, if the name is missing or the target falls
            ' outside the group. For example, with 3 rows, i=0 and dir=-1 give j=-1, so the result
            ' is False.
            If i < 0 OrElse j < 0 OrElse j >= mine.Count Then Return False
            ' Only the local ordered list is swapped; the server is changed by the full save
            ' below.
            Dim t = mine(i) : mine(i) = mine(j) : mine(j) = t
            Dim items As New List(Of Dictionary(Of String, String))
            ' Every grade group is rewritten, not just kind. Groups come in order of first
            ' appearance, and each is renumbered 1..n by its current order, so gaps or duplicate
            ' sort values elsewhere are evened out too.
            For Each g In rows.Select(Function(x) Fld(x, "grade")).Distinct().ToList()
                Dim grp = If(g = kind, mine, rows.Where(Function(x) Fld(x, "grade") = g).OrderBy(Function(x) SortNo(x)).ToList())
                For k = 0 To grp.Count - 1
                    ' The class value is sent under the key "cls", not "class".
                    items.Add(New Dictionary(Of String, String) From {{"grade", g}, {"cls", Fld(grp(k), "class")}, {"sort", (k + 1).ToString()}})
                Next
            Next
            Dim ok = EduApiClient.GradeClassSave(sido, school, AppSettings.외부아이디(), DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"), AppSettings.gYear, items)
            ' Nothing, meaning no answer, counts as not saved.
            Return ok.HasValue AndAlso ok.Value
        End Function

        Friend Shared Function BareName(s As String, pfx As String) As String
            Dim n = If(s, "").Trim()
            ' Repeated prefixes and the spaces after each are removed. For example, " 전- 전-김 "
            ' becomes "김".
            Do While n.StartsWith(pfx) : n = n.Substring(pfx.Length).Trim() : Loop
            Return n
        End Function

        Private Shared Function Fld(d As Dictionary(Of String, String), k As String) As String
            Dim v As String = Nothing
            ' A Nothing dictionary, a missing key and a Nothing value all give "", and any other
            ' value is trimmed.
            If d IsNot Nothing AndAlso d.TryGetValue(k, v) Then Return If(v, "").Trim()
            Return ""
        End Function

        Private Shared Function SortNo(d As Dictionary(Of String, String)) As Integer
            Dim n As Integer
            ' If parsing fails, n stays 0.
            Integer.TryParse(Fld(d, "sort"), n)
            Return n
        End Function

    End Class
End Namespace

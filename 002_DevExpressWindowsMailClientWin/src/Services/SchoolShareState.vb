Imports System.Data
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Services
    ''' <summary>
    ''' 학교 공유본 상태 — 서버 공유 도장(stamp)과 이 PC 가 받은 도장을 견주어 새 공유본을 알리고 받아 넣는다.
    ''' 도장 = "yyyy-MM-dd HH:mm 올린이아이디" (+ " 즉시" = 전체 즉시 적용). 받은 도장은 로컬 설정(공유받음_키)에 둔다.
    ''' </summary>
    Public NotInheritable Class SchoolShareState
        Private Sub New()
        End Sub

        ''' <summary>
        ''' The marker sits as the last space-separated token of a forced stamp.
        ''' </summary>
        Private Const 즉시표 As String = "즉시"

        ''' <summary>새 공유본 알림을 확인하는 항목.</summary>
        Private Shared ReadOnly 알림항목 As String() = {"haksa", "gonghyu", "sisu", "schoolhangsa", "hangsa"}

        ''' <summary>
        ''' A new ShareInfo has empty strings and False flags; GetShareInfo returns it untouched
        ''' when no stamp exists.
        ''' </summary>
        Public NotInheritable Class ShareInfo
            Public Stamp As String = ""     ' "yyyy-MM-dd HH:mm"
            Public Sharer As String = ""    ' 올린이 외부아이디
            Public Force As Boolean         ' 전체 즉시 적용으로 올렸나
            Public HasShare As Boolean
        End Class

        ''' <summary>지금 올리는 사람의 도장.</summary>
        Friend Shared Function NewStamp(force As Boolean) As String
            ' Makes tokens separated by single spaces: date, minute-precision time, the uploader
            ' id, and the 즉시 marker only when forced. GetShareInfo splits on these spaces.
            Return DateTime.Now.ToString("yyyy-MM-dd HH:mm") & " " & AppSettings.외부아이디() & If(force, " " & 즉시표, "")
        End Function

        Private Shared Function Sido() As String
            Return If(AppSettings.gCity, "").Trim()
        End Function

        Private Shared Function School() As String
            Return EduApiClient.FullSchool(AppSettings.gSchool)
        End Function

        ''' <summary>
        ''' Each key is mapped to a server item. "sisugrade" reuses the sisu item with the year plus
        ''' "-G" and the grade, so year Y and grade 3 give "Y-G3". "hangsa" passes the grade as its
        ''' own argument. Any other key, such as "bigyo", gives "", which means no share.
        ''' </summary>
        Private Shared Function RawStamp(key As String) As String
            Dim y = AppSettings.gYear
            Select Case key
                Case "haksa" : Return EduApiClient.GetShareStamp("education_schedule_h2", Sido(), School(), y)
                Case "schoolhangsa" : Return EduApiClient.GetShareStamp("edu_school_events_h2", Sido(), School(), y)
                Case "gonghyu" : Return EduApiClient.GetShareStamp("gong", Sido(), School(), y)
                Case "sisu" : Return EduApiClient.GetShareStamp("sisu", Sido(), School(), y)
                Case "sisugrade" : Return EduApiClient.GetShareStamp("sisu", Sido(), School(), y & "-G" & AppSettings.gHaknyun)
                Case "jeondam" : Return EduApiClient.GetShareStamp("jeondam", Sido(), School(), y)
                Case "hangsa" : Return EduApiClient.GetRawStamp("hangsa2", Sido(), School(), y, AppSettings.gHaknyun)
            End Select
            Return ""
        End Function

        ''' <summary>서버 공유본 정보. 공유본이 없거나 확인하지 못하면 HasShare = False.</summary>
        Public Shared Function GetShareInfo(key As String) As ShareInfo
            Dim info As New ShareInfo()
            Dim raw = If(RawStamp(key), "").Trim()
            If raw = "" Then Return info
            ' Empty entries are removed, so double spaces do not shift the token positions.
            Dim p = raw.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
            info.HasShare = True
            ' With fewer than two tokens, the whole raw text becomes the stamp.
            info.Stamp = If(p.Length >= 2, p(0) & " " & p(1), raw)
            info.Sharer = If(p.Length >= 3, p(2), "")
            ' Needs four or more tokens. For example, "D T 3-2 즉시" gives Stamp "D T", Sharer
            ' "3-2", Force True, while "D T 즉시" is not forced.
            info.Force = p.Length >= 4 AndAlso p(p.Length - 1) = 즉시표
            Return info
        End Function

        Private Shared Function 받은키(key As String) As String
            ' Grade-specific items get the current grade added, so each grade keeps its own
            ' received stamp. For example, grade 3 gives "공유받음_hangsa_3".
            Return "공유받음_" & key & If(key = "hangsa" OrElse key = "sisugrade", "_" & AppSettings.gHaknyun, "")
        End Function

        ''' <summary>이 PC 가 key 공유본을 stamp 판으로 받았다(또는 스스로 올렸다)고 적어 둔다.</summary>
        Public Shared Sub SetReceivedStamp(key As String, stamp As String)
            ' Nothing is stored as "".
            EasyEduDb.SetSetting(받은키(key), If(stamp, ""))
        End Sub

        ''' <summary>아직 안 받은 공유본: 항목 → 즉시 적용 여부.</summary>
        Public Shared Function NewShares() As Dictionary(Of String, Boolean)
            Dim res As New Dictionary(Of String, Boolean)
            For Each k In 알림항목
                Dim info = GetShareInfo(k)
                ' Only the date-time part is compared, not the uploader. An item never received
                ' compares against "", so any existing share shows as new. Only the five 알림항목 keys
                ' are checked here.
                If info.HasShare AndAlso info.Stamp <> EasyEduDb.GetSetting(받은키(k), "") Then res(k) = info.Force
            Next
            Return res
        End Function

        Public Shared Function DisplayName(key As String) As String
            Select Case key
                Case "haksa" : Return "학사일정"
                Case "gonghyu" : Return "공휴일"
                Case "sisu" : Return "시수배당"
                Case "sisugrade" : Return "학년 시수배당"
                Case "schoolhangsa" : Return "학교행사"
                Case "hangsa" : Return "학년행사"
                Case "jeondam" : Return "전담 연간시간표"
                Case "bigyo" : Return "비교과"
            End Select
            ' Unknown keys are shown as the key itself.
            Return key
        End Function

        ''' <summary>받을 때 바뀌는 학년행사 범위.</summary>
        Public Shared Function HangsaScopeText() As String
            Return AppSettings.gHaknyun & "학년 학년행사 전체"
        End Function

        ''' <summary>올린이 아이디를 읽기 좋게: "3-2" → "3학년 2반", "전-이름" → "전담 이름".</summary>
        Public Shared Function SharerLabel(sharer As String) As String
            Dim s = If(sharer, "").Trim()
            Dim p = s.Split("-"c)
            Dim g, b As Integer
            ' "3-2" parses to "3학년 2반". "전-김" also splits into two parts, but "전" fails to parse,
            ' so it falls through to the prefix checks.
            If p.Length = 2 AndAlso Integer.TryParse(p(0), g) AndAlso Integer.TryParse(p(1), b) Then Return g & "학년 " & b & "반"
            ' Substring(2) drops the two prefix characters.
            If s.StartsWith("전-") Then Return "전담 " & s.Substring(2)
            If s.StartsWith("비-") Then Return "비교과 " & s.Substring(2)
            Return s
        End Function

        ''' <summary>로그인 신분의 학반아이디. 학교 등록 전이면 "".</summary>
        Public Shared Function MyOwnerId() As String
            ' A blank school returns "", and CanForce then refuses because it compares against
            ' this id.
            If If(AppSettings.gSchool, "").Trim() = "" Then Return ""
            Return AppSettings.외부아이디()
        End Function

        ''' <summary>공유 항목 담당자 (아이디, 이름). 확인 못 하면 Nothing.</summary>
        Public Shared Function GetOwner(ownerKey As String) As Tuple(Of String, String)
            Return EduApiClient.GetShareOwner(Sido(), School(), AppSettings.gYear, ownerKey, 0)
        End Function

        ''' <summary>내가 그 항목의 담당자인가(담당자가 없으면 아무도 못 한다).</summary>
        Public Shared Function CanForce(ownerKey As String) As Boolean
            Dim own = GetOwner(ownerKey)
            ' Refuses when the owner is unknown (Nothing) or has an empty id, so nobody can force
            ' an unassigned item.
            Return own IsNot Nothing AndAlso own.Item1 <> "" AndAlso own.Item1 = MyOwnerId()
        End Function

        ''' <summary>
        ''' 학교 공유본을 내 DB 에 받아 넣는다. 받은 건수(시수는 1), 공유본 없음 0, 실패 -1.
        ''' </summary>
        Public Shared Function ReceiveToLocal(key As String) As Integer
            ' The stamp is read before the data is loaded. If a newer share lands during the load,
            ' the older stamp is recorded and NewShares reports the item again.
            Dim stamp = GetShareInfo(key).Stamp
            Dim n As Integer = 0
            Select Case key
                Case "haksa" : n = 학사받기()
                Case "gonghyu" : n = 공휴일받기()
                Case "schoolhangsa" : n = 행사받기(EduApiClient.LoadHangsa(Sido(), School(), AppSettings.gYear), 학교행사칸, 0)
                Case "hangsa" : n = 행사받기(EduApiClient.LoadHangsa2(Sido(), School(), AppSettings.gHaknyun, AppSettings.gYear), 학년행사칸, AppSettings.gHaknyun)
                Case "sisu", "sisugrade"
                    ' The sisu receive uses a form created and disposed just for this call. ""
                    ' means school-wide, and "year-G grade" means one grade.
                    Using f As New Forms.SiganpyoAdjustForm()
                        n = f.ReceiveSisuFromWebSilent(If(key = "sisu", "", AppSettings.gYear & "-G" & AppSettings.gHaknyun))
                    End Using
            End Select
            ' The stamp is recorded only for a positive count. An empty share (0), a failure (-1)
            ' or an unhandled key (0) leaves the item still counted as new.
            If n > 0 Then SetReceivedStamp(key, stamp)
            Return n
        End Function

        ' 웹 행 x1.. 순서 = 로컬 칸 (빈 이름은 쓰지 않는 칸)
        Friend Shared ReadOnly 학년행사칸 As String() = {"순번", "날짜", "요일", "행사명", "시작시간", "종료시간", "적용과목", "영역", "학습주제", "관련영역1", "관련영역2", "관련영역3", "비고", "업무부서", "차시", "쪽수", "준비물", "평가계획", "학습활동"}
        ''' <summary>
        ''' Position i reads web field "x"&amp;(i+1). The blank names skip x6, x13, x14 and x23, so
        ''' 비고 comes from x26.
        ''' </summary>
        Friend Shared ReadOnly 학교행사칸 As String() = {"순번", "날짜", "요일", "행사명", "적용학년", "", "학년1", "학년2", "학년3", "학년4", "학년5", "학년6", "", "", "시작시간", "종료시간", "적용과목", "영역", "학습주제", "관련영역1", "관련영역2", "관련영역3", "", "상세", "업무부서", "비고"}

        Private Shared Function 행사받기(rows As List(Of Dictionary(Of String, String)), cols As String(), 학년 As Integer) As Integer
            ' Nothing from the load means failure (-1). An empty list returns 0 before anything is
            ' saved, so the existing local data stays.
            If rows Is Nothing Then Return -1
            If rows.Count = 0 Then Return 0
            Dim dt As New DataTable()
            For Each c In cols.Where(Function(x) x <> "") : dt.Columns.Add(c) : Next
            For Each r In rows
                Dim dr = dt.NewRow()
                For i = 0 To cols.Length - 1
                    Dim v As String = Nothing
                    ' Fields missing from a web row are left DBNull in that column.
                    If cols(i) <> "" AndAlso r.TryGetValue("x" & (i + 1), v) Then dr(cols(i)) = If(v, "")
                Next
                dt.Rows.Add(dr)
            Next
            ' Grade 0 selects the school-wide table; any other number saves that grade's events.
            If 학년 = 0 Then EasyEduDb.Save학교행사(dt) Else EasyEduDb.Save학년행사(학년, dt)
            EasyEduDb.RaiseHangsaChanged(학년)
            Return dt.Rows.Count
        End Function

        Private Shared Function 학사받기() As Integer
            Dim rows = EduApiClient.LoadHaksa(Sido(), School(), AppSettings.gYear)
            If rows Is Nothing Then Return -1
            If rows.Count = 0 Then Return 0
            Dim dt As New DataTable()
            For Each c In {"연도", "항목명", "날짜", "요일", "비고"} : dt.Columns.Add(c) : Next
            For Each r In rows
                ' Each server row must carry 항목명, 날짜 and 요일. The indexer throws on a missing key.
                dt.Rows.Add(AppSettings.gYear, r("항목명"), r("날짜"), r("요일"), "")
            Next
            Dim su = EduApiClient.LoadHaksaSusilsu(Sido(), School(), AppSettings.gYear)
            ' Class-day info is added as one extra row with its text in 비고, only when the server
            ' returned any.
            If Not String.IsNullOrEmpty(su) Then dt.Rows.Add(AppSettings.gYear, "수업일수정보", "", "", su)
            EasyEduDb.Save학사일정(0, dt)
            EasyEduDb.Raise학사공휴Changed()
            ' The count returned leaves out that extra row.
            Return rows.Count
        End Function

        Private Shared Function 공휴일받기() As Integer
            Dim rows = EduApiClient.LoadGong(Sido(), School(), AppSettings.gYear)
            If rows Is Nothing Then Return -1
            If rows.Count = 0 Then Return 0
            Dim dt As New DataTable()
            For Each c In {"날짜", "요일", "휴일명", "비고"} : dt.Columns.Add(c) : Next
            For Each r In rows
                ' As with 학사, each row must hold all four keys, or the indexer throws before
                ' anything is saved.
                dt.Rows.Add(r("날짜"), r("요일"), r("휴일명"), r("비고"))
            Next
            EasyEduDb.Save공휴일(0, dt)
            EasyEduDb.Raise학사공휴Changed()
            Return rows.Count
        End Function

    End Class
End Namespace

Imports System.IO
Imports System.Text.Json

Namespace Services

    ''' <summary>
    ''' 채팅 HTTP API — EduApiClient 와 같은 서버(레지스트리 EasyEdu\Main ServerUrl)의 /api/chat/*.
    ''' 모든 요청은 JSON POST, 내 시도·학교·아이디를 함께 보낸다(학교 방은 서버가 학교별로 나눈다).
    ''' 실패하면 Nothing/False/"" 를 돌려주고 LastError 에 사유를 남긴다.
    ''' 방 번호: school, work, work_부서, g0~g6, jeondam, suggest(학교 쪽 고정 방),
    ''' dm_아이디1__아이디2(교내 1:1), dmx_키해시(전국 1:1), grp_번호(교내 그룹), grpx_번호(전국 그룹), grade_학년(전국 학년방).
    ''' </summary>
    Public NotInheritable Class ChatWebApi
        ''' <summary>
        ''' The private constructor leaves only the Shared members usable, so every field below is
        ''' one process-wide copy.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>SignalR 허브 주소(기본). 비어 있으면 ChatTransportFactory 가 폴링을 고른다.
        ''' 레지스트리 LanleNix\Chat ServerUrl 이 있으면 그쪽이 우선.</summary>
        Public Shared ChatServerUrl As String = ""

        ''' <summary>
        ''' Each Ask call overwrites this. It is cleared when a reply comes back and copied from
        ''' EduApiClient.LastServerError when none does, so it describes only the latest request.
        ''' </summary>
        Public Shared LastError As String = ""

        ''' <summary>파일 올리기 진행(보낸 바이트, 전체 바이트). 호출부가 붙였다 뗀다.</summary>
        Public Shared UploadProgress As Action(Of Long, Long)

        ' 창을 열 때 가려던 방·1:1 상대·작업 맥락·만들 그룹(다른 화면이 넣고 채팅창이 한 번 꺼내 쓴다).
        Public Shared PendingRoom As String = ""
        Public Shared PendingDm As String = ""
        Public Shared PendingContext As String = ""
        ''' <summary>
        ''' TakePendingGroup copies and clears this list under SyncLock on the list itself.
        ''' </summary>
        Public Shared ReadOnly PendingGroups As New List(Of String)

        ''' <summary>
        ''' Written only by GetPinnedNotice and read by GetPinnedText. It therefore holds the text
        ''' of whichever room GetPinnedNotice last read with success.
        ''' </summary>
        Private Shared _pinnedText As String = ""
        ''' <summary>
        ''' Maps a room id to its cached rows in ascending Num order. Every access locks this
        ''' dictionary, and RoomRows hands out copies.
        ''' </summary>
        Private Shared ReadOnly _rows As New Dictionary(Of String, List(Of RoomRow))
        ''' <summary>
        ''' Starts True and is set True again whenever the cache is merged into or cleared
        ''' (Remember, ReloadIdentity, RankRoomsDirty).
        ''' </summary>
        Private Shared _rankDirty As Boolean = True

#Region "결과 모양"
        ''' <summary>
        ''' Success means only that Error is empty, so a Value of Nothing with Error "" still counts
        ''' as success. AsResult puts a message in Error whenever the list is Nothing.
        ''' </summary>
        Public Class ApiResult(Of T)
            Public Value As T
            Public [Error] As String = ""
            Public ReadOnly Property IsSuccess As Boolean
                Get
                    Return [Error] = ""
                End Get
            End Property
            Public ReadOnly Property IsFailed As Boolean
                Get
                    Return Not IsSuccess
                End Get
            End Property
        End Class

        Public Class DmRoom
            Public RoomId As String = ""
            Public OtherId As String = ""
            Public OtherSenderKey As String = ""
            Public LastTime As String = ""
            Public LastNum As Long
        End Class

        Public Class GroupRoom
            Public RoomId As String = ""
            Public Title As String = ""
            Public MemberCount As Integer
            Public LastTime As String = ""
        End Class

        Public Class UploadedFile
            Public FileId As Long
            Public FileName As String = ""
        End Class

        Public Class DownloadedFile
            Public FileName As String = ""
            Public LocalPath As String = ""
        End Class

        ''' <summary>
        ''' Exists separates an answered request with no rooms (True, empty Rooms) from a failed one
        ''' (False). Rooms maps a room id to its join anchor.
        ''' </summary>
        Public Class SavedRooms
            Public Exists As Boolean
            Public Rooms As New Dictionary(Of String, Long)
        End Class

        ''' <summary>
        ''' unread starts at -1, and GetSubActivity leaves it there when the request fails. On
        ''' success it becomes MaxNo − ReadNo, floored at 0.
        ''' </summary>
        Public Class SubActivity
            Public HasActivity As Boolean
            Public MaxNo As Long
            Public ReadNo As Long
            Public unread As Integer = -1
        End Class

        ''' <summary>방별로 받아 둔 글(상태 = 읽음/안읽음/내발신).</summary>
        Public Class RoomRow
            Public Msg As ChatMsg
            ''' <summary>
            ''' Remember sets only "내발신" (sender key is one of MySenderKeys) or "받음" (any other
            ''' key).
            ''' </summary>
            Public Status As String = ""
        End Class
#End Region

#Region "내 신원"
        Public Shared Function MySido() As String
            ' A Nothing setting becomes "" and the result is trimmed. The value is part 0 of the
            ' sender key and the sido field of every request body.
            Return If(AppSettings.gCity, "").Trim()
        End Function

        Public Shared Function MySchoolName() As String
            Return If(AppSettings.gSchool, "").Trim()
        End Function

        Public Shared Function MyLoginId() As String
            ' Part 3 of the sender key and the user field of every request. DmRoomId and
            ' DmOtherLoginId compare ids with it.
            Return AppSettings.외부아이디()
        End Function

        ''' <summary>발신 키 "시도|학교|구분|아이디". 같은 사람 판단은 0·1·3 칸.</summary>
        Public Shared Function MySenderKey() As String
            ' Example: sido 서울, school 한빛초, group 교사, id t01 give "서울|한빛초|교사|t01". A "|" inside
            ' any part would shift the positions that KeyPart reads.
            Return MySido() & "|" & MySchoolName() & "|" & AppSettings.외부그룹명() & "|" & MyLoginId()
        End Function

        ''' <summary>학반 표시를 셋째 칸에 넣은 발신 키(오류 보고·건의용).</summary>
        Public Shared Function MyClassSenderKey() As String
            Return MySido() & "|" & MySchoolName() & "|" & AppSettings.학년반표시() & "|" & MyLoginId()
        End Function

        Public Shared Function MySenderKeys() As String()
            ' Distinct collapses the two keys into one when 외부그룹명 and 학년반표시 give the same text.
            ' Remember treats a message from either key as mine.
            Return {MySenderKey(), MyClassSenderKey()}.Distinct().ToArray()
        End Function

        Public Shared Function MyFullDisplay() As String
            Return AppSettings.SinbunLabel()
        End Function

        Public Shared Function IsGyogam() As Boolean
            Return If(AppSettings.gTeacherType, "") = "교감"
        End Function

        ''' <summary>"together"(투게더에서 실행) 또는 "easyedu". 실행 인자로 정해진다.</summary>
        Public Shared Function CurrentSource() As String
            ' Scans every process argument, including the executable path, for an exact
            ' case-insensitive "together". Any other arguments, or none, give "easyedu".
            Return If(Environment.GetCommandLineArgs().Any(Function(a) a.Equals("together", StringComparison.OrdinalIgnoreCase)), "together", "easyedu")
        End Function

        ''' <summary>학교·학반이 바뀐 뒤: 방 캐시를 비운다(신원은 매번 AppSettings 에서 읽는다).</summary>
        Public Shared Sub ReloadIdentity()
            ' Cached rows were tagged 내발신/받음 against the old keys, so the whole cache is dropped
            ' rather than retagged.
            SyncLock _rows
                _rows.Clear()
            End SyncLock
            _rankDirty = True
        End Sub

        ''' <summary>그룹 키(방)의 로그인 아이디 — 1:1 방이면 상대, 아니면 "".</summary>
        Public Shared Function LoginId(groupKey As String) As String
            ' Gives "" for anything but a dm_ room, including dmx_ rooms.
            Return DmOtherLoginId(groupKey)
        End Function
#End Region

#Region "발신 키 해석"
        Private Shared Function KeyPart(key As String, i As Integer) As String
            ' Nothing acts as an empty key, a missing part gives "", and every part is trimmed.
            ' Example: KeyPart("a|b|c", 3) = "" and KeyPart(" a | b ", 1) = "b".
            Dim p = If(key, "").Split("|"c)
            Return If(p.Length > i, p(i).Trim(), "")
        End Function

        Public Shared Function IsAnonKey(key As String) As Boolean
            ' Case-sensitive prefix test. A Nothing key is not anonymous.
            Return If(key, "").StartsWith("anon|")
        End Function

        ''' <summary>내 익명 키(방마다 같음): "anon|" + 내 키의 해시.</summary>
        Private Shared Function MyAnonKey() As String
            ' The hash depends only on MySenderKey, so the same identity gets the same anon key in
            ' every room and across runs. This lets IsMyAnon and DeleteMyAnon recognise earlier
            ' anonymous posts. The key changes when any identity part changes.
            Return "anon|" & Hash(MySenderKey())
        End Function

        Public Shared Function IsMyAnon(key As String) As Boolean
            Return IsAnonKey(key) AndAlso key = MyAnonKey()
        End Function

        ''' <summary>교감·교장(관리자)만 남의 익명 글을 지운다.</summary>
        Public Shared Function IsAnonManager() As Boolean
            Dim t = If(AppSettings.gTeacherType, "")
            ' True for 교감, for 교장, or when AppSettings.IsHQ() is true. Every other teacher type,
            ' empty included, is not a manager.
            Return t = "교감" OrElse t = "교장" OrElse AppSettings.IsHQ()
        End Function

        ''' <summary>다른 학교 사람 표시: 학교 이름 가림 + 구분.</summary>
        Public Shared Function AnonymizeKey(key As String) As String
            If IsAnonKey(key) Then Return "익명"
            ' The school part is masked by 이름마스킹 and the id part is left out. Trim removes the
            ' joining space when the group part is empty.
            Dim sch = AppSettings.이름마스킹(KeyPart(key, 1))
            Return (sch & " " & KeyPart(key, 2)).Trim()
        End Function

        ''' <summary>같은 학교 안의 표시: 학반/아이디(넷째 칸), 구분이 있으면 앞에.</summary>
        Public Shared Function SchoolSenderLabel(key As String) As String
            If IsAnonKey(key) Then Return "익명"
            ' A key with fewer than four parts has no id, so it gives "" whatever its group is.
            Dim id = KeyPart(key, 3)
            If id = "" Then Return ""
            Dim grp = KeyPart(key, 2)
            ' The group is put in front only when it is non-empty and not already inside the id.
            ' Example: group 교사 with id 3-2 gives "교사 3-2", while id 교사01 stays "교사01".
            Return If(grp = "" OrElse id.Contains(grp), id, grp & " " & id)
        End Function

        Private Shared Function Hash(s As String) As String
            ' SHA-1 of the UTF-8 bytes (Nothing as ""). Only the first 8 of the 20 bytes are kept,
            ' written as 16 lowercase hex digits with BitConverter's dashes removed.
            Using sha = System.Security.Cryptography.SHA1.Create()
                Dim b = sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(If(s, "")))
                Return BitConverter.ToString(b, 0, 8).Replace("-", "").ToLowerInvariant()
            End Using
        End Function
#End Region

#Region "방 번호"
        Public Shared Function IsSchoolRoom(room As String) As Boolean
            ' Exact, case-sensitive match. Nothing is not the school room.
            Return room = "school"
        End Function

        Public Shared Function IsDmRoom(room As String) As Boolean
            ' Covers in-school dm_ and nationwide dmx_ rooms. The second test is needed because
            ' "dmx_" does not start with "dm_".
            Return If(room, "").StartsWith("dm_") OrElse IsCrossDm(room)
        End Function

        Public Shared Function IsCrossDm(room As String) As Boolean
            Return If(room, "").StartsWith("dmx_")
        End Function

        Public Shared Function IsGroupRoom(room As String) As Boolean
            ' "grpx_" does not start with "grp_", so this is False for nationwide groups.
            ' IsCrossGroup tests those.
            Return If(room, "").StartsWith("grp_")
        End Function

        Public Shared Function IsCrossGroup(room As String) As Boolean
            Return If(room, "").StartsWith("grpx_")
        End Function

        ''' <summary>학년방·업무방처럼 가입해서 쓰는 교내 하위 방.</summary>
        Public Shared Function IsSubGroup(room As String) As Boolean
            Dim r = If(room, "")
            ' A work_ prefix or one of the fixed ids, matched exactly, so "g7" or "G1" do not
            ' count.
            Return r.StartsWith("work_") OrElse {"g0", "g1", "g2", "g3", "g4", "g5", "g6", "jeondam"}.Contains(r)
        End Function

        ''' <summary>우리 학교 사람끼리만 보는 방(전국 방이 아님).</summary>
        Public Shared Function IsSchoolSide(room As String) As Boolean
            Dim r = If(room, "")
            ' Empty or Nothing, nationwide DMs, nationwide groups, grade_ rooms and the two hubs
            ' are excluded. Every other id counts as school side, including dm_, grp_ and unknown
            ' ids.
            If r = "" OrElse IsCrossDm(r) OrElse IsCrossGroup(r) OrElse r.StartsWith("grade_") Then Return False
            Return r <> "gradehub" AndAlso r <> "workhub"
        End Function

        ''' <summary>글이 없는 안내용 방(학년·업무 허브).</summary>
        Public Shared Function IsHiddenRoom(room As String) As Boolean
            Return room = "gradehub" OrElse room = "workhub"
        End Function

        Public Shared Function DmRoomId(otherLoginId As String) As String
            ' Ordinal comparison puts the smaller id first, so both people derive the same room.
            ' Example: me t02 and other t01 give "dm_t01__t02" from either side. Passing my own id
            ' gives "dm_t02__t02".
            Dim a = MyLoginId(), b = If(otherLoginId, "").Trim()
            Return If(String.CompareOrdinal(a, b) <= 0, "dm_" & a & "__" & b, "dm_" & b & "__" & a)
        End Function

        ''' <summary>전국 1:1 — 두 발신 키(정렬)의 해시.</summary>
        Public Shared Function DmRoomIdByKey(otherKey As String) As String
            ' Both full sender keys are put in ordinal order, joined with "#" and hashed. Both
            ' sides therefore get the same dmx_ id, and neither key appears in it.
            Dim a = MySenderKey(), b = If(otherKey, "").Trim()
            Return "dmx_" & Hash(If(String.CompareOrdinal(a, b) <= 0, a & "#" & b, b & "#" & a))
        End Function

        Public Shared Function IsSelfDm(room As String) As Boolean
            ' True only for the dm_ room whose two halves are both my id, which is what
            ' DmRoomId(MyLoginId()) builds.
            Return IsDmRoom(room) AndAlso Not IsCrossDm(room) AndAlso room = DmRoomId(MyLoginId())
        End Function

        Public Shared Function DmOtherLoginId(room As String) As String
            If Not If(room, "").StartsWith("dm_") Then Return ""
            ' Splits the text after "dm_" on "__". An id that itself contains "__" makes more than
            ' two parts and gives "". For a self DM both halves are my id, so my id is returned.
            Dim p = room.Substring(3).Split(New String() {"__"}, StringSplitOptions.None)
            If p.Length <> 2 Then Return ""
            Return If(p(0) = MyLoginId(), p(1), p(0))
        End Function

        Public Shared Function GradeSlugRoomId(slug As String) As String
            Return "grade_" & slug
        End Function
#End Region

#Region "HTTP"
        ''' <summary>요청 본문: 이름·값 짝 + 내 시도·학교·아이디·키.</summary>
        Private Shared Function Req(ParamArray kv() As Object) As Dictionary(Of String, Object)
            ' Identity fields go in first, so a caller pair with the same name overwrites them.
            ' DeleteMyGroupMessage does this with "user".
            Dim d As New Dictionary(Of String, Object) From {
                {"sido", MySido()}, {"school", MySchoolName()}, {"user", MyLoginId()}, {"key", MySenderKey()}}
            ' Pairs are read as name, value. With an odd count the loop stops at Length − 2, so a
            ' trailing name with no value is ignored.
            For i = 0 To kv.Length - 2 Step 2
                d(CStr(kv(i))) = kv(i + 1)
            Next
            Return d
        End Function

        Private Shared Function Ask(op As String, body As Object, Optional longTimeout As Boolean = False) As JsonElement?
            ' Every chat request goes through EduApiClient.ApiJson under /api/chat/. A reply can
            ' arrive and still report failure in its body, which callers check with
            ' EduApiClient.JOk.
            Dim r = EduApiClient.ApiJson("/api/chat/" & op, body, longTimeout)
            LastError = If(r.HasValue, "", EduApiClient.LastServerError)
            Return r
        End Function

        Private Shared Function Ok(op As String, body As Object) As Boolean
            Return EduApiClient.JOk(Ask(op, body))
        End Function

        Private Shared Function Items(r As JsonElement?) As List(Of JsonElement)
            ' Only an object reply with an array "items" is accepted. No reply, a non-object, or a
            ' missing or non-array items all give Nothing, which callers tell apart from an empty
            ' list.
            If Not r.HasValue Then Return Nothing
            Dim arr As JsonElement
            If r.Value.ValueKind = JsonValueKind.Object AndAlso r.Value.TryGetProperty("items", arr) AndAlso arr.ValueKind = JsonValueKind.Array Then
                Return arr.EnumerateArray().ToList()
            End If
            Return Nothing
        End Function

        Private Shared Function Msgs(r As JsonElement?) As List(Of ChatMsg)
            Dim lst = Items(r)
            If lst Is Nothing Then Return Nothing
            Return lst.Select(Function(e) EduApiClient.FromJson(Of ChatMsg)(e)).ToList()
        End Function

        Private Shared Function JLong(r As JsonElement?, name As String) As Long
            If Not r.HasValue Then Return 0
            ' Val reads the leading number of the text and gives 0 for empty or non-numeric text,
            ' so a missing field reads as 0.
            Return CLng(Val(EduApiClient.JStr(r.Value, name)))
        End Function

        ''' <summary>받은 글을 방별 캐시에 합친다(읽음 상태는 lastRead 없이 내 글/남의 글만 구분).</summary>
        Private Shared Function Remember(room As String, ms As List(Of ChatMsg)) As List(Of ChatMsg)
            ' A Nothing list (failed request) passes through without touching the cache.
            If ms Is Nothing Then Return Nothing
            SyncLock _rows
                Dim lst As List(Of RoomRow) = Nothing
                If Not _rows.TryGetValue(room, lst) Then lst = New List(Of RoomRow) : _rows(room) = lst
                Dim mine = MySenderKeys()
                For Each m In ms
                    ' An older copy with the same Num is removed first. A message fetched again
                    ' therefore replaces its cached row instead of being added twice.
                    lst.RemoveAll(Function(x) x.Msg.Num = m.Num)
                    lst.Add(New RoomRow With {.Msg = m, .Status = If(mine.Contains(m.SenderKey), "내발신", "받음")})
                Next
                ' Sorted after every merge because LoadBefore appends older messages after newer
                ' ones.
                lst.Sort(Function(a, b) a.Msg.Num.CompareTo(b.Msg.Num))
            End SyncLock
            _rankDirty = True
            ' Returns the list it was given, so callers get the server's batch while the cache
            ' keeps the merged history.
            Return ms
        End Function
#End Region

#Region "글 읽기"
        Public Shared Function LoadRecent(room As String, max As Integer) As List(Of ChatMsg)
            ' Each Load* call returns Nothing on failure. On success it returns the fetched batch,
            ' which has also been merged into the room cache.
            Return Remember(room, Msgs(Ask("recent", Req("room", room, "max", max))))
        End Function

        Public Shared Function LoadSince(room As String, sinceNum As Long) As List(Of ChatMsg)
            Return Remember(room, Msgs(Ask("since", Req("room", room, "since", sinceNum))))
        End Function

        Public Shared Function LoadBefore(room As String, beforeNum As Long, max As Integer) As List(Of ChatMsg)
            Return Remember(room, Msgs(Ask("before", Req("room", room, "before", beforeNum, "max", max))))
        End Function

        ''' <summary>첫 폴링의 바닥 번호: 이보다 큰 글만 받는다(서버가 보관하는 최근 구간의 시작).</summary>
        Public Shared Function PollFloor() As Integer
            ' A missing or non-numeric floor reads as 0. CInt throws OverflowException if the
            ' number is beyond Integer range.
            Return CInt(JLong(Ask("floor", Req()), "floor"))
        End Function

        Public Shared Function PollNewer(room As String, since As Integer) As ApiResult(Of List(Of ChatMsg))
            Return AsResult(LoadSince(room, since))
        End Function

        ''' <summary>방의 최근 한 구간(최대 200건) 전체.</summary>
        Public Shared Function GetRecentSessionRange(room As String) As ApiResult(Of List(Of ChatMsg))
            Return AsResult(LoadRecent(room, 200))
        End Function

        Private Shared Function AsResult(ms As List(Of ChatMsg)) As ApiResult(Of List(Of ChatMsg))
            ' Only a Nothing list is a failure, and an empty list is success. With no server
            ' message the error falls back to "응답 없음".
            Return New ApiResult(Of List(Of ChatMsg)) With {.Value = ms, .Error = If(ms Is Nothing, If(LastError = "", "응답 없음", LastError), "")}
        End Function

        Public Shared Function RoomRows(room As String) As List(Of RoomRow)
            SyncLock _rows
                Dim lst As List(Of RoomRow) = Nothing
                ' Returns a copy, so callers can iterate it while Remember changes the cached
                ' list. An uncached room gives an empty list, not Nothing.
                Return If(_rows.TryGetValue(room, lst), lst.ToList(), New List(Of RoomRow))
            End SyncLock
        End Function

        ''' <summary>지운 사람 기록용: 내 글이면 내 아이디, 아니면 글쓴이 키의 아이디.</summary>
        Public Shared Function RowIdentity(m As ChatMsg, status As String, room As String) As String
            ' room is not used. For other people's rows the id is part 3 of the sender key. An
            ' anon key has only two parts, so the display name Sender is used instead.
            If status = "내발신" Then Return MyLoginId()
            Dim id = KeyPart(m.SenderKey, 3)
            Return If(id = "", m.Sender, id)
        End Function

        Public Shared Sub InvalidateRoomCache(room As String)
            SyncLock _rows
                ' With the entry gone, the next Load* call starts the room's cache afresh.
                _rows.Remove(room)
            End SyncLock
        End Sub

        Public Shared Sub RankRoomsDirty()
            _rankDirty = True
        End Sub

        ''' <summary>방별 안읽은 글 수: 방 → 내가 읽은 마지막 번호.</summary>
        Public Shared Function GetUnreadCounts(reads As Dictionary(Of String, Long)) As Dictionary(Of String, Integer)
            ' reads is sent as room → last read Num. Non-numeric counts become 0, and a room
            ' listed twice in the reply makes ToDictionary throw ArgumentException.
            Dim lst = Items(Ask("unread", Req("reads", reads)))
            If lst Is Nothing Then Return Nothing
            Return lst.ToDictionary(Function(e) EduApiClient.JStr(e, "room"), Function(e) CInt(Val(EduApiClient.JStr(e, "count"))))
        End Function

        ''' <summary>내 1:1·그룹 목록 원문 {dms:[…], groups:[…], unread:{방:수}}.</summary>
        Public Shared Function ChatDmList() As JsonElement
            Dim r = Ask("rooms", Req())
            ' A failed request throws IOException carrying LastError instead of returning Nothing,
            ' as the other readers do.
            If Not r.HasValue Then Throw New IOException("채팅 목록을 받지 못했습니다: " & LastError)
            Return r.Value
        End Function
#End Region

#Region "보내기"
        ''' <summary>글 저장. num 에 서버 번호. senderKey 가 비면 내 키.</summary>
        Public Shared Function Send(room As String, content As String, replyTo As Long, replySender As String, replyText As String,
                                    ByRef num As Long, dept As String, senderKey As String) As Boolean
            ' An empty senderKey is replaced by MySenderKey(), so callers pass a key only to post
            ' under another identity such as the class key. The display name always comes from
            ' MyDisplayName.
            Dim r = Ask("send", Req("room", room, "content", If(content, ""), "replyTo", replyTo, "replySender", If(replySender, ""),
                                     "replyText", If(replyText, ""), "dept", If(dept, ""), "senderKey", If(String.IsNullOrEmpty(senderKey), MySenderKey(), senderKey),
                                     "sender", MyDisplayName()))
            ' num is written only on success, so on failure it keeps the caller's value. A success
            ' reply with no num sets it to 0.
            If Not EduApiClient.JOk(r) Then Return False
            num = JLong(r, "num")
            Return True
        End Function

        ''' <summary>부서 방에 그대로 올리기(태그 없는 시스템 글 등).</summary>
        Public Shared Function SendRaw(dept As String, room As String, content As String) As Boolean
            ' The literal 0 passed for the ByRef num means the assigned message number is
            ' discarded.
            Return Send(room, content, 0, "", "", 0, dept, "")
        End Function

        Public Shared Function SendAnon(room As String, content As String, Optional replyTo As Long = 0) As Boolean
            ' Posts under MyAnonKey with sender 익명 and no dept or reply preview fields. Req still
            ' adds the key and user fields to the body.
            Return Ok("send", Req("room", room, "content", If(content, ""), "replyTo", replyTo, "senderKey", MyAnonKey(), "sender", "익명"))
        End Function

        Private Shared Function MyDisplayName() As String
            ' The teacher name when one is set, otherwise the grade-class label.
            Dim t = If(AppSettings.gTeacher, "").Trim()
            Return If(t = "", AppSettings.학년반표시(), t)
        End Function

        ''' <summary>파일을 올리고 글로 남긴다. 성공 "", 실패 사유.</summary>
        Public Shared Function SendFile(room As String, filePath As String, ByRef num As Long, dept As String, senderKey As String) As String
            ' Takes two round trips: the bytes are uploaded first, then a message is posted with
            ' the returned FileId. If the post fails after a good upload, num is 0 and the error
            ' is LastError or "저장 실패".
            Dim up = UploadImage(room, filePath, dept)
            If up.IsFailed Then Return up.Error
            num = SendUploaded(room, up.Value.FileId, up.Value.FileName, dept, senderKey)
            Return If(num > 0, "", If(LastError = "", "저장 실패", LastError))
        End Function

        ''' <summary>이미 올린 파일(fileId)을 글로 남긴다. 글 번호, 실패 0.</summary>
        Public Shared Function SendUploaded(room As String, fileId As Long, fileName As String, dept As String, Optional senderKey As String = "") As Long
            ' content is empty, so the message carries only the file reference. The result is 0 on
            ' failure and also when a success reply has no num.
            Dim r = Ask("send", Req("room", room, "content", "", "fileId", fileId, "fileName", If(fileName, ""), "dept", If(dept, ""),
                                     "senderKey", If(String.IsNullOrEmpty(senderKey), MySenderKey(), senderKey), "sender", MyDisplayName()))
            Return If(EduApiClient.JOk(r), JLong(r, "num"), 0)
        End Function

        ''' <summary>파일 올리기(base64). 글은 남기지 않는다 — 돌려받은 FileId 로 따로 보낸다.</summary>
        Public Shared Function UploadImage(room As String, path As String, dept As String) As ApiResult(Of UploadedFile)
            Dim res As New ApiResult(Of UploadedFile)
            Try
                ' The whole file is read into memory and base64-encoded, so the body is about 4/3
                ' of the file size (3 MB becomes 4 MB). A missing or locked file throws into the
                ' Catch and becomes res.Error.
                Dim bytes = File.ReadAllBytes(path)
                ' Copied to a local so the same handler gets both reports even if UploadProgress
                ' is reassigned in between.
                Dim prog = UploadProgress
                ' Only two reports are made: 0 before the request and the full size after success.
                ' A failed upload never gets the final report.
                If prog IsNot Nothing Then prog(0, bytes.Length)
                Dim r = Ask("file/upload", Req("room", room, "dept", If(dept, ""), "fileName", IO.Path.GetFileName(path), "data", Convert.ToBase64String(bytes)), True)
                If Not EduApiClient.JOk(r) Then res.Error = If(LastError = "", "업로드 실패", LastError) : Return res
                If prog IsNot Nothing Then prog(bytes.Length, bytes.Length)
                ' FileName is the local file name, not a name returned by the server.
                res.Value = New UploadedFile With {.FileId = JLong(r, "fileId"), .FileName = IO.Path.GetFileName(path)}
            Catch ex As Exception
                res.Error = ex.Message
            End Try
            Return res
        End Function

        ''' <summary>(파일 이름, 내용). 실패 Nothing.</summary>
        Public Shared Function DownloadFile(fileId As Long) As Tuple(Of String, Byte())
            ' Uses the long timeout. Data that is not valid base64 makes Convert.FromBase64String
            ' throw to the caller.
            Dim r = Ask("file/get", Req("fileId", fileId), True)
            If Not EduApiClient.JOk(r) Then Return Nothing
            Return Tuple.Create(EduApiClient.JStr(r.Value, "fileName"), Convert.FromBase64String(EduApiClient.JStr(r.Value, "data")))
        End Function

        ''' <summary>받아서 dir 에 "번호_이름" 으로 저장(있으면 덮어쓴다).</summary>
        Public Shared Function DownloadFile(fileId As Long, dir As String) As ApiResult(Of DownloadedFile)
            Dim res As New ApiResult(Of DownloadedFile)
            Try
                Dim f = DownloadFile(fileId)
                If f Is Nothing Then res.Error = If(LastError = "", "받기 실패", LastError) : Return res
                ' GetFileName keeps only the last path segment of the server's name. Example:
                ' fileId 42 named "a.png" is saved as "42_a.png", and an empty name as "42_file".
                Dim nm = IO.Path.GetFileName(If(f.Item1, ""))
                Dim p = IO.Path.Combine(dir, fileId & "_" & If(nm = "", "file", nm))
                Directory.CreateDirectory(dir)
                ' WriteAllBytes replaces any existing file of the same name.
                File.WriteAllBytes(p, f.Item2)
                res.Value = New DownloadedFile With {.FileName = nm, .LocalPath = p}
            Catch ex As Exception
                res.Error = ex.Message
            End Try
            Return res
        End Function

        ''' <summary>받은 파일을 내 '다운로드' 폴더에 원래 이름으로 저장. Value = 저장 경로.</summary>
        Public Shared Function DownloadAndSave(fileId As Long) As ApiResult(Of String)
            Dim res As New ApiResult(Of String)
            ' The download runs before the Try, so an exception from DownloadFile, such as bad
            ' base64, leaves this method instead of becoming res.Error.
            Dim f = DownloadFile(fileId)
            If f Is Nothing Then res.Error = If(LastError = "", "받기 실패", LastError) : Return res
            Try
                ' The folder path is built as the user profile folder plus "Downloads".
                Dim dir = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "Downloads")
                Directory.CreateDirectory(dir)
                Dim nm = IO.Path.GetFileName(If(f.Item1, ""))
                ' An empty name becomes "file_" plus the id, e.g. "file_42".
                If nm = "" Then nm = "file_" & fileId
                Dim p = IO.Path.Combine(dir, nm)
                ' Existing files are kept: "a.png" becomes "a (1).png", then "a (2).png", and so
                ' on until a free name is found.
                Dim i = 1
                While File.Exists(p)
                    p = IO.Path.Combine(dir, IO.Path.GetFileNameWithoutExtension(nm) & " (" & i & ")" & IO.Path.GetExtension(nm))
                    i += 1
                End While
                File.WriteAllBytes(p, f.Item2)
                res.Value = p
            Catch ex As Exception
                res.Error = ex.Message
            End Try
            Return res
        End Function
#End Region

#Region "고치기·지우기"
        Public Shared Function EditMessage(num As Long, content As String, Optional senderKey As String = "") As Boolean
            ' An empty senderKey means my own key. Whether that key may edit num is for the server
            ' to decide.
            Return Ok("edit", Req("num", num, "content", If(content, ""), "senderKey", If(String.IsNullOrEmpty(senderKey), MySenderKey(), senderKey)))
        End Function

        Public Shared Function EditNotice(room As String, num As Long, content As String) As Boolean
            ' Unlike EditMessage it also sends the room and always uses my key.
            Return Ok("edit", Req("room", room, "num", num, "content", If(content, ""), "senderKey", MySenderKey()))
        End Function

        Public Shared Function DeleteMessage(num As Long, Optional senderKey As String = "") As Boolean
            Return Ok("delete", Req("num", num, "senderKey", If(String.IsNullOrEmpty(senderKey), MySenderKey(), senderKey)))
        End Function

        Public Shared Function DeleteMyAnon(num As Long) As Boolean
            ' Matches only posts made under the current MyAnonKey, so posts from before an
            ' identity change are not reached.
            Return Ok("delete", Req("num", num, "senderKey", MyAnonKey()))
        End Function

        Public Shared Function DeleteMyGroupMessage(num As Long, loginId As String) As Boolean
            ' The loginId pair overwrites the user field that Req fills with MyLoginId.
            Return Ok("delete", Req("num", num, "senderKey", MySenderKey(), "user", If(loginId, "")))
        End Function

        ''' <summary>관리자 삭제(익명 글 등) — 서버가 관리자 여부를 본다.</summary>
        Public Shared Function DeleteMessageAdmin(num As Long) As Boolean
            ' by is the Windows account name, not the chat login id. No senderKey pair is added.
            Return Ok("delete", Req("num", num, "admin", True, "by", Environment.UserName))
        End Function

        ''' <summary>내가 쓴 글·첨부 전부(내 키·내 익명 키).</summary>
        Public Shared Function DeleteAllMine() As Boolean
            Return Ok("delete/mine", Req("anonKey", MyAnonKey()))
        End Function

        Public Shared Function DeleteAnonByManager(num As Long) As Boolean
            ' The local role is checked first, so a non-manager never sends the request and gets
            ' False.
            Return IsAnonManager() AndAlso DeleteMessageAdmin(num)
        End Function
#End Region

#Region "공지 고정"
        Public Shared Function SetPin(room As String, num As Long, text As String, sender As String) As Boolean
            Return Ok("pin/set", Req("room", room, "num", num, "text", If(text, ""), "sender", If(sender, "")))
        End Function

        Public Shared Function ClearPin(room As String) As Boolean
            ' Pinning number 0 with empty text and sender is how a pin is cleared.
            Return SetPin(room, 0, "", "")
        End Function

        Public Shared Function SetPinnedNotice(room As String, num As Long, text As String, sender As String) As Boolean
            Return SetPin(room, num, text, sender)
        End Function

        ''' <summary>(번호, 글, 보낸 사람). 없으면 번호 0. 실패 Nothing.</summary>
        Public Shared Function GetPin(room As String) As Tuple(Of Long, String, String)
            Dim r = Ask("pin/get", Req("room", room))
            ' Failure gives Nothing, while a room with nothing pinned gives number 0.
            If Not r.HasValue Then Return Nothing
            Return Tuple.Create(JLong(r, "num"), EduApiClient.JStr(r.Value, "text"), EduApiClient.JStr(r.Value, "sender"))
        End Function

        ''' <summary>(번호, 보낸 사람). 글은 이어서 GetPinnedText 로.</summary>
        Public Shared Function GetPinnedNotice(room As String) As KeyValuePair(Of Long, String)
            Dim p = GetPin(room)
            ' On failure _pinnedText is left as it was, so GetPinnedText still returns the earlier
            ' text. The text matches this room only when the fetch succeeded.
            If p Is Nothing Then Return New KeyValuePair(Of Long, String)(0, "")
            _pinnedText = p.Item2
            Return New KeyValuePair(Of Long, String)(p.Item1, p.Item3)
        End Function

        Public Shared Function GetPinnedText() As String
            Return _pinnedText
        End Function

        ''' <summary>고정한 사람의 발신 키("" = 누구나).</summary>
        Public Shared Function GetPinOwner(room As String) As String
            ' Makes its own pin/get request, separate from GetPin. A failure reads as "", the same
            ' as a pin anyone may change.
            Dim r = Ask("pin/get", Req("room", room))
            Return If(r.HasValue, EduApiClient.JStr(r.Value, "ownerKey"), "")
        End Function
#End Region

#Region "반응·투표·읽음"
        Public Shared Function LoadReacts(nums As List(Of Long)) As List(Of ChatReact)
            Dim lst = Items(Ask("react/list", Req("nums", nums)))
            ' A failed request and an empty reply both give an empty list.
            If lst Is Nothing Then Return New List(Of ChatReact)
            Return lst.Select(Function(e) EduApiClient.FromJson(Of ChatReact)(e)).ToList()
        End Function

        Public Shared Function LoadReactions(nums As List(Of Long)) As Dictionary(Of Long, List(Of ChatReact))
            ' Messages with no reactions have no key in the result.
            Return LoadReacts(nums).GroupBy(Function(x) x.Num).ToDictionary(Function(g) g.Key, Function(g) g.ToList())
        End Function

        Public Shared Function ToggleReaction(num As Long, emoji As String) As Boolean
            Return Ok("react/toggle", Req("num", num, "emoji", If(emoji, "")))
        End Function

        Public Shared Function LoadVotes(nums As List(Of Long)) As Dictionary(Of Long, List(Of ChatVote))
            Dim lst = Items(Ask("vote/list", Req("nums", nums)))
            If lst Is Nothing Then Return New Dictionary(Of Long, List(Of ChatVote))
            ' A failure gives an empty dictionary, and each message's votes are grouped by Num.
            Return lst.Select(Function(e) EduApiClient.FromJson(Of ChatVote)(e)).GroupBy(Function(x) x.Num).ToDictionary(Function(g) g.Key, Function(g) g.ToList())
        End Function

        ''' <summary>투표(알림 확인은 opt 0). 같은 사람이 다시 누르면 바뀐다.</summary>
        Public Shared Function VotePoll(num As Long, opt As Integer) As Boolean
            Return Ok("vote", Req("num", num, "opt", opt))
        End Function

        ''' <summary>방 사람들이 읽은 마지막 번호(읽음 표시용).</summary>
        Public Shared Function LoadReadStates(room As String) As List(Of ChatRead)
            Dim lst = Items(Ask("read/list", Req("room", room)))
            ' Returns Nothing on failure, unlike LoadReacts and LoadVotes.
            If lst Is Nothing Then Return Nothing
            Return lst.Select(Function(e) EduApiClient.FromJson(Of ChatRead)(e)).ToList()
        End Function

        ''' <summary>내가 room 을 lastNum 까지 읽었다.</summary>
        Public Shared Function MarkRead(room As String, lastNum As Long) As Boolean
            Return Ok("read/set", Req("room", room, "lastNum", lastNum))
        End Function
#End Region

#Region "그룹·1:1·참여"
        Private Shared Function GroupsFrom(r As JsonElement?) As String
            ' The created or found room id, or "" when the request fails.
            Return If(r.HasValue, EduApiClient.JStr(r.Value, "room"), "")
        End Function

        ''' <summary>그룹 만들기 — 제목과 (아이디, 이름) 목록. 새 방 번호, 실패 "".</summary>
        Public Shared Function CreateGroup(title As String, members As List(Of Tuple(Of String, String))) As String
            ' Only the ids (Item1) are sent, and the names are dropped.
            Return GroupsFrom(Ask("group/create", Req("title", If(title, ""), "cross", False, "members", members.Select(Function(t) t.Item1).ToList())))
        End Function

        Public Shared Function CreateCrossGroup(title As String, members As List(Of Tuple(Of String, String))) As String
            Return GroupsFrom(Ask("group/create", Req("title", If(title, ""), "cross", True, "members", members.Select(Function(t) t.Item1).ToList())))
        End Function

        ''' <summary>나와 상대 한 명으로 그룹(제목 없음).</summary>
        Public Shared Function CreateGroup(myId As String, otherId As String) As String
            ' Both ids are sent as the member list, with an empty title.
            Return GroupsFrom(Ask("group/create", Req("title", "", "cross", False, "members", New List(Of String) From {myId, otherId})))
        End Function

        ''' <summary>만든 사람 + 쉼표로 이은 아이디들.</summary>
        Public Shared Function CreateGroup(ownerId As String, memberIds As String, cross As Boolean) As Boolean
            ' The owner goes first. memberIds is split on commas, trimmed and emptied of blanks,
            ' so "a, ,b," adds a and b. Duplicates are not removed here.
            Dim ids = New List(Of String) From {ownerId}
            ids.AddRange(If(memberIds, "").Split(","c).Select(Function(s) s.Trim()).Where(Function(s) s <> ""))
            Return GroupsFrom(Ask("group/create", Req("title", "", "cross", cross, "members", ids))) <> ""
        End Function

        ''' <summary>미뤄 둔 그룹 한 건("아이디,아이디,…").</summary>
        Public Shared Function CreateGroup(pending As String) As String
            ' Turns the Boolean overload into "ok" or "", so callers learn of success but not the
            ' new room id.
            Return If(CreateGroup(MyLoginId(), pending, False), "ok", "")
        End Function

        Public Shared Function AddGroupMembers(room As String, ids As List(Of String)) As Boolean
            Return Ok("group/add", Req("room", room, "members", ids))
        End Function

        ''' <summary>(아이디, 이름) 목록을 넣고 새로 들어간 수.</summary>
        Public Shared Function AddGroupMembers(room As String, members As List(Of Tuple(Of String, String))) As Integer
            ' The server's added count, or 0 when the request fails or the reply has no added
            ' field.
            Return CInt(JLong(Ask("group/add", Req("room", room, "members", members.Select(Function(t) t.Item1).ToList())), "added"))
        End Function

        Public Shared Function AddMembers(room As String, members As List(Of ChatMember)) As Boolean
            ' Both list overloads send only each member's Id to the Boolean AddGroupMembers.
            Return AddGroupMembers(room, members.Select(Function(m) m.Id).ToList())
        End Function

        Public Shared Function AddCrossMembers(room As String, members As List(Of ChatRoomHit)) As Boolean
            Return AddGroupMembers(room, members.Select(Function(m) m.Id).ToList())
        End Function

        Public Shared Function FindGroupBySameMembers(ids As List(Of String)) As String
            Return GroupsFrom(Ask("group/find", Req("members", ids)))
        End Function

        Public Shared Function RenameGroup(room As String, title As String) As Boolean
            Return Ok("group/rename", Req("room", room, "title", If(title, "")))
        End Function

        Public Shared Function GroupTitle(room As String) As String
            Dim r = Ask("group/info", Req("room", room))
            ' A failure reads as an empty title.
            Return If(r.HasValue, EduApiClient.JStr(r.Value, "title"), "")
        End Function

        ''' <summary>(아이디, 이름, 발신 키).</summary>
        Public Shared Function GroupMembers(room As String) As List(Of Tuple(Of String, String, String))
            Dim lst = Items(Ask("group/members", Req("room", room)))
            If lst Is Nothing Then Return New List(Of Tuple(Of String, String, String))
            Return lst.Select(Function(e) Tuple.Create(EduApiClient.JStr(e, "id"), EduApiClient.JStr(e, "name"), EduApiClient.JStr(e, "key"))).ToList()
        End Function

        ''' <summary>(아이디, 이름) — 우리 학교에서 채팅을 쓴 사람.</summary>
        Public Shared Function SchoolParticipants() As List(Of Tuple(Of String, String))
            Return Participants(False)
        End Function

        ''' <summary>(발신 키, 표시) — 전국 방에서 글을 쓴 사람.</summary>
        Public Shared Function CrossParticipants() As List(Of Tuple(Of String, String))
            Return Participants(True)
        End Function

        Private Shared Function Participants(cross As Boolean) As List(Of Tuple(Of String, String))
            Dim lst = Items(Ask("participants", Req("cross", cross)))
            If lst Is Nothing Then Return New List(Of Tuple(Of String, String))
            ' Nationwide entries keep the full sender key as id with a masked label. School
            ' entries use key part 3 as id. Entries with an empty id are dropped, such as
            ' anonymous keys on the school side.
            Return lst.Select(Function(e)
                                  Dim k = EduApiClient.JStr(e, "key")
                                  Return If(cross, Tuple.Create(k, AnonymizeKey(k)), Tuple.Create(KeyPart(k, 3), SchoolSenderLabel(k)))
                              End Function).Where(Function(t) t.Item1 <> "").ToList()
        End Function

        ''' <summary>구독 방 가입(anchor = 가입 때 마지막 번호).</summary>
        Public Shared Function JoinUser(userKey As String, room As String, anchor As Long) As Boolean
            Return Ok("sub/join", Req("userKey", userKey, "room", room, "anchor", anchor))
        End Function

        Public Shared Function LeaveUser(userKey As String, room As String) As Boolean
            Return Ok("sub/leave", Req("userKey", userKey, "room", room))
        End Function

        Public Shared Function GetSavedRooms(userKey As String) As SavedRooms
            Dim res As New SavedRooms
            Dim lst = Items(Ask("sub/list", Req("userKey", userKey)))
            ' Exists stays False only when the request fails. An empty server list still sets it
            ' True.
            If lst Is Nothing Then Return res
            res.Exists = True
            For Each e In lst
                ' A later entry for the same room overwrites an earlier one, and a non-numeric
                ' anchor reads as 0.
                res.Rooms(EduApiClient.JStr(e, "room")) = CLng(Val(EduApiClient.JStr(e, "anchor")))
            Next
            Return res
        End Function

        Public Shared Function GetSubActivity(room As String, userKey As String) As SubActivity
            Dim r = Ask("sub/activity", Req("room", room, "userKey", userKey))
            Dim res As New SubActivity
            If Not r.HasValue Then Return res
            res.MaxNo = JLong(r, "maxNo")
            res.ReadNo = JLong(r, "readNo")
            ' Example: MaxNo 120 and ReadNo 115 give 5. A ReadNo above MaxNo gives 0, not a
            ' negative count.
            res.unread = CInt(Math.Max(0, res.MaxNo - res.ReadNo))
            ' HasActivity is True only when the today field reads exactly "true".
            res.HasActivity = EduApiClient.JStr(r.Value, "today") = "true"
            Return res
        End Function
#End Region

#Region "창 열 때 넘겨받는 값"
        Public Shared Function TakePendingRoom() As String
            ' Take-once: the value is read and cleared, so a second call gets "". These string
            ' fields are not locked, unlike the group list.
            Dim v = PendingRoom : PendingRoom = "" : Return If(v, "")
        End Function

        Public Shared Function TakePendingDm() As String
            Dim v = PendingDm : PendingDm = "" : Return If(v, "")
        End Function

        Public Shared Function TakePendingContext() As String
            Dim v = PendingContext : PendingContext = "" : Return If(v, "")
        End Function

        Public Shared Function TakePendingGroup() As List(Of String)
            SyncLock PendingGroups
                ' The list is copied before it is cleared, so the returned list is unaffected by
                ' the clear and by later additions.
                Dim v = PendingGroups.ToList()
                PendingGroups.Clear()
                Return v
            End SyncLock
        End Function
#End Region

    End Class

End Namespace

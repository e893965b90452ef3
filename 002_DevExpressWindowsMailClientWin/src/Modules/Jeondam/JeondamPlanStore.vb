' Stores the specialist-teacher allocation plans 1 to 5, and the number of the plan actually in
' use, as text settings in EasyEduDb, keyed by school year, school and semester. Every key is
' built by SemesterKey or 정본키, which pass through 이관키 so that data under an older key without the
' school name moves to the school-qualified key the first time it is looked up. Save안 and Load안
' turn TeacherAlloc lists into tab-separated lines and back, using the Encode/Decode helpers for
' the hour, class and room maps. 비교문구 loads each stored plan and ranks them by
' JeondamHoursCalc.담임실수업편차.
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules.Jeondam
    ' ================================================================
    '  전담 배정 안 저장소
    '  • 안 1~5를 학년도·학교·학기별 키로 설정 DB에 저장/복원한다.
    '  • 정본안(실제로 운영하는 안)의 번호를 따로 저장한다.
    '  • 복수 안을 나란히 저장하여 담임 수업 편차로 비교한다.
    ' ================================================================

    Public Module JeondamPlanStore

        ''' <summary>
        ''' Cached values; empty means unresolved, so the getters fill them from AppSettings on
        ''' first read and keep them until the setter changes them.
        ''' </summary>
        Private _학기 As String = ""
        Private _연도 As String = ""

        ' ── 학기 ── (비어 있으면 현재 설정 학기)
        Public Property 학기 As String
            Get
                ' Anything other than exactly "2학기" resolves to "1학기", so the cached value is
                ' always one of the two.
                If _학기 = "" Then _학기 = If(AppSettings.gHakki = "2학기", "2학기", "1학기")
                Return _학기
            End Get
            Set(value As String)
                _학기 = If(value = "2학기", "2학기", "1학기")
            End Set
        End Property

        ' ── 연도(학년도) ── (비어 있으면 현재 설정 연도)
        Public Property 연도 As String
            Get
                ' If gYear is empty the cache stays empty and is re-read on every access, and 연도앞
                ' then adds no year prefix.
                If _연도 = "" Then _연도 = (If(AppSettings.gYear, "")).Trim()
                Return _연도
            End Get
            Set(value As String)
                _연도 = (If(value, "")).Trim()
            End Set
        End Property

        Private Function 연도앞(Optional yr As String = "") As String
            ' An explicit yr wins over the module year; e.g. yr "2025" gives "2025_", while an
            ' empty year gives "".
            Dim y As String = If((If(yr, "")).Trim() <> "", yr.Trim(), 연도)
            ' 2026년 자료는 연도 없는 옛 키를 그대로 쓴다.
            If y <> "" AndAlso y <> "2026" Then Return y & "_"
            Return ""
        End Function

        Private Function 학교앞() As String
            ' Spaces are removed so the same school typed with or without spaces maps to one key;
            ' no school gives an empty prefix and the new and old keys become identical.
            Dim s As String = (If(AppSettings.gSchool, "")).Trim().Replace(" ", "")
            If s = "" Then Return ""
            Return s & "_"
        End Function

        ' 이전 키의 자료를 새 키로 옮긴다. (새 키가 비어 있을 때만)
        Private Function 이관키(newKey As String, oldKey As String) As String
            ' Database errors are swallowed and newKey is still returned, so callers always get
            ' the school-qualified key.
            Try
                ' Equal keys (no school set) need no move.
                If newKey <> oldKey Then
                    Dim cur = EasyEduDb.GetSetting(newKey, "")
                    If cur = "" Then
                        Dim moved = EasyEduDb.GetSetting(oldKey, "")
                        If moved <> "" Then
                            EasyEduDb.SetSetting(newKey, moved)
                            ' Clearing the old key makes the move one-time: later lookups of the
                            ' same old key, from any school, find nothing to copy.
                            EasyEduDb.SetSetting(oldKey, "")
                        End If
                    End If
                End If
            Catch
            End Try
            Return newKey
        End Function

        Private Function SemesterKey(n As Integer, hk As String) As String
            ' Semester 1 has no suffix; e.g. year 2025, school "X초", plan 3, 2학기 gives new key
            ' "전담배정안2025_X초_3_2학기" and old key "전담배정안2025_3_2학기".
            Dim suf As String = If(hk = "2학기", "_2학기", "")
            Return 이관키("전담배정안" & 연도앞() & 학교앞() & n & suf,
                         "전담배정안" & 연도앞() & n & suf)
        End Function

        Private Function Key(n As Integer) As String
            ' Uses the module's current semester; 두학기다른가 and 학기자료없나 call SemesterKey directly to
            ' reach either semester.
            Return SemesterKey(n, 학기)
        End Function

        ' 정본안: 실제 전담으로 운영하는 안의 번호
        Private Function 정본키() As String
            ' Same prefix scheme as SemesterKey, but without a plan number, so there is one
            ' active-plan value per year, school and semester.
            Return 이관키("전담정본안" & 연도앞() & 학교앞() & 뒤(),
                         "전담정본안" & 연도앞() & 뒤())
        End Function

        Private Function 뒤() As String
            Return If(학기 = "2학기", "_2학기", "")
        End Function

        ' 2학기 안이 있고 1학기 안과 다른가
        Public Function 두학기다른가(ByVal n As Integer) As Boolean
            Try
                Dim k1 = EasyEduDb.GetSetting(SemesterKey(n, "1학기"), "")
                Dim k2 = EasyEduDb.GetSetting(SemesterKey(n, "2학기"), "")
                ' True only when semester 2 has data and its raw text differs from semester 1; an
                ' empty semester 2 counts as not different.
                Return (k2 <> "" AndAlso k2 <> k1)
            Catch
                Return False
            End Try
        End Function

        ' 해당 학기의 안 자료가 비어 있는가
        Public Function 학기자료없나(ByVal n As Integer, ByVal hk As String) As Boolean
            Try
                ' A read failure is reported as no data.
                Return EasyEduDb.GetSetting(SemesterKey(n, hk), "") = ""
            Catch
                Return True
            End Try
        End Function

        Public Sub Set정본안(n As Integer)
            Try
                ' n is stored without a range check; Get정본안 maps out-of-range values back to 1.
                EasyEduDb.SetSetting(정본키(), n.ToString())
            Catch
                Throw
            End Try
        End Sub

        Public Function Get정본안() As Integer
            Try
                Dim v As Integer = 1
                ' A missing key reads as "1"; text that is not a number, or a number outside 1..5
                ' such as "7", also yields 1.
                If Integer.TryParse(EasyEduDb.GetSetting(정본키(), "1"), v) _
                   AndAlso v >= 1 AndAlso v <= 5 Then Return v
            Catch
            End Try
            Return 1
        End Function

        ' ── 안 자료 저장/복원 ─────────────────────────────────
        '   한 줄에 한 교사.
        '   형식: 슬롯TAB이름TAB과목;…TAB학년;…TAB목표TAB과목:학년=시수,…|…TAB과목:학년>반=시수;…|…TAB분야=장소|…
        Public Sub Save안(n As Integer, teachers As IEnumerable(Of TeacherAlloc))
            Try
                ' Each teacher becomes one LF-terminated line; a null or empty list saves an empty
                ' string, which Has안 reports as no plan.
                Dim sb As New System.Text.StringBuilder()
                If teachers IsNot Nothing Then
                    For Each t In teachers
                        If t Is Nothing Then Continue For
                        sb.Append(t.Slot).Append(vbTab)
                        sb.Append(If(t.Name, "")).Append(vbTab)
                        sb.Append(String.Join(";", t.Subjects)).Append(vbTab)
                        sb.Append(String.Join(";", t.Grades)).Append(vbTab)
                        sb.Append(t.Target).Append(vbTab)
                        sb.Append(EncodeHours(t.HoursMap))
                        ' The hour, class and room columns are always written, even when empty, so
                        ' each saved line has eight tab-separated fields.
                        sb.Append(vbTab)
                        sb.Append(EncodeBan(t.BanMap))
                        sb.Append(vbTab)
                        sb.Append(EncodeRooms(t.RoomMap))
                        sb.Append(vbLf)
                    Next
                End If
                ' Saved under the current semester's key for plan n.
                EasyEduDb.SetSetting(Key(n), sb.ToString())
            Catch
                Throw
            End Try
        End Sub

        Public Function Load안(n As Integer) As List(Of TeacherAlloc)
            Dim result As New List(Of TeacherAlloc)
            Try
                Dim raw As String = EasyEduDb.GetSetting(Key(n), "")
                If String.IsNullOrEmpty(raw) Then Return result
                ' Empty entries are dropped, so the LF after the last teacher adds no record.
                Dim lines As String() = raw.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                For Each line In lines
                    Dim cols As String() = line.Split(ControlChars.Tab)
                    ' Fewer than five fields is skipped; the later length checks let lines without
                    ' hour, class or room columns still load, leaving those maps at TeacherAlloc's
                    ' defaults.
                    If cols.Length < 5 Then Continue For
                    Dim t As New TeacherAlloc()
                    t.Slot = cols(0)
                    t.Name = cols(1)
                    For Each s In cols(2).Split(";"c)
                        If s.Trim() <> "" Then t.Subjects.Add(s.Trim())
                    Next
                    For Each s In cols(3).Split(";"c)
                        Dim g As Integer = 0
                        ' Grades that are not numbers or fall outside 1..6 are dropped silently.
                        If Integer.TryParse(s.Trim(), g) AndAlso g >= 1 AndAlso g <= 6 Then t.Grades.Add(g)
                    Next
                    ' An unreadable target becomes 0 because TryParse writes 0 on failure.
                    Integer.TryParse(cols(4).Trim(), t.Target)
                    If cols.Length >= 6 Then t.HoursMap = DecodeHours(cols(5))
                    ' DecodeBan returns Nothing for an empty column, so BanMap can end up Nothing
                    ' rather than empty.
                    If cols.Length >= 7 Then t.BanMap = DecodeBan(cols(6))
                    If cols.Length >= 8 Then t.RoomMap = DecodeRooms(cols(7))
                    result.Add(t)
                Next
            Catch
            End Try
            ' After an error, the teachers parsed before it are still returned.
            Return result
        End Function

        ' 반별 시수 인코딩: "과목:학년>반=시수;반=시수,학년>…|과목:…"
        '   반별 자료가 없는 학년·과목은 건너뛴다.
        Private Function EncodeBan(m As Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, Integer)))) As String
            If m Is Nothing OrElse m.Count = 0 Then Return ""
            Dim subjParts As New List(Of String)
            For Each s1 In m
                If s1.Value Is Nothing OrElse s1.Value.Count = 0 Then Continue For
                Dim sbText As New List(Of String)
                For Each g1 In s1.Value
                    If g1.Value Is Nothing OrElse g1.Value.Count = 0 Then Continue For
                    Dim bans As New List(Of String)
                    For Each b1 In g1.Value
                        ' e.g. subject "음악", grade 3, classes {1:2, 2:1} encodes as
                        ' "음악:3>1=2;2=1".
                        bans.Add(b1.Key & "=" & b1.Value)
                    Next
                    sbText.Add(g1.Key & ">" & String.Join(";", bans))
                Next
                ' A subject whose grades all lack class data is left out entirely.
                If sbText.Count > 0 Then subjParts.Add(s1.Key & ":" & String.Join(",", sbText))
            Next
            Return String.Join("|", subjParts)
        End Function

        ' 장소 맵 인코딩: "분야=장소|분야=장소"
        Private Function EncodeRooms(m As Dictionary(Of String, String)) As String
            If m Is Nothing OrElse m.Count = 0 Then Return ""
            Dim parts As New List(Of String)
            For Each kv In m
                ' Blank rooms are dropped; values are trimmed but keys are written as they are.
                If (If(kv.Value, "")).Trim() <> "" Then parts.Add(kv.Key & "=" & kv.Value.Trim())
            Next
            Return String.Join("|", parts)
        End Function

        ' 장소 맵 디코딩 → Dictionary
        Private Function DecodeRooms(raw As String) As Dictionary(Of String, String)
            Dim r As New Dictionary(Of String, String)
            If String.IsNullOrWhiteSpace(raw) Then Return r
            Try
                For Each p In raw.Split("|"c)
                    Dim ei = p.IndexOf("="c)
                    ' Requiring ei > 0 drops parts with no "=" or an empty key; the value is
                    ' everything after the first "=", and a repeated key keeps the later value.
                    If ei > 0 Then r(p.Substring(0, ei)) = p.Substring(ei + 1)
                Next
            Catch
            End Try
            Return r
        End Function

        ' 반별 시수 디코딩. 자료가 없으면 Nothing.
        Private Function DecodeBan(raw As String) As Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, Integer)))
            ' Returns Nothing instead of an empty dictionary, unlike DecodeHours and DecodeRooms.
            If String.IsNullOrWhiteSpace(raw) Then Return Nothing
            Dim r As New Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, Integer)))
            Try
                For Each part In raw.Split("|"c)
                    Dim ei = part.IndexOf(":"c)
                    If ei <= 0 Then Continue For
                    Dim subj = part.Substring(0, ei)
                    Dim grs As New Dictionary(Of Integer, Dictionary(Of Integer, Integer))
                    ' e.g. "음악:3>1=2;2=1" gives subject 음악, grade 3, classes {1:2, 2:1}.
                    For Each g In part.Substring(ei + 1).Split(","c)
                        Dim gi = g.IndexOf(">"c)
                        If gi <= 0 Then Continue For
                        Dim gr As Integer = 0
                        If Not Integer.TryParse(g.Substring(0, gi), gr) Then Continue For
                        Dim bans As New Dictionary(Of Integer, Integer)
                        For Each bv In g.Substring(gi + 1).Split(";"c)
                            Dim pp = bv.Split("="c)
                            Dim bn As Integer = 0, hv As Integer = 0
                            ' Each pair must be exactly two integers; class numbers and hours are
                            ' not range-checked, so zero or negative hours are kept.
                            If pp.Length = 2 AndAlso Integer.TryParse(pp(0), bn) AndAlso Integer.TryParse(pp(1), hv) Then
                                bans(bn) = hv
                            End If
                        Next
                        If bans.Count > 0 Then grs(gr) = bans
                    Next
                    If grs.Count > 0 Then r(subj) = grs
                Next
            Catch
            End Try
            Return If(r.Count > 0, r, Nothing)
        End Function

        Private Function EncodeHours(hm As Dictionary(Of String, Dictionary(Of Integer, Integer))) As String
            If hm Is Nothing OrElse hm.Count = 0 Then Return ""
            Dim subjParts As New List(Of String)
            For Each s In hm
                ' A null grade map skips the subject; an empty one still writes "subj:".
                If s.Value Is Nothing Then Continue For
                Dim grs As New List(Of String)
                For Each g In s.Value
                    ' Only positive hours are written; a subject with none still appears as
                    ' "subj:", so Decode restores it with an empty grade map.
                    If g.Value > 0 Then grs.Add(g.Key & "=" & g.Value)
                Next
                subjParts.Add(s.Key & ":" & String.Join(",", grs))
            Next
            Return String.Join("|", subjParts)
        End Function

        Private Function DecodeHours(enc As String) As Dictionary(Of String, Dictionary(Of Integer, Integer))
            Dim hm As New Dictionary(Of String, Dictionary(Of Integer, Integer))
            If String.IsNullOrEmpty(enc) Then Return hm
            For Each sp In enc.Split("|"c)
                Dim ci = sp.IndexOf(":"c)
                If ci < 0 Then Continue For
                Dim subj = sp.Substring(0, ci)
                Dim rest = sp.Substring(ci + 1)
                Dim gm As New Dictionary(Of Integer, Integer)
                If rest.Trim() <> "" Then
                    For Each g In rest.Split(","c)
                        Dim e_ = g.IndexOf("="c)
                        If e_ < 0 Then Continue For
                        Dim gr As Integer = 0, h As Integer = 0
                        ' e.g. "미술:5=2,6=0" decodes to {5:2}; 6=0 fails h > 0, and grades outside
                        ' 1..6 are rejected too.
                        If Integer.TryParse(g.Substring(0, e_).Trim(), gr) AndAlso
                           Integer.TryParse(g.Substring(e_ + 1).Trim(), h) AndAlso
                           gr >= 1 AndAlso gr <= 6 AndAlso h > 0 Then
                            gm(gr) = h
                        End If
                    Next
                End If
                ' The subject is trimmed here although encoding writes it untrimmed; a repeated
                ' subject keeps the later grade map.
                If subj.Trim() <> "" Then hm(subj.Trim()) = gm
            Next
            Return hm
        End Function

        Public Function Has안(n As Integer) As Boolean
            Try
                ' An empty string or a read failure both count as no plan.
                Return Not String.IsNullOrEmpty(EasyEduDb.GetSetting(Key(n), ""))
            Catch
                Return False
            End Try
        End Function

        ' 복수 안을 나란히 비교한다. 담임 수업 편차 기준 (낮을수록 적정에 가깝다)
        Public Function 비교문구(classMap As Dictionary(Of Integer, Integer)) As String
            Dim parts As New List(Of String)
            ' Sized 0..5 so plan numbers index directly; slot 0 is unused.
            Dim dev(5) As Double
            Dim has(5) As Boolean
            Dim bestN As Integer = 0
            Dim bestV As Double = Double.MaxValue
            For i As Integer = 1 To 5
                If Not Has안(i) Then
                    ' -1 marks a missing plan; has(i) decides the output, not this value.
                    dev(i) = -1
                    Continue For
                End If
                has(i) = True
                dev(i) = JeondamHoursCalc.담임실수업편차(Load안(i), classMap)
                ' Strict less-than keeps the lower plan number on ties; with no stored plan bestN
                ' stays 0 and no entry gets a check mark.
                If dev(i) < bestV Then
                    bestV = dev(i)
                    bestN = i
                End If
            Next
            For i As Integer = 1 To 5
                If has(i) Then
                    ' e.g. plan 2 with deviation 1.26 as the best gives "안2 편차 1.3 ✓".
                    parts.Add($"안{i} 편차 {dev(i):0.0}{If(i = bestN, " ✓", "")}")
                Else
                    parts.Add($"안{i} -")
                End If
            Next
            Return String.Join("  ·  ", parts)
        End Function

    End Module
End Namespace

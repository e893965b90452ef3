' Converts the curriculum-2 rows of grades 1 and 2 between one combined "통" record and three
' per-subject records tagged 바, 슬 and 즐. It can also retag 심화보충 rows inside the combined record.
' SyncOnModeChange runs one direction for each grade and semester and passes a shared backedUp
' flag by reference, so the database backup is tried at most once, before the first save. Stored
' JSON is read into string arrays by a hand-written scanner (MatchBrace, CellsArray) and written
' back with fresh seq numbers. The sync reader drops blank rows, while the full reader keeps every
' row so that in-place edits keep row positions.
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime

Namespace Modules
    ''' <summary>
    ''' 1·2학년 교육과정2에서 "과목이 나뉜 과정"(바/슬/즐)과 "바른,슬기로운,즐거운생활이 통으로"인 상태를
    ''' 교과 열(6열) 값의 단순 일치로 서로 바꾼다.
    ''' <para>통 → 분리 : 통 줄을 태그(바/슬/즐)별로 나누어 각 과목으로 저장한다. '안내행'(필요시 입력)은 각 과목 맨 위에 붙인다.</para>
    ''' <para>분리 → 통 : 바/슬/즐 줄을 시간표 순서대로 1열로 합쳐 통으로 저장한다. '안내행'은 맨 위에 붙인다.</para>
    ''' </summary>
    Public Module BsjCurriculumSync
        ''' <summary>
        ''' Zero-based index 5, which is the sixth column that the summaries call 6열.
        ''' </summary>
        Private Const COL_교과 As Integer = 5

        ''' <summary>토글 시 교육과정2를 바꾸고, 바뀐 줄 수 요약을 돌려준다.</summary>
        Public Function SyncOnModeChange(toSplit As Boolean, 연도 As String) As String
            ' Holds one line for each grade and semester that actually changed, since empty
            ' messages are skipped.
            Dim log As New List(Of String)
            ' Shared by reference across all four grade/semester passes, so BackupDatabase is
            ' attempted at most once per toggle.
            Dim backedUp As Boolean = False
            For 학년 As Integer = 1 To 2
                For Each hk In {"1학기", "2학기"}
                    ' An exception in one pass is swallowed so the other passes still run, and
                    ' that pass adds no log line.
                    Try
                        Dim msg As String
                        If toSplit Then msg = 통을분리로(학년, hk, 연도, backedUp) Else msg = 분리를통으로(학년, hk, 연도, backedUp)
                        If msg <> "" Then log.Add(학년 & "학년 " & hk & ": " & msg)
                    Catch
                    End Try
                Next
            Next
            ' Returns an empty string when no pass changed anything.
            Return String.Join(Environment.NewLine, log)
        End Function

        ' ── 통 → 분리 ──
        Private Function 통을분리로(학년 As Integer, hk As String, 연도 As String, ByRef backedUp As Boolean) As String
            Dim json = EasyEduDb.Get교육과정2(학년, hk, "통", 연도)
            Dim rows = 행읽기(json)
            ' An empty or unreadable combined record means no split, no backup and no save.
            If rows.Count = 0 Then Return ""
            ' The first guidance row, if there is one, becomes the header that is copied to the
            ' top of each subject.
            Dim header = rows.FirstOrDefault(AddressOf 안내행)
            Dim carry As New Dictionary(Of String, List(Of String()))() From {{"바", New List(Of String())()}, {"슬", New List(Of String())()}, {"즐", New List(Of String())()}}
            For Each r In rows
                ' Event and guidance rows are left out, and rows whose subject column maps to no
                ' tag are dropped because ContainsKey fails for "".
                If 행사줄(r) OrElse 안내행(r) Then Continue For
                Dim t = 태그(r)
                If carry.ContainsKey(t) Then carry(t).Add(r)
            Next
            If header IsNot Nothing Then
                For Each k In carry.Keys.ToList()
                    ' Each subject gets its own copy of the header so the three lists never share
                    ' one array.
                    carry(k).Insert(0, CType(header.Clone(), String()))
                Next
            End If
            ' The count includes the copied headers. For example, a header with 2 바, 3 슬 and 2 즐
            ' rows gives 7 + 3 = 10, so the split goes ahead. The same rows without a header give
            ' 7, and nothing is saved.
            Dim n = carry.Values.Sum(Function(l) l.Count)
            If n < 10 Then Return ""

            확인백업(backedUp)
            Dim newSubj = New Dictionary(Of String, String)() From {{"바", "바른생활"}, {"슬", "슬기로운생활"}, {"즐", "즐거운생활"}}
            For Each kv In carry
                ' All three subjects are saved, even one whose list holds only the header or
                ' nothing.
                EasyEduDb.Save교육과정2(학년, hk, kv.Key, newSubj(kv.Key), 연도, 행쓰기(kv.Value))
            Next
            ' The reported counts include the header row.
            Return "통 → 바 " & carry("바").Count & "·슬 " & carry("슬").Count & "·즐 " & carry("즐").Count & "줄"
        End Function

        ' ── 분리 → 통 ──
        Private Function 분리를통으로(학년 As Integer, hk As String, 연도 As String, ByRef backedUp As Boolean) As String
            ' A queue per tag lets rows be taken one at a time in their stored order.
            Dim queues As New Dictionary(Of String, Queue(Of String()))()
            ' These short names are stamped into the subject column of rows that have no
            ' recognizable subject, so they keep their tag once merged.
            Dim tagSubj As New Dictionary(Of String, String)() From {{"바", "바생"}, {"슬", "슬생"}, {"즐", "즐생"}}
            Dim total As Integer = 0
            Dim header As String() = Nothing
            For Each tag In {"바", "슬", "즐"}
                Dim rows = 행읽기(EasyEduDb.Get교육과정2(학년, hk, tag, 연도))
                ' The header comes from the first record that has one, checked in 바, 슬, 즐 order.
                If header Is Nothing Then header = rows.FirstOrDefault(AddressOf 안내행)
                Dim grp = rows.Where(Function(r) Not (행사줄(r) OrElse 안내행(r))).ToList()
                For Each r In grp
                    If 태그(r) = "" AndAlso r.Length > COL_교과 Then r(COL_교과) = tagSubj(tag)
                Next
                queues(tag) = New Queue(Of String())(grp)
                total += grp.Count
            Next
            ' With no rows in any subject, nothing is merged, backed up or saved.
            If total = 0 Then Return ""

            Dim merged As New List(Of String())()
            ' The rows are interleaved by the timetable sequence, and entries whose queue is empty
            ' are skipped. For example, a sequence 바, 즐, 바 with queues 바[a1,a2], 슬[b1], 즐[c1]
            ' gives a1, c1, a2, and the leftover pass then adds b1.
            For Each subj In 시간표글자순서(학년, hk, 연도)
                If queues.ContainsKey(subj) AndAlso queues(subj).Count > 0 Then merged.Add(queues(subj).Dequeue())
            Next
            ' Rows the timetable did not place are appended in 바, 슬, 즐 order, so no row is lost
            ' when the timetable is short or empty.
            For Each tag In {"바", "슬", "즐"}
                Do While queues(tag).Count > 0
                    merged.Add(queues(tag).Dequeue())
                Loop
            Next
            If merged.Count = 0 Then Return ""
            If header IsNot Nothing Then merged.Insert(0, CType(header.Clone(), String()))

            확인백업(backedUp)
            ' The merged rows are saved as 통 with the subject name "통합"; this method does not
            ' touch the per-subject records.
            EasyEduDb.Save교육과정2(학년, hk, "통", "통합", 연도, 행쓰기(merged))
            ' The total counts subject rows only, not the header.
            Return "바·슬·즐 " & total & "줄 → 통"
        End Function

        ' ── 시간표 글자순서(과목 행 순서) ──
        Private Function 시간표글자순서(학년 As Integer, hk As String, 연도 As String) As List(Of String)
            ' Repeats are kept, because each occurrence stands for one slot that takes one row in
            ' the merge.
            Dim seen As New List(Of String)()
            ' Any failure leaves the list empty, and the merge then falls back to plain 바, 슬, 즐
            ' concatenation.
            Try
                Dim json = EasyEduDb.Get연간시간표2ForGrade(학년, "연간", 연도)
                Dim weeks = YearGridDbReader.ReadWeeksFromJson(json, 학년, 연도, hk)
                Dim entries = YearGridDbReader.FlattenEntries(weeks, New HashSet(Of String)() From {"바", "슬", "즐"}, False)
                For Each e In entries
                    ' Only entries with a non-empty value are kept.
                    If e.Value <> "" Then seen.Add(e.Value)
                Next
            Catch
            End Try
            Return seen
        End Function

        Private Function 행사줄(cells As String()) As Boolean
            ' Appending "" turns a Nothing cell into an empty string before Trim.
            Return cells IsNot Nothing AndAlso cells.Length > 22 AndAlso (cells(22) & "").Trim() = "행사"
        End Function

        Private Function 안내행(cells As String()) As Boolean
            If cells Is Nothing Then Return False
            ' A row counts as guidance when cell 22 or cell 24 contains "필요시 입력".
            For Each i In {22, 24}
                If cells.Length > i AndAlso (cells(i) & "").Contains("필요시 입력") Then Return True
            Next
            Return False
        End Function

        Private Function 태그(cells As String()) As String
            ' A null row or one too short to have a subject column gets no tag.
            If cells Is Nothing OrElse cells.Length <= COL_교과 Then Return ""
            Dim s = (cells(COL_교과) & "").Trim()
            ' Only short and full names are accepted here, whereas 교과키 also accepts the bare
            ' single letter.
            Select Case s
                Case "바생", "바른생활" : Return "바"
                Case "슬생", "슬기로운생활" : Return "슬"
                Case "즐생", "즐거운생활" : Return "즐"
                Case Else : Return ""
            End Select
        End Function

        Private Sub 확인백업(ByRef backedUp As Boolean)
            ' Later calls return at once. A failed backup is swallowed but still sets the flag, so
            ' it is not retried and the save goes ahead.
            If backedUp Then Return
            Try
                EasyEduDb.BackupDatabase()
            Catch
            End Try
            backedUp = True
        End Sub

        ' ── 행 입출력(중립 cells String()) ──
        Private Function 행읽기(json As String) As List(Of String())
            Dim out As New List(Of String())()
            ' Strings of 10 characters or fewer are treated as holding no rows.
            If json Is Nothing OrElse json.Length <= 10 Then Return out
            Try
                ' The key is matched literally, so a "rows" array written with other spacing would
                ' not be found and yields no rows.
                Dim key = """rows"":["
                Dim idx = json.IndexOf(key)
                If idx < 0 Then Return out
                Dim pos = idx + key.Length
                Do While pos < json.Length
                    ' Skips the separators between row objects.
                    Do While pos < json.Length AndAlso (json(pos) = " "c OrElse json(pos) = ","c OrElse json(pos) = vbCr OrElse json(pos) = vbLf OrElse json(pos) = vbTab)
                        pos += 1
                    Loop
                    ' Scanning stops at the closing bracket of the array or at anything that is
                    ' not an object.
                    If pos >= json.Length OrElse json(pos) <> "{"c Then Exit Do
                    Dim objEnd = MatchBrace(json, pos)
                    If objEnd < 0 Then Exit Do
                    Dim obj = json.Substring(pos, objEnd - pos + 1)
                    pos = objEnd + 1
                    Dim cells = CellsArray(obj)
                    If cells IsNot Nothing Then
                        Dim hasContent As Boolean = False
                        ' A row is kept only if one of cells 0–5 or 20–46 is non-blank. A row
                        ' whose only text is in cell 10, for example, is dropped.
                        For i2 As Integer = 0 To Math.Min(cells.Length - 1, 5)
                            If Not String.IsNullOrWhiteSpace(cells(i2)) Then hasContent = True : Exit For
                        Next
                        If Not hasContent Then
                            For i2 As Integer = 20 To Math.Min(cells.Length - 1, 46)
                                If Not String.IsNullOrWhiteSpace(cells(i2)) Then hasContent = True : Exit For
                            Next
                        End If
                        If hasContent Then out.Add(cells)
                    End If
                Loop
            Catch
            End Try
            Return out
        End Function

        Private Function 행쓰기(rows As List(Of String())) As String
            ' colCount is at least 81 and widens to the longest row.
            Dim cc = 81
            For Each r In rows
                If r.Length > cc Then cc = r.Length
            Next
            Dim sb = New StringBuilder()
            sb.Append("{""colCount"":").Append(cc)
            sb.Append(",""rowCount"":").Append(rows.Count)
            sb.Append(",""rows"":[")
            ' seq numbers every written object from 1. nSeq renumbers cell 20 of non-guidance rows
            ' in place. For example, header, r1, r2 gives seq 1, 2, 3 and sets cell 20 of r1 to
            ' "1" and of r2 to "2".
            Dim seq = 1, nSeq = 1
            For Each cellsArr In rows
                If cellsArr.Length > 20 AndAlso Not 안내행(cellsArr) Then cellsArr(20) = nSeq.ToString() : nSeq += 1
                If seq > 1 Then sb.Append(",")
                sb.Append("{""seq"":").Append(seq).Append(",""cells"":[")
                For c As Integer = 0 To cellsArr.Length - 1
                    If c > 0 Then sb.Append(",")
                    Dim sv = If(cellsArr(c), "")
                    ' Backslashes are escaped first so the escapes added afterwards are not
                    ' doubled.
                    sb.Append("""").Append(sv.Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace(vbTab, "\t")).Append("""")
                Next
                sb.Append("]}")
                seq += 1
            Next
            sb.Append("]}")
            Return sb.ToString()
        End Function

        ''' <summary>교육과정2 통 DB에서 구분(32열·25열)에 '심화보충'이 들어 있고 교과가 fromSubj와 같은 행을
        ''' 아래 줄부터 최대 need개까지 골라 toSubj로 바꾼다. 바꾼 뒤 저장하며, 고른 줄 수를 돌려준다.
        ''' 순번한도 (-1=꺼짐): 0 이상이면 교과 행 순번(첫 줄 제외, 위에서부터 셈)이 1~순번한도인 행만 고른다.
        ''' 꺼짐이면 20열에 '('가 있거나 19열에 '.'·'-'가 있는(미적용 제외) 행만 고른다.
        ''' 미리보기만=True면 바꾸지 않고 고른 줄 수만 돌려준다.
        ''' 바뀔줄에는 고른 줄마다 "21열값번 20열값"을 담는다.
        ''' </summary>
        Public Function 심화보충교과바꾸기(학년 As Integer, hk As String, 연도 As String, fromSubj As String, toSubj As String, need As Integer,
            Optional 미리보기만 As Boolean = False, Optional 바뀔줄 As List(Of String) = Nothing, Optional 순번한도 As Integer = -1) As Integer
            ' A non-positive need returns before any database read.
            If need <= 0 Then Return 0
            Dim json = EasyEduDb.Get교육과정2(학년, hk, "통", 연도)

            ' The full reader keeps blank rows so that row indices match the stored record when it
            ' is saved back.
            Dim rows = 전체행읽기(json)
            If rows.Count = 0 Then Return 0

            ' 첫 줄을 빼고, 교과(30열, 비면 6열)가 바·슬·즐인 행만 위에서부터 순번을 센다.
            Dim ordOf(rows.Count - 1) As Integer
            Dim ord As Integer = 0
            For i2 = 0 To rows.Count - 1
                ordOf(i2) = 0
                If i2 = 0 Then Continue For
                Dim rr = rows(i2)
                If rr Is Nothing OrElse rr.Length <= 29 Then Continue For
                Dim o29 = (rr(29) & "").Trim()
                If o29 = "" AndAlso rr.Length > COL_교과 Then o29 = (rr(COL_교과) & "").Trim()
                ' For example, row 0 skipped, row 1 바, row 2 other, row 3 즐 gives ordOf 0, 1, 0,
                ' 2. Rows with 29 cells or fewer also get 0.
                If 교과키(o29) <> "" Then
                    ord += 1
                    ordOf(i2) = ord
                End If
            Next

            Dim targets As New List(Of Integer)
            ' The scan runs from the bottom up, so the lowest matching rows are chosen first, and
            ' it stops once need rows are found.
            For r = rows.Count - 1 To 0 Step -1
                Dim rr = rows(r)
                If rr Is Nothing OrElse rr.Length <= 31 Then Continue For
                Dim o29 = (rr(29) & "").Trim()
                If o29 = "" AndAlso rr.Length > COL_교과 Then o29 = (rr(COL_교과) & "").Trim()
                ' Subjects are compared by key, so 바, 바생 and 바른생활 are equal, and a fromSubj with
                ' no key matches no row.
                If 교과키(o29) = "" OrElse 교과키(o29) <> 교과키(fromSubj) Then Continue For
                ' Cells 31 and 24 are joined with only letters and digits kept, so "심화 보충" becomes
                ' "심화보충" and still matches.
                Dim 구분 = New String((rr(31) & rr(24)).Where(AddressOf Char.IsLetterOrDigit).ToArray())
                If Not 구분.Contains("심화보충") Then Continue For
                Dim 서수 = If(rr.Length > 18, (rr(18) & "").Trim(), "")
                Dim rawOrd = If(rr.Length > 19, (rr(19) & "").Trim(), "")
                ' Cell 19 must contain "(", or cell 18 must contain "." or "-", and a value of
                ' "미적용" never counts.
                Dim 순위 As Boolean = (rawOrd <> "" AndAlso rawOrd <> "미적용" AndAlso rawOrd.Contains("(")) _
                                      OrElse (서수 <> "" AndAlso 서수 <> "미적용" AndAlso (서수.Contains(".") OrElse 서수.Contains("-")))
                ' With a limit set, 순위 is ignored, and row 0 and non-subject rows (ordOf 0) are
                ' never picked.
                If 순번한도 >= 0 Then
                    If ordOf(r) <= 0 OrElse ordOf(r) > 순번한도 Then Continue For
                Else
                    If Not 순위 Then Continue For
                End If
                targets.Add(r)
                If targets.Count >= need Then Exit For
            Next
            If targets.Count = 0 Then Return 0

            ' Each preview line pairs the trimmed cell 20 and cell 19 of a chosen row.
            If 바뀔줄 IsNot Nothing Then
                For Each t In targets
                    Dim rr = rows(t)
                    Dim 번호 = If(rr.Length <= 20, "", If(rr(20), ""))
                    Dim 내용 = If(rr.Length <= 19, "", If(rr(19), ""))
                    바뀔줄.Add(번호.Trim() & "번 " & 내용.Trim())
                Next
            End If

            ' A preview returns the count before any cell is changed or anything is saved.
            If 미리보기만 Then Return targets.Count

            For Each t In targets
                ' Every target has more than 31 cells, so both index 29 and the subject column
                ' receive toSubj.
                rows(t)(29) = toSubj
                If rows(t).Length > COL_교과 Then rows(t)(COL_교과) = toSubj
            Next
            ' 전체행쓰기 keeps cell 20 as it is, unlike 행쓰기.
            EasyEduDb.Save교육과정2(학년, hk, "통", "통합", 연도, 전체행쓰기(rows))
            Return targets.Count
        End Function

        ''' <summary>
        ''' Maps any short, full or single-letter subject name to its one-letter key, or to "" when
        ''' it is none of them.
        ''' </summary>
        Private Function 교과키(s As String) As String
            Dim x = (s & "").Trim()
            Select Case x
                Case "바", "바생", "바른생활" : Return "바"
                Case "슬", "슬생", "슬기로운생활" : Return "슬"
                Case "즐", "즐생", "즐거운생활" : Return "즐"
                Case Else : Return ""
            End Select
        End Function

        ''' <summary>
        ''' Uses the same scanner as 행읽기 but keeps every parsed row, blank ones included.
        ''' </summary>
        Private Function 전체행읽기(json As String) As List(Of String())
            Dim out As New List(Of String())()
            If json Is Nothing OrElse json.Length <= 10 Then Return out
            Try
                Dim key = """rows"":["
                Dim idx = json.IndexOf(key)
                If idx < 0 Then Return out
                Dim pos = idx + key.Length
                Do While pos < json.Length
                    Do While pos < json.Length AndAlso (json(pos) = " "c OrElse json(pos) = ","c OrElse json(pos) = vbCr OrElse json(pos) = vbLf OrElse json(pos) = vbTab)
                        pos += 1
                    Loop
                    If pos >= json.Length OrElse json(pos) <> "{"c Then Exit Do
                    Dim objEnd = MatchBrace(json, pos)
                    If objEnd < 0 Then Exit Do
                    Dim cells = CellsArray(json.Substring(pos, objEnd - pos + 1))
                    pos = objEnd + 1
                    If cells IsNot Nothing Then out.Add(cells)
                Loop
            Catch
            End Try
            Return out
        End Function

        ''' <summary>
        ''' Writes the same format as 행쓰기 but does not renumber cell 20.
        ''' </summary>
        Private Function 전체행쓰기(rows As List(Of String())) As String
            Dim cc = 81
            For Each r In rows
                If r.Length > cc Then cc = r.Length
            Next
            Dim sb = New StringBuilder()
            sb.Append("{""colCount"":").Append(cc)
            sb.Append(",""rowCount"":").Append(rows.Count)
            sb.Append(",""rows"":[")
            Dim seq = 1
            For Each arr In rows
                If seq > 1 Then sb.Append(",")
                sb.Append("{""seq"":").Append(seq).Append(",""cells"":[")
                For c As Integer = 0 To arr.Length - 1
                    If c > 0 Then sb.Append(",")
                    Dim sv = If(arr(c), "")
                    sb.Append("""").Append(sv.Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace(vbTab, "\t")).Append("""")
                Next
                sb.Append("]}")
                seq += 1
            Next
            sb.Append("]}")
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Returns the index of the brace that closes the one at start, counting depth only outside
        ''' strings, or -1 if it never closes. Inside a string a backslash skips the next character,
        ''' so an escaped quote does not end the string.
        ''' </summary>
        Private Function MatchBrace(ByVal s As String, ByVal start As Integer) As Integer
            Dim depth As Integer = 0, instr As Boolean = False
            For i As Integer = start To s.Length - 1
                Dim ch As Char = s(i)
                If instr Then
                    If ch = "\"c Then i += 1
                    If ch = """"c Then instr = False
                Else
                    If ch = """"c Then instr = True
                    If ch = "{"c Then depth += 1
                    If ch = "}"c Then depth -= 1 : If depth = 0 Then Return i
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Collects the string values of the "cells" array up to the first closing bracket outside
        ''' a string, and non-string tokens are ignored. It returns Nothing when the key is missing
        ''' and an empty array for an empty list.
        ''' </summary>
        Private Function CellsArray(ByVal rowJson As String) As String()
            Dim key = """cells"":["
            Dim k = rowJson.IndexOf(key)
            If k < 0 Then Return Nothing
            Dim res As New List(Of String)(), sb As New System.Text.StringBuilder(), instr As Boolean = False
            Dim i As Integer = k + key.Length
            Do While i < rowJson.Length
                Dim ch As Char = rowJson(i)
                If instr Then
                    ' \" \\ \r \n and \t are decoded, and any other escaped character is appended
                    ' as the character itself.
                    If ch = "\"c AndAlso i + 1 < rowJson.Length Then
                        Select Case rowJson(i + 1)
                            Case """"c : sb.Append(""""c)
                            Case "\"c : sb.Append("\"c)
                            Case "r"c : sb.Append(vbCr)
                            Case "n"c : sb.Append(vbLf)
                            Case "t"c : sb.Append(vbTab)
                            Case Else : sb.Append(rowJson(i + 1))
                        End Select
                        i += 2
                        Continue Do
                    End If
                    ' A closing quote ends one cell value and starts the next.
                    If ch = """"c Then res.Add(sb.ToString()) : sb.Clear() : instr = False Else sb.Append(ch)
                Else
                    If ch = """"c Then instr = True
                    If ch = "]"c Then Exit Do
                End If
                i += 1
            Loop
            Return res.ToArray()
        End Function

    End Module
End Namespace

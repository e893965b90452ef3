' Collects error reports, reduces each to a short signature, and sends each signature at most once
' per day to the server through ServerApiClient. Report captures the active form name and hands
' the work to a background task. ReportCore then parses the message, builds the signature and JSON
' payload, and checks and records the send date under a per-user registry key. Payloads that fail
' to send go into a JSON file capped at 20 entries. StartupFlushAndNotice resends that file and
' may offer an update once a day when the server marks a recent signature as fixed in a newer
' version.
Imports System.IO
Imports System.Text
Imports System.Text.Json
Imports System.Threading

Namespace Services

    ''' <summary>
    ''' 오류 자동 수집·전송.
    ''' 하루 중복 억제 → 서버 전송, 실패 시 로컬 보류 후 다음 기동에 재시도.
    ''' </summary>
    Public Module ErrorReportService

        Private Const REG_KEY As String = "Software\EasyEdu\ErrSent"  ' 신호별 마지막 전송일 (CurrentUser)
        ''' <summary>
        ''' The pending queue file sits beside the executable, so every user of the same install
        ''' shares it.
        ''' </summary>
        Private ReadOnly _pendingPath As String = Path.Combine(System.AppContext.BaseDirectory, "err_pending.json")

        ''' <summary>
        ''' While one report is in flight, any other report is dropped rather than queued.
        ''' </summary>
        Private _reporting As Integer = 0   ' 재진입 가드
        ''' <summary>
        ''' Serialises the read-modify-write of the pending file between AddPending and the final
        ''' rewrite in FlushPending.
        ''' </summary>
        Private ReadOnly _pendingLock As New Object()

        ''' <summary>화면에 결과를 보여주고 싶을 때 읽는 진단값(UI 없음).</summary>
        Public LastSig As String = ""
        ''' <summary>
        ''' ReportCore sets this to "suppressed", "sent" or "queued". LastSig is assigned before the
        ''' suppression check, so it is filled even for suppressed reports.
        ''' </summary>
        Public LastOutcome As String = ""

        ''' <summary>오류 1건 보고. 절대 예외를 던지지 않는다. 결과는 LastSig/LastOutcome 에 남는다.</summary>
        Public Sub Report(tag As String, message As String)
            Try
                If String.IsNullOrWhiteSpace(message) Then Return
                ' Atomically flips 0 to 1. A caller that finds 1 returns without reporting.
                If Interlocked.CompareExchange(_reporting, 1, 0) <> 0 Then Return   ' 이미 보고 중
                Dim frm As String = ""
                Try
                    ' Read on the calling thread, before the background task starts.
                    Dim af = System.Windows.Forms.Form.ActiveForm
                    If af IsNot Nothing Then frm = af.Name
                Catch
                End Try
                ' 무거워지려는 신호(네트워크 등)를 UI 스레드 밖으로.
                Task.Run(Sub()
                             Try
                                 ReportCore(tag, message, frm)
                             Catch
                             End Try
                             ' Runs whether ReportCore succeeded or threw, so the next report can
                             ' proceed.
                             Interlocked.Exchange(_reporting, 0)
                         End Sub)
            Catch
                Interlocked.Exchange(_reporting, 0)
            End Try
        End Sub

        ''' <summary>
        ''' Turns a raw message into type, summary, stack detail and call path. It hashes type, form
        ''' and path into a signature, applies the daily suppression, then sends the payload or
        ''' queues it.
        ''' </summary>
        Private Sub ReportCore(tag As String, message As String, formName As String)
            ' ── 요약/디테일/경로 만들기 ──
            Dim norm As String = message.Replace(vbCrLf, vbLf)
            Dim nl As Integer = norm.IndexOf(vbLf)
            ' For "System.IO.IOException: Disk full\n   at X", firstLine is
            ' "System.IO.IOException: Disk full" and detail is "at X". A one-line message leaves
            ' detail empty.
            Dim firstLine As String = (If(nl >= 0, norm.Substring(0, nl), norm)).Trim()
            Dim detail As String = (If(nl >= 0, norm.Substring(nl + 1), "")).Trim()
            Dim excType As String, summary As String
            Dim sep As Integer = firstLine.IndexOf(": ")
            ' The split happens only when text before ": " contains "Exception". A first line of
            ' "Oops: bad" falls to the Else branch with the generic type label.
            If sep > 0 AndAlso firstLine.Substring(0, sep).Contains("Exception") Then
                excType = firstLine.Substring(0, sep).Trim() : summary = firstLine.Substring(sep + 2).Trim()
            Else
                excType = If(firstLine.Contains("Exception"), firstLine, "오류") : summary = firstLine
            End If
            Dim dot As Integer = excType.LastIndexOf("."c)
            ' Keeps the short type name: "System.IO.IOException" becomes "IOException".
            If dot > 0 Then excType = excType.Substring(dot + 1)
            ' Collapses "C:\Users\someone" to "~" so the folder name under Users is not sent.
            detail = System.Text.RegularExpressions.Regex.Replace(detail, "[A-Za-z]:\\Users\\[^\\\r\n]+", "~")
            summary = System.Text.RegularExpressions.Regex.Replace(summary, "[A-Za-z]:\\Users\\[^\\\r\n]+", "~")

            ' 호출 경로 = 스택에서 이 프로그램의 첫 프레임들 (라인번호 제거)
            Dim pathText As String = ""
            ' Takes only the first stack line that mentions WindowsMailClient. It strips a leading
            ' "at" or its localized form, then the "(args) in file:line" tail starting at "(".
            For Each ln In detail.Split(vbLf)
                If ln.Contains("WindowsMailClient") Then
                    pathText = ln.Trim()
                    pathText = System.Text.RegularExpressions.Regex.Replace(pathText, "^(위치:|at)\s*", "")
                    Dim pi As Integer = pathText.IndexOf("("c)
                    If pi > 0 Then pathText = pathText.Substring(0, pi)
                    Exit For
                End If
            Next
            ' When no such frame exists, the first three detail lines joined by "|" stand in as
            ' the path.
            If pathText = "" Then
                Dim tk = detail.Split(vbLf)
                pathText = String.Join("|", tk.Take(3)).Trim()
            End If

            ' The message text is left out of the signature, so the same type, form and frame
            ' share one signature even when the wording differs.
            Dim sig As String = Hash(excType & "|" & formName & "|" & pathText)
            LastSig = sig
            If AlreadySentToday(sig) Then LastOutcome = "suppressed" : Return
            ' The send is recorded before it is attempted, so a failed send still suppresses the
            ' same signature for the rest of the day.
            MarkSent(sig)

            ' Each text field is truncated with Cut, so an oversized stack is sent as its first
            ' 4000 characters.
            Dim payload As String = JsonSerializer.Serialize(New With {
                .sig = sig,
                .[type] = Cut(excType, 120),
                .msg = Cut(summary, 300),
                .form = Cut(formName, 80),
                .stack = Cut(detail, 4000),
                .ver = AppSettings.MyVer,
                .os = OsName(),
                .dpi = DpiNow(),
                .school = Cut(AppSettings.gSchool & If(AppSettings.gCity <> "", "(" & AppSettings.gCity & ")", ""), 100),
                .sido = Cut(AppSettings.gCity, 20)
            })
            If ServerApiClient.ReportError(payload) Then
                LastOutcome = "sent"
            Else
                LastOutcome = "queued"
                ' Only failed sends are queued. They are retried at the next startup, not by later
                ' Report calls.
                AddPending(payload)
            End If
        End Sub

        ''' <summary>기동 직후 호출. 보류분 재전송 + "고친 버전" 알림(조건 맞을 때 1회).</summary>
        Public Sub StartupFlushAndNotice()
            Try
                ' Both steps run off the UI thread. Each is wrapped separately, so a flush failure
                ' does not stop the notice.
                Task.Run(Sub()
                             Try : FlushPending() : Catch : End Try
                             Try : FixedNotice() : Catch : End Try
                         End Sub)
            Catch
            End Try
        End Sub

        Private Sub FlushPending()
            If Not File.Exists(_pendingPath) Then Return
            Dim list As List(Of String)
            Try
                list = JsonSerializer.Deserialize(Of List(Of String))(File.ReadAllText(_pendingPath, Encoding.UTF8))
            Catch
                ' A corrupt or unreadable queue file is deleted, and its entries are lost.
                Try : File.Delete(_pendingPath) : Catch : End Try : Return
            End Try
            If list Is Nothing OrElse list.Count = 0 Then
                Try : File.Delete(_pendingPath) : Catch : End Try : Return
            End If
            Dim remain As New List(Of String)
            For Each p In list
                ' Every entry is retried once in order. Those the server rejects are kept.
                If Not ServerApiClient.ReportError(p) Then remain.Add(p)
            Next
            Try
                SyncLock _pendingLock
                    ' Entries queued after the snapshot was read are kept.
                    If File.Exists(_pendingPath) Then
                        Dim cur = JsonSerializer.Deserialize(Of List(Of String))(File.ReadAllText(_pendingPath, Encoding.UTF8))
                        ' Entries are matched by exact string equality. Payloads AddPending
                        ' appended during the resend loop survive because they are absent from the
                        ' snapshot.
                        If cur IsNot Nothing Then remain.AddRange(cur.Where(Function(x) Not list.Contains(x)))
                    End If
                    If remain.Count = 0 Then
                        File.Delete(_pendingPath)
                    Else
                        File.WriteAllText(_pendingPath, JsonSerializer.Serialize(remain), Encoding.UTF8)
                    End If
                End SyncLock
            Catch
            End Try
        End Sub

        Private Sub FixedNotice()
            ' Up to 3 signatures whose last send date falls within the past 7 days.
            Dim sigs As List(Of String) = RecentSigs(7, 3)
            If sigs.Count = 0 Then Return
            Dim myVer As String = AppSettings.MyVer
            For Each sig In sigs
                Dim f = ServerApiClient.GetErrorFixedVer(sig)
                If f Is Nothing Then Continue For
                ' The server pair must carry the status marker and a non-empty version. That
                ' version must sort after the running version, compared ordinally as plain
                ' strings.
                If f.Item1 = "고침" AndAlso f.Item2 <> "" AndAlso String.Compare(myVer, f.Item2, StringComparison.Ordinal) < 0 Then
                    ' The daily limit is checked only once a qualifying signature is found, so
                    ' days with nothing fixed do not use up the notice.
                    If AlreadySentToday("fixednotice") Then Return  ' 1회/일
                    MarkSent("fixednotice")
                    Dim uiShow As Action = Sub()
                                               If DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("겪으시던 오류가 새 버전에서 고쳐졌어요. 지금 업데이트할까요?", "이지에듀 업데이트", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then UpdateService.LaunchUpdater()
                                           End Sub
                    Try
                        Dim forms = Application.OpenForms
                        ' The dialog is marshalled to the UI thread through the first open form.
                        ' With no usable form it runs directly on this background thread.
                        If forms.Count > 0 AndAlso forms(0).IsHandleCreated Then forms(0).BeginInvoke(uiShow) Else uiShow.Invoke()
                    Catch
                    End Try
                    Return
                End If
            Next
        End Sub

        Private Function Hash(s As String) As String
            Using sha = System.Security.Cryptography.SHA256.Create()
                ' SHA-256 over the UTF-8 text. Only the first 16 bytes are kept, giving a
                ' 32-character lowercase hex signature.
                Dim b = sha.ComputeHash(Encoding.UTF8.GetBytes(s))
                Dim sb As New StringBuilder()
                For i As Integer = 0 To 15 : sb.Append(b(i).ToString("x2")) : Next
                Return sb.ToString()
            End Using
        End Function

        Private Function Cut(s As String, max As Integer) As String
            If s Is Nothing Then Return ""
            ' A null input gives "". Cut("abcdef", 4) gives "abcd".
            Return If(s.Length > max, s.Substring(0, max), s)
        End Function

        Private Function OsName() As String
            Try : Return "Win " & Environment.OSVersion.Version.ToString() : Catch : Return "" : End Try
        End Function

        Private Function DpiNow() As Integer
            Try
                Using g = System.Drawing.Graphics.FromHwnd(IntPtr.Zero)
                    ' 168 DPI yields 175. A failure to read the screen yields 0.
                    Return CInt(g.DpiX / 96.0F * 100)   ' DPI % (96=100,120=125,144=150)
                End Using
            Catch : Return 0 : End Try
        End Function

        Private Function AlreadySentToday(sig As String) As Boolean
            Try
                Using rk = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(REG_KEY)
                    If rk Is Nothing Then Return False
                    ' The value stores the day in yyyyMMdd form. A missing key, missing value or
                    ' non-string value all count as not sent.
                    Return TryCast(rk.GetValue(sig), String) = Date.Now.ToString("yyyyMMdd")
                End Using
            Catch : Return False : End Try
        End Function

        Private Sub MarkSent(sig As String)
            Try
                Using rk = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(REG_KEY)
                    ' Also used for the "fixednotice" marker, so that marker shares the key and
                    ' the 30-day cleanup.
                    rk.SetValue(sig, Date.Now.ToString("yyyyMMdd"))
                    ' 오래된 항목 정리 (30일 이상)
                    Dim cutoff As String = Date.Now.AddDays(-30).ToString("yyyyMMdd")
                    For Each name In rk.GetValueNames()
                        Dim v = TryCast(rk.GetValue(name), String)
                        ' yyyyMMdd strings sort chronologically under ordinal comparison. Values
                        ' that are not 8-character strings are never deleted here.
                        If v IsNot Nothing AndAlso v.Length = 8 AndAlso String.Compare(v, cutoff, StringComparison.Ordinal) < 0 Then
                            rk.DeleteValue(name, False)
                        End If
                    Next
                End Using
            Catch
            End Try
        End Sub

        ' ===== 보류 재전송 큐 =====
        Private Sub AddPending(payload As String)
            Try
                SyncLock _pendingLock
                Dim list As New List(Of String)
                If File.Exists(_pendingPath) Then
                    Try : list = JsonSerializer.Deserialize(Of List(Of String))(File.ReadAllText(_pendingPath, Encoding.UTF8)) : If list Is Nothing Then list = New List(Of String)()
                    Catch : list = New List(Of String)() : End Try
                End If
                list.Add(payload)
                ' Appends the new payload, then drops the oldest entries until 20 remain. A 21st
                ' payload evicts the first one.
                While list.Count > 20 : list.RemoveAt(0) : End While   ' 최대 20건
                File.WriteAllText(_pendingPath, JsonSerializer.Serialize(list), Encoding.UTF8)
                End SyncLock
            Catch
            End Try
        End Sub

        ''' <summary>최근 days일 안에 본 신호 중 최대 max개. "고침된 오류" 조회용.</summary>
        Private Function RecentSigs(days As Integer, max As Integer) As List(Of String)
            Dim result As New List(Of String)()
            Try
                Using rk = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(REG_KEY)
                    If rk Is Nothing Then Return result
                    Dim cutoff As String = Date.Now.AddDays(-days).ToString("yyyyMMdd")
                    For Each name In rk.GetValueNames()
                        If name = "fixednotice" Then Continue For   ' 알림 항목 제외
                        Dim v = TryCast(rk.GetValue(name), String)
                        ' A cutoff of 7 days includes values dated exactly 7 days ago. Registry
                        ' enumeration order decides which signatures fill the max slots.
                        If v IsNot Nothing AndAlso v.Length = 8 AndAlso String.Compare(v, cutoff, StringComparison.Ordinal) >= 0 Then
                            result.Add(name)
                            If result.Count >= max Then Exit For
                        End If
                    Next
                End Using
            Catch
            End Try
            Return result
        End Function

    End Module

End Namespace

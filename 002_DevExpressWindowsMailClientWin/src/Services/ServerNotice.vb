Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Services

''' <summary>
''' 서버 연결이 안 될 때(로컬 DB로 대신 보여 줄 때) 알림을 "한 번만" 띄우려고 보관하는 곳.
''' 사용법 — 각 기능이 자기 로컬 DB로 대신 보여 줄 때, 첫 한 번만:
'''   뭐가 얼마나(건수) 라고 적을지는 각 기능이 정해서 넘긴다. 예)
'''     ServerNotice.WarnOnce("grading", "학생 " & n & "명의 성적 기록")   → 학생 12명의 성적 기록을 ...
'''     ServerNotice.WarnOnce("elb", "학생 " & n & "명의 생활기노트")
'''       ("해당 교사_id" 같은 친근하지 않은 말은 복잡해지니 건수만)
''' 조용해야 할 자리(화면 막대줄)면 WarnOnce 대신 ServerNotice.ShortText 사용. "이 세션(프로그램 켜진 동안)" 한 번만 — 로그인용은 Reset로 풀어서 다음 로그인 때 다시 한 번 띄울 수 있음.
''' </summary>
Public Module ServerNotice

    ''' <summary>
    ''' Keys stay recorded for the life of the process and are shared across threads, hence the
    ''' SyncLock.
    ''' </summary>
    Private ReadOnly _shown As New HashSet(Of String)

    ''' <summary>이 세션에서 아직 안 띄운 경고면 한 번 띄우고, 이미 띄웠으면 조용.</summary>
    Public Sub WarnOnce(ByVal key As String, ByVal what As String, Optional ByVal fallback As String = "")
        Try
            SyncLock _shown
                If _shown.Contains(key) Then Return
                ' The key is marked before showing, so concurrent callers with the same key show
                ' one message. If Show fails, the key stays marked until Reset.
                _shown.Add(key)
            End SyncLock
            Dim msg As String = "인터넷이 안 돼 " & what & "을(를) 받지 못했습니다."
            ' The second line is added only when fallback is non-empty.
            If fallback <> "" Then msg &= Environment.NewLine & "지금은 " & fallback & " 보여 줍니다."
            ' Shown outside the lock so a modal box does not block other threads checking their
            ' keys.
            EduMsg.Show(msg, "인터넷 연결 안 됨", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
        Catch
        End Try
    End Sub

    ''' <summary>화면 막대줄용 짧은 문장 — 같은 말.</summary>
    Public Function ShortText(ByVal what As String) As String
        Return "⚠ 인터넷 연결 안 됨 — " & what & "은(는) 이 PC 자료입니다."
    End Function

    ''' <summary>다시 한 번 알리고 싶을 때(로그인 같은 자리는 다음 때) 풀어 준다. key 비우면 전부.</summary>
    Public Sub Reset(Optional ByVal key As String = "")
        SyncLock _shown
            ' An empty key clears every entry.
            If key = "" Then _shown.Clear() Else _shown.Remove(key)
        End SyncLock
    End Sub

End Module

End Namespace

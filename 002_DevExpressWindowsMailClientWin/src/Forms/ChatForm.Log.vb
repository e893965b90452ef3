Imports System.IO
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
Partial Public Class ChatForm
    Inherits EduStdForm

    Partial Friend NotInheritable Class AutoAnswerDialog
        ''' <summary>건의함 창이 닫히면 채팅창의 참조를 지우고 채팅창을 원래 상태로.</summary>
        Friend Sub OnInboxFormClosed(sender As Object, e As FormClosedEventArgs)
            Owner._inboxForm = Nothing
            Owner._inboxReload = Nothing
            Owner.WindowState = SavedWindowState
        End Sub

        ''' <summary>모서리 손잡이: 크게 ↔ 복원.</summary>
        Friend Sub HandleResizeGrip()
            ToggleMaximize()
        End Sub
    End Class

    Private Function DtIso(d As Date) As String
        Return If(d = Date.MinValue, "", d.ToString("yyyy-MM-ddTHH:mm:ss"))
    End Function

    ''' <summary>기록용 방 종류: suggest, join(학년·업무 구독방), dm, group, cross(전국), school.</summary>
    Private Function RoomKind(room As String) As String
        If room = "suggest" Then Return "suggest"
        If IsSubscribableRoom(room) Then Return "join"
        If ChatWebApi.IsCrossDm(room) OrElse ChatWebApi.IsCrossGroup(room) Then Return "cross"
        If ChatWebApi.IsDmRoom(room) Then Return "dm"
        If ChatWebApi.IsGroupRoom(room) Then Return "group"
        Return "school"
    End Function

    ''' <summary>사이드바에 고정한 방이면 "Y".</summary>
    Private Function RoomPinKey(room As String) As String
        Return If(PinRank(room) > 0, "Y", "N")
    End Function

    ''' <summary>글 버전(수정되면 올라감), 없으면 글 번호.</summary>
    Private Function VerOf(m As ChatMsg) As String
        Return CStr(If(m.Ver > 0, m.Ver, m.Num))
    End Function

    ''' <summary>글 시각(모르면 지금).</summary>
    Private Function EstOf(m As ChatMsg, room As String) As Date
        Return If(m.Dt = Date.MinValue, DateTime.Now, m.Dt)
    End Function

    '' 채팅 활동 기록(실행 폴더의 chat.log, 한 줄 = 탭으로 나눈 칸). 계정별 순서를 지키려고 한 줄씩 차례로 쓴다.
    Private NotInheritable Class ChatLog
        Private Shared ReadOnly gate As New Object()

        ''' <summary>계정(acct) 기록 작업을 순서대로 실행(백그라운드, 실패는 무시).</summary>
        Public Shared Sub AcctQ(acct As String, work As Action)
            Task.Run(Sub()
                         SyncLock gate
                             Try : work() : Catch : End Try
                         End SyncLock
                     End Sub)
        End Sub

        ''' <summary>글 종류 표시: 파일/투표/알림/시스템/글.</summary>
        Public Shared Function KindTag(m As ChatMsg) As String
            If m.FileId > 0 Then Return "file"
            Dim c = If(m.Content, "")
            If c.StartsWith("[[POLL]]") Then Return "poll"
            If c.StartsWith("[[ALERT]]") Then Return "alert"
            If c.StartsWith("[[SYS]]") Then Return "sys"
            Return "text"
        End Function

        ''' <summary>칸 목록 → 한 줄(탭·줄바꿈은 공백으로).</summary>
        Public Shared Function BuildCh(fields As List(Of String)) As String
            Return String.Join(vbTab, fields.Select(Function(f) If(f, "").Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ")))
        End Function

        Public Shared Function KstStr(d As Date) As String
            Return d.ToString("yyyy-MM-dd HH:mm:ss")
        End Function

        ''' <summary>건의·AI 방 기록: 시각, 방, 종류, 보낸이, 글, 스레드 번호, 상태, 파일.</summary>
        Public Shared Sub SugBuild(iSa As String, iSd As String, iSu As String, iSs As String, iSe As String, iSc As Long, iSm As String, iSf As String, iLf As String)
            Write("SUG" & vbTab & BuildCh(New List(Of String) From {iSa, iSd, iSu, iSs, iSe, CStr(iSc), iSm, iSf, iLf}))
        End Sub

        ''' <summary>일반 방 기록: 글 줄 + 보냄/받음 수, 시각, 방 종류, 상태, 파일.</summary>
        Public Shared Sub BuildBaseFrom(card As String, d7s As String, d7t As String, d7d As String, d7u As String, d7m As String, d7f As String, d7l As String)
            Write("MSG" & vbTab & card & vbTab & BuildCh(New List(Of String) From {d7s, d7t, d7d, d7u, d7m, d7f, d7l}))
        End Sub

        Private Shared Sub Write(line As String)
            Try
                File.AppendAllText(Path.Combine(Application.StartupPath, "chat.log"), line & Environment.NewLine, Encoding.UTF8)
            Catch
            End Try
        End Sub
    End Class

End Class
End Namespace

Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
Partial Public Class ChatForm
    Inherits EduStdForm

    ' 반응·투표 묶음의 방별 마지막 모양 — 바뀌었을 때만 다른 창에 알린다(알림 → 새로고침 → 또 알림 반복 막기).
    Private ReadOnly chatDataSig As New Dictionary(Of String, String)

    ''' <summary>반응·투표를 새로 받았을 때 허브에 알리는 쪽 = 이 창(transport 를 가진 곳).</summary>
    Private ReadOnly Property SignalRManager As ChatForm
        Get
            Return Me
        End Get
    End Property

    ''' <summary>새 글이 들어왔을 때 내 글의 읽음 표시를 다시 받는 쪽 = 이 창.</summary>
    Private ReadOnly Property BubbleReceipt As ChatForm
        Get
            Return Me
        End Get
    End Property

    ''' <summary>room 의 반응(rs)·투표(vs)가 지난번과 다르면 다른 창들에 상태 바뀜을 알린다. Nothing 인 쪽은 그대로 둔다.</summary>
    Friend Sub SetChatData(room As String, rs As Dictionary(Of Long, List(Of ChatReact)), vs As Dictionary(Of Long, List(Of ChatVote)))
        Dim old As String = Nothing
        SyncLock chatDataSig
            chatDataSig.TryGetValue(room, old)
        End SyncLock
        Dim parts = If(old, "|").Split("|"c)
        Dim r = If(rs Is Nothing, parts(0), String.Join(",", rs.OrderBy(Function(k) k.Key).Select(Function(k) k.Key & ":" & String.Join("/", k.Value.Select(Function(x) x.SenderKey & x.Emoji)))))
        Dim v = If(vs Is Nothing, If(parts.Length > 1, parts(1), ""), String.Join(",", vs.OrderBy(Function(k) k.Key).Select(Function(k) k.Key & ":" & String.Join("/", k.Value.Select(Function(x) x.SenderKey & x.Opt)))))
        Dim sig = r & "|" & v
        SyncLock chatDataSig
            chatDataSig(room) = sig
        End SyncLock
        If old IsNot Nothing AndAlso old <> sig Then transport.NotifyState(room)
    End Sub

    ''' <summary>반응·투표를 받은 뒤 지금 방을 다시 그린다.</summary>
    Private Sub LoadTodayMessages(room As String)
        If room <> currentRoom Then Return
        RenderAll(IsNearBottom())
    End Sub

    ''' <summary>남의 새 글이 왔으면 읽음 표시(내 글을 몇 명이 읽었나)를 다시 받는다.</summary>
    Friend Sub ReceiptRequestOnInbound(items As List(Of ChatMsg))
        If Not items.Any(Function(m) Not IsMineKey(m.SenderKey)) Then Return
        Dim room = currentRoom
        Task.Run(Sub()
                     Dim rs = ChatWebApi.LoadReadStates(room)
                     If rs Is Nothing Then Return
                     Try
                         BeginInvoke(New UiCallback(Sub()
                                                        If room <> currentRoom Then Return
                                                        readStates = rs
                                                        UpdateReadLabels()
                                                    End Sub))
                     Catch
                     End Try
                 End Sub)
    End Sub

    '' 받은 사진 크게 보기.
    Private NotInheritable Class ImagePreview
        Public Shared Sub Show(owner As ChatForm, r As ChatWebApi.ApiResult(Of ChatWebApi.DownloadedFile))
            If r Is Nothing OrElse r.IsFailed OrElse r.Value Is Nothing Then
                owner.ShowNotice("사진을 받지 못했습니다. " & If(r?.Error, ""))
                Return
            End If
            Dim img As Image
            Try
                Using fs As New IO.FileStream(r.Value.LocalPath, IO.FileMode.Open, IO.FileAccess.Read)
                    img = Image.FromStream(fs)
                End Using
            Catch
                owner.ShowNotice("사진을 열지 못했습니다.")
                Return
            End Try
            Dim wa = Screen.FromControl(owner).WorkingArea
            Dim f As New Form With {.Text = r.Value.FileName, .StartPosition = FormStartPosition.CenterParent, .ShowInTaskbar = False,
                                    .ClientSize = New Size(Math.Min(img.Width, wa.Width * 8 \ 10), Math.Min(img.Height, wa.Height * 8 \ 10))}
            f.Controls.Add(New PictureBox With {.Dock = DockStyle.Fill, .Image = img, .SizeMode = PictureBoxSizeMode.Zoom})
            AddHandler f.FormClosed, Sub() img.Dispose()
            f.Show(owner)
        End Sub
    End Class

End Class
End Namespace

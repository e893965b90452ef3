Namespace Services
    ''' <summary>
    ''' 홈 공지(교육청·학교)와 공지 관리 — EduApiClient 의 notice 호출을 지금 학교·학년도로.
    ''' 공지 행 = 태그|제목|본문|날짜|긴급|작성자|첨부, 관리 행 = 번호|태그|제목|본문|날짜|긴급|첨부.
    ''' </summary>
    Public NotInheritable Class NoticeWebApi
        Private Sub New()
        End Sub

        ''' <summary>서버에 공지 저장소가 없으면 만들게 한다.</summary>
        Public Shared Sub EnsureTable()
            ' The reply is ignored. A Nothing year is sent as "".
            EduApiClient.ApiJson("/api/notice/ensure", New With {.year = If(AppSettings.gYear, "")})
        End Sub

        Public Shared Function LoadEduNotices() As List(Of String())
            Return EduApiClient.LoadEduNotices()
        End Function

        Public Shared Function LoadSchoolNotices() As List(Of String())
            ' The school is passed as stored, while the manage, save and delete paths pass it
            ' through FullSchool.
            Return EduApiClient.LoadSchoolNotices(AppSettings.gCity, AppSettings.gSchool, AppSettings.gYear)
        End Function

        Public Shared Function LoadForManage(scope As String, kind As String) As List(Of String())
            ' A Nothing reply becomes an empty list, so callers can loop without a null check.
            Return If(EduApiClient.LoadManage(scope, kind, AppSettings.gCity, EduApiClient.FullSchool(AppSettings.gSchool), AppSettings.gYear),
                      New List(Of String()))
        End Function

        ''' <summary>새 공지(id=0) 또는 고치기. 성공 "OK", 아니면 사유.</summary>
        Public Shared Function SaveNotice(id As Long, scope As String, tag As String, title As String, body As String,
                                          dateStr As String, urgent As Boolean, author As String, kind As String,
                                          files As String) As String
            Dim r = EduApiClient.SaveNotice(id, scope, kind, AppSettings.gCity, EduApiClient.FullSchool(AppSettings.gSchool),
                                            AppSettings.gYear, tag, title, body, dateStr, urgent, author, files)
            ' A non-Nothing reply, whether "OK" or a reason, is returned as is. Nothing becomes a
            ' message with the last server error added.
            Return If(r, "서버 응답 없음 " & EduApiClient.LastServerError)
        End Function

        Public Shared Function DeleteNotice(id As Long) As Boolean
            ' A missing answer counts as failure through GetValueOrDefault.
            Return EduApiClient.DeleteNotice(id).GetValueOrDefault()
        End Function

        Public Shared Function SwapOrder(id1 As Long, id2 As Long) As Boolean
            ' As with delete, Nothing maps to False.
            Return EduApiClient.SwapNoticeOrder(id1, id2).GetValueOrDefault()
        End Function

    End Class
End Namespace

' Defines two data holders nested in the form: a private document description and a public set of
' output options. Neither has any behavior beyond ToString.
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.XtraEditors

Namespace Forms
Partial Public Class OutputHubForm
    Inherits EduXtraForm

    ' ─────────────────────────────────────────
    ' 1단계 — 문서 종류 (교사 업무 기준)
    ' ─────────────────────────────────────────
#Region "문서 목록"

    ''' <summary>
    ''' By default grade, class and semester are required, while subject and teacher are not.
    ''' </summary>
    Private Class 문서
        Public Code, Name As String
        Public 과목필요, 교사필요 As Boolean
        Public 학년필요 As Boolean = True
        Public 반필요 As Boolean = True
        Public 학기필요 As Boolean = True
        Public 양식목록() As Tuple(Of String, String) ' (라벨, 동작키)
        Public 안내 As String
        Public 아이콘 As String = "📄"
        Public 한줄 As String = "" ' 한 줄 설명
        Public 묶음머리 As Boolean = False
        Public 과목고정 As String = "" ' 문서명에 고정할 과목명
        Public 옵션갈래 As String = "진도"
        ''' <summary>
        ''' Both of these fields start as Nothing rather than empty, so code that reads them must
        ''' check for Nothing first.
        ''' </summary>
        Public 갈래문서 As List(Of 문서) = Nothing
        Public 양식별옵션 As Dictionary(Of String, String) = Nothing
        ''' <summary>
        ''' Returning Name lets list and combo controls that display items through ToString show the
        ''' document's name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

#End Region

    ' ─────────────────────────────────────────
    ' 출력 옵션 묶음
    ' ─────────────────────────────────────────

#Region "출력옵션 묶음"

    ''' <summary>
    ''' On a new instance only 차시 and 병합 are on, and the paper is "A4".
    ''' </summary>
    Public Class 출력옵션
        Public 성취 As Boolean = False
        Public 평가 As Boolean = False
        Public 관련 As Boolean = False
        Public 비고 As Boolean = False
        Public 학습활동 As Boolean = False
        Public 쪽수 As Boolean = False
        Public 차시 As Boolean = True
        Public 병합 As Boolean = True
        Public 누계 As Boolean = False
        Public 빈줄감춤 As Boolean = False
        Public 용지 As String = "A4"
        ''' <summary>
        ''' This starts as Nothing rather than an empty list.
        ''' </summary>
        Public 열과목 As List(Of String) = Nothing
    End Class

#End Region

End Class
End Namespace

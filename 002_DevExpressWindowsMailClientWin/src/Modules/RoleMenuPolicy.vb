Option Strict On
Option Explicit On
Imports System

Namespace Modules
    ''' <summary>
    ''' 비교과 교사 역할 메뉴 정책 — 담임 전용 기능 차단 단일 소스.
    '''
    ''' 차단 목록을 여기 한 곳에 정적으로 두고, 메뉴 클릭이 이 Gate()를 거치게 한다.
    ''' 비교과 모드가 아니면 항상 원래 동작을 그대로 수행한다.
    '''
    ''' 차단 분류:
    '''  - 시간표/수업 진행(담임 고유) → AppSettings.Is비교과() 기준
    '''  - 교육과정/시맨틱 등 교무 관리 화면 → 비교과 교사가 직접 손대지 않음
    ''' </summary>
    Public Module RoleMenuPolicy

        ''' <summary>
        ''' Matching is exact after line breaks are removed and the text is trimmed, so every
        ''' spelling a menu caption may use, with or without spaces, must be listed separately.
        ''' </summary>
        Private ReadOnly 시간표류() As String = New String() _
            {"기본시간표", "연간시간표", "교육과정편집", "교육과정 편집",
             "관련영역편집", "관련영역 편집",
             "진도/시수", "진도 / 시수", "주간학습", "주간학습안내", "오늘수업",
             "시간배당", "검인정"}

        Private ReadOnly 관리류() As String = New String() _
            {"학반/전담/비교과", "전체학반설정", "특별실 등록",
             "전담/비교과 시간배당", "전담/비교과 운영계획",
             "전담교사 등록", "전담 주당배당", "특별실 배정",
             "보결 계획", "특별실 / 전담", "자료관리", "자료 관리"}

        ''' <summary>해당 메뉴 텍스트가 비교과 모드에서 차단 대상이면
        ''' 사유 문구를 반환한다(차단 아님이면 빈 문자열).</summary>
        Public Function 차단사유(ByVal menuName As String) As String
            ' Any exception here returns an empty string, which leaves the menu unblocked.
            Try
                If Not AppSettings.Is비교과() Then Return ""
                ' Line breaks are removed rather than replaced with a space, so a caption wrapped
                ' over two lines still matches its single-line entry.
                Dim nm As String = (If(menuName, "")).Replace(vbLf, "").Replace(vbCr, "").Trim()
                If nm = "" Then Return ""
                For Each t As String In 시간표류
                    If nm = t Then Return "비교과 수업은 [비교과 수업현황]에서 입력하세요."
                Next
                For Each t As String In 관리류
                    If nm = t Then Return "교무 관리 화면입니다 — 교육과정 담당 선생님이 사용합니다."
                Next
            Catch
            End Try
            Return ""
        End Function

        ''' <summary>메뉴 클릭 핸들러를 감싼다. 차단 대상이면 사유 팝업만
        ''' 띄우고 원 핸들러를 실행하지 않는다. 대상이 아니면 act 그대로
        ''' (원 람다의 return 의미를 보존하기 위해 람다를 새로 만들지 않음).</summary>
        ''' <returns>차단 없으면 act 그대로, 차단 시 사유 팝업을 띄우는 새 핸들러.</returns>
        Public Function Gate(ByVal menuName As String, ByVal act As Action) As Action
            Dim blockMsg As String = 차단사유(menuName)
            ' An unblocked menu, or a Nothing handler, returns act unchanged, so callers see their
            ' original delegate.
            If blockMsg = "" OrElse act Is Nothing Then Return act
            ' The popup title turns line feeds into spaces, unlike the matching text, so a wrapped
            ' caption stays readable.
            Dim label As String = (If(menuName, "")).Replace(vbLf, " ").Trim()
            Return Sub()
                       DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(blockMsg, label, MessageBoxButtons.OK, MessageBoxIcon.Information)
                   End Sub
        End Function

    End Module
End Namespace

Namespace Modules.Tallall

    ''' <summary>
    ''' 과목별진도표 양식의 행 1개. 주차/기간/차시 + 선택 열 + 누계 + 태그 를 담는다.
    ''' 여러 과목(한 문서에 과목1..N) 을 운반하기 위해 태그 를 포함.
    ''' </summary>
    Public Class 진도행
        Public 주 As Integer
        Public 기간 As String = ""
        Public 날짜 As String = ""
        Public 요일 As String = ""
        Public 교시 As Integer
        Public 대주제 As String = ""
        Public 소주제 As String = ""
        Public 단원 As String = ""
        Public 학습주제 As String = ""
        Public 학습내용 As String = ""
        Public 차시 As String = ""
        Public 쪽수 As String = ""
        Public 영역 As String = ""
        Public 관련영역 As String = ""
        Public 관련1 As String = ""
        Public 관련2 As String = ""
        Public 관련3 As String = ""
        Public 평가계획 As String = ""
        Public 성취기준 As String = ""
        Public 비고 As String = ""
        Public 교과 As String = ""
        Public 누계 As Integer
        Public 태그 As String = ""
        Public 날짜값 As DateTime
    End Class

End Namespace

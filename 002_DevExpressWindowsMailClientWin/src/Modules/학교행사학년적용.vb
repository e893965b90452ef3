Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Modules
    ''' <summary>
    ''' 나이스/예남 등에서 "받은" 학교행사를 → 그 학년 학년행사(담임 행사)로 옮겨 주는 도우미.
    ''' (학교행사는 체크된 학년에 나타나지만, 학년행사DB와는 따로 놈 — 그래서 한 번에 옮겨 줌)
    ''' </summary>
    Public Module 학교행사학년적용

        ''' <summary>
        ''' [학년행사저장] 저장과 같은 모양(19칸)으로 받은 학교행사 만들기.
        ''' 학교행사 표의 "학년N" 칸이 체크된 행사만, 체크된 학년의 학년행사 칸에 채움.
        ''' 학교행사 칸 → 학년행사 칸:
        '''  순번=순번 날짜=날짜 요일=요일 행사명=공식행사명
        '''  시작시간=시작시간 종료시간=종료시간 적용과목=담당자 영역=분류 (저학년은 통합교과로 바꿈) 학습주제=비고
        ''' </summary>
        Public Function 학년행사표만들기(학년 As Integer) As DataTable
            Dim dt As New DataTable()
            Dim cols() As String = {"순번", "날짜", "요일", "행사명", "시작시간", "종료시간",
                                    "적용과목", "영역", "학습주제",
                                    "관련영역1", "관련영역2", "관련영역3", "비고", "업무부서",
                                    "차시", "쪽수", "준비물", "평가계획", "학습활동"}
            For Each c As String In cols
                dt.Columns.Add(c, GetType(String))
            Next

            Dim 학교 As DataTable = Nothing
            Try : 학교 = EasyEduDb.Get학교행사() : Catch : End Try
            If 학교 Is Nothing Then Return dt

            Dim 칸 As String = "학년" & 학년
            If Not 학교.Columns.Contains(칸) Then Return dt   ' (옛 DB엔 학년칸 없음 → 빈 표)

            Dim 순번 As Integer = 1
            For Each r As DataRow In 학교.Rows
                Dim 행사명 As String = 값(r, "공식행사명")
                If 행사명 = "" Then Continue For                          ' 이름 없는 줄은 패스
                If Not 체크됨(r(칸)) Then Continue For                    ' 학년행사 칸 체크 안 된 건 패스

                Dim 과목 As String = 값(r, "담당자")
                Dim 영역 As String = 값(r, "분류")
                저학년과목변환(과목, 영역, 학년)

                Dim w As DataRow = dt.NewRow()
                w("순번") = 순번.ToString()
                w("날짜") = 값(r, "날짜")
                w("요일") = 값(r, "요일")
                w("행사명") = 행사명
                w("시작시간") = 값(r, "시작시간")
                w("종료시간") = 값(r, "종료시간")
                w("적용과목") = 과목
                w("영역") = 영역
                w("학습주제") = 값(r, "비고")
                w("관련영역1") = 값(r, "") : w("관련영역2") = 값(r, "") : w("관련영역3") = 값(r, "")
                w("비고") = 값(r, "")
                w("업무부서") = 값(r, "업무부서")
                w("차시") = "" : w("쪽수") = "" : w("준비물") = "" : w("평가계획") = "" : w("학습활동") = ""
                dt.Rows.Add(w)
                순번 += 1
            Next

            Return dt
        End Function


        ''' <summary>
        ''' 한 학년치 적용 — 물음/결과를 문자열로 돌려줌. (묻지않고=True면 confirm 없이 바로, 전부적용에서 사용)
        ''' </summary>
        Public Function 물어서적용(ByVal 학년 As Integer, Optional ByVal 묻지않고 As Boolean = False) As String
            If 학년 < 1 OrElse 학년 > 6 Then Return ""
            Dim 표 As DataTable = 학년행사표만들기(학년)
            If 표.Rows.Count = 0 Then Return 학년 & "학년: 학교행사에 " & 학년 & "학년 체크된 행사가 없어 넣지 않음"

            If Not 묻지않고 Then
                Dim 기존건수 As Integer = -1
                Try : 기존건수 = EasyEduDb.Get학년행사(학년).Rows.Count : Catch : End Try
                Dim 지울말 As String
                If 기존건수 > 0 Then
                    지울말 = "기존 " & 학년 & "학년 학년행사 " & 기존건수 & "건은 지워집니다."
                ElseIf 기존건수 = 0 Then
                    지울말 = "기존 " & 학년 & "학년 학년행사는 없습니다."
                Else
                    지울말 = "기존 " & 학년 & "학년 학년행사는 지워집니다."
                End If
                Dim q As String = "받은 학교행사를 " & 학년 & "학년 학년행사로 적용할까요? (" & 표.Rows.Count & "건)" & Environment.NewLine & 지울말
                If EduMsg.Show(q, 학년 & "학년 행사 적용", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return ""
            End If

            EasyEduDb.Save학년행사(학년, 표)
            Try : EasyEduDb.RaiseHangsaChanged(학년) : Catch : End Try   ' 학년행사 화면 새로고침
            Return 학년 & "학년 학년행사 " & 표.Rows.Count & "건 넣음"
        End Function


        ''' <summary>
        ''' 나이스 시간표/행사 동기화가 끝난 뒤 호출되는 '받은 후 자동 적용'.
        ''' 비전담: 담임 학년 하나 물어 적용. (전담: 1~6학년 전부 한 번에, 한 번만 물음)
        ''' </summary>
        Public Function 받은뒤적용() As String
            Try
                If AppSettings.Is전담() Then
                    Dim q As String = "(전담) 받은 학교행사를 1~6학년 학년행사에 적용할까요?" & Environment.NewLine & _
                                      "각 학년의 기존 학년행사는 지워집니다."
                    If EduMsg.Show(q, "전담 행사 적용", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return ""
                    Dim 결과들 As New List(Of String)
                    For i As Integer = 1 To 6
                        Dim r As String = 물어서적용(i, True)
                        If r <> "" Then 결과들.Add(r)
                    Next
                    Return String.Join(Environment.NewLine, 결과들)
                Else
                    Return 물어서적용(AppSettings.gHaknyun, False)
                End If
            Catch ex As Exception
                Return "학년행사 적용 오류: " & ex.Message
            End Try
        End Function


        ''' <summary>저학년(1·2학년) 통합교과 변환 (lite에서 이식).
        ''' 1·2학년의 사회/도덕/과학/실과/체육/음악/미술/영어(+창체-자율활동)를
        ''' 그대로 두면 교육과정에 없어서 "사회(바생)→통합(바생)"처럼 통합교과로 바꿈.</summary>
        Public Sub 저학년과목변환(ByRef 과목 As String, ByRef 영역 As String, ByVal 학년 As Integer)
            Dim s As String = If(과목, "").Trim()
            Dim b As String = If(영역, "").Trim()
            If s = "창의적체험활동" AndAlso b = "자율활동" Then 영역 = "자율자치활동" : Exit Sub
            Dim 저학년 As Boolean = (학년 = 1 OrElse 학년 = 2)
            Dim 중학년 As Boolean = (학년 = 3 OrElse 학년 = 4)
            Select Case s
                Case "도덕(바생)" : If 저학년 Then : 과목 = "통합" : 영역 = "바생" : Else : 과목 = "도덕" : End If
                Case "사회(바생)" : If 저학년 Then : 과목 = "통합" : 영역 = "바생" : Else : 과목 = "사회" : End If
                Case "과학(슬생)" : If 저학년 Then : 과목 = "통합" : 영역 = "슬생" : Else : 과목 = "과학" : End If
                Case "실과(슬생)" : If 저학년 Then : 과목 = "통합" : 영역 = "슬생" : ElseIf 중학년 Then : 과목 = "과학" : Else : 과목 = "실과" : End If
                Case "체육(즐생)" : If 저학년 Then : 과목 = "통합" : 영역 = "즐생" : Else : 과목 = "체육" : End If
                Case "음악(즐생)" : If 저학년 Then : 과목 = "통합" : 영역 = "즐생" : Else : 과목 = "음악" : End If
                Case "미술(즐생)" : If 저학년 Then : 과목 = "통합" : 영역 = "즐생" : Else : 과목 = "미술" : End If
                Case "영어(즐생)" : If 저학년 Then : 과목 = "통합" : 영역 = "즐생" : Else : 과목 = "영어" : End If
            End Select
        End Sub

        ' ── helper ──
        Private Function 값(ByVal r As DataRow, ByVal col As String) As String
            Try : If Not r.Table.Columns.Contains(col) Then Return ""
                If r(col) Is DBNull.Value OrElse r(col) Is Nothing Then Return ""
                Return r(col).ToString().Trim()
            Catch : Return "" : End Try
        End Function
        Private Function 체크됨(ByVal v As Object) As Boolean
            If v Is Nothing OrElse v Is DBNull.Value Then Return False
            If TypeOf v Is Boolean Then Return CBool(v)
            Dim s As String = v.ToString().Trim()
            Return s = "True" OrElse s = "1"
        End Function

    End Module
End Namespace

Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class JeondamTeacherPoolForm
    Inherits EduXtraForm

    ''' <summary>1학기 ↔ 2학기 (고친 것이 있으면 SwitchTo학기가 저장을 묻는다).</summary>
    Private Sub 학기토글()
        SwitchTo학기(If(JeondamPlanStore.학기 = "2학기", "1학기", "2학기"))
    End Sub

    ''' <summary>
    ''' 모든 줄의 특별실을 비우고 과목에 맞는 방을 새로 배당한다(방 수용을 넘지 않게 — 특별실자동제안).
    ''' 물어보기면 먼저 묻는다.
    ''' </summary>
    Private Sub 전시간배당(물어보기 As Boolean)
        If _보기만 Then Return
        If 물어보기 AndAlso EduMsg.Show(Me, "모든 선생님 줄의 특별실을 비우고 새로 배당할까요?", "전담/비교과 시간배당",
                                      MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
        Dim s = fpTeacher.ActiveSheet
        _방배정.Clear()
        For g As Integer = 1 To SLOT_COUNT
            Dim 첫 As Integer = 슬롯첫행(g)
            For 오 As Integer = 0 To Math.Max(0, _슬롯줄수(g) - 1)
                If 첫 + 오 < s.RowCount Then s.Cells(첫 + 오, COL_ROOM).Value = ""
            Next
        Next
        특별실자동제안()
    End Sub

    ''' <summary>[🤖 자동 배정] — 말로 조건을 주는 AI 배정 창을 연다.</summary>
    Private Sub MakeClassTeacherOpenAI()
        OnAI배정(Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>지금 열린 AI 배정 창들.</summary>
    Private Function AiPickWindows() As List(Of Form)
        Return Application.OpenForms.OfType(Of JeondamAIPickForm)().Cast(Of Form)().ToList()
    End Function

End Class
End Namespace

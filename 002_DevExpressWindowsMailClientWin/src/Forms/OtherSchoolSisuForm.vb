Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
''' <summary>
''' 다른 학교가 서버에 올린 시간배당을 골라 가져오는 창. 목록(ListSisu)에서 학교를 고르면
''' 그 학교 자료(LoadSisu)를 받아 지금 시수와 다른 칸 수를 보여 주고, [가져오기]로 돌려준다.
''' </summary>
Public Class OtherSchoolSisuForm
    Inherits OtherSchoolPickForm

    Private ReadOnly _연도 As String
    Private ReadOnly _지금 As String
    Private _받은 As Tuple(Of String, String, String)

    ''' <summary>고른 학교의 시수 (x1 홀수학년, x2 짝수학년, x3 비례라벨). 가져오지 않았으면 Nothing.</summary>
    Public Property ResultTuple As Tuple(Of String, String, String)
    ''' <summary>가져온 학교 이름 (예: "서울 한빛초").</summary>
    Public Property ResultLabel As String = ""

    ''' <param name="지금시수">지금 전학년 시트의 홀수학년 칸(SerializeFpA 꼴) — 다른 칸 수를 셀 때 쓴다.</param>
    ''' <param name="비교파일">지금 전학년 시트를 담은 .ss9 (창 제목에 적는다).</param>
    Public Sub New(연도 As String, 지금시수 As String, 비교파일 As String)
        MyBase.New(연도 & "학년도 다른 학교 시간배당" & If(String.IsNullOrEmpty(비교파일), "", "  ·  비교: " & IO.Path.GetFileName(비교파일)))
        _연도 = 연도 : _지금 = If(지금시수, "")
    End Sub

    Protected Overrides Sub 목록받기(sender As Object, e As EventArgs)
        _목록 = EduApiClient.ListSisu(_연도, "")
        If _목록 Is Nothing OrElse _목록.Count = 0 Then
            lblInfo.Text = "서버에서 다른 학교 자료를 받지 못했습니다."
            Return
        End If
        For Each r In _목록
            lstSchool.Items.Add(r(0) & " " & r(1) & If(r(2) = "", "", "  (" & r(2) & ")"))
        Next
        lblInfo.Text = _목록.Count & "곳 — 학교를 고르면 지금 시수와 견주어 봅니다."
    End Sub

    Protected Overrides Sub 학교고름(sender As Object, e As EventArgs)
        _받은 = Nothing : btnTake.Enabled = False
        Dim i = lstSchool.SelectedIndex
        If i < 0 OrElse _목록 Is Nothing OrElse i >= _목록.Count Then Return
        _받은 = EduApiClient.LoadSisu(_목록(i)(0), _목록(i)(1), _연도)
        If _받은 Is Nothing OrElse String.IsNullOrEmpty(_받은.Item1) Then
            lblInfo.Text = "이 학교 자료를 받지 못했습니다."
            _받은 = Nothing
            Return
        End If
        Dim 저쪽 = _받은.Item1.Split("^"c), 이쪽 = _지금.Split("^"c)
        Dim 다름 = 0
        For k = 1 To Math.Max(저쪽.Length, 이쪽.Length) - 1
            Dim a = If(k < 저쪽.Length, 저쪽(k).Trim(), ""), b = If(k < 이쪽.Length, 이쪽(k).Trim(), "")
            If a <> b Then 다름 += 1
        Next
        lblInfo.Text = "받았습니다 — 지금 시수와 다른 칸 " & 다름 & "곳" & If(_받은.Item3 <> "", " · 배분 " & _받은.Item3, "")
        btnTake.Enabled = True
    End Sub

    Protected Overrides Sub 가져오기(sender As Object, e As EventArgs)
        If _받은 Is Nothing Then Return
        ResultTuple = _받은
        ResultLabel = CStr(lstSchool.SelectedItem).Split("("c)(0).Trim()
        DialogResult = DialogResult.OK
        Close()
    End Sub

End Class
End Namespace

Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
''' <summary>
''' 다른 학교가 서버에 올린 기초(기본)시간표를 골라 가져오는 창. 목록(ListSigan)에서 학교·반을 고르면
''' 그 반의 1·2학기 자료(LoadSigan)를 받아 채워진 칸 수를 보여 주고, [가져오기]로 돌려준다.
''' </summary>
Public Class OtherSchoolSiganForm
    Inherits OtherSchoolPickForm

    Private ReadOnly _학년 As String
    Private ReadOnly _학기 As String
    Private ReadOnly _연도 As String
    Private _받은1 As String(), _받은2 As String()

    ''' <summary>고른 반의 1학기 월~금 (각 "요일^1교시^…^8교시"). 없으면 Nothing.</summary>
    Public Property ResultDays1 As String()
    ''' <summary>고른 반의 2학기 월~금. 없으면 Nothing.</summary>
    Public Property ResultDays2 As String()

    ''' <param name="학기">목록을 받을 학기("1학기"/"2학기").</param>
    Public Sub New(학년 As Integer, 학기 As String, 연도 As String)
        MyBase.New(연도 & "학년도 " & 학년 & "학년 다른 학교 기초시간표")
        _학년 = CStr(학년) : _학기 = If(학기, "") : _연도 = 연도
    End Sub

    Protected Overrides Sub 목록받기(sender As Object, e As EventArgs)
        _목록 = EduApiClient.ListSigan(_연도, _학년, _학기, "")
        If _목록 Is Nothing OrElse _목록.Count = 0 Then
            lblInfo.Text = "서버에서 다른 학교 자료를 받지 못했습니다."
            Return
        End If
        For Each r In _목록
            lstSchool.Items.Add(r(0) & " " & r(1) & " " & r(2) & "반" & If(r(3) = "", "", "  (" & r(3) & ")"))
        Next
        lblInfo.Text = _목록.Count & "개 반 — 반을 고르면 그 반의 1·2학기 시간표를 받습니다."
    End Sub

    Protected Overrides Sub 학교고름(sender As Object, e As EventArgs)
        _받은1 = Nothing : _받은2 = Nothing : btnTake.Enabled = False
        Dim i = lstSchool.SelectedIndex
        If i < 0 OrElse _목록 Is Nothing OrElse i >= _목록.Count Then Return
        Dim r = _목록(i)
        _받은1 = EduApiClient.LoadSigan(r(0), r(1), _학년, r(2), "1학기", _연도)
        _받은2 = EduApiClient.LoadSigan(r(0), r(1), _학년, r(2), "2학기", _연도)
        If _받은1 Is Nothing AndAlso _받은2 Is Nothing Then
            lblInfo.Text = "이 반 자료를 받지 못했습니다."
            Return
        End If
        lblInfo.Text = "받았습니다 — 1학기 " & 채운칸(_받은1) & "칸 · 2학기 " & 채운칸(_받은2) & "칸"
        btnTake.Enabled = True
    End Sub

    ''' <summary>월~금 자료에서 과목이 든 칸 수 (요일 칸 0은 세지 않는다). 자료가 없으면 0.</summary>
    Private Shared Function 채운칸(days As String()) As Integer
        If days Is Nothing Then Return 0
        Return days.Sum(Function(d) If(d, "").Split("^"c).Skip(1).Count(Function(s) s.Trim() <> ""))
    End Function

    Protected Overrides Sub 가져오기(sender As Object, e As EventArgs)
        If _받은1 Is Nothing AndAlso _받은2 Is Nothing Then Return
        ResultDays1 = _받은1 : ResultDays2 = _받은2
        DialogResult = DialogResult.OK
        Close()
    End Sub

End Class

''' <summary>
''' 다른 학교 자료를 고르는 창 한 벌(기초시간표·시간배당): 학교 목록, 안내 줄, [가져오기]·[닫기].
''' 창이 뜨면 목록받기, 목록에서 고르면 학교고름, [가져오기]면 가져오기 — 셋은 창마다 채운다.
''' </summary>
Public MustInherit Class OtherSchoolPickForm
    Inherits Form

    Protected ReadOnly lstSchool As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}
    Protected ReadOnly lblInfo As New Label With {.Dock = DockStyle.Bottom, .Height = 40, .TextAlign = ContentAlignment.MiddleLeft}
    Protected ReadOnly btnTake As New Button With {.Text = "가져오기", .Width = 100, .Enabled = False}
    Private ReadOnly btnCancel As New Button With {.Text = "닫기", .Width = 80, .DialogResult = DialogResult.Cancel}
    Protected _목록 As List(Of String())

    Protected Sub New(제목 As String)
        Text = 제목
        Font = New Font("맑은 고딕", 9.5F)
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(420, 480)
        Dim 아래 As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 44, .FlowDirection = FlowDirection.RightToLeft, .Padding = New Padding(6)}
        아래.Controls.AddRange(New Control() {btnCancel, btnTake})
        Controls.AddRange(New Control() {lstSchool, lblInfo, 아래})
        CancelButton = btnCancel
        AddHandler Load, AddressOf 목록받기
        AddHandler lstSchool.SelectedIndexChanged, AddressOf 학교고름
        AddHandler btnTake.Click, AddressOf 가져오기
    End Sub

    Protected MustOverride Sub 목록받기(sender As Object, e As EventArgs)
    Protected MustOverride Sub 학교고름(sender As Object, e As EventArgs)
    Protected MustOverride Sub 가져오기(sender As Object, e As EventArgs)

End Class
End Namespace

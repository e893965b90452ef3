' Lets the user choose a province/city and enter an elementary school name, then saves them. On
' load it fills the region list and prefills the inputs from the settings database, falling back
' to the in-memory AppSettings values. On save it validates the inputs and normalizes the name to
' a short form plus 초등학교. It then writes AppSettings first, then the database, then per-user
' registry values. A database failure stops the save before any registry write and leaves the
' dialog open; otherwise it closes with OK.
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms

''' <summary>
''' 학교 프로필 등록 폼 — 시도/학교명 입력, DB·레지스트리 저장
''' </summary>
Public Class SchoolRegisterForm
    Inherits EduXtraForm

    ' ── 레지스트리 경로 ──
    Private Const RegPath As String = "Software\MibeVia\EasyeduTogether"

#Region " 생성자 "

    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

#Region " Load "

    Private Sub SchoolRegisterForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' 시도 목록 초기화
        cmbSido.Items.AddRange(New String() {
            "서울", "경기", "부산", "대구", "인천", "울산", "광주", "대전",
            "강원", "충남", "충북", "전남", "전북", "경남", "경북", "제주", "세종", "재외한국"
        })

        ' 기존 저장값 불러오기
        Dim savedCity   As String = SafeSetting("시도", AppSettings.gCity)
        ' The stored name usually carries the suffix, so it is stripped for editing: "X초등학교" is
        ' shown as "X".
        Dim savedSchool As String = SafeSetting("학교명", AppSettings.gSchool)

        ' An empty saved value defaults the region to 경기.
        cmbSido.Text   = If(savedCity   <> "", savedCity, "경기")
        txtSchool.Text = NoSuffix(savedSchool)

        ' The clip shape uses the button's size at load time, so a later resize is not reflected.
        ApplyRound(btnSave,   8)
        ApplyRound(btnCancel, 8)
    End Sub

#End Region

#Region " 확인 버튼 "

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If cmbSido.Text = "" Then
            Warn("시·도를 선택하세요.")
            Return
        End If

        If txtSchool.Text.Trim() = "" Then
            Warn("학교명을 입력하세요.")
            Return
        End If

        Dim city   As String = cmbSido.Text
        ' Stripping after Trim stops the suffix being doubled: typing "X초등학교" gives the short name
        ' "X" and the full name "X초등학교".
        Dim abbr   As String = NoSuffix(txtSchool.Text.Trim())   ' 약칭
        Dim schoolFull As String = abbr & "초등학교"             ' 풀네임

        ' ── 메모리 즉시 반영 ──
        AppSettings.gCity   = city
        ' These globals change before the database write, so they stay changed even if that write
        ' fails and the dialog stays open.
        AppSettings.gSchool = schoolFull

        ' ── EasyEduDb 공통DB 기록 ──
        Try
            EasyEduDb.Initialize(AppSettings.GetBasePath())
            EasyEduDb.SetSetting("시도", city)
            EasyEduDb.SetSetting("학교명", schoolFull)
            EasyEduDb.SetSetting("학교약칭", abbr)
        Catch ex As Exception
            Warn("DB 저장 오류: " & ex.Message)
            Return
        End Try

        ' ── 레지스트리 기록 (앱별) ──
        WriteReg("시도명",       city)
        WriteReg("학교명",       schoolFull)
        WriteReg("이지에듀시도명",   city)
        WriteReg("이지에듀학교명",   abbr)
        WriteReg("투클시도명",       city)
        WriteReg("투클학교명",       abbr)

        DialogResult = DialogResult.OK
        Close()
    End Sub

#End Region

#Region " 취소 버튼 "

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel
        Close()
    End Sub

#End Region

#Region " Helper: 둥근 모서리 버튼 "

    Private Sub ApplyRound(b As Control, radius As Integer)
        Try
            b.Region = New Region(RoundRect(b.Width, b.Height, radius))
        Catch
        End Try
    End Sub

    Private Function RoundRect(w As Integer, h As Integer, radius As Integer) As System.Drawing.Drawing2D.GraphicsPath
        Dim p As New System.Drawing.Drawing2D.GraphicsPath()
        ' d is the corner diameter, so radius 8 gives 16-pixel arcs. The -1 offsets keep the right
        ' and bottom arcs inside the w×h area. The arcs run clockwise from the top-left, and
        ' CloseFigure joins them.
        Dim d As Integer = radius * 2
        p.AddArc(0, 0, d, d, 180, 90)
        p.AddArc(w - d - 1, 0, d, d, 270, 90)
        p.AddArc(w - d - 1, h - d - 1, d, d, 0, 90)
        p.AddArc(0, h - d - 1, d, d, 90, 90)
        p.CloseFigure()
        Return p
    End Function

#End Region

#Region " Helper: 초등학교 접미사 제거 "

    Private Function NoSuffix(s As String) As String
        If s Is Nothing Then Return ""
        ' Removes exactly the four characters of the suffix.
        If s.EndsWith("초등학교") Then Return s.Substring(0, s.Length - 4)
        Return s
    End Function

#End Region

#Region " Helper: DB 또는 기존값 조회 "

    ''' <summary>
    ''' Any exception or empty stored value yields the fallback, and a null fallback becomes "".
    ''' </summary>
    Private Function SafeSetting(키 As String, 폴백 As String) As String
        Try
            EasyEduDb.Initialize(AppSettings.GetBasePath())
            Dim v As String = EasyEduDb.GetSetting(키, "")
            If v <> "" Then Return v
        Catch
        End Try
        Return If(폴백, "")
    End Function

#End Region

#Region " Helper: 경고 메시지 "

    Private Sub Warn(msg As String)
        EduMsg.Show(msg, "학교 등록", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

#End Region

#Region " Helper: 레지스트리 쓰기 "

    Private Sub WriteReg(name As String, value As String)
        Try
            ' CreateSubKey opens the key under the current user, creating it if needed, and Using
            ' closes it after each value.
            Using key = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(RegPath)
                key.SetValue(name, value)
            End Using
        Catch
        End Try
    End Sub

#End Region

End Class

End Namespace

' Lets the user choose a weekly-study layout type (1, 2, 3 or 7) and an operating option (4 or 3)
' for one year, term, grade and class. The choice is kept under HKEY_CURRENT_USER in a subkey
' named from those four values. The constructor reads the class context from AppSettings, loads
' any saved values and puts them on the radio buttons. After that, clicks update SelectedType and
' SelectedOption from each radio's Tag. OK checks the choice against teacher mode, writes both
' values and notifies WeeklyMode, and shared helpers read the same subkey without opening the
' form.
Imports System
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
''' <summary>
''' 주간학습 형태 설정 폼
''' - EduXtraForm 상속
''' - 전담교사 모드: 전담교사용 선택 강제, 안내문구 변경
''' </summary>
Partial Public Class WeeklyTypeSelectForm
    Inherits EduXtraForm

    Public Sub New()
        InitializeComponent()

        ' 학년/반/학기 정보
        thak = AppSettings.gHaknyun
        tban = AppSettings.gBan
        ' An empty gHakki falls back to "1학기". That value also feeds the registry key name and the
        ' first-grade check in OnOkClick.
        hakki = If(AppSettings.gHakki <> "", AppSettings.gHakki, "1학기")
        tyear = If(AppSettings.gYear <> "", AppSettings.gYear, DateTime.Now.Year.ToString())
        ' Specialist mode is on only when gTeacherType equals "전담" exactly.
        isJeondam = (AppSettings.gTeacherType = "전담")

        ' Order matters: LoadSavedSelection sets the properties, ApplySelectionToUI reads them to
        ' check radios, and UpdateClassLabel reads SelectedOption after ApplySelectionToUI may
        ' have forced it.
        LoadSavedSelection()
        ApplySelectionToUI()
        UpdateClassLabel()

        ' Handlers are attached only after ApplySelectionToUI, so the initial Checked assignments
        ' do not run OnTypeChanged or OnOptionChanged. The status label is not set from the loaded
        ' values; ApplySelectionToUI disables rdYearSync only for a specialist teacher.
        AddHandler rdHoriz.CheckedChanged, AddressOf OnTypeChanged
        AddHandler rdVert.CheckedChanged, AddressOf OnTypeChanged
        AddHandler rdSubject.CheckedChanged, AddressOf OnTypeChanged
        AddHandler rdJeondam.CheckedChanged, AddressOf OnTypeChanged
        AddHandler rdYearSync.CheckedChanged, AddressOf OnOptionChanged
        AddHandler rdClassic.CheckedChanged, AddressOf OnOptionChanged
        AddHandler btnOk.Click, AddressOf OnOkClick

        ' 미리보기 클릭 이벤트 연결
        미리보기클릭연결(pnlPreviewH, rdHoriz)
        미리보기클릭연결(pnlPreviewV, rdVert)
        미리보기클릭연결(pnlPreviewS, rdSubject)
        미리보기클릭연결(pnlPreviewJ, rdJeondam)
    End Sub

    ''' <summary>
    ''' Makes a preview panel and its direct child controls act as its radio button. Setting Checked
    ''' raises CheckedChanged, so OnTypeChanged runs as if the radio was clicked. Nested
    ''' grandchildren get no handler, and any failure while wiring is silently ignored.
    ''' </summary>
    Private Sub 미리보기클릭연결(ByVal pnl As System.Windows.Forms.Panel, ByVal rd As System.Windows.Forms.RadioButton)
        Try
            AddHandler pnl.Click, Sub() rd.Checked = True
            pnl.Cursor = Cursors.Hand
            For Each 하위 As Control In pnl.Controls
                AddHandler 하위.Click, Sub() rd.Checked = True
                하위.Cursor = Cursors.Hand
            Next
        Catch
        End Try
    End Sub

    Private Sub UpdateClassLabel()
        ' Only option 4 gives the year-plan wording; every other value, including 3, shows the
        ' classic wording.
        Dim 옵션문구 As String = If(Me.SelectedOption = 4, "연간시간표 계획에 맞춰 운영됩니다.", "기존 방식(진도 변경 가능)으로 운영됩니다.")

        If isJeondam Then
            lblClass.Text = String.Format("[전담교사] {0}  |  {1}", hakki, 옵션문구)
        Else
            lblClass.Text = String.Format("{0}학년 {1}반 ({2})  |  {3}", thak, tban, hakki, 옵션문구)
        End If
    End Sub

    Private Sub OnTypeChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' CheckedChanged fires for both the radio being checked and the one being unchecked, so
        ' the Checked test ignores the latter. The Tag set by ConfigTypeRadio holds the type
        ' number.
        Dim rd As System.Windows.Forms.RadioButton = CType(sender, System.Windows.Forms.RadioButton)
        If rd.Checked = True Then
            Me.SelectedType = CInt(rd.Tag)
            lblStatus.Text = rd.Text & " 선택되었습니다"

            ' 전담교사용(7) 선택시 안내옵션을 강제로 기존방식으로 전환 (간단 진도관리)
            If Me.SelectedType = 7 Then
                ' Checking rdClassic raises OnOptionChanged, which updates SelectedOption from
                ' rdClassic's Tag before the label refresh below.
                rdClassic.Checked = True
                rdYearSync.Enabled = False
            Else
                rdYearSync.Enabled = True
            End If

            UpdateClassLabel()
        End If
    End Sub

    Private Sub OnOptionChanged(ByVal sender As Object, ByVal e As EventArgs)
        Dim rd As System.Windows.Forms.RadioButton = CType(sender, System.Windows.Forms.RadioButton)
        If rd.Checked = True Then
            ' The option radios carry their option number in Tag, as the type radios do.
            Me.SelectedOption = CInt(rd.Tag)
            UpdateClassLabel()
        End If
    End Sub

    Private Sub OnOkClick(ByVal sender As Object, ByVal e As EventArgs)
        ' 1학년 1학기는 가로형/세로형 권장
        If thak = 1 AndAlso hakki = "1학기" AndAlso Me.SelectedType = 3 Then
            Dim 답 = EduMsg.Show("1학년 1학기는 가로형 또는 세로형을 추천합니다." & vbCrLf & "그래도 과목형(학년형)으로 바꿀까요?", "추천 안내", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If 답 <> System.Windows.Forms.DialogResult.Yes Then
                Return
            End If
        End If

        ' 전담교사: 전담교사용(7) 강제 선택
        If isJeondam Then
            ' In specialist mode any chosen type is replaced by 7 and the option by 3 before
            ' saving. The notice appears only when the type actually changed.
            If Me.SelectedType <> 7 Then
                EduMsg.Show("전담용 주간학습으로 선택됩니다.", "전담 안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.SelectedType = 7
            End If
            Me.SelectedOption = 3
        Else
            ' 비전담: 전담교사용(7) 선택 불가
            If Me.SelectedType = 7 Then
                ' A non-specialist choosing 7 gets a warning and the save is skipped, leaving the
                ' dialog open to pick again.
                EduMsg.Show("전담용 주간학습은 전담교사로 로그인시에만 선택할 수 있습니다.", "선택 불가", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
        End If

        ' Saving happens before DialogResult is set, so the caller and the NotifyModeChanged
        ' handlers already see the new values.
        SaveSelection()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub ApplySelectionToUI()
        ' ApplySelectionToUI runs before the handlers are attached, so these assignments do not
        ' feed back into SelectedType.
        Select Case Me.SelectedType
            Case 1 : rdHoriz.Checked = True
            Case 2 : rdVert.Checked = True
            Case 3 : rdSubject.Checked = True
            Case 7 : rdJeondam.Checked = True
            Case Else : rdHoriz.Checked = True
        End Select

        ' 전담교사면 전담교사용 강제 선택
        If isJeondam Then
            ' A specialist teacher always sees 전담교사용 checked, whatever was saved. SelectedType
            ' is forced to 7 with the classic option, and rdYearSync is disabled.
            rdJeondam.Checked = True
            Me.SelectedType = 7
            Me.SelectedOption = 3
            rdYearSync.Enabled = False
        End If

        ' Any option other than 3 checks rdYearSync.
        If Me.SelectedOption = 3 Then
            rdClassic.Checked = True
        Else
            rdYearSync.Checked = True
        End If
    End Sub

    Private Sub LoadSavedSelection()
        Try
            Dim keyPath = BuildRegKey()
            ' GetValue returns Nothing when the key or value is absent, leaving the defaults of 1
            ' and 4 in place.
            Dim savedType As Object = Registry.GetValue("HKEY_CURRENT_USER\" & keyPath, "형태", Nothing)
            Dim savedOption As Object = Registry.GetValue("HKEY_CURRENT_USER\" & keyPath, "옵션", Nothing)

            If savedType IsNot Nothing Then
                Dim t As Integer = 0
                ' Parsing ToString accepts the value whether it was stored as a number or as text.
                ' Out-of-range numbers are ignored: a stored 5 keeps type 1.
                If Integer.TryParse(savedType.ToString(), t) Then
                    ' 1, 2, 3, 7 허용
                    If t = 1 OrElse t = 2 OrElse t = 3 OrElse t = 7 Then Me.SelectedType = t
                End If
            End If

            If savedOption IsNot Nothing Then
                Dim o As Integer = 0
                If Integer.TryParse(savedOption.ToString(), o) Then
                    If o = 3 OrElse o = 4 Then Me.SelectedOption = o
                End If
            End If
        Catch
        End Try
    End Sub

    Private Sub SaveSelection()
        Try
            Dim keyPath = BuildRegKey()
            ' SetValue creates the key when it is missing. Write errors are swallowed, but the
            ' mode-change notification below still runs.
            Registry.SetValue("HKEY_CURRENT_USER\" & keyPath, "형태", Me.SelectedType)
            Registry.SetValue("HKEY_CURRENT_USER\" & keyPath, "옵션", Me.SelectedOption)
        Catch
        End Try

        ' 모드 변경 알림
        Modules.Weekly.WeeklyMode.NotifyModeChanged(Me, tyear, hakki, thak, tban)
    End Sub

    Private Function BuildRegKey() As String
        ' Produces REG_ROOT\<year>_<term>_<grade>_<class>; for example, grade 3, class 2, "1학기"
        ' ends in "_1학기_3_2".
        Return String.Format("{0}\{1}_{2}_{3}_{4}", REG_ROOT, tyear, hakki, thak, tban)
    End Function

    Public Shared Function HasSavedType(ByVal 연도 As String, ByVal 학기 As String, ByVal 학년 As Integer, ByVal 반 As Integer) As Boolean
        Try
            ' This must match BuildRegKey's format exactly, or values saved by the form would not
            ' be found.
            Dim regPath = String.Format("{0}\{1}_{2}_{3}_{4}", REG_ROOT, 연도, 학기, 학년, 반)
            Dim savedType As Object = Registry.GetValue("HKEY_CURRENT_USER\" & regPath, "형태", Nothing)
            ' Any stored value counts, even one LoadSavedSelection would reject as an invalid
            ' type.
            Return (savedType IsNot Nothing)
        Catch
            Return False
        End Try
    End Function

    Public Shared Function GetSavedType(ByVal 연도 As String, ByVal 학기 As String, ByVal 학년 As Integer, ByVal 반 As Integer) As Integer
        Try
            Dim regPath = String.Format("{0}\{1}_{2}_{3}_{4}", REG_ROOT, 연도, 학기, 학년, 반)
            Dim savedType As Object = Registry.GetValue("HKEY_CURRENT_USER\" & regPath, "형태", Nothing)
            If savedType IsNot Nothing Then
                Dim t As Integer = 0
                ' Any parsed integer is returned without the 1/2/3/7 range check.
                If Integer.TryParse(savedType.ToString(), t) Then Return t
            End If
        Catch
        End Try
        ' A missing, unparsable or unreadable value gives 1, the same as SelectedType's default.
        Return 1
    End Function

    Public Shared Function GetSavedOption(ByVal 연도 As String, ByVal 학기 As String, ByVal 학년 As Integer, ByVal 반 As Integer) As Integer
        Try
            Dim regPath = String.Format("{0}\{1}_{2}_{3}_{4}", REG_ROOT, 연도, 학기, 학년, 반)
            Dim savedOption As Object = Registry.GetValue("HKEY_CURRENT_USER\" & regPath, "옵션", Nothing)
            If savedOption IsNot Nothing Then
                Dim o As Integer = 0
                If Integer.TryParse(savedOption.ToString(), o) Then Return o
            End If
        Catch
        End Try
        ' The fallback of 4 matches SelectedOption's default.
        Return 4
    End Function

    Private Sub ConfigTypeRadio(ByVal rd As System.Windows.Forms.RadioButton, ByVal title As String, ByVal typeVal As Integer, ByVal x As Integer, ByVal y As Integer)
        rd.Text = title
        rd.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        rd.ForeColor = System.Drawing.Color.FromArgb(0, 0, 160)
        rd.Location = New System.Drawing.Point(x, y)
        rd.AutoSize = True
        ' The Tag is boxed here and read back with CInt in OnTypeChanged.
        rd.Tag = typeVal
    End Sub

    Private Sub ConfigPreviewPanel(ByVal pnl As System.Windows.Forms.Panel, ByVal bg As System.Drawing.Color, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
        pnl.BackColor = bg
        pnl.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        pnl.Location = New System.Drawing.Point(x, y)
        pnl.Size = New System.Drawing.Size(w, h)
    End Sub

    Private Sub ConfigPreviewLabel(ByVal lbl As System.Windows.Forms.Label, ByVal text As String, ByVal x As Integer, ByVal y As Integer)
        lbl.Text = text
        lbl.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        lbl.ForeColor = System.Drawing.Color.FromArgb(40, 40, 40)
        lbl.BackColor = System.Drawing.Color.Transparent
        lbl.AutoSize = True
        lbl.Location = New System.Drawing.Point(x, y)
    End Sub

#Region "멤버 변수"
    ''' <summary>
    ''' Read by the caller after the dialog returns OK; after OnOkClick it is 7 in specialist mode
    ''' and never 7 otherwise.
    ''' </summary>
    Public Property SelectedType As Integer = 1
    Public Property SelectedOption As Integer = 4  ' 4=연간시간표와 동일, 3=기존방식
    ''' <summary>
    ''' These context fields are set once in the constructor and name the registry subkey for every
    ''' load and save.
    ''' </summary>
    Private ReadOnly thak As Integer
    Private ReadOnly tban As Integer
    Private ReadOnly hakki As String
    Private ReadOnly tyear As String
    Private ReadOnly isJeondam As Boolean

    Private Const REG_ROOT As String = "Software\LanlenixInfo\LanlenixTogether\주간형태"
#End Region

End Class
End Namespace

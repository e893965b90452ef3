' A theme-preview form that recolors its header, footer, body, section group boxes, sample
' buttons, mock grid cells, colour swatches and tag labels from one of nine fixed palettes. The
' constructor clamps the requested theme index, selects it in the theme combo, preselects grade
' and class from application settings, and then paints the palette. Changing the combo and
' clicking the apply button both go through the same ApplyTheme path. The sample buttons, search
' and save only write a message to the footer label, so the footer shows whatever action ran last.
Namespace Forms
''' <summary>
''' 디자인 샘플 폼 — 색상 / 버튼 / 라벨 / 입력 / 그리드 5종 카탈로그.
'''
''' 목적: 전 폼에 적용할 수 있도록, 디자인 표준을 한 화면에 정리.
'''
''' 사용법:
'''   - 우상단 테마 콤보에서 색상 변경하면 헤더·푸터·섹션·버튼·그리드·태그 색이 실시간 변경
'''   - 각 섹션은 하나의 카드 — 새 폼 만들 때 이 화면을 참고해서 디자인.
'''
''' 자체 팔레트 함수 GetPalette로 인덱스 0~8의 9종 테마를 직접 제공한다.
''' </summary>
Partial Public Class DesignSampleForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Integer casts in this form rely on this member order: combo index 0 becomes Blue and index 8
    ''' becomes Sky.
    ''' </summary>
    Private Enum SampleTheme
        Blue
        Gray
        Dark
        Emerald
        Purple
        Amber
        Teal
        Rose
        Sky
    End Enum

    ''' <summary>
    ''' Holds the seven colours of one theme. Header equals Primary in every theme except Dark and
    ''' Amber, where the header is a darker shade.
    ''' </summary>
    Private Structure ThemePalette
        Public Primary As Color
        Public PrimaryLight As Color
        Public PrimaryAltRow As Color
        Public Header As Color
        Public HeaderAccent As Color
        Public Footer As Color
        Public Body As Color
    End Structure

    ''' <summary>
    ''' Case Else catches Sky and also any value outside 0–8. For example, CType(-1, SampleTheme)
    ''' from a combo with no selection falls through to the Sky colours.
    ''' </summary>
    Private Function GetPalette(theme As SampleTheme) As ThemePalette
        ' Being a structure, p starts with every field set to Color.Empty. Each branch below
        ' assigns all seven fields, so no colour is left empty.
        Dim p As ThemePalette
        Select Case theme
            Case SampleTheme.Blue
                p.Primary = Color.FromArgb(47, 111, 180)
                p.PrimaryLight = Color.FromArgb(232, 240, 249)
                p.PrimaryAltRow = Color.FromArgb(245, 249, 253)
                p.Header = Color.FromArgb(47, 111, 180)
                p.HeaderAccent = Color.FromArgb(61, 130, 196)
                p.Footer = Color.FromArgb(50, 50, 55)
                p.Body = Color.FromArgb(245, 248, 252)
            Case SampleTheme.Gray
                p.Primary = Color.FromArgb(90, 105, 125)
                p.PrimaryLight = Color.FromArgb(238, 241, 246)
                p.PrimaryAltRow = Color.FromArgb(246, 248, 251)
                p.Header = Color.FromArgb(90, 105, 125)
                p.HeaderAccent = Color.FromArgb(110, 125, 145)
                p.Footer = Color.FromArgb(55, 65, 80)
                p.Body = Color.FromArgb(248, 249, 251)
            Case SampleTheme.Dark
                p.Primary = Color.FromArgb(55, 72, 95)
                p.PrimaryLight = Color.FromArgb(232, 236, 243)
                p.PrimaryAltRow = Color.FromArgb(244, 247, 251)
                p.Header = Color.FromArgb(35, 42, 55)
                p.HeaderAccent = Color.FromArgb(60, 75, 95)
                p.Footer = Color.FromArgb(20, 25, 32)
                p.Body = Color.FromArgb(240, 242, 246)
            Case SampleTheme.Emerald
                p.Primary = Color.FromArgb(39, 174, 96)
                p.PrimaryLight = Color.FromArgb(233, 250, 241)
                p.PrimaryAltRow = Color.FromArgb(246, 252, 249)
                p.Header = Color.FromArgb(39, 174, 96)
                p.HeaderAccent = Color.FromArgb(58, 190, 112)
                p.Footer = Color.FromArgb(27, 58, 50)
                p.Body = Color.FromArgb(246, 252, 249)
            Case SampleTheme.Purple
                p.Primary = Color.FromArgb(142, 68, 173)
                p.PrimaryLight = Color.FromArgb(245, 235, 252)
                p.PrimaryAltRow = Color.FromArgb(250, 246, 253)
                p.Header = Color.FromArgb(142, 68, 173)
                p.HeaderAccent = Color.FromArgb(165, 95, 195)
                p.Footer = Color.FromArgb(45, 25, 60)
                p.Body = Color.FromArgb(250, 246, 253)
            Case SampleTheme.Amber
                p.Primary = Color.FromArgb(201, 152, 26)
                p.PrimaryLight = Color.FromArgb(255, 249, 225)
                p.PrimaryAltRow = Color.FromArgb(255, 252, 240)
                p.Header = Color.FromArgb(180, 134, 20)
                p.HeaderAccent = Color.FromArgb(218, 165, 32)
                p.Footer = Color.FromArgb(60, 45, 15)
                p.Body = Color.FromArgb(255, 252, 240)
            Case SampleTheme.Teal
                p.Primary = Color.FromArgb(22, 160, 133)
                p.PrimaryLight = Color.FromArgb(230, 250, 245)
                p.PrimaryAltRow = Color.FromArgb(245, 252, 250)
                p.Header = Color.FromArgb(22, 160, 133)
                p.HeaderAccent = Color.FromArgb(38, 175, 145)
                p.Footer = Color.FromArgb(15, 50, 45)
                p.Body = Color.FromArgb(245, 252, 250)
            Case SampleTheme.Rose
                p.Primary = Color.FromArgb(211, 84, 120)
                p.PrimaryLight = Color.FromArgb(252, 235, 240)
                p.PrimaryAltRow = Color.FromArgb(253, 247, 249)
                p.Header = Color.FromArgb(211, 84, 120)
                p.HeaderAccent = Color.FromArgb(225, 100, 135)
                p.Footer = Color.FromArgb(60, 25, 35)
                p.Body = Color.FromArgb(253, 247, 249)
            Case Else ' Sky
                p.Primary = Color.FromArgb(41, 171, 226)
                p.PrimaryLight = Color.FromArgb(225, 242, 252)
                p.PrimaryAltRow = Color.FromArgb(240, 248, 253)
                p.Header = Color.FromArgb(41, 171, 226)
                p.HeaderAccent = Color.FromArgb(65, 190, 240)
                p.Footer = Color.FromArgb(25, 60, 85)
                p.Body = Color.FromArgb(245, 250, 253)
        End Select
        Return p
    End Function

    ''' <summary>
    ''' Delegates with index 0, so the parameterless form opens in the Blue theme.
    ''' </summary>
    Public Sub New()
        Me.New(0)
    End Sub

    Public Sub New(initialThemeIndex As Integer)
        InitializeComponent()
        ' Keeps the index inside the nine enum members. For example, 12 becomes 8 (Sky) and -3
        ' becomes 0 (Blue).
        Dim idx = Math.Max(0, Math.Min(8, initialThemeIndex))
        cboTheme.SelectedIndex = idx
        ' Grade 3 maps to index 2. Zero or negative settings fall back to the first item. cboGrade
        ' and cboBan hold six items each, so settings above 6 fall back to the last item.
        cboGrade.SelectedIndex = Math.Max(0, Math.Min(cboGrade.Items.Count - 1, AppSettings.gHaknyun - 1))
        cboBan.SelectedIndex = Math.Max(0, Math.Min(cboBan.Items.Count - 1, AppSettings.gBan - 1))
        ' Setting SelectedIndex above may already raise the change handler. This explicit call
        ' makes sure the palette is painted even when no change event is raised.
        ApplyTheme(CType(idx, SampleTheme))

        ' 학교명이 있으면 푸터에 연도와 학교명을 표시
        If Not String.IsNullOrEmpty(AppSettings.gSchool) Then
            ' Runs after ApplyTheme, which never touches footer text. When no school name is set,
            ' the footer keeps its designer text.
            lblFooter.Text = $"EasyEdu {AppSettings.gYear} · {AppSettings.gSchool} · 디자인 표준 v1.0"
        End If
    End Sub

    ''' <summary>
    ''' Re-applies the combo's current index. With no selection, -1 is passed and GetPalette falls
    ''' back to Sky.
    ''' </summary>
    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        ApplyTheme(CType(cboTheme.SelectedIndex, SampleTheme))
    End Sub

    ''' <summary>
    ''' Also runs when the constructor assigns SelectedIndex, so each selection change repaints
    ''' immediately.
    ''' </summary>
    Private Sub cboTheme_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboTheme.SelectedIndexChanged
        ApplyTheme(CType(cboTheme.SelectedIndex, SampleTheme))
    End Sub

    ''' <summary>선택한 테마의 팔레트를 헤더·푸터·섹션·버튼·그리드·태그 라벨에 적용한다.</summary>
    Private Sub ApplyTheme(theme As SampleTheme)
        ' Only colours are assigned, never text or fonts. Applying the same theme twice leaves the
        ' form unchanged.
        Dim p = GetPalette(theme)

        ' 헤더바 / 푸터바 / 메인 바디
        headerPanel.BackColor = p.Header
        footerPanel.BackColor = p.Footer
        bodyPanel.BackColor = p.Body

        ' 헤더 우상단 적용 버튼 (헤더 색과 같은 톤에서 약간 밝은 버튼)
        btnApply.BackColor = p.HeaderAccent

        ' 섹션 라벨(GroupBox)만 테마 Primary 계열로
        grpColors.ForeColor = p.Primary
        grpButtons.ForeColor = p.Primary
        grpLabels.ForeColor = p.Primary
        grpInputs.ForeColor = p.Primary
        grpGrid.ForeColor = p.Primary

        ' Primary 버튼 / 검색 버튼
        btnSamplePrimary.BackColor = p.Primary
        btnSearch.BackColor = p.Primary

        ' GhostButton -- 버튼에 테두리 색 설정 그리고 글자색 변경
        btnSampleGhost.FlatAppearance.BorderColor = p.Primary
        btnSampleGhost.ForeColor = p.Primary

        ' FlatButton --- 배경색과 글자색
        btnSampleFlat.BackColor = p.PrimaryLight
        btnSampleFlat.ForeColor = p.Primary

        ' 그리드: 헤더행 Primary, 짝수행 AltRow
        Dim hdrs = New Label() {gridH1, gridH2, gridH3, gridH4, gridH5}
        For Each h In hdrs
            h.BackColor = p.Primary
        Next
        Dim even = New Label() {gridR2C1, gridR2C2, gridR2C3, gridR2C4, gridR2C5}
        For Each r In even
            r.BackColor = p.PrimaryAltRow
        Next

        ' 색상 팔레트
        lblColor1.BackColor = p.Primary
        lblColor5.BackColor = p.PrimaryLight
        lblColor5.ForeColor = p.Primary
        lblColor8.BackColor = p.PrimaryAltRow
        lblColor8.ForeColor = p.Primary

        ' 정보 태그 라벨 Primary 텍스트는 PrimaryLight 배경 위에서 가독성 확보
        Dim tag = New Label() {lblTag1Hakki, lblTag2Hakki, lblTagGrade}
        For Each t In tag
            t.BackColor = p.PrimaryLight
            t.ForeColor = p.Primary
        Next
    End Sub

    #Region "버튼 샘플 클릭 — 시각 피드백"
    Private Sub btnSamplePrimary_Click(sender As Object, e As EventArgs) Handles btnSamplePrimary.Click
        ShowSampleFeedback("Primary")
    End Sub

    Private Sub btnSampleGold_Click(sender As Object, e As EventArgs) Handles btnSampleGold.Click
        ShowSampleFeedback("Gold")
    End Sub

    Private Sub btnSampleDanger_Click(sender As Object, e As EventArgs) Handles btnSampleDanger.Click
        ShowSampleFeedback("Danger")
    End Sub

    Private Sub btnSampleDark_Click(sender As Object, e As EventArgs) Handles btnSampleDark.Click
        ShowSampleFeedback("Dark")
    End Sub

    Private Sub btnSampleGhost_Click(sender As Object, e As EventArgs) Handles btnSampleGhost.Click
        ShowSampleFeedback("Ghost")
    End Sub

    Private Sub btnSampleFlat_Click(sender As Object, e As EventArgs) Handles btnSampleFlat.Click
        ShowSampleFeedback("Flat")
    End Sub

    ''' <summary>
    ''' Overwrites the footer, so the year and school text set in the constructor is replaced until
    ''' the form is opened again.
    ''' </summary>
    Private Sub ShowSampleFeedback(kind As String)
        lblFooter.Text = $"[{kind}] 버튼 클릭 — 이 샘플은 디자인 미리보기 전용입니다"
    End Sub
    #End Region

    #Region "검색·저장·닫기 (샘플이므로 최소 동작만)"
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        ' Converts the zero-based combo index to a one-based grade, falling back to 1 when nothing
        ' is selected. For example, index 2 gives 3학년. Class is converted the same way.
        Dim grade = If(cboGrade.SelectedIndex < 0, 1, cboGrade.SelectedIndex + 1)
        Dim ban = If(cboBan.SelectedIndex < 0, 1, cboBan.SelectedIndex + 1)
        lblFooter.Text = $"검색: {grade}학년 {ban}반 / 이름={txtName.Text}"
    End Sub

    ''' <summary>
    ''' Only reports a message. Nothing is written anywhere.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        lblFooter.Text = "저장 버튼은 샘플이므로 실제 저장 동작은 없습니다"
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Closes the form without any save step, since no other handler keeps data to persist.
        Me.Close()
    End Sub
    #End Region

End Class
End Namespace

' Shared styling helpers for WinForms Buttons, Panels, Labels and Forms, DevExpress SimpleButtons
' and FarPoint Spread sheets, plus a dark-mode pass for dialogs and saving a form's position in
' the registry. Colors, fonts and the registry key all come from EasyEduColors. Many helpers
' attach lambdas to Paint, Resize or mouse events, so calling one twice on the same control stacks
' a second set of handlers. The region helpers build a GraphicsPath from the control's current
' size, and most of them hook Resize so the clipping shape follows later size changes.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.IO
Imports DevExpress.XtraEditors
Imports Microsoft.Win32

Public Module EasyEduDesign

#Region "Header"
    ''' <summary>
    ''' The panel gets a fixed height of 62. The label is made transparent so the panel's color, or
    ''' a gradient from ApplyHeaderGradient, shows behind the title.
    ''' </summary>
    Public Sub ApplyHeader(panel As Panel, lblTitle As Label)
        panel.BackColor = EasyEduColors.HeaderBg
        panel.Height = 62
        lblTitle.ForeColor = Color.White
        lblTitle.Font = EasyEduColors.FontTitle
        lblTitle.BackColor = Color.Transparent
    End Sub

    ''' <summary>
    ''' Adds a Paint handler that fills the client area with a fixed vertical blue gradient and
    ''' draws a lighter one-pixel line along the top edge.
    ''' </summary>
    Public Sub ApplyHeaderGradient(panel As Panel)
        AddHandler panel.Paint,
    Sub(sender, e)
        Dim rc = panel.ClientRectangle
        ' Skips painting when the panel has no area, since LinearGradientBrush rejects an empty
        ' rectangle.
        If rc.Width <= 0 OrElse rc.Height <= 0 Then Exit Sub
        Using br As New LinearGradientBrush(
            rc,
            Color.FromArgb(54, 142, 206),
            Color.FromArgb(28, 104, 170),
            LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(br, rc)
        End Using
        Using pen As New Pen(Color.FromArgb(96, 176, 230))
            e.Graphics.DrawLine(pen, 0, 0, rc.Width, 0)
        End Using
    End Sub
        ' Forces one repaint so the gradient appears at once rather than on the next natural
        ' paint.
        panel.Invalidate()
    End Sub

    ''' <summary>제네릭 세로 그라데이션 패널 배경</summary>
    Public Sub ApplyPanelGradient(panel As Panel, cTop As Color, cBot As Color)
        ' Works like the header gradient but takes the caller's top and bottom colors and draws no
        ' highlight line.
        AddHandler panel.Paint,
    Sub(sender, e)
        Dim rc = panel.ClientRectangle
        If rc.Width <= 0 OrElse rc.Height <= 0 Then Exit Sub
        Using br As New LinearGradientBrush(rc, cTop, cBot, LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(br, rc)
        End Using
    End Sub
        panel.Invalidate()
    End Sub

    ''' <summary>
    ''' Builds a rounded-rectangle region of w by h. r is the arc's bounding-box size, so each
    ''' corner's radius is r/2. r is clamped to half the width and half the height: w=40, h=20, r=12
    ''' gives 24&gt;20, so r=10. The -1 offsets keep the right and bottom arcs inside the last
    ''' pixel. The caller owns the returned Region.
    ''' </summary>
    Private Function RoundedRegion(w As Integer, h As Integer, r As Integer) As Region
        Using gp As New GraphicsPath()
        If r * 2 > w Then r = w \ 2
        If r * 2 > h Then r = h \ 2
        gp.AddArc(0, 0, r, r, 180, 90)
        gp.AddArc(w - r - 1, 0, r, r, 270, 90)
        gp.AddArc(w - r - 1, h - r - 1, r, r, 0, 90)
        gp.AddArc(0, h - r - 1, r, r, 90, 90)
        gp.CloseFigure()
        Return New Region(gp)
        End Using
    End Function

    ''' <summary>
    ''' Adds amt to each channel and caps it at 255. Alpha is dropped, so the result is opaque. For
    ''' example, (200,100,50) lightened by 36 gives (236,136,86).
    ''' </summary>
    Private Function Lighten(c As Color, amt As Integer) As Color
        Return Color.FromArgb(
    Math.Min(255, c.R + amt),
    Math.Min(255, c.G + amt),
    Math.Min(255, c.B + amt))
    End Function

    ''' <summary>
    ''' Mirror of Lighten: subtracts amt from each channel and floors it at 0, again returning an
    ''' opaque color.
    ''' </summary>
    Private Function Darken(c As Color, amt As Integer) As Color
        Return Color.FromArgb(
    Math.Max(0, c.R - amt),
    Math.Max(0, c.G - amt),
    Math.Max(0, c.B - amt))
    End Function

    ''' <summary>
    ''' Makes an owner-painted gradient button. The FlatAppearance hover and press colors are set to
    ''' the base color so the built-in highlight never shows. The hover look comes only from the
    ''' Paint handler below. An omitted foreColor arrives as Color.Empty and falls back to white.
    ''' </summary>
    Public Sub ApplyPremiumButton(btn As Button,
                          baseColor As Color,
                          Optional radius As Integer = 12,
                          Optional foreColor As Color = Nothing)
        Dim textColor As Color = If(foreColor.IsEmpty, Color.White, foreColor)
        btn.FlatStyle = FlatStyle.Flat
        btn.FlatAppearance.BorderSize = 0
        btn.FlatAppearance.MouseOverBackColor = baseColor
        btn.FlatAppearance.MouseDownBackColor = baseColor
        btn.BackColor = baseColor
        btn.ForeColor = textColor
        btn.Cursor = Cursors.Hand
        btn.UseVisualStyleBackColor = False

        ' This flag is captured by the MouseEnter, MouseLeave and Paint closures, giving each
        ' button its own hover state.
        Dim hovered As Boolean = False
        btn.Region = RoundedRegion(btn.Width, btn.Height, radius)

        AddHandler btn.Resize,
            Sub()
                ' The new region is assigned before the old one is disposed, so the control always
                ' holds a live region.
                Dim oldRegion = btn.Region
                btn.Region = RoundedRegion(btn.Width, btn.Height, radius)
                If oldRegion IsNot Nothing Then oldRegion.Dispose()
            End Sub
        AddHandler btn.MouseEnter,
            Sub()
                hovered = True
                btn.Invalidate()
            End Sub
        AddHandler btn.MouseLeave,
            Sub()
                hovered = False
                btn.Invalidate()
            End Sub

        AddHandler btn.Paint,
            Sub(sender, e)
                Dim rc = btn.ClientRectangle
                If rc.Width <= 0 OrElse rc.Height <= 0 Then Exit Sub

                e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                ' Not hovered: the top is lightened by 16 and the bottom darkened by 18. Hovered:
                ' the top is lightened by 36 and the bottom darkened by only 10. For base
                ' (40,120,200), normal is (56,136,216) to (22,102,182) and hovered is (76,156,236)
                ' to (30,110,190).
                Dim hAdd = If(hovered, 20, 0)
                Dim cTop = Lighten(baseColor, 16 + hAdd)
                Dim cBot = Darken(baseColor, 18 - If(hovered, 8, 0))

                Using br As New LinearGradientBrush(rc, cTop, cBot, LinearGradientMode.Vertical)
                    e.Graphics.FillRectangle(br, rc)
                End Using

                ' A semi-transparent white line one pixel down, inset 4 px on the left and 5 on
                ' the right, acts as a top gloss.
                Using pen As New Pen(Color.FromArgb(110, 255, 255, 255))
                    e.Graphics.DrawLine(pen, 4, 1, rc.Width - 5, 1)
                End Using

                ' The text uses textColor captured at setup, so changing btn.ForeColor later does
                ' not change the painted text.
                TextRenderer.DrawText(e.Graphics, btn.Text, btn.Font, rc,
                                  textColor,
                                  TextFormatFlags.HorizontalCenter Or
                                  TextFormatFlags.VerticalCenter Or
                                  TextFormatFlags.NoPadding)
            End Sub

        btn.Invalidate()
    End Sub

#End Region

#Region "Filter"
    ''' <summary>
    ''' Sets only the filter-bar color and a fixed height of 50.
    ''' </summary>
    Public Sub ApplyFilter(panel As Panel)
        panel.BackColor = EasyEduColors.FilterBg
        panel.Height = 50
    End Sub
#End Region

#Region "Toolbar"
    ''' <summary>
    ''' Sets only the toolbar color and a fixed height of 44.
    ''' </summary>
    Public Sub ApplyToolbar(panel As Panel)
        panel.BackColor = EasyEduColors.ToolbarBg
        panel.Height = 44
    End Sub
#End Region

#Region "Footer"
    ''' <summary>
    ''' Sets a fixed height of 30 and styles the info label to match the footer, with a transparent
    ''' background.
    ''' </summary>
    Public Sub ApplyFooter(panel As Panel, lblInfo As Label)
        panel.BackColor = EasyEduColors.FooterBg
        panel.Height = 30
        lblInfo.ForeColor = EasyEduColors.FooterText
        lblInfo.Font = EasyEduColors.FontFooter
        lblInfo.BackColor = Color.Transparent
    End Sub
#End Region

#Region "Button Define"

    ''' <summary>
    ''' Common flat look for plain Buttons. The four color wrappers below differ only in the
    ''' background color passed in.
    ''' </summary>
    Private Sub ApplyButtonBase(btn As Button, bgColor As Color)
        btn.BackColor = bgColor
        btn.ForeColor = Color.White
        btn.FlatStyle = FlatStyle.Flat
        btn.FlatAppearance.BorderSize = 0
        btn.Font = EasyEduColors.FontBtn
        btn.Cursor = Cursors.Hand
        btn.TextAlign = ContentAlignment.MiddleCenter
        btn.UseVisualStyleBackColor = False
    End Sub

    Public Sub ApplyBlueButton(btn As Button)
        Call ApplyButtonBase(btn, EasyEduColors.BtnBlue)
    End Sub

    Public Sub ApplyGreenButton(btn As Button)
        Call ApplyButtonBase(btn, EasyEduColors.BtnGreen)
    End Sub

    Public Sub ApplyRedButton(btn As Button)
        Call ApplyButtonBase(btn, EasyEduColors.BtnRed)
    End Sub

    Public Sub ApplyGoldButton(btn As Button)
        Call ApplyButtonBase(btn, EasyEduColors.BtnGold)
    End Sub

    ''' <summary>
    ''' DevExpress uses an Appearance value only when its matching Options.Use* flag is set, so each
    ''' flag is turned on next to its value. The SimpleButton overloads share names with the Button
    ''' ones, and the argument type decides which one runs.
    ''' </summary>
    Private Sub ApplySimpleButtonBase(btn As DevExpress.XtraEditors.SimpleButton, bgColor As Color)
        btn.Appearance.BackColor = bgColor
        btn.Appearance.ForeColor = Color.White
        btn.Appearance.Font = EasyEduColors.FontBtn
        btn.Appearance.Options.UseBackColor = True
        btn.Appearance.Options.UseFont = True
        btn.Appearance.Options.UseForeColor = True
        btn.Appearance.Options.UseTextOptions = True
        btn.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        btn.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
    End Sub

    Public Sub ApplyBlueButton(btn As DevExpress.XtraEditors.SimpleButton)
        Call ApplySimpleButtonBase(btn, EasyEduColors.BtnBlue)
    End Sub

    Public Sub ApplyGreenButton(btn As DevExpress.XtraEditors.SimpleButton)
        Call ApplySimpleButtonBase(btn, EasyEduColors.BtnGreen)
    End Sub

    Public Sub ApplyRedButton(btn As DevExpress.XtraEditors.SimpleButton)
        Call ApplySimpleButtonBase(btn, EasyEduColors.BtnRed)
    End Sub

    Public Sub ApplyGoldButton(btn As DevExpress.XtraEditors.SimpleButton)
        Call ApplySimpleButtonBase(btn, EasyEduColors.BtnGold)
    End Sub
#End Region

#Region "Circle Button"
    Public Sub ApplyHwpButton(btn As Button, Optional clickHandler As EventHandler = Nothing)
        ' Shortcut for a circle button with the two-line HWP label.
        ApplyCircleButton(btn, "HWP" & vbCrLf & "출력", clickHandler)
    End Sub

    ''' <summary>원형 흰 바탕 버튼 (HWP 출력 등)</summary>
    Public Sub ApplyCircleButton(btn As Button, text As String, Optional clickHandler As EventHandler = Nothing)
        ' The size is fixed to match the 46 by 46 ellipse below. No Resize handler is added, so
        ' the circle stays 46 px if the button is resized later.
        btn.Size = New Size(46, 46)
        btn.BackColor = Color.White
        btn.ForeColor = EasyEduColors.HwpText
        btn.FlatStyle = FlatStyle.Flat
        btn.FlatAppearance.BorderSize = 0
        btn.FlatAppearance.MouseOverBackColor = EasyEduColors.HeaderBg
        btn.Font = EasyEduColors.FontHwp
        btn.Cursor = Cursors.Hand
        btn.Text = text
        btn.TextAlign = ContentAlignment.MiddleCenter
        btn.UseVisualStyleBackColor = False

        Dim gp As New GraphicsPath()
        gp.AddEllipse(0, 0, 46, 46)
        btn.Region = New Region(gp)

        ' Hover swaps to the header color with white text, and MouseLeave restores the white
        ' background and HwpText color.
        AddHandler btn.MouseEnter,
            Sub()
                btn.BackColor = EasyEduColors.HeaderBg
                btn.ForeColor = Color.White
            End Sub
        AddHandler btn.MouseLeave,
            Sub()
                btn.BackColor = Color.White
                btn.ForeColor = EasyEduColors.HwpText
            End Sub
        ' The click handler is attached only when one is given. Each call adds it again.
        If clickHandler IsNot Nothing Then AddHandler btn.Click, clickHandler
    End Sub
#End Region

#Region "Bar Button"
    ''' <summary>
    ''' 상단 바(헤더 그라디언트 위)에 놓이는 타이틀바-높이 버튼
    ''' - 높이 34
    ''' - 양끝 둥근 모서리(radius 16)
    ''' - 마우스 오버 시 살짝 어둡게
    ''' </summary>
    Public Sub ApplyBarButton(btn As Button, back As Color, Optional fore As Color = Nothing)
        ' The height is fixed at 34 before the region is built, so the rounded shape matches the
        ' final height. Hover uses a color 5% darker than the background.
        btn.Height = 34
        btn.BackColor = back
        btn.ForeColor = If(fore.IsEmpty, Color.White, fore)
        btn.FlatStyle = FlatStyle.Flat
        btn.FlatAppearance.BorderSize = 0
        btn.FlatAppearance.MouseOverBackColor = ControlPaint.Dark(back, 0.05F)
        btn.Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold)
        btn.Cursor = Cursors.Hand
        btn.TextAlign = ContentAlignment.MiddleCenter
        btn.UseVisualStyleBackColor = False
        RoundBarRegion(btn)
        AddHandler btn.Resize, Sub() RoundBarRegion(btn)
    End Sub

    ''' <summary>바 높이 패널/박스 (Panel, TextBox 등) - 둥근 모서리 적용</summary>
    Public Sub ApplyBarBox(c As Control)
        ' Same bar height and rounded clipping as ApplyBarButton, for any control.
        c.Height = 34
        RoundBarRegion(c)
        AddHandler c.Resize, Sub() RoundBarRegion(c)
    End Sub

    ''' <summary>
    ''' r is the smaller of 16 and the control's width and height, so a 100×34 control gets r=16 and
    ''' a 10×34 one gets r=10. Controls 2 px or smaller in either dimension are left unclipped.
    ''' Unlike RoundedRegion, these arcs use no -1 offset.
    ''' </summary>
    Private Sub RoundBarRegion(c As Control)
        If c.Width <= 2 OrElse c.Height <= 2 Then Exit Sub
        Dim r = Math.Min(16, Math.Min(c.Width, c.Height))
        Using gp As New GraphicsPath()
        gp.AddArc(0, 0, r, r, 180, 90)
        gp.AddArc(c.Width - r, 0, r, r, 270, 90)
        gp.AddArc(c.Width - r, c.Height - r, r, r, 0, 90)
        gp.AddArc(0, c.Height - r, r, r, 90, 90)
        gp.CloseFigure()
        Dim oldRegion = c.Region
        c.Region = New Region(gp)
        If oldRegion IsNot Nothing Then oldRegion.Dispose()
        End Using
    End Sub
#End Region

#Region "Spread"
    ''' <summary>
    ''' Styles only the active sheet. A null control or one with no sheets is left untouched.
    ''' </summary>
    Public Sub ApplySpreadStyle(fp As FarPoint.Win.Spread.FpSpread)
        If fp Is Nothing OrElse fp.Sheets.Count = 0 Then Exit Sub
        Dim sheet = fp.ActiveSheet
        sheet.GrayAreaBackColor = EasyEduColors.GridGrayArea
        sheet.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(
            FarPoint.Win.Spread.GridLineType.Flat,
            EasyEduColors.GridLine)
        sheet.VerticalGridLine = New FarPoint.Win.Spread.GridLine(
            FarPoint.Win.Spread.GridLineType.Flat,
            EasyEduColors.GridLine)
    End Sub
#End Region


#Region "Form"
    ''' <summary>
    ''' Fixed border with no maximize or minimize box. The icon comes from the first manifest
    ''' resource whose name ends in EasyEdu.ico. Any failure is swallowed, so the form keeps its
    ''' default icon.
    ''' </summary>
    Public Sub ApplyFormStyle(frm As Form)
        frm.FormBorderStyle = FormBorderStyle.FixedSingle
        frm.MaximizeBox = False
        frm.MinimizeBox = False
        frm.BackColor = Color.White
        frm.Font = New Font("맑은 고딕", 9.0F)

        Try
            Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim names As String() = asm.GetManifestResourceNames()
            For Each n As String In names
                If n.EndsWith("EasyEdu.ico") Then
                    Using stream As IO.Stream = asm.GetManifestResourceStream(n)
                        frm.Icon = New Icon(stream)
                    End Using
                    Exit For
                End If
            Next
        Catch
        End Try
    End Sub

    ''' <summary>팝업 창을 둥근 모서리로 자른다 (크기가 바뀌면 다시 불러야 한다).</summary>
    Public Sub ApplyRoundRegion(frm As Form, Optional radius As Integer = 12)
        ' Null forms and forms 2 px or smaller are skipped, because the rounded path would be
        ' degenerate.
        If frm Is Nothing OrElse frm.Width <= 2 OrElse frm.Height <= 2 Then Exit Sub
        frm.Region = RoundedRegion(frm.Width, frm.Height, radius)
    End Sub

    ''' <summary>팝업 창 가장자리에 도드라진 3D 테두리를 그린다 (Paint 에서).</summary>
    Public Sub PaintBorder3D(frm As Form, e As PaintEventArgs)
        If frm Is Nothing OrElse e Is Nothing Then Exit Sub
        ' Draws over the client rectangle only, so it must run inside the form's Paint event to
        ' stay visible.
        ControlPaint.DrawBorder3D(e.Graphics, frm.ClientRectangle, Border3DStyle.Raised)
    End Sub
#End Region

#Region " 다크모드 다이어로그 재적용 "
    ''' <summary>
    ''' 다이어로그/유저컨트롤이 열릴 때 그 하위 뷰를 재귀 스캔하여
    ''' 밝은 배경(흰색) 을 다크 톤으로 일괄 변환.
    '''
    ''' GridView 행/셀별 스타일 문제 해결:
    '''   - DefaultCellStyle 만 적용하면 개별 행이 Empty 로 오염된 채
    '''     남아있어 다이어로그의 "행 그리드 색상표" 에서 색상이 풀린다.
    '''   - 각 행/셀의 Style.BackColor 를 직접 검사·교체해야 한다.
    ''' </summary>
    Public Sub ApplyDarkToDialog(root As Control)
        ApplyDarkRec(root)
    End Sub

    ''' <summary>
    ''' A visible background with HSL brightness above 0.82 turns dark, and a foreground below 0.35
    ''' turns light. White (1.0) and (240,240,240) at about 0.94 are replaced, and black text (0)
    ''' becomes light. Transparent backgrounds (A=0) are skipped.
    ''' </summary>
    Private Sub ApplyDarkRec(c As Control)
        ' ── GridView: 행/셀 단위까지 재귀 변환 ──
        Try
            ' 컨트롤 자체 배경/글자색
            If c.BackColor.A > 0 AndAlso c.BackColor.GetBrightness() > 0.82F Then c.BackColor = Color.FromArgb(38, 41, 47)
            If c.ForeColor.GetBrightness() < 0.35F Then c.ForeColor = Color.FromArgb(232, 234, 237)

            If TypeOf c Is System.Windows.Forms.DataGridView Then
                Dim dgv = DirectCast(c, System.Windows.Forms.DataGridView)
                Dim gridBg = Color.FromArgb(38, 41, 47)
                Dim gridFg = Color.FromArgb(232, 234, 237)

                ' 그리드 자체 속성
                dgv.BackgroundColor = Color.FromArgb(30, 33, 38)
                dgv.GridColor = Color.FromArgb(58, 62, 70)

                ' DefaultCellStyle
                If dgv.DefaultCellStyle.BackColor.A = 0 OrElse dgv.DefaultCellStyle.BackColor.GetBrightness() > 0.82F Then
                    dgv.DefaultCellStyle.BackColor = gridBg
                End If
                If dgv.DefaultCellStyle.ForeColor.A = 0 OrElse dgv.DefaultCellStyle.ForeColor.GetBrightness() < 0.35F Then
                    dgv.DefaultCellStyle.ForeColor = gridFg
                End If

                ' 기존 행/셀: 밝은 배경 → 다크로 교체
                For Each row As System.Windows.Forms.DataGridViewRow In dgv.Rows
                    ' 행 자체 DefaultCellStyle
                    If row.DefaultCellStyle.BackColor.A > 0 AndAlso row.DefaultCellStyle.BackColor.GetBrightness() > 0.82F Then
                        row.DefaultCellStyle.BackColor = gridBg
                    End If
                    If row.DefaultCellStyle.ForeColor.A > 0 AndAlso row.DefaultCellStyle.ForeColor.GetBrightness() < 0.35F Then
                        row.DefaultCellStyle.ForeColor = gridFg
                    End If
                    ' 셀별 Style
                    For Each cell As System.Windows.Forms.DataGridViewCell In row.Cells
                        If cell.Style.BackColor.A > 0 AndAlso cell.Style.BackColor.GetBrightness() > 0.82F Then
                            cell.Style.BackColor = gridBg
                        End If
                        If cell.Style.ForeColor.A > 0 AndAlso cell.Style.ForeColor.GetBrightness() < 0.35F Then
                            cell.Style.ForeColor = gridFg
                        End If
                    Next
                Next

                ' 이후 추가될 행: 위 defaults 로 자동 반영
            End If
        Catch
        End Try

        ' ── 하위 컨트롤 재귀 ──
        For Each ctrl As Control In c.Controls
            ' Recursion sits outside the Try, so an error on one control still lets its children
            ' be converted.
            ApplyDarkRec(ctrl)
        Next
    End Sub
#End Region

#Region " 폼 위치 레지스트리 저장/복원 "

    ''' <summary>
    ''' Stores only Left and Top, as values named formName_X and formName_Y under REG_KEY. The size
    ''' is not saved. Errors are ignored.
    ''' </summary>
    Public Sub SaveFormBounds(frm As Form, formName As String)
        Try
            Registry.SetValue(EasyEduColors.REG_KEY, formName & "_X", frm.Left)
            Registry.SetValue(EasyEduColors.REG_KEY, formName & "_Y", frm.Top)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Both coordinates must exist before anything changes. StartPosition only affects a form that
    ''' has not been shown yet, so call this before Show.
    ''' </summary>
    Public Sub RestoreFormBounds(frm As Form, formName As String)
        Try
            Dim x = Registry.GetValue(EasyEduColors.REG_KEY, formName & "_X", Nothing)
            Dim y = Registry.GetValue(EasyEduColors.REG_KEY, formName & "_Y", Nothing)
            If x IsNot Nothing AndAlso y IsNot Nothing Then
                frm.StartPosition = FormStartPosition.Manual
                frm.Location = New Point(CInt(x), CInt(y))
                ' 화면 밖이면 중앙 배치
                Dim currentScreen As Screen = Screen.FromPoint(frm.Location)
                If Not currentScreen.WorkingArea.IntersectsWith(New Rectangle(frm.Location, frm.Size)) Then
                    frm.StartPosition = FormStartPosition.CenterScreen
                End If
            End If
        Catch
        End Try
    End Sub

#End Region

End Module

' Stand-in for the editors, buttons, labels, panels, forms and message boxes of the DevExpress WinForms library
' (DevExpress.XtraEditors). Each control derives from the nearest Windows Forms control and keeps its behaviour;
' appearance settings are applied where WinForms has the same notion. Written from the program's calls.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

    ' Every editor that holds a value (text, combo, date, spin, check, radio) answers to this.
    Public Interface BaseEdit
        ''' <summary>
        ''' In DevExpress, BaseEdit is the base class of these editors. Here it is an interface, so
        ''' each editor keeps its own WinForms base and they share only EditValue and its change
        ''' event.
        ''' </summary>
        Property EditValue As Object
        Event EditValueChanged As EventHandler
    End Interface

    Public Enum LabelAutoSizeMode
        [Default]
        None
        Horizontal
    End Enum

    Friend Module EditorLook
        Friend Function FlatFor(style As BorderStyles) As FlatStyle
            Return If(style = BorderStyles.Default OrElse style = BorderStyles.Office2003, FlatStyle.Standard, FlatStyle.Flat)
        End Function
        Friend Function BorderFor(style As BorderStyles) As BorderStyle
            Return If(style = BorderStyles.NoBorder, System.Windows.Forms.BorderStyle.None, System.Windows.Forms.BorderStyle.FixedSingle)
        End Function
    End Module

    Public Class FormIconOptions
        Private ReadOnly _form As Form
        Friend Sub New(f As Form)
            _form = f
        End Sub
        Public Property Icon As Icon
            Get
                Return _form.Icon
            End Get
            Set(value As Icon)
                _form.Icon = value
            End Set
        End Property
    End Class

    Public Class XtraForm
        Inherits Form
        Public ReadOnly Property Appearance As New AppearanceObject()
        Public ReadOnly Property IconOptions As FormIconOptions
        Public Sub New()
            IconOptions = New FormIconOptions(Me)
            AddHandler Appearance.Changed, Sub() Appearance.ApplyTo(Me)
        End Sub
        ' Mono's Windows Forms has no Control.DeviceDpi / LogicalToDeviceUnits (.NET 4.7): the forms built on
        ' this one read them, so they are answered here from the screen's resolution.
        Public Shadows ReadOnly Property DeviceDpi As Integer
            Get
                Using g = CreateGraphics()
                    Return CInt(g.DpiX)
                End Using
            End Get
        End Property
        Public Shadows Function LogicalToDeviceUnits(value As Integer) As Integer
            Return CInt(value * DeviceDpi / 96.0)
        End Function
    End Class

    Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize
        Private _border As BorderStyles
        Public ReadOnly Property Appearance As New AppearanceObject()
        Public Sub New()
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            AddHandler Appearance.Changed, Sub() Appearance.ApplyTo(Me)
        End Sub
        Public Shadows Property BorderStyle As BorderStyles
            Get
                Return _border
            End Get
            Set(value As BorderStyles)
                _border = value
                MyBase.BorderStyle = BorderFor(value)
            End Set
        End Property
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            SuspendLayout()
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ResumeLayout()
        End Sub
    End Class

    ' A panel with a caption bar (a WinForms group box); AppearanceCaption sets the caption's font and colour.
    Public Class GroupControl
        Inherits GroupBox
        Public ReadOnly Property Appearance As New AppearanceObject()
        Public ReadOnly Property AppearanceCaption As New AppearanceObject()
        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            AddHandler Appearance.Changed, Sub() Appearance.ApplyTo(Me)
            AddHandler AppearanceCaption.Changed, Sub()
                                                      PerformLayout()
                                                      Invalidate()
                                                  End Sub
        End Sub
        Private ReadOnly Property CaptionFont As Font
            Get
                Return If(AppearanceCaption.Options.UseFont AndAlso AppearanceCaption.Font IsNot Nothing, AppearanceCaption.Font, Font)
            End Get
        End Property
        Private ReadOnly Property CaptionHeight As Integer
            Get
                Return CaptionFont.Height + 10
            End Get
        End Property
        Public Overrides ReadOnly Property DisplayRectangle As Rectangle
            Get
                Return New Rectangle(1 + Padding.Left, CaptionHeight + 1 + Padding.Top,
                                     Math.Max(0, Width - 2 - Padding.Horizontal), Math.Max(0, Height - CaptionHeight - 2 - Padding.Vertical))
            End Get
        End Property
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.Clear(BackColor)
            Dim h = CaptionHeight
            Dim fore = If(AppearanceCaption.Options.UseForeColor, AppearanceCaption.ForeColor, ForeColor)
            If AppearanceCaption.Options.UseBackColor Then
                Using br As New SolidBrush(AppearanceCaption.BackColor)
                    e.Graphics.FillRectangle(br, 0, 0, Width, h)
                End Using
            End If
            TextRenderer.DrawText(e.Graphics, Text, CaptionFont, New Rectangle(6, 0, Math.Max(0, Width - 12), h), fore,
                                  TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, h, Width, h)
            e.Graphics.DrawRectangle(SystemPens.ControlDark, 0, 0, Width - 1, Height - 1)
        End Sub
    End Class

    Public Class LabelControl
        Inherits Label
        Private _mode As LabelAutoSizeMode = LabelAutoSizeMode.Default
        Public ReadOnly Property Appearance As New AppearanceObject()
        Public Sub New()
            AutoSize = True
            AddHandler Appearance.Changed, AddressOf ApplyAppearance
        End Sub
        Private Sub ApplyAppearance(sender As Object, e As EventArgs)
            Appearance.ApplyTo(Me)
            If Appearance.Options.UseTextOptions Then TextAlign = Appearance.TextOptions.ToContentAlignment(ContentAlignment.TopLeft)
            If Appearance.TextOptions.Trimming = Trimming.EllipsisCharacter Then AutoEllipsis = True
        End Sub
        Public Shadows Property AutoSizeMode As LabelAutoSizeMode
            Get
                Return _mode
            End Get
            Set(value As LabelAutoSizeMode)
                _mode = value
                AutoSize = value = LabelAutoSizeMode.Default OrElse value = LabelAutoSizeMode.Horizontal
            End Set
        End Property
        Public Function CalcBestSize() As Size
            Return GetPreferredSize(Size.Empty)
        End Function
    End Class

    Public Class BaseButton
        Inherits Button
    End Class

    ' A push button; Appearance sets its normal look, AppearanceHovered the look under the mouse.
    Public Class SimpleButton
        Inherits BaseButton
        ' Clicks also when AllowFocus is off (the WinForms PerformClick needs a selectable button).
        Public Shadows Sub PerformClick()
            If Enabled AndAlso Visible Then OnClick(EventArgs.Empty)
        End Sub
        Private Shared ReadOnly Tips As New ToolTip()
        Private _style As BorderStyles
        Private _tip As String = ""
        Private _hover As Boolean
        Public ReadOnly Property Appearance As New AppearanceObject()
        Public ReadOnly Property AppearanceHovered As New AppearanceObject()
        Public ReadOnly Property AppearanceDisabled As New AppearanceObject()

        Public Sub New()
            UseVisualStyleBackColor = False
            AddHandler Appearance.Changed, Sub() ApplyLook()
            AddHandler AppearanceHovered.Changed, Sub() ApplyLook()
            AddHandler AppearanceDisabled.Changed, Sub() ApplyLook()
        End Sub

        Private Sub ApplyLook()
            Dim a As AppearanceObject = Appearance
            If Not Enabled AndAlso (AppearanceDisabled.Options.UseBackColor OrElse AppearanceDisabled.Options.UseForeColor) Then a = AppearanceDisabled
            If _hover AndAlso Enabled AndAlso (AppearanceHovered.Options.UseBackColor OrElse AppearanceHovered.Options.UseForeColor) Then
                Appearance.ApplyTo(Me)
                a = AppearanceHovered
            End If
            a.ApplyTo(Me)
            If Appearance.Options.UseTextOptions Then TextAlign = Appearance.TextOptions.ToContentAlignment(ContentAlignment.MiddleCenter)
            If Appearance.Options.UseBorderColor Then FlatAppearance.BorderColor = Appearance.BorderColor
        End Sub

        Protected Overrides Sub OnMouseEnter(e As EventArgs)
            _hover = True : ApplyLook()
            MyBase.OnMouseEnter(e)
        End Sub
        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            _hover = False
            If Not Appearance.Options.UseBackColor Then BackColor = Color.Empty
            If Not Appearance.Options.UseForeColor Then ForeColor = Color.Empty
            ApplyLook()
            MyBase.OnMouseLeave(e)
        End Sub
        Protected Overrides Sub OnEnabledChanged(e As EventArgs)
            MyBase.OnEnabledChanged(e)
            ApplyLook()
        End Sub

        Public Property ButtonStyle As BorderStyles
            Get
                Return _style
            End Get
            Set(value As BorderStyles)
                _style = value
                FlatStyle = FlatFor(value)
                FlatAppearance.BorderSize = If(value = BorderStyles.NoBorder, 0, 1)
            End Set
        End Property
        Public Property ToolTip As String
            Get
                Return _tip
            End Get
            Set(value As String)
                _tip = value
                Tips.SetToolTip(Me, value)
            End Set
        End Property
        Public Property AllowFocus As Boolean
            Get
                Return GetStyle(ControlStyles.Selectable)
            End Get
            Set(value As Boolean)
                SetStyle(ControlStyles.Selectable, value)
                TabStop = value
            End Set
        End Property
    End Class

    ' A one-line text box. EditValue is its text.
    Public Class TextEdit
        Inherits TextBox
        Implements BaseEdit
        Public ReadOnly Property Properties As RepositoryItemTextEdit
        Public Event EditValueChanged As EventHandler Implements BaseEdit.EditValueChanged

        Public Sub New()
            Me.New(New RepositoryItemTextEdit())
        End Sub
        Protected Sub New(props As RepositoryItemTextEdit)
            Properties = props
            AddHandler Properties.PropertiesChanged, Sub() ApplyProperties()
        End Sub

        Protected Overridable Sub ApplyProperties()
            Dim p = Properties
            MyBase.ReadOnly = p.ReadOnly
            If p.PasswordChar <> Nothing Then PasswordChar = p.PasswordChar
            ' A MaxLength of 0 or less, which DevExpress takes as no limit, becomes the WinForms
            ' default of 32767 characters.
            MaxLength = If(p.MaxLength > 0, p.MaxLength, 32767)
            BorderStyle = BorderFor(p.BorderStyle)
            If p.ReadOnly AndAlso (p.AppearanceReadOnly.Options.UseBackColor OrElse p.AppearanceReadOnly.Options.UseForeColor OrElse p.AppearanceReadOnly.Options.UseFont) Then
                p.Appearance.ApplyTo(Me)
                p.AppearanceReadOnly.ApplyTo(Me)
            Else
                p.Appearance.ApplyTo(Me)
            End If
            If p.Appearance.Options.UseTextOptions Then
                Dim h = p.Appearance.TextOptions.HAlignment
                TextAlign = If(h = HorzAlignment.Center, HorizontalAlignment.Center, If(h = HorzAlignment.Far, HorizontalAlignment.Right, HorizontalAlignment.Left))
            End If
        End Sub

        ''' <summary>
        ''' This always reads back as a string: setting Nothing or DBNull gives an empty string
        ''' afterwards, whereas a DevExpress TextEdit keeps the value as it was set.
        ''' </summary>
        Public Property EditValue As Object Implements BaseEdit.EditValue
            Get
                Return Text
            End Get
            Set(value As Object)
                Text = If(value Is Nothing OrElse value Is DBNull.Value, "", value.ToString())
            End Set
        End Property

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class MemoEdit
        Inherits TextEdit
        Public Sub New()
            MyBase.New(New RepositoryItemMemoEdit())
            Multiline = True
            ScrollBars = ScrollBars.Vertical
            AcceptsReturn = True
        End Sub
        Public Shadows ReadOnly Property Properties As RepositoryItemMemoEdit
            Get
                Return DirectCast(MyBase.Properties, RepositoryItemMemoEdit)
            End Get
        End Property
    End Class

    ' A drop-down list. Properties.Items is mirrored into the WinForms list; EditValue is the chosen item
    ' (or the typed text when the text editor is on).
    Public Class ComboBoxEdit
        Inherits ComboBox
        Implements BaseEdit
        Private _value As Object
        Private _syncing, _readOnlyOff As Boolean
        Public ReadOnly Property Properties As New RepositoryItemComboBox()
        Public Event EditValueChanged As EventHandler Implements BaseEdit.EditValueChanged

        Public Sub New()
            Properties.Items.Owner = Me
            AddHandler Properties.PropertiesChanged, Sub() ApplyProperties()
            ApplyProperties()
        End Sub

        Private Sub ApplyProperties()
            Dim p = Properties
            DropDownStyle = If(p.TextEditStyle = TextEditStyles.Standard, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)
            MaxDropDownItems = Math.Max(1, Math.Min(100, p.DropDownRows))
            FlatStyle = FlatFor(p.BorderStyle)
            ' ReadOnly disables the whole control here, which greys it out and keeps it from
            ' taking focus, while a read-only DevExpress editor stays enabled.
            If p.ReadOnly Then
                Enabled = False : _readOnlyOff = True
            ElseIf _readOnlyOff Then
                Enabled = True : _readOnlyOff = False
            End If
            p.Appearance.ApplyTo(Me)
            DrawMode = If(p.HasDrawItem, DrawMode.OwnerDrawFixed, DrawMode.Normal)
            FormattingEnabled = True
            If p.HasCustomDisplayText Then RefreshItems()
        End Sub

        ' Changes the WinForms list for Properties.Items; the value stays, and an item equal to it is shown.
        Friend Sub ChangeItems(a As Action)
            Dim was = _syncing
            _syncing = True
            Try
                a()
                If SelectedIndex < 0 AndAlso _value IsNot Nothing AndAlso _value IsNot DBNull.Value Then
                    For i = 0 To Items.Count - 1
                        If Items(i) IsNot Nothing AndAlso Items(i).ToString() = _value.ToString() Then SelectedIndex = i : Exit For
                    Next
                End If
            Finally
                _syncing = was
            End Try
        End Sub

        Public Property EditValue As Object Implements BaseEdit.EditValue
            Get
                Return _value
            End Get
            Set(value As Object)
                If Object.Equals(_value, value) Then Return
                _value = value
                _syncing = True
                Try
                    Dim idx = -1
                    If value IsNot Nothing AndAlso value IsNot DBNull.Value Then
                        idx = Properties.Items.IndexOf(value)
                        If idx < 0 Then
                            For i = 0 To Properties.Items.Count - 1
                                If Properties.Items(i) IsNot Nothing AndAlso Properties.Items(i).ToString() = value.ToString() Then idx = i : Exit For
                            Next
                        End If
                    End If
                    If idx < Items.Count Then SelectedIndex = idx
                    ' A value that matches no item is shown only when typing is allowed. With the
                    ' text editor off, the box stays blank although EditValue holds the value,
                    ' unlike DevExpress, which displays any EditValue.
                    If idx < 0 AndAlso DropDownStyle = ComboBoxStyle.DropDown Then Text = If(value Is Nothing OrElse value Is DBNull.Value, "", value.ToString())
                Finally
                    _syncing = False
                End Try
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            Dim changed = False
            If Not _syncing Then
                Dim nv = If(SelectedIndex >= 0, SelectedItem, Nothing)
                If Not Object.Equals(nv, _value) Then _value = nv : changed = True
            End If
            MyBase.OnSelectedIndexChanged(e)
            If changed Then RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            If Not _syncing AndAlso DropDownStyle = ComboBoxStyle.DropDown AndAlso SelectedIndex < 0 AndAlso Not Object.Equals(_value, Text) Then
                _value = Text
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End If
        End Sub

        Protected Overrides Sub OnFormat(e As ListControlConvertEventArgs)
            MyBase.OnFormat(e)
            If Properties.HasCustomDisplayText Then
                Dim a As New CustomDisplayTextEventArgs(e.ListItem, If(e.Value Is Nothing, "", e.Value.ToString()))
                Properties.RaiseCustomDisplayText(Me, a)
                e.Value = a.DisplayText
            End If
        End Sub

        Protected Overrides Sub OnDrawItem(e As DrawItemEventArgs)
            If e.Index < 0 OrElse e.Index >= Items.Count Then MyBase.OnDrawItem(e) : Return
            Dim a As New ListBoxDrawItemEventArgs(e.Graphics, e.Bounds, e.Index, Items(e.Index), e.State)
            Properties.RaiseDrawItem(Me, a)
            If Not a.Handled Then
                e.DrawBackground()
                TextRenderer.DrawText(e.Graphics, GetItemText(Items(e.Index)), e.Font, e.Bounds, e.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
                e.DrawFocusRectangle()
            End If
            MyBase.OnDrawItem(e)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            If Not Properties.AllowMouseWheel AndAlso TypeOf e Is HandledMouseEventArgs Then
                DirectCast(e, HandledMouseEventArgs).Handled = True
                Return
            End If
            MyBase.OnMouseWheel(e)
        End Sub
    End Class

    Public Class CheckEdit
        Inherits CheckBox
        Implements BaseEdit
        Public ReadOnly Property Properties As New RepositoryItemCheckEdit()
        Public Event EditValueChanged As EventHandler Implements BaseEdit.EditValueChanged
        Public Sub New()
            AutoSize = True
            AddHandler Properties.PropertiesChanged, Sub()
                                                         ' As in ComboBoxEdit, ReadOnly disables the check
                                                         ' box rather than leaving it enabled but fixed.
                                                         Enabled = Not Properties.ReadOnly
                                                         Properties.Appearance.ApplyTo(Me)
                                                     End Sub
        End Sub
        Public Property EditValue As Object Implements BaseEdit.EditValue
            Get
                Return Checked
            End Get
            Set(value As Object)
                ' Nothing and DBNull become unchecked, and the getter always returns a Boolean, so
                ' they read back as False; DevExpress keeps the value that was set.
                Checked = value IsNot Nothing AndAlso value IsNot DBNull.Value AndAlso CBool(value)
            End Set
        End Property
        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            MyBase.OnCheckedChanged(e)
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ' A date picker. An empty EditValue shows a blank box.
    Public Class DateEdit
        Inherits DateTimePicker
        Implements BaseEdit
        Private _empty As Boolean
        Public ReadOnly Property Properties As New RepositoryItemDateEdit()
        Public Event EditValueChanged As EventHandler Implements BaseEdit.EditValueChanged
        Public Sub New()
            Format = DateTimePickerFormat.Short
            AddHandler Properties.PropertiesChanged, Sub() ApplyFormat()
        End Sub

        Private Sub ApplyFormat()
            Dim f = Properties.DisplayFormat.FormatString
            If String.IsNullOrEmpty(f) AndAlso Properties.Mask.UseMaskAsDisplayFormat Then f = Properties.Mask.EditMask
            If _empty Then
                Format = DateTimePickerFormat.Custom : CustomFormat = " "
            ElseIf Not String.IsNullOrEmpty(f) AndAlso f.Length > 1 Then
                Format = DateTimePickerFormat.Custom : CustomFormat = f
            Else
                Format = DateTimePickerFormat.Short
            End If
            ' ReadOnly disables the picker here too, unlike a read-only DevExpress DateEdit.
            Enabled = Not Properties.ReadOnly
            Properties.Appearance.ApplyTo(Me)
        End Sub
        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            ApplyFormat()
        End Sub

        ''' <summary>
        ''' While the box is empty, this still returns the picker's last date, where DevExpress
        ''' returns DateTime.MinValue.
        ''' </summary>
        Public Property DateTime As Date
            Get
                Return Value
            End Get
            Set(v As Date)
                EditValue = v
            End Set
        End Property

        Public Property EditValue As Object Implements BaseEdit.EditValue
            Get
                If _empty Then Return Nothing
                Return Value
            End Get
            Set(v As Object)
                Dim wasEmpty = _empty
                _empty = v Is Nothing OrElse v Is DBNull.Value OrElse (TypeOf v Is String AndAlso CStr(v) = "")
                If Not _empty Then
                    Dim d As Date = CDate(v)
                    ' Dates are clamped to the WinForms picker's MinDate and MaxDate, so a very
                    ' early date such as DateTime.MinValue is stored as MinDate, although
                    ' DevExpress accepts it.
                    If d < MinDate Then d = MinDate
                    If d > MaxDate Then d = MaxDate
                    If d = Value AndAlso wasEmpty Then ApplyFormat() : RaiseEvent EditValueChanged(Me, EventArgs.Empty) : Return
                    Value = d
                End If
                If wasEmpty <> _empty Then ApplyFormat()
                If _empty AndAlso Not wasEmpty Then RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnValueChanged(e As EventArgs)
            If _empty Then _empty = False : ApplyFormat()
            MyBase.OnValueChanged(e)
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class SpinEdit
        Inherits NumericUpDown
        Implements BaseEdit
        Public ReadOnly Property Properties As New RepositoryItemSpinEdit()
        Public Event EditValueChanged As EventHandler Implements BaseEdit.EditValueChanged
        Public Sub New()
            AddHandler Properties.PropertiesChanged, Sub() ApplyProperties()
            ApplyProperties()
        End Sub
        Private Sub ApplyProperties()
            Dim p = Properties
            ' A zero range means "no limit".
            If p.MinValue = 0D AndAlso p.MaxValue = 0D Then
                ' No limit becomes plus or minus one billion here, because NumericUpDown needs
                ' finite bounds; DevExpress applies no bound at all.
                Minimum = -1000000000D : Maximum = 1000000000D
            Else
                Minimum = p.MinValue : Maximum = Math.Max(p.MinValue, p.MaxValue)
            End If
            ' Fractional values always show exactly two decimals here, whereas DevExpress does not
            ' fix the count at two.
            DecimalPlaces = If(p.IsFloatValue, 2, 0)
            [ReadOnly] = p.ReadOnly
            p.Appearance.ApplyTo(Me)
        End Sub
        Public Property EditValue As Object Implements BaseEdit.EditValue
            Get
                Return Value
            End Get
            Set(v As Object)
                ' Nothing and DBNull become 0 here, whereas a DevExpress SpinEdit keeps a null
                ' EditValue and shows an empty box.
                Dim d As Decimal = If(v Is Nothing OrElse v Is DBNull.Value, 0D, CDec(v))
                Value = Math.Max(Minimum, Math.Min(Maximum, d))
            End Set
        End Property
        Protected Overrides Sub OnValueChanged(e As EventArgs)
            MyBase.OnValueChanged(e)
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ' Radio buttons, one per Properties.Items entry; EditValue is the chosen item's value.
    Public Class RadioGroup
        Inherits Panel
        Implements BaseEdit
        Private _index As Integer = -1
        Private _building As Boolean
        Public ReadOnly Property Properties As New RepositoryItemRadioGroup()
        Public Event EditValueChanged As EventHandler Implements BaseEdit.EditValueChanged
        Public Event SelectedIndexChanged As EventHandler
        Public Sub New()
            AddHandler Properties.PropertiesChanged, Sub() Rebuild()
        End Sub

        Private Sub Rebuild()
            _building = True
            SuspendLayout()
            Controls.Clear()
            Padding = Properties.Padding
            Properties.Appearance.ApplyTo(Me)
            Dim y = Padding.Top
            For i = 0 To Properties.Items.Count - 1
                Dim it = Properties.Items(i)
                Dim rb As New RadioButton With {.Text = it.Description, .AutoSize = True, .Tag = i,
                                                .Location = New Point(Padding.Left + 4, y), .Checked = i = _index}
                AddHandler rb.CheckedChanged, AddressOf OnRadio
                Controls.Add(rb)
                y += rb.PreferredSize.Height + 6
            Next
            ResumeLayout()
            _building = False
        End Sub

        Private Sub OnRadio(sender As Object, e As EventArgs)
            Dim rb = DirectCast(sender, RadioButton)
            If Not _building AndAlso rb.Checked Then SelectedIndex = CInt(rb.Tag)
        End Sub

        Public Property SelectedIndex As Integer
            Get
                Return _index
            End Get
            Set(value As Integer)
                If value < -1 OrElse value >= Properties.Items.Count Then value = -1
                If _index = value Then Return
                _index = value
                _building = True
                For Each rb As RadioButton In Controls.OfType(Of RadioButton)()
                    rb.Checked = CInt(rb.Tag) = value
                Next
                _building = False
                RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
                RaiseEvent EditValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property EditValue As Object Implements BaseEdit.EditValue
            Get
                Return If(_index >= 0 AndAlso _index < Properties.Items.Count, Properties.Items(_index).Value, Nothing)
            End Get
            Set(value As Object)
                Dim idx = -1
                For i = 0 To Properties.Items.Count - 1
                    If Object.Equals(Properties.Items(i).Value, value) Then idx = i : Exit For
                Next
                SelectedIndex = idx
            End Set
        End Property
    End Class

    Public Class CheckedListBoxControl
        Inherits CheckedListBox
        Public ReadOnly Property ItemCount As Integer
            Get
                Return Items.Count
            End Get
        End Property
        Public Function GetItemValue(index As Integer) As Object
            Return Items(index)
        End Function
    End Class

    ' Message box with the WinForms one behind it.
    Public NotInheritable Class XtraMessageBox
        Public Shared Function Show(text As String, Optional caption As String = "", Optional buttons As MessageBoxButtons = MessageBoxButtons.OK,
                                    Optional icon As MessageBoxIcon = MessageBoxIcon.None, Optional defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
            Return MessageBox.Show(text, caption, buttons, icon, defaultButton)
        End Function
        Public Shared Function Show(owner As IWin32Window, text As String, Optional caption As String = "", Optional buttons As MessageBoxButtons = MessageBoxButtons.OK,
                                    Optional icon As MessageBoxIcon = MessageBoxIcon.None, Optional defaultButton As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
            Return MessageBox.Show(owner, text, caption, buttons, icon, defaultButton)
        End Function
    End Class

    Public Class XtraInputBoxArgs
        Public Property Caption As String = ""
        Public Property Prompt As String = ""
        Public Property DefaultResponse As Object
        Public Property Editor As BaseEdit
        Public Property DefaultButtonIndex As Integer
        Public Property Owner As IWin32Window
    End Class

    ' A small modal form asking for one value; Nothing when cancelled.
    Public NotInheritable Class XtraInputBox
        Public Shared Function Show(prompt As String, title As String, defaultResponse As String) As String
            Dim r = Show(New XtraInputBoxArgs With {.Prompt = prompt, .Caption = title, .DefaultResponse = defaultResponse})
            Return If(r Is Nothing, Nothing, r.ToString())
        End Function

        Public Shared Function Show(args As XtraInputBoxArgs) As Object
            Dim editor As BaseEdit = If(args.Editor, New TextEdit())
            Dim ctl = DirectCast(editor, Control)
            Using f As New XtraForm With {.Text = args.Caption, .FormBorderStyle = FormBorderStyle.FixedDialog, .MaximizeBox = False, .MinimizeBox = False,
                                          .StartPosition = FormStartPosition.CenterParent, .ClientSize = New Size(360, 130), .ShowInTaskbar = False}
                Dim lbl As New Label With {.Text = args.Prompt, .Location = New Point(12, 12), .Size = New Size(336, 34)}
                ctl.Location = New Point(12, 50) : ctl.Width = 336
                Dim ok As New SimpleButton With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(192, 92), .Size = New Size(75, 26)}
                Dim cancel As New SimpleButton With {.Text = "Cancel", .DialogResult = DialogResult.Cancel, .Location = New Point(273, 92), .Size = New Size(75, 26)}
                f.Controls.AddRange({lbl, ctl, ok, cancel})
                f.AcceptButton = If(args.DefaultButtonIndex = 1, CType(cancel, IButtonControl), ok)
                f.CancelButton = cancel
                If args.DefaultResponse IsNot Nothing Then editor.EditValue = args.DefaultResponse
                Dim res = If(args.Owner IsNot Nothing, f.ShowDialog(args.Owner), f.ShowDialog())
                f.Controls.Remove(ctl)
                Return If(res = DialogResult.OK, editor.EditValue, Nothing)
            End Using
        End Function
    End Class
End Namespace

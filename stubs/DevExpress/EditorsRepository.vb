' Stand-in for the editor settings ("repository items"), editor buttons, item collections, masks and calendar
' helpers of the DevExpress WinForms library. Written from the program's calls. Shared base types for all stand-ins.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls

Namespace DevExpress.XtraEditors.Controls
    ''' <summary>
    ''' Flat and Style3D are missing here, though the DevExpress BorderStyles enum has both.
    ''' </summary>
    Public Enum BorderStyles
        [Default]
        NoBorder
        Simple
        HotFlat
        UltraFlat
        Office2003
    End Enum
    Public Enum TextEditStyles
        Standard
        DisableTextEditor
        HideTextEditor
    End Enum
    ''' <summary>
    ''' Only Combo is declared here, while the DevExpress enum also names other button kinds such as
    ''' Ellipsis, Close, Plus and Minus, so code using those does not compile against this stub.
    ''' </summary>
    Public Enum ButtonPredefines
        Combo
    End Enum

    Public Class EditorButton
        Public Property Kind As ButtonPredefines
        Public Sub New(kind As ButtonPredefines)
            Me.Kind = kind
        End Sub
    End Class

    Public Class EditorButtonCollection
        Inherits Collection(Of EditorButton)
        Public Sub AddRange(buttons As EditorButton())
            For Each b In buttons
                Add(b)
            Next
        End Sub
    End Class

    ' Items of a combo box; mirrored into the WinForms list of the editor that owns them (its EditValue stays).
    Public Class ComboBoxItemCollection
        Inherits Collection(Of Object)
        Friend Owner As ComboBoxEdit
        Private Sub OnOwner(a As Action)
            If Owner IsNot Nothing Then Owner.ChangeItems(a)
        End Sub
        Public Sub AddRange(items As Object())
            If Owner IsNot Nothing Then Owner.BeginUpdate()
            Try
                For Each it In items
                    Add(it)
                Next
            Finally
                If Owner IsNot Nothing Then Owner.EndUpdate()
            End Try
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As Object)
            MyBase.InsertItem(index, item)
            OnOwner(Sub() Owner.Items.Insert(index, item))
        End Sub
        Protected Overrides Sub SetItem(index As Integer, item As Object)
            MyBase.SetItem(index, item)
            OnOwner(Sub() Owner.Items(index) = item)
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            OnOwner(Sub() Owner.Items.RemoveAt(index))
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            OnOwner(Sub() Owner.Items.Clear())
        End Sub
    End Class

    Public Class RadioGroupItem
        Public Property Value As Object
        Public Property Description As String = ""
        Public Sub New(value As Object, description As String)
            Me.Value = value
            Me.Description = description
        End Sub
    End Class

    Public Class RadioGroupItemCollection
        Inherits Collection(Of RadioGroupItem)
        Friend Event ListChanged As EventHandler
        Public Sub AddRange(items As RadioGroupItem())
            For Each it In items
                Add(it)
            Next
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As RadioGroupItem)
            MyBase.InsertItem(index, item) : RaiseEvent ListChanged(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub SetItem(index As Integer, item As RadioGroupItem)
            MyBase.SetItem(index, item) : RaiseEvent ListChanged(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index) : RaiseEvent ListChanged(Me, EventArgs.Empty)
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems() : RaiseEvent ListChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ' Text shown for a value, as a handler may change it.
    Public Class CustomDisplayTextEventArgs
        Inherits EventArgs
        Public ReadOnly Property Value As Object
        Public Property DisplayText As String
        Public Sub New(value As Object, displayText As String)
            Me.Value = value
            Me.DisplayText = displayText
        End Sub
    End Class
    Public Delegate Sub CustomDisplayTextEventHandler(sender As Object, e As CustomDisplayTextEventArgs)

    ' Same as Calendar.CalendarAppearances (the callers import that namespace); kept here for the date navigator.
    Public Class CalendarAppearances
        Inherits Calendar.CalendarAppearances
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Mask
    ''' <summary>
    ''' The stub keeps only the mask text and the display-format switch. The DevExpress
    ''' MaskProperties also has a MaskType, which selects how EditMask is read. There is no such
    ''' setting here, so the mask text is stored but never applied.
    ''' </summary>
    Public Class MaskProperties
        Public Property EditMask As String = ""
        Public Property UseMaskAsDisplayFormat As Boolean
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Calendar
    ' Looks of the cells of a calendar (date navigator, date editor drop-down).
    Public Class CalendarAppearances
        Public ReadOnly Property CalendarHeader As New AppearanceObject()
        Public ReadOnly Property Header As New AppearanceObject()
        Public ReadOnly Property WeekDay As New AppearanceObject()
        Public ReadOnly Property WeekNumber As New AppearanceObject()
        Public ReadOnly Property DayCell As New AppearanceObject()
        Public ReadOnly Property DayCellHighlighted As New AppearanceObject()
        Public ReadOnly Property DayCellHoliday As New AppearanceObject()
        Public ReadOnly Property DayCellInactive As New AppearanceObject()
        Public ReadOnly Property DayCellPressed As New AppearanceObject()
        Public ReadOnly Property DayCellSelected As New AppearanceObject()
        Public ReadOnly Property DayCellToday As New AppearanceObject()
        Public ReadOnly Property DayCellSpecial As New AppearanceObject()
        Public ReadOnly Property DayCellSpecialHighlighted As New AppearanceObject()
        Public ReadOnly Property DayCellSpecialInactive As New AppearanceObject()
        Public ReadOnly Property DayCellSpecialPressed As New AppearanceObject()
        Public ReadOnly Property DayCellSpecialSelected As New AppearanceObject()
    End Class
    ' A day cell about to be drawn; DefaultDraw draws it the plain way, Handled stops the default drawing.
    Public Class CustomDrawDayNumberCellEventArgs
        Inherits EventArgs
        Private ReadOnly _defaultDraw As Action(Of CustomDrawDayNumberCellEventArgs)
        Public ReadOnly Property Cache As Utils.Drawing.GraphicsCache
        Public ReadOnly Property Bounds As Rectangle
        Public ReadOnly Property DateTime As Date
        Public ReadOnly Property Inactive As Boolean
        Public ReadOnly Property Selected As Boolean
        Public ReadOnly Property Today As Boolean
        Public Property Handled As Boolean
        Public Sub New(cache As Utils.Drawing.GraphicsCache, bounds As Rectangle, [date] As Date, inactive As Boolean, selected As Boolean,
                       defaultDraw As Action(Of CustomDrawDayNumberCellEventArgs))
            Me.Cache = cache : Me.Bounds = bounds : DateTime = [date] : Me.Inactive = inactive : Me.Selected = selected
            Today = [date].Date = Date.Today
            _defaultDraw = defaultDraw
        End Sub
        Public Sub DefaultDraw()
            If _defaultDraw IsNot Nothing Then _defaultDraw(Me)
        End Sub
    End Class
    Public Delegate Sub CustomDrawDayNumberCellEventHandler(sender As Object, e As CustomDrawDayNumberCellEventArgs)

    ' What lies under a point of a calendar.
    Public Class CalendarHitInfo
        Public ReadOnly Property HitDate As Date
        Public ReadOnly Property IsInCell As Boolean
        Public Sub New(hitDate As Date, inCell As Boolean)
            Me.HitDate = hitDate : IsInCell = inCell
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Repository
    ''' <summary>
    ''' The DevExpress CalendarView enum also has Classic, Vista and other views. Only these two
    ''' values exist in this stub.
    ''' </summary>
    Public Enum CalendarView
        [Default]
        ClassicNew
    End Enum

    ' Settings of an editor, kept apart from the control (as Properties, or as a grid column's editor).
    ' The owning control listens to PropertiesChanged and puts the settings into effect.
    Public Class RepositoryItem
        Inherits Component
        Implements ISupportInitialize
        Private _readOnly As Boolean
        Private _border As BorderStyles
        Private _init As Integer
        Public Event PropertiesChanged As EventHandler
        Public ReadOnly Property Appearance As New AppearanceObject()
        Public ReadOnly Property AppearanceReadOnly As New AppearanceObject()
        Public ReadOnly Property AppearanceDisabled As New AppearanceObject()

        Public Sub New()
            AddHandler Appearance.Changed, AddressOf OnChanged
            AddHandler AppearanceReadOnly.Changed, AddressOf OnChanged
            AddHandler AppearanceDisabled.Changed, AddressOf OnChanged
        End Sub
        Private Sub OnChanged(sender As Object, e As EventArgs)
            OnPropertiesChanged()
        End Sub
        Protected Sub OnPropertiesChanged()
            If _init = 0 Then RaiseEvent PropertiesChanged(Me, EventArgs.Empty)
        End Sub

        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(value As Boolean)
                _readOnly = value : OnPropertiesChanged()
            End Set
        End Property
        Public Property BorderStyle As BorderStyles
            Get
                Return _border
            End Get
            Set(value As BorderStyles)
                _border = value : OnPropertiesChanged()
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _init += 1
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If _init > 0 Then _init -= 1
            OnPropertiesChanged()
        End Sub
        Public Sub BeginUpdate()
            BeginInit()
        End Sub
        Public Sub EndUpdate()
            EndInit()
        End Sub
    End Class

    Public Class RepositoryItemCollection
        Inherits Collection(Of RepositoryItem)
        Public Sub AddRange(items As RepositoryItem())
            For Each it In items
                Add(it)
            Next
        End Sub
    End Class

    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem
        Private _pwd As Char, _max As Integer
        Public Property NullValuePrompt As String = ""
        Public Property NullValuePromptShowForEmptyValue As Boolean
        Public ReadOnly Property Mask As New Mask.MaskProperties()
        Public ReadOnly Property DisplayFormat As New FormatInfo()
        Public ReadOnly Property EditFormat As New FormatInfo()
        Public Property PasswordChar As Char
            Get
                Return _pwd
            End Get
            Set(value As Char)
                _pwd = value : OnPropertiesChanged()
            End Set
        End Property
        Public Property MaxLength As Integer
            Get
                Return _max
            End Get
            Set(value As Integer)
                _max = value : OnPropertiesChanged()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The memo settings add nothing to the text-edit settings here. DevExpress's
    ''' RepositoryItemMemoEdit adds its own members, such as ScrollBars and WordWrap.
    ''' </summary>
    Public Class RepositoryItemMemoEdit
        Inherits RepositoryItemTextEdit
    End Class

    Public Class RepositoryItemButtonEdit
        Inherits RepositoryItemTextEdit
        Private _style As TextEditStyles
        Public ReadOnly Property Buttons As New EditorButtonCollection()
        Public Property TextEditStyle As TextEditStyles
            Get
                Return _style
            End Get
            Set(value As TextEditStyles)
                _style = value : OnPropertiesChanged()
            End Set
        End Property
    End Class

    ' An item drawn by a handler in a drop-down list.
    Public Class ListBoxDrawItemEventArgs
        Inherits EventArgs
        Public ReadOnly Property Graphics As Graphics
        Public ReadOnly Property Bounds As Rectangle
        Public ReadOnly Property Index As Integer
        Public ReadOnly Property Item As Object
        Public ReadOnly Property State As DrawItemState
        Public ReadOnly Property Appearance As New AppearanceObject()
        Public Property Handled As Boolean
        Public Sub New(g As Graphics, bounds As Rectangle, index As Integer, item As Object, state As DrawItemState)
            Graphics = g : Me.Bounds = bounds : Me.Index = index : Me.Item = item : Me.State = state
        End Sub
    End Class
    Public Delegate Sub ListBoxDrawItemEventHandler(sender As Object, e As ListBoxDrawItemEventArgs)

    Public Class RepositoryItemComboBox
        Inherits RepositoryItemButtonEdit
        Private _rows As Integer = 7
        Public ReadOnly Property Items As New ComboBoxItemCollection()
        Public ReadOnly Property AppearanceDropDown As New AppearanceObject()
        Public Property AllowMouseWheel As Boolean = True
        Private _customDisplayText As CustomDisplayTextEventHandler
        Private _drawItem As ListBoxDrawItemEventHandler
        ' Adding a handler tells the editor, which then draws (or formats) its items through it.
        Public Custom Event CustomDisplayText As CustomDisplayTextEventHandler
            AddHandler(value As CustomDisplayTextEventHandler)
                _customDisplayText = CType([Delegate].Combine(_customDisplayText, value), CustomDisplayTextEventHandler) : OnPropertiesChanged()
            End AddHandler
            RemoveHandler(value As CustomDisplayTextEventHandler)
                _customDisplayText = CType([Delegate].Remove(_customDisplayText, value), CustomDisplayTextEventHandler) : OnPropertiesChanged()
            End RemoveHandler
            RaiseEvent(sender As Object, e As CustomDisplayTextEventArgs)
                If _customDisplayText IsNot Nothing Then _customDisplayText(sender, e)
            End RaiseEvent
        End Event
        Public Custom Event DrawItem As ListBoxDrawItemEventHandler
            AddHandler(value As ListBoxDrawItemEventHandler)
                _drawItem = CType([Delegate].Combine(_drawItem, value), ListBoxDrawItemEventHandler) : OnPropertiesChanged()
            End AddHandler
            RemoveHandler(value As ListBoxDrawItemEventHandler)
                _drawItem = CType([Delegate].Remove(_drawItem, value), ListBoxDrawItemEventHandler) : OnPropertiesChanged()
            End RemoveHandler
            RaiseEvent(sender As Object, e As ListBoxDrawItemEventArgs)
                If _drawItem IsNot Nothing Then _drawItem(sender, e)
            End RaiseEvent
        End Event
        Public Sub New()
            AddHandler AppearanceDropDown.Changed, Sub() OnPropertiesChanged()
        End Sub
        Public Property DropDownRows As Integer
            Get
                Return _rows
            End Get
            Set(value As Integer)
                _rows = value : OnPropertiesChanged()
            End Set
        End Property
        Friend ReadOnly Property HasDrawItem As Boolean
            Get
                Return _drawItem IsNot Nothing
            End Get
        End Property
        Friend ReadOnly Property HasCustomDisplayText As Boolean
            Get
                Return _customDisplayText IsNot Nothing
            End Get
        End Property
        Friend Sub RaiseCustomDisplayText(sender As Object, e As CustomDisplayTextEventArgs)
            RaiseEvent CustomDisplayText(sender, e)
        End Sub
        Friend Sub RaiseDrawItem(sender As Object, e As ListBoxDrawItemEventArgs)
            RaiseEvent DrawItem(sender, e)
        End Sub
    End Class

    Public Class RepositoryItemTimeEdit
        Inherits RepositoryItemButtonEdit
    End Class

    Public Class RepositoryItemDateEdit
        Inherits RepositoryItemButtonEdit
        Public ReadOnly Property CalendarTimeProperties As New RepositoryItemTimeEdit()
        Public Property CalendarView As CalendarView
        Public Property VistaDisplayMode As DefaultBoolean = DefaultBoolean.Default
    End Class

    Public Class RepositoryItemSpinEdit
        Inherits RepositoryItemButtonEdit
        Private _min, _max As Decimal
        Private _float As Boolean = True
        Public Property MinValue As Decimal
            Get
                Return _min
            End Get
            Set(value As Decimal)
                _min = value : OnPropertiesChanged()
            End Set
        End Property
        Public Property MaxValue As Decimal
            Get
                Return _max
            End Get
            Set(value As Decimal)
                _max = value : OnPropertiesChanged()
            End Set
        End Property
        Public Property IsFloatValue As Boolean
            Get
                Return _float
            End Get
            Set(value As Boolean)
                _float = value : OnPropertiesChanged()
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The check-editor settings are empty here. DevExpress's RepositoryItemCheckEdit has a
    ''' caption, a check style, and the values used for the checked and unchecked states.
    ''' </summary>
    Public Class RepositoryItemCheckEdit
        Inherits RepositoryItem
    End Class

    Public Class RepositoryItemRadioGroup
        Inherits RepositoryItem
        Private _pad As Padding
        Public ReadOnly Property Items As New RadioGroupItemCollection()
        Public Sub New()
            AddHandler Items.ListChanged, Sub() OnPropertiesChanged()
        End Sub
        Public Property Padding As Padding
            Get
                Return _pad
            End Get
            Set(value As Padding)
                _pad = value : OnPropertiesChanged()
            End Set
        End Property
    End Class
End Namespace

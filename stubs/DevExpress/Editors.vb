' Stand-in for DevExpress WinForms editors (DevExpress.XtraEditors): each control derives from the
' nearest WinForms control, so the program's designer files run unchanged and the forms really work.
Imports DevExpress.Utils
Imports DevExpress.LookAndFeel
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraEditors.TableLayout

Namespace DevExpress.XtraEditors
    Public Enum FormBorderEffect
        [Default]
        None
        Shadow
        Glow
    End Enum
    Public Enum RadioGroupItemsLayout
        [Default]
        Column
        Flow
    End Enum
    Public Enum RadioItemHorzAlignment
        [Default]
        Near
        Center
        Far
    End Enum
    Public Enum LabelAutoSizeMode
        [Default]
        None
        Horizontal
        Vertical
    End Enum
    Public Enum TileItemContentAlignment
        [Default]
        MiddleCenter
        MiddleLeft
    End Enum
    Public Enum TileItemImageScaleMode
        [Default]
        ZoomInside
        ZoomOutside
    End Enum

    Public Class FormIconOptions
        Private ReadOnly _form As Form
        Public Sub New(form As Form)
            _form = form
        End Sub
        Public Property Image As Image
        Public Property Icon As Icon
            Get
                Return _form.Icon
            End Get
            Set(value As Icon)
                If value IsNot Nothing Then _form.Icon = value
            End Set
        End Property
    End Class

    Public Class XtraForm
        Inherits Form
        Public Sub New()
            IconOptions = New FormIconOptions(Me)
            Appearance = New AppearanceObject(Me)
        End Sub
        Public ReadOnly Property IconOptions As FormIconOptions
        Public ReadOnly Property Appearance As AppearanceObject
        ''' <summary>
        ''' Held only: the form draws no shadow or glow, unlike DevExpress, where this property sets
        ''' the form's border effect.
        ''' </summary>
        Public Property FormBorderEffect As FormBorderEffect
        Public Sub SetFormAssistant(assistant As DevExpress.XtraBars.FormAssistant)
        End Sub
    End Class

    Public NotInheritable Class XtraMessageBox
        ''' <summary>
        ''' Shows the standard Windows Forms message box, not a skinned DevExpress one.
        ''' </summary>
        Public Shared Function Show(text As String, caption As String, buttons As MessageBoxButtons, icon As MessageBoxIcon) As DialogResult
            Return MessageBox.Show(text, caption, buttons, icon)
        End Function
    End Class

    Public Class XtraScrollableControl
        Inherits Panel
        Public Sub New()
            AutoScroll = True
            Appearance = New AppearanceObject(Me)
        End Sub
        Public ReadOnly Property Appearance As AppearanceObject
        Public Property AllowTouchScroll As Boolean
        Public Property InvertTouchScroll As Boolean
    End Class

    Public Class LabelControl
        Inherits Label
        Public Sub New()
            Appearance = New AppearanceObject(Me)
        End Sub
        Public ReadOnly Property Appearance As AppearanceObject
        ''' <summary>
        ''' Held only: the label's size follows Label.AutoSize instead, while in DevExpress this
        ''' mode decides whether the label grows horizontally, vertically or not at all.
        ''' </summary>
        Public Property AutoSizeMode As LabelAutoSizeMode
    End Class

    Public Class SimpleButton
        Inherits Button
        Public Sub New()
            Appearance = New AppearanceObject(Me)
        End Sub
        Public ReadOnly Property Appearance As AppearanceObject
    End Class

    Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize
        Public Sub New()
            Appearance = New AppearanceObject(Me)
        End Sub
        Public ReadOnly Property Appearance As AppearanceObject
        Public Shadows Property BorderStyle As BorderStyles
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>The editors' Properties: appearance and buttons held, the rest set by each editor.</summary>
    Public Class RepositoryItem
        Implements ISupportInitialize
        Protected ReadOnly Owner As Control
        Public Sub New(owner As Control)
            Me.Owner = owner
            Appearance = New AppearanceObject(owner)
        End Sub
        Public ReadOnly Property Appearance As AppearanceObject
        ''' <summary>
        ''' Held only: no skin or style reaches the owner control, unlike DevExpress, where
        ''' look-and-feel settings change how the editor is painted.
        ''' </summary>
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel
        Public ReadOnly Property Buttons As New List(Of EditorButton)
        Public Overridable Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem
        Public Sub New(owner As TextBox)
            MyBase.New(owner)
        End Sub
        Public Property UseSystemPasswordChar As Boolean
            Get
                Return DirectCast(Owner, TextBox).UseSystemPasswordChar
            End Get
            Set(value As Boolean)
                DirectCast(Owner, TextBox).UseSystemPasswordChar = value
            End Set
        End Property
    End Class

    Public Class TextEdit
        Inherits TextBox
        Public Event EditValueChanged As EventHandler
        Public Sub New()
            Properties = New RepositoryItemTextEdit(Me)
        End Sub
        Public ReadOnly Property Properties As RepositoryItemTextEdit
        ''' <summary>
        ''' Always reads back as the Text string, so a number set here comes back as a string,
        ''' whereas DevExpress keeps the object that was set.
        ''' </summary>
        Public Property EditValue As Object
            Get
                Return Text
            End Get
            Set(value As Object)
                Text = If(value Is Nothing, "", value.ToString())
            End Set
        End Property
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            RaiseEvent EditValueChanged(Me, e)
        End Sub
    End Class

    Public Class ButtonEdit
        Inherits TextEdit
        Public Event ButtonClick(sender As Object, e As ButtonPressedEventArgs)
        ''' <summary>
        ''' One fixed "..." button is shown whatever Properties.Buttons holds. A click reports the
        ''' first entry of Buttons, or a new EditorButton when Buttons is empty. DevExpress draws
        ''' one button per entry and reports the one pressed.
        ''' </summary>
        Private ReadOnly _button As New Button With {.Text = "...", .Dock = DockStyle.Right, .Width = 24, .Cursor = Cursors.Default}
        Public Sub New()
            Controls.Add(_button)
            AddHandler _button.Click, Sub() RaiseEvent ButtonClick(Me, New ButtonPressedEventArgs(If(Properties.Buttons.Count > 0, Properties.Buttons(0), New EditorButton())))
        End Sub
    End Class

    Public Class RepositoryItemComboBox
        Inherits RepositoryItem
        Public Sub New(owner As ComboBox)
            MyBase.New(owner)
        End Sub
        Public ReadOnly Property Items As ComboBox.ObjectCollection
            Get
                Return DirectCast(Owner, ComboBox).Items
            End Get
        End Property
        Public Property TextEditStyle As TextEditStyles
            Get
                Return If(DirectCast(Owner, ComboBox).DropDownStyle = ComboBoxStyle.DropDownList, TextEditStyles.DisableTextEditor, TextEditStyles.Standard)
            End Get
            Set(value As TextEditStyles)
                DirectCast(Owner, ComboBox).DropDownStyle = If(value = TextEditStyles.Standard, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)
            End Set
        End Property
    End Class

    Public Class ComboBoxEdit
        Inherits ComboBox
        Public Event EditValueChanged As EventHandler
        Public Sub New()
            Properties = New RepositoryItemComboBox(Me)
        End Sub
        Public ReadOnly Property Properties As RepositoryItemComboBox
        ''' <summary>An index outside the list clears the selection instead of throwing.</summary>
        Public Overrides Property SelectedIndex As Integer
            Get
                Return MyBase.SelectedIndex
            End Get
            Set(value As Integer)
                MyBase.SelectedIndex = If(value >= 0 AndAlso value < Items.Count, value, -1)
            End Set
        End Property
        Private _looseText As String = ""
        ''' <summary>A text set from code selects the matching item; with a fixed list, other text is still kept.</summary>
        Public Overrides Property Text As String
            Get
                Return If(DropDownStyle = ComboBoxStyle.DropDownList AndAlso SelectedIndex < 0, _looseText, MyBase.Text)
            End Get
            Set(value As String)
                Dim i As Integer = FindStringExact(value)
                _looseText = If(value, "")
                If i >= 0 Then
                    SelectedIndex = i
                ElseIf DropDownStyle = ComboBoxStyle.DropDownList Then
                    SelectedIndex = -1
                Else
                    MyBase.Text = value
                End If
            End Set
        End Property
        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            RaiseEvent EditValueChanged(Me, e)
        End Sub
    End Class

    Public Class RepositoryItemCheckEdit
        Inherits RepositoryItem
        Public Sub New(owner As CheckBox)
            MyBase.New(owner)
        End Sub
        Public Property Caption As String
            Get
                Return Owner.Text
            End Get
            Set(value As String)
                Owner.Text = value
            End Set
        End Property
    End Class

    Public Class CheckEdit
        Inherits CheckBox
        Public Sub New()
            Properties = New RepositoryItemCheckEdit(Me)
        End Sub
        Public ReadOnly Property Properties As RepositoryItemCheckEdit
    End Class

    Public Class RepositoryItemToggleSwitch
        Inherits RepositoryItemCheckEdit
        Private _onText As String = "On", _offText As String = "Off"
        Public Sub New(owner As CheckBox)
            MyBase.New(owner)
        End Sub
        Public Property AllowFocused As Boolean
        Public Property AllowThumbAnimation As Boolean
        Public Property OnText As String
            Get
                Return _onText
            End Get
            Set(value As String)
                _onText = value
                ShowState()
            End Set
        End Property
        Public Property OffText As String
            Get
                Return _offText
            End Get
            Set(value As String)
                _offText = value
                ShowState()
            End Set
        End Property
        Friend Sub ShowState()
            Caption = If(DirectCast(Owner, CheckBox).Checked, _onText, _offText)
        End Sub
    End Class

    ''' <summary>A switch: setting IsOn, from the user or from code, raises Toggled once per change.</summary>
    Public Class ToggleSwitch
        Inherits CheckBox
        Public Event Toggled As EventHandler
        Public Sub New()
            Properties = New RepositoryItemToggleSwitch(Me)
            Properties.ShowState()
        End Sub
        Public ReadOnly Property Properties As RepositoryItemToggleSwitch
        Public Property IsOn As Boolean
            Get
                Return Checked
            End Get
            Set(value As Boolean)
                Checked = value
            End Set
        End Property
        Public Sub Toggle()
            IsOn = Not IsOn
        End Sub
        Protected Overrides Sub OnCheckedChanged(e As EventArgs)
            MyBase.OnCheckedChanged(e)
            Properties.ShowState()
            RaiseEvent Toggled(Me, e)
        End Sub
    End Class

    Public Class RepositoryItemSpinEdit
        Inherits RepositoryItem
        Public Sub New(owner As SpinEdit)
            MyBase.New(owner)
        End Sub
        ''' <summary>
        ''' IsFloatValue, DisplayFormat and both mask objects are held only, and MaskProperties.Set
        ''' drops what it is given. They change neither input nor display here, unlike DevExpress,
        ''' where they govern both.
        ''' </summary>
        Public Property IsFloatValue As Boolean
        Public ReadOnly Property DisplayFormat As New FormatInfo
        Public ReadOnly Property Mask As New MaskProperties
        Public ReadOnly Property MaskSettings As New MaskProperties
        Public Property MaxValue As Decimal
            Get
                Return DirectCast(Owner, SpinEdit).Maximum
            End Get
            Set(value As Decimal)
                DirectCast(Owner, SpinEdit).SetBounds(DirectCast(Owner, SpinEdit).Minimum, value)
            End Set
        End Property
        Public Property MinValue As Decimal
            Get
                Return DirectCast(Owner, SpinEdit).Minimum
            End Get
            Set(value As Decimal)
                DirectCast(Owner, SpinEdit).SetBounds(value, DirectCast(Owner, SpinEdit).Maximum)
            End Set
        End Property
    End Class

    Public Class FormatInfo
        Public Property FormatType As FormatType
    End Class

    Public Class MaskProperties
        Public Property UseMaskAsDisplayFormat As Boolean
        Public Property EditMask As String
        Public Sub [Set](name As String, value As Object)
        End Sub
    End Class

    ''' <summary>A value outside the bounds is kept and shown clamped, so bounds set later still take it.</summary>
    Public Class SpinEdit
        Inherits NumericUpDown
        Public Event EditValueChanged As EventHandler
        Private _wanted As Decimal
        Public Sub New()
            Properties = New RepositoryItemSpinEdit(Me)
        End Sub
        Public ReadOnly Property Properties As RepositoryItemSpinEdit
        Public Shadows Property Value As Decimal
            Get
                ValidateEditText() ' takes in typed text, which Mono leaves out of Value until it is validated
                Return MyBase.Value
            End Get
            Set(value As Decimal)
                _wanted = value
                MyBase.Value = Math.Min(Maximum, Math.Max(Minimum, value))
            End Set
        End Property
        Public Property EditValue As Object
            Get
                Return Value
            End Get
            Set(value As Object)
                Me.Value = CDec(If(value, 0))
            End Set
        End Property
        Friend Overloads Sub SetBounds(min As Decimal, max As Decimal)
            Minimum = Math.Min(min, max)
            Maximum = max
            Value = _wanted
        End Sub
        Protected Overrides Sub OnValueChanged(e As EventArgs)
            MyBase.OnValueChanged(e)
            RaiseEvent EditValueChanged(Me, e)
        End Sub
    End Class

    Public Class RepositoryItemRadioGroup
        Inherits RepositoryItem
        Public Sub New(owner As RadioGroup)
            MyBase.New(owner)
            AddHandler Items.ListChanged, Sub() owner.BuildButtons()
        End Sub
        Public ReadOnly Property Items As New RadioGroupItemCollection
        Public Property BorderStyle As BorderStyles
        ''' <summary>
        ''' Columns, ColumnIndent, ItemHorzAlignment and ItemsLayout are held only: BuildButtons
        ''' always places the buttons in one row, unlike DevExpress, where these settings arrange
        ''' the items in columns or flow.
        ''' </summary>
        Public Property Columns As Integer
        Public Property ColumnIndent As Integer
        Public Property ItemHorzAlignment As RadioItemHorzAlignment
        Public Property ItemsLayout As RadioGroupItemsLayout
    End Class

    Public Class RadioGroupItemCollection
        Inherits System.ComponentModel.BindingList(Of RadioGroupItem)
        Public Sub AddRange(items As RadioGroupItem())
            For Each entry In items
                Add(entry)
            Next
        End Sub
    End Class

    ''' <summary>One radio button per item, side by side; SelectedIndex and EditValue follow the choice.</summary>
    Public Class RadioGroup
        Inherits Panel
        Public Event SelectedIndexChanged As EventHandler
        Private _selectedIndex As Integer = -1
        Private _pendingValue As Object
        Public Sub New()
            Properties = New RepositoryItemRadioGroup(Me)
        End Sub
        Public ReadOnly Property Properties As RepositoryItemRadioGroup
        Friend Sub BuildButtons()
            Controls.Clear()
            Dim n As Integer = Properties.Items.Count
            For i As Integer = 0 To n - 1
                Dim index As Integer = i
                Dim b As New RadioButton With {.Text = Properties.Items(i).Description, .AutoSize = True, .Top = 2, .Left = i * Math.Max(60, Width \ Math.Max(n, 1))}
                AddHandler b.CheckedChanged, Sub(s, e) If b.Checked Then SelectedIndex = index
                Controls.Add(b)
            Next
            If _pendingValue IsNot Nothing Then EditValue = _pendingValue
        End Sub
        Public Property SelectedIndex As Integer
            Get
                Return _selectedIndex
            End Get
            Set(value As Integer)
                If value < 0 OrElse value >= Controls.Count Then value = -1
                If value = _selectedIndex Then Return
                _selectedIndex = value
                If value >= 0 Then DirectCast(Controls(value), RadioButton).Checked = True
                RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
            End Set
        End Property
        Public Property EditValue As Object
            Get
                Return If(_selectedIndex >= 0, Properties.Items(_selectedIndex).Value, Nothing)
            End Get
            Set(value As Object)
                _pendingValue = value
                For i As Integer = 0 To Properties.Items.Count - 1
                    If Equals(Properties.Items(i).Value, value) Then SelectedIndex = i
                Next
            End Set
        End Property
    End Class

    Public Class ListBoxControl
        Inherits ListBox
        Implements ISupportInitialize
        Public Sub New()
            Appearance = New AppearanceObject(Me)
        End Sub
        Public ReadOnly Property Appearance As AppearanceObject
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel
        Public Property ItemAutoHeight As Boolean
        Public Property ShowFocusRect As Boolean
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class ImageListBoxControl
        Inherits ListBoxControl
        Public ReadOnly Property Templates As New List(Of ItemTemplateBase)
    End Class

    Public Class CheckedListBoxControl
        Inherits CheckedListBox
        ''' <summary>
        ''' This is a collection separate from the base list's Items, so entries added here are
        ''' neither shown nor checkable in the control, unlike DevExpress, where Items are the
        ''' list's own entries.
        ''' </summary>
        Public Shadows ReadOnly Property Items As New CheckedListBoxItemCollection
    End Class

    Public Class RepositoryItemTrackBar
        Inherits RepositoryItem
        Public Sub New(owner As TrackBar)
            MyBase.New(owner)
        End Sub
        ''' <summary>
        ''' LabelAppearance, Labels and the label settings are held only and no labels are drawn,
        ''' unlike DevExpress, which can draw labels beside the ticks.
        ''' </summary>
        Public ReadOnly Property LabelAppearance As New AppearanceObject
        Public ReadOnly Property Labels As New List(Of TrackBarLabel)
        Public Property DistanceFromTickToLabel As Integer
        Public Property ShowLabels As Boolean
        Public Property ShowValueToolTip As Boolean
        Public Property Maximum As Integer
            Get
                Return DirectCast(Owner, TrackBar).Maximum
            End Get
            Set(value As Integer)
                DirectCast(Owner, TrackBar).Maximum = value
            End Set
        End Property
        Public Property TickFrequency As Integer
            Get
                Return DirectCast(Owner, TrackBar).TickFrequency
            End Get
            Set(value As Integer)
                DirectCast(Owner, TrackBar).TickFrequency = value
            End Set
        End Property
        Public Property TickStyle As TickStyle
            Get
                Return DirectCast(Owner, TrackBar).TickStyle
            End Get
            Set(value As TickStyle)
                DirectCast(Owner, TrackBar).TickStyle = value
            End Set
        End Property
    End Class

    Public Class TrackBarControl
        Inherits TrackBar
        Public Sub New()
            Properties = New RepositoryItemTrackBar(Me)
        End Sub
        Public ReadOnly Property Properties As RepositoryItemTrackBar
        Public Property AllowHtmlTextInToolTip As DefaultBoolean
        ''' <summary>
        ''' A plain stored value with no tie to Value, whereas in DevExpress EditValue is the track
        ''' bar's position.
        ''' </summary>
        Public Property EditValue As Object
        ''' <summary>A value past the bounds is clamped instead of throwing.</summary>
        Public Shadows Property Value As Integer
            Get
                Return MyBase.Value
            End Get
            Set(value As Integer)
                MyBase.Value = Math.Min(Maximum, Math.Max(Minimum, value))
            End Set
        End Property
    End Class
End Namespace

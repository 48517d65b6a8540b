' Stand-in for DevExpress WinForms (DevExpress.Utils, LookAndFeel, XtraBars): designer-only helpers
' that hold their values. Written from the program's own calls; see README.
Namespace DevExpress.Utils
    Public Enum DefaultBoolean
        [True]
        [False]
        [Default]
    End Enum
    Public Enum HorzAlignment
        [Default]
        Near
        Center
        Far
    End Enum
    Public Enum VertAlignment
        [Default]
        Top
        Center
        Bottom
    End Enum
    Public Enum WordWrap
        [Default]
        Wrap
        NoWrap
    End Enum
    Public Enum FormatType
        None
        Numeric
        DateTime
        Custom
    End Enum

    Public Class TextOptions
        Public Property HAlignment As HorzAlignment
        Public Property VAlignment As VertAlignment
        Public Property WordWrap As WordWrap
    End Class

    ''' <summary>
    ''' Held only: AppearanceObject passes colours and font to its owner whatever these flags say,
    ''' while DevExpress uses an appearance value only when its Use flag is on.
    ''' </summary>
    Public Class AppearanceOptions
        Public Property UseBackColor As Boolean
        Public Property UseForeColor As Boolean
        Public Property UseFont As Boolean
        Public Property UseTextOptions As Boolean
        Public Property UseBorderColor As Boolean
    End Class

    ''' <summary>Holds appearance values; where it belongs to a control, colours and font go to it.</summary>
    Public Class AppearanceObject
        Private ReadOnly _owner As Control
        Private _backColor As Color, _foreColor As Color, _font As Font
        Public Sub New()
        End Sub
        Public Sub New(owner As Control)
            _owner = owner
        End Sub
        Public ReadOnly Property Options As New AppearanceOptions
        Public ReadOnly Property TextOptions As New TextOptions
        Public Property BorderColor As Color
        Public Property BackColor As Color
            Get
                Return _backColor
            End Get
            Set(value As Color)
                _backColor = value
                If _owner IsNot Nothing Then _owner.BackColor = value
            End Set
        End Property
        Public Property ForeColor As Color
            Get
                Return _foreColor
            End Get
            Set(value As Color)
                _foreColor = value
                If _owner IsNot Nothing Then _owner.ForeColor = value
            End Set
        End Property
        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(value As Font)
                _font = value
                If _owner IsNot Nothing Then _owner.Font = value
            End Set
        End Property
    End Class
End Namespace

Namespace DevExpress.Utils.Animation
    Public Enum Transitions
        Fade
        Push
    End Enum
End Namespace

Namespace DevExpress.LookAndFeel
    Public Enum LookAndFeelStyle
        Flat
        UltraFlat
        Style3D
        Skin
    End Enum

    Public Class UserLookAndFeel
        Public Property SkinName As String
        Public Property Style As LookAndFeelStyle
        Public Property UseDefaultLookAndFeel As Boolean = True
    End Class

    ''' <summary>
    ''' Holds a look-and-feel but applies it nowhere, unlike DevExpress, where this component sets
    ''' the default skin for the application.
    ''' </summary>
    Public Class DefaultLookAndFeel
        Inherits Component
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub
        Public ReadOnly Property LookAndFeel As New UserLookAndFeel
    End Class
End Namespace

Namespace DevExpress.XtraBars
    Public Class FormAssistant
        Inherits Component
    End Class
End Namespace

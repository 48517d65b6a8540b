' Stand-in for DevExpress WinForms tab and navigation containers (XtraTab, XtraBars.Navigation).
Imports DevExpress.Utils

Namespace DevExpress.XtraTab
    Public Class XtraTabPage
        Inherits TabPage
    End Class

    Public Class TabPageAppearance
        Public ReadOnly Property Header As New AppearanceObject
    End Class

    Public Class XtraTabControl
        Inherits TabControl
        Implements ISupportInitialize
        Public Sub New()
            Appearance = New AppearanceObject(Me)
        End Sub
        Public Shadows ReadOnly Property Appearance As AppearanceObject
        ''' <summary>
        ''' Header settings here reach no tab, since this appearance has no owner control, unlike
        ''' DevExpress, where they style the page headers.
        ''' </summary>
        Public ReadOnly Property AppearancePage As New TabPageAppearance
        Public Property SelectedTabPage As XtraTabPage
            Get
                Return TryCast(SelectedTab, XtraTabPage)
            End Get
            Set(value As XtraTabPage)
                If TabPages.Contains(value) Then SelectedTab = value
            End Set
        End Property
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraBars.Navigation
    Public Class NavigationPageBase
        Inherits Panel
    End Class

    Public Class NavigationPage
        Inherits NavigationPageBase
        Public Sub New()
            Appearance = New AppearanceObject(Me)
        End Sub
        Public ReadOnly Property Appearance As AppearanceObject
        Public Property Caption As String
    End Class

    Public Class TransitionAnimationProperties
        Public Property FrameCount As Integer
        Public Property FrameInterval As Integer
    End Class

    ''' <summary>Shows one of its pages at a time, the one SelectedPage or SelectedPageIndex names.</summary>
    Public Class NavigationFrame
        Inherits Panel
        Implements ISupportInitialize
        Private _selected As NavigationPageBase
        Public Sub New()
            Appearance = New AppearanceObject(Me)
        End Sub
        Public ReadOnly Property Appearance As AppearanceObject
        Public ReadOnly Property Pages As New List(Of NavigationPageBase)
        Public ReadOnly Property TransitionAnimationProperties As New TransitionAnimationProperties
        ''' <summary>
        ''' TransitionType, AllowTransitionAnimation and the animation properties are held only:
        ''' SelectedPage switches pages at once by visibility, unlike DevExpress, which can animate
        ''' the change.
        ''' </summary>
        Public Property TransitionType As DevExpress.Utils.Animation.Transitions
        Public Property AllowTransitionAnimation As DefaultBoolean
        Public Property SelectedPage As NavigationPageBase
            Get
                Return _selected
            End Get
            Set(value As NavigationPageBase)
                _selected = value
                For Each p In Pages
                    If Not Controls.Contains(p) Then Controls.Add(p)
                    p.Dock = DockStyle.Fill
                    p.Visible = p Is value
                Next
            End Set
        End Property
        Public Property SelectedPageIndex As Integer
            Get
                Return Pages.IndexOf(_selected)
            End Get
            Set(value As Integer)
                If value >= 0 AndAlso value < Pages.Count Then SelectedPage = Pages(value)
            End Set
        End Property
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace

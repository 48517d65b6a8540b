' Stand-in for DevExpress WinForms: the small data classes and enums the designers use.
Imports DevExpress.Utils

Namespace DevExpress.XtraEditors.Controls
    ''' <summary>
    ''' Only two of DevExpress's many predefined button kinds are listed here.
    ''' </summary>
    Public Enum ButtonPredefines
        Ellipsis
        Combo
    End Enum
    Public Enum TextEditStyles
        Standard
        DisableTextEditor
        HideTextEditor
    End Enum
    ''' <summary>
    ''' DevExpress has more border styles than these three, such as Flat and Style3D.
    ''' </summary>
    Public Enum BorderStyles
        [Default]
        NoBorder
        Simple
    End Enum

    Public Class EditorButton
        Public Sub New()
            Me.New(ButtonPredefines.Ellipsis)
        End Sub
        Public Sub New(kind As ButtonPredefines)
            Me.Kind = kind
        End Sub
        Public Property Kind As ButtonPredefines
    End Class

    Public Class ButtonPressedEventArgs
        Inherits EventArgs
        Public Sub New(button As EditorButton)
            Me.Button = button
        End Sub
        Public ReadOnly Property Button As EditorButton
    End Class

    Public Class RadioGroupItem
        Public Sub New(value As Object, description As String)
            Me.Value = value
            Me.Description = description
        End Sub
        Public Property Value As Object
        Public Property Description As String
    End Class

    Public Class ImageListBoxItemImageOptions
        Public Property Image As Image
    End Class

    Public Class ImageListBoxItem
        Public Sub New(value As Object, description As String, imageOptions As ImageListBoxItemImageOptions, tag As Object)
            Me.Value = value
            Me.Description = description
            Me.ImageOptions = imageOptions
            Me.Tag = tag
        End Sub
        Public Property Value As Object
        Public Property Description As String
        Public Property ImageOptions As ImageListBoxItemImageOptions
        Public Property Tag As Object
        Public Overrides Function ToString() As String
            Return Description
        End Function
    End Class

    Public Class CheckedListBoxItem
        Public Sub New(value As Object, isChecked As Boolean)
            Me.Value = value
            CheckState = If(isChecked, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
        End Sub
        Public Property Value As Object
        Public Property CheckState As System.Windows.Forms.CheckState
    End Class

    Public Class CheckedListBoxItemCollection
        Inherits System.Collections.ObjectModel.Collection(Of CheckedListBoxItem)
        Public Overloads Sub Add(value As Object, isChecked As Boolean)
            Add(New CheckedListBoxItem(value, isChecked))
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraEditors.Repository
    Public Class TrackBarLabel
        Public Property Label As String
        Public Property Value As Integer
    End Class
End Namespace

Namespace DevExpress.XtraEditors.TableLayout
    Public Enum TableDefinitionLengthType
        [Default]
        Pixel
        Star
    End Enum
    Public Class TableDefinitionLength
        Public Property Type As TableDefinitionLengthType
        Public Property Value As Double
    End Class
    Public Class TableColumnDefinition
        Public ReadOnly Property Length As New TableDefinitionLength
    End Class
    Public Class TableRowDefinition
        Public ReadOnly Property Length As New TableDefinitionLength
    End Class
    Public Class TemplatedItemImageOptions
        Public Property ImageAlignment As DevExpress.XtraEditors.TileItemContentAlignment
        Public Property ImageScaleMode As DevExpress.XtraEditors.TileItemImageScaleMode
    End Class
    Public Class TemplatedItemAppearance
        Public ReadOnly Property Normal As New AppearanceObject
    End Class
    Public Class TemplatedItemElement
        Public Property FieldName As String
        Public Property Text As String
        Public Property TextAlignment As DevExpress.XtraEditors.TileItemContentAlignment
        Public Property ColumnIndex As Integer
        Public ReadOnly Property ImageOptions As New TemplatedItemImageOptions
        Public ReadOnly Property Appearance As New TemplatedItemAppearance
    End Class
    Public Class ItemTemplateBase
        Public Property Name As String
        Public ReadOnly Property Columns As New List(Of TableColumnDefinition)
        Public ReadOnly Property Rows As New List(Of TableRowDefinition)
        Public ReadOnly Property Elements As New List(Of TemplatedItemElement)
    End Class
End Namespace

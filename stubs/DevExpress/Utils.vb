' Stand-in for the DevExpress utility types (DevExpress.Utils, .Data, .Export, .LookAndFeel, .UserSkins, .XtraPrinting):
' enums, appearance and tooltip objects. Style settings are only stored.

Namespace DevExpress.Utils

    Public Enum DefaultBoolean
        [True] = 0
        [False] = 1
        [Default] = 2
    End Enum

    Public Enum EditorShowMode
        [Default]
        MouseDown
        MouseUp
        Click
        MouseDownFocused
    End Enum

    Public Enum FormatType
        None
        Numeric
        DateTime
        Custom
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

    Public Enum Trimming
        [Default]
        None
        Character
        Word
        EllipsisCharacter
        EllipsisWord
        EllipsisPath
    End Enum

    Public Enum WordWrap
        [Default]
        Wrap
        NoWrap
    End Enum

    Public Enum ToolTipAnchor
        [Default]
        [Object]
        Cursor
    End Enum

    ''' <summary>Which appearance settings are in force.</summary>
    Public Class AppearanceOptions
        Public Property UseBackColor As Boolean
        Public Property UseForeColor As Boolean
        Public Property UseBorderColor As Boolean
        Public Property UseFont As Boolean
        Public Property UseTextOptions As Boolean
        Public Property UseImage As Boolean
    End Class

    Public Class TextOptions
        Public Property HAlignment As HorzAlignment
        Public Property VAlignment As VertAlignment
        Public Property Trimming As Trimming
        Public Property WordWrap As WordWrap
    End Class

    ''' <summary>Colours, font and text options; the grid applies BackColor/ForeColor/Font to its cells.</summary>
    Public Class AppearanceObject
        ''' <summary>
        ''' Assigning a colour or font leaves the matching Options flag false in this stub, whereas
        ''' DevExpress turns it on, for example UseBackColor when BackColor is assigned.
        ''' </summary>
        Public Property BackColor As Color = Color.Empty
        Public Property BackColor2 As Color = Color.Empty
        Public Property ForeColor As Color = Color.Empty
        Public Property BorderColor As Color = Color.Empty
        Public Property Font As Font
        Public Property FontSizeDelta As Integer
        Public Property FontStyleDelta As FontStyle
        Public ReadOnly Property Options As New AppearanceOptions
        Public ReadOnly Property TextOptions As New TextOptions
    End Class

    Public Class SerializableAppearanceObject
        Inherits AppearanceObject
    End Class

    ''' <summary>Appearances of an element by state.</summary>
    Public Class StateAppearances
        Public ReadOnly Property Normal As New AppearanceObject
        Public ReadOnly Property Hovered As New AppearanceObject
        Public ReadOnly Property Pressed As New AppearanceObject
        Public ReadOnly Property Disabled As New AppearanceObject
        Public ReadOnly Property Selected As New AppearanceObject
    End Class

    ''' <summary>Display format of a value: FormatString used with String.Format / ToString.</summary>
    Public Class FormatInfo
        Public Property FormatString As String = ""
        Public Property FormatType As FormatType

        ''' <summary>The format as a .NET format string for ToString ("" when none).</summary>
        Friend ReadOnly Property NetFormat As String
            Get
                Dim f = If(FormatString, "")
                ' Only a string that is wholly "{0:...}" is unwrapped, so "{0:n2}" gives "n2".
                ' Other text passes unchanged, so a composite such as "Total {0:c}" is not
                ' formatted the way DevExpress applies it.
                If f.StartsWith("{0:") AndAlso f.EndsWith("}") Then f = f.Substring(3, f.Length - 4)
                Return f
            End Get
        End Property
    End Class

    Public Class KeyShortcut
        Public Sub New(key As Keys)
            Me.Key = key
        End Sub
        Public ReadOnly Property Key As Keys
    End Class

    Public Class ImageCollectionStreamer
    End Class

    ''' <summary>Images list with keys.</summary>
    Public Class ImageCollectionImages
        Inherits List(Of Image)
        Private ReadOnly _keys As New Dictionary(Of Integer, String)
        Public Sub SetKeyName(index As Integer, name As String)
            _keys(index) = name
        End Sub
    End Class

    Public Class ImageCollection
        Inherits Component
        Implements ISupportInitialize
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Public ReadOnly Property Images As New ImageCollectionImages
        Public Property ImageSize As Size = New Size(16, 16)
        Public Property ImageStream As ImageCollectionStreamer
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class ToolTipItem
        Public Property Text As String
    End Class

    Public Class ToolTipItemCollection
        Inherits List(Of ToolTipItem)
    End Class

    Public Class SuperToolTip
        Public ReadOnly Property Items As New ToolTipItemCollection
        ''' <summary>The tooltip text (the items' texts joined).</summary>
        Public Overrides Function ToString() As String
            Return String.Join(vbCrLf, Items.Select(Function(i) i.Text))
        End Function
    End Class

    Public Class ToolTipControlInfo
        Public Sub New([object] As Object, text As String)
            Me.Object = [object]
            Me.Text = text
        End Sub
        Public Property [Object] As Object
        Public Property Text As String
    End Class

    Public Class ToolTipControllerGetActiveObjectInfoEventArgs
        Inherits EventArgs
        Public Sub New(selectedControl As Control, info As ToolTipControlInfo)
            Me.SelectedControl = selectedControl
            Me.Info = info
        End Sub
        Public ReadOnly Property SelectedControl As Control
        Public Property Info As ToolTipControlInfo
    End Class

    Public Delegate Sub ToolTipControllerGetActiveObjectInfoEventHandler(sender As Object, e As ToolTipControllerGetActiveObjectInfoEventArgs)

    ''' <summary>Tooltip provider; GetActiveObjectInfo is raised by RaiseGetActiveObjectInfo.</summary>
    Public Class ToolTipController
        Inherits Component
        Public Sub New()
        End Sub
        Public Sub New(container As IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Public Event GetActiveObjectInfo As ToolTipControllerGetActiveObjectInfoEventHandler

        ''' <summary>Asks the handlers for the tooltip of a control; returns its text or Nothing.</summary>
        Public Function RaiseGetActiveObjectInfo(control As Control) As ToolTipControlInfo
            Dim e As New ToolTipControllerGetActiveObjectInfoEventArgs(control, Nothing)
            ' GetActiveObjectInfo fires only when this method is called; nothing here raises it on
            ' mouse hover as DevExpress does.
            RaiseEvent GetActiveObjectInfo(control, e)
            Return e.Info
        End Function
    End Class

End Namespace

Namespace DevExpress.Utils.Svg
    Public Class SvgImage
    End Class
End Namespace

Namespace DevExpress.Data
    Public Enum ColumnSortOrder
        None
        Ascending
        Descending
    End Enum
End Namespace

Namespace DevExpress.Data.Mask
    Public Class NumericMaskManager
    End Class
End Namespace

Namespace DevExpress.Export
    Public Enum ExportType
        [Default]
        DataAware
        WYSIWYG
    End Enum

    Public Class ExportSettings
        Public Shared Property DefaultExportType As ExportType
    End Class
End Namespace

Namespace DevExpress.LookAndFeel
    Public Enum LookAndFeelStyle
        Flat
        UltraFlat
        Style3D
        Office2003
        Skin
    End Enum

    Public Enum SkinStyle
        Office2019Colorful
        Office2019Black
        Office2019White
        Basic
    End Enum

    ''' <summary>Look and feel settings: stored only.</summary>
    Public Class UserLookAndFeel
        Public Shared ReadOnly Property [Default] As New UserLookAndFeel
        Public Property Style As LookAndFeelStyle = LookAndFeelStyle.Skin
        Public Property SkinName As String = "Office 2019 Colorful"
        Public Property ActiveSvgPaletteName As String = ""
        Public Property CompactUIModeForced As Boolean
        Public Property UseDefaultLookAndFeel As Boolean = True

        Public Sub SetSkinStyle(style As SkinStyle)
            ' The enum name is stored as it stands, so Office2019Colorful gives
            ' "Office2019Colorful", not the "Office 2019 Colorful" skin name that DevExpress uses
            ' for that style.
            SkinName = style.ToString()
        End Sub
        Public Sub SetSkinStyle(skinName As String, Optional paletteName As String = "")
            Me.SkinName = skinName
            ActiveSvgPaletteName = paletteName
        End Sub
        Public Shared Sub ForceCompactUIMode(force As Boolean, Optional updateOpenedForms As Boolean = True)
            ' updateOpenedForms is ignored and only the flag is stored, so no open form is
            ' changed.
            [Default].CompactUIModeForced = force
        End Sub
    End Class
End Namespace

Namespace DevExpress.UserSkins
    Public Class BonusSkins
        Public Shared Property Registered As Boolean
        Public Shared Sub Register()
            Registered = True
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraPrinting
    ''' <summary>What a grid's print preview hands to PrintInitialize: page settings are stored.</summary>
    Public Class PrintingSystem
        Public Property Landscape As Boolean
        Public Property PaperKind As System.Drawing.Printing.PaperKind = System.Drawing.Printing.PaperKind.A4
        Public Property Document As Object
    End Class
End Namespace

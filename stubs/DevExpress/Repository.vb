' Stand-in for the DevExpress repository items (DevExpress.XtraEditors.Repository): the settings of an
' editor, shared by a standalone editor (its Properties) or by grid columns (ColumnEdit).

Namespace DevExpress.XtraEditors.Repository

    Public Class MaskSettings
        Public ReadOnly Property Values As New Dictionary(Of String, Object)
        Public Sub [Set](name As String, value As Object)
            Values(name) = value
        End Sub
    End Class

    ''' <summary>Base of the editor settings.</summary>
    Public Class RepositoryItem
        Inherits Component
        Implements ISupportInitialize

        Friend OwnerEdit As BaseEdit
        Private _readOnly As Boolean
        Private _initCount As Integer

        Public Property Name As String
        Public Property AutoHeight As Boolean = True
        Public Property AllowFocused As Boolean = True
        Public Property BorderStyle As DevExpress.XtraEditors.Controls.BorderStyles
        Public Property NullText As String = ""
        Public Property Tag As Object
        Public ReadOnly Property Appearance As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property AppearanceReadOnly As New DevExpress.Utils.AppearanceObject
        Public ReadOnly Property DisplayFormat As New DevExpress.Utils.FormatInfo
        Public ReadOnly Property EditFormat As New DevExpress.Utils.FormatInfo

        Public Property [ReadOnly] As Boolean
            Get
                Return _readOnly
            End Get
            Set(value As Boolean)
                _readOnly = value
                OnChanged()
            End Set
        End Property

        ''' <summary>Tells the owning editor to show the new settings.</summary>
        Protected Friend Sub OnChanged()
            ' Only EndInit and the setters of ReadOnly, MaxLength, TextEditStyle and the zoom
            ' bar's Maximum call this in this stub. Changing any other setting, such as NullText
            ' or DisplayFormat, does not refresh the owning editor, unlike DevExpress, where
            ' property changes update the editor.
            If _initCount = 0 Then OwnerEdit?.OnPropertiesChanged()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initCount += 1
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initCount = Math.Max(0, _initCount - 1)
            OnChanged()
        End Sub
    End Class

    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem
        Private _maxLength As Integer
        Public Property MaxLength As Integer
            Get
                Return _maxLength
            End Get
            Set(value As Integer)
                _maxLength = value
                OnChanged()
            End Set
        End Property
        Public ReadOnly Property MaskSettings As New MaskSettings
        Public Property UseMaskAsDisplayFormat As Boolean
    End Class

    Public Class RepositoryItemButtonEdit
        Inherits RepositoryItemTextEdit
        Private _textEditStyle As DevExpress.XtraEditors.Controls.TextEditStyles

        Public Sub New()
            Buttons = New DevExpress.XtraEditors.Controls.EditorButtonCollection With {.Owner = Me}
        End Sub

        Public ReadOnly Property Buttons As DevExpress.XtraEditors.Controls.EditorButtonCollection
        Public Property ButtonsStyle As DevExpress.XtraEditors.Controls.BorderStyles

        Public Property TextEditStyle As DevExpress.XtraEditors.Controls.TextEditStyles
            Get
                Return _textEditStyle
            End Get
            Set(value As DevExpress.XtraEditors.Controls.TextEditStyles)
                _textEditStyle = value
                OnChanged()
            End Set
        End Property

        ''' <summary>Raised when one of the buttons is clicked (in an editor or in a grid cell).</summary>
        Public Event ButtonClick As DevExpress.XtraEditors.Controls.ButtonPressedEventHandler

        Public Sub RaiseButtonClick(sender As Object, e As DevExpress.XtraEditors.Controls.ButtonPressedEventArgs)
            RaiseEvent ButtonClick(sender, e)
        End Sub
    End Class

    Public Class RepositoryItemPopupBase
        Inherits RepositoryItemButtonEdit
        ''' <summary>
        ''' CloseUp is declared, but nothing in this stub raises it, unlike DevExpress, where it
        ''' fires when the popup closes.
        ''' </summary>
        Public Event CloseUp As EventHandler(Of DevExpress.XtraEditors.Controls.CloseUpEventArgs)
    End Class

    Public Class RepositoryItemComboBox
        Inherits RepositoryItemPopupBase
        Public ReadOnly Property Items As New DevExpress.XtraEditors.Controls.ComboBoxItemCollection
        Public Property DropDownRows As Integer = 7
    End Class

    Public Class RepositoryItemTimeEdit
        Inherits RepositoryItemButtonEdit
    End Class

    Public Class RepositoryItemDateEdit
        Inherits RepositoryItemPopupBase
        Public ReadOnly Property CalendarTimeProperties As New RepositoryItemTimeEdit
        Public Property NullDate As Object
    End Class

    Public Class RepositoryItemDateTimeOffsetEdit
        Inherits RepositoryItemPopupBase
    End Class

    Public Class RepositoryItemCalcEdit
        Inherits RepositoryItemPopupBase
    End Class

    ''' <summary>A check box; ValueChecked/ValueUnchecked are the values stored for the two states.</summary>
    Public Class RepositoryItemCheckEdit
        Inherits RepositoryItem
        Public Property Caption As String = ""
        Public Property DisplayValueChecked As String
        Public Property DisplayValueUnchecked As String
        Public Property NullStyle As DevExpress.XtraEditors.Controls.StyleIndeterminate
        Public Property ValueChecked As Object = True
        Public Property ValueUnchecked As Object = False
    End Class

    ''' <summary>A link; clicking the cell raises Click.</summary>
    Public Class RepositoryItemHyperLinkEdit
        Inherits RepositoryItemButtonEdit
        Public Property SingleClick As Boolean
        Public Property Caption As String
        Public Event Click As EventHandler
        Public Sub RaiseClick(sender As Object, e As EventArgs)
            RaiseEvent Click(sender, e)
        End Sub
    End Class

    Public Class RepositoryItemTrackBar
        Inherits RepositoryItem
        Public ReadOnly Property LabelAppearance As New DevExpress.Utils.AppearanceObject
        Public Property Maximum As Integer = 10
        Public Property Minimum As Integer
    End Class

    Public Class RepositoryItemZoomTrackBar
        Inherits RepositoryItemTrackBar
        Private _max As Integer = 100
        Public Shadows Property Maximum As Integer
            Get
                Return _max
            End Get
            Set(value As Integer)
                _max = value
                OnChanged()
            End Set
        End Property
    End Class

    Public Class RepositoryItemPictureEdit
        Inherits RepositoryItem
        Public Property ShowCameraMenuItem As DevExpress.XtraEditors.Controls.CameraMenuItemVisibility
        Public Property SizeMode As DevExpress.XtraEditors.Controls.PictureSizeMode
    End Class

    Public Class RepositoryItemCollection
        Inherits List(Of RepositoryItem)
    End Class

End Namespace

Namespace DevExpress.XtraBars.Ribbon.Internal
    Public Class RepositoryItemRibbonSearchEdit
        Inherits DevExpress.XtraEditors.Repository.RepositoryItemButtonEdit
    End Class
End Namespace

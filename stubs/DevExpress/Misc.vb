' Stand-in for the DevExpress image combo box of the scheduler UI (DevExpress.XtraScheduler.UI.ResourcesComboBoxControl,
' used by the program as a drop-down list of description/value items) and for the splash screen manager
' (DevExpress.XtraSplashScreen), which only records what it is asked.

Namespace DevExpress.XtraScheduler.UI

    ''' <summary>
    ''' A drop-down-list ComboBox backs the resources combo: each Changed event of Properties.Items
    ''' clears and refills it, keeps the old selected index when it still fits, and sets a loading
    ''' flag so the refill raises no events. Any other change of selection raises
    ''' SelectedIndexChanged, then the text and edit-value change notifications. EditValue and Text
    ''' pick the first item whose value or description matches, or index -1 when none does. The
    ''' splash screen manager shows no form; its methods only set the properties it reports.
    ''' </summary>
    Public Class RepositoryItemResourcesComboBox
        Inherits DevExpress.XtraEditors.Repository.RepositoryItemPopupBase
        Public ReadOnly Property Items As New ImageComboBoxItemCollection
        Public Property ShowAllResourcesItem As Boolean
        Public Property ShowNoneResourcesItem As Boolean
    End Class

    ''' <summary>Items of the image combo: Add(description, value, imageIndex) adds an ImageComboBoxItem.</summary>
    Public Class ImageComboBoxItemCollection
        Inherits DevExpress.XtraEditors.Controls.ComboBoxItemCollection
        Public Overloads Sub Add(description As String, value As Object, imageIndex As Integer)
            Add(New DevExpress.XtraEditors.Controls.ImageComboBoxItem(description, value, imageIndex))
        End Sub
    End Class

    ''' <summary>
    ''' A drop-down list on a ComboBox. Items are ImageComboBoxItem (description shown, value in EditValue).
    ''' Text is the shown description; EditValue the value of the selected item.
    ''' </summary>
    Public Class ResourcesComboBoxControl
        Inherits DevExpress.XtraEditors.BaseEdit

        Private ReadOnly _combo As New ComboBox With {.Dock = DockStyle.Fill, .DropDownStyle = ComboBoxStyle.DropDownList}
        Private _loading As Boolean

        Public Sub New()
            Controls.Add(_combo)
            Size = New Size(150, 20)
            Forward(_combo)
            AddHandler Properties.Items.Changed, AddressOf Items_Changed
            AddHandler _combo.SelectedIndexChanged, AddressOf Combo_SelectedIndexChanged
            AddHandler _combo.DropDownClosed, Sub(s, e) RaiseEvent Closed(Me, e)
        End Sub

        Protected Overrides Function CreateProperties() As DevExpress.XtraEditors.Repository.RepositoryItem
            Return New RepositoryItemResourcesComboBox()
        End Function

        Public Shadows ReadOnly Property Properties As RepositoryItemResourcesComboBox
            Get
                Return CType(MyBase.Properties, RepositoryItemResourcesComboBox)
            End Get
        End Property

        Public Property ShowAllResourcesItem As Boolean
        Public Property ShowNoneResourcesItem As Boolean

        Public Event SelectedIndexChanged As EventHandler
        Public Event Closed As EventHandler

        Private Sub Items_Changed(sender As Object, e As EventArgs)
            Dim keep = _combo.SelectedIndex
            _loading = True
            _combo.Items.Clear()
            For Each i In Properties.Items
                _combo.Items.Add(i)
            Next
            If keep < _combo.Items.Count Then _combo.SelectedIndex = keep
            _loading = False
        End Sub

        Private Sub Combo_SelectedIndexChanged(sender As Object, e As EventArgs)
            If _loading Then Return
            RaiseEvent SelectedIndexChanged(Me, e)
            OnTextChanged(e)
            OnEditValueChanged()
        End Sub

        Public Property SelectedIndex As Integer
            Get
                Return _combo.SelectedIndex
            End Get
            Set(value As Integer)
                If value >= _combo.Items.Count Then value = -1
                _combo.SelectedIndex = value
            End Set
        End Property

        Public ReadOnly Property SelectedItem As Object
            Get
                Return _combo.SelectedItem
            End Get
        End Property

        Private Shared Function ValueOf(item As Object) As Object
            Dim ci = TryCast(item, DevExpress.XtraEditors.Controls.ComboBoxItem)
            Return If(ci IsNot Nothing, ci.Value, item)
        End Function

        ''' <summary>The value of the selected item (Nothing when none).</summary>
        Public Overrides Property EditValue As Object
            Get
                If _combo.SelectedIndex < 0 Then Return Nothing
                Return ValueOf(_combo.SelectedItem)
            End Get
            Set(value As Object)
                Dim idx = -1
                For i = 0 To _combo.Items.Count - 1
                    Dim v = ValueOf(_combo.Items(i))
                    If Object.Equals(v, value) OrElse (v IsNot Nothing AndAlso value IsNot Nothing AndAlso v.ToString() = value.ToString()) Then idx = i : Exit For
                Next
                _combo.SelectedIndex = idx
            End Set
        End Property

        ''' <summary>The description of the selected item; setting selects the item with that description.</summary>
        Public Overrides Property Text As String
            Get
                Return If(_combo.SelectedItem Is Nothing, "", _combo.SelectedItem.ToString())
            End Get
            Set(value As String)
                Dim idx = -1
                For i = 0 To _combo.Items.Count - 1
                    If _combo.Items(i).ToString() = value Then idx = i : Exit For
                Next
                _combo.SelectedIndex = idx
            End Set
        End Property

        Public Overrides Property BackColor As Color
            Get
                Return _combo.BackColor
            End Get
            Set(value As Color)
                If value.A < 255 Then MyBase.BackColor = value Else _combo.BackColor = value
            End Set
        End Property

        ''' <summary>Opens or closes the list (closing raises Closed).</summary>
        Public Sub ShowPopup()
            _combo.DroppedDown = True
        End Sub
        Public Sub ClosePopup()
            _combo.DroppedDown = False
            RaiseEvent Closed(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e)
            _combo.Focus()
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraSplashScreen

    ''' <summary>Wait form manager: records whether the wait form is shown and its caption/description.</summary>
    Public Class SplashScreenManager
        Inherits Component
        Public Sub New()
        End Sub
        ''' <summary>
        ''' useFadeIn, useFadeOut and parentType are ignored in this stub, unlike DevExpress, which
        ''' uses the two flags to fade the splash form in and out.
        ''' </summary>
        Public Sub New(parentForm As Control, splashFormType As Type, useFadeIn As Boolean, useFadeOut As Boolean, Optional parentType As Type = Nothing)
            Me.ParentForm = parentForm
            Me.SplashFormType = splashFormType
        End Sub
        Public ReadOnly Property ParentForm As Control
        Public ReadOnly Property SplashFormType As Type
        Public Property ClosingDelay As Integer
        Public Property IsSplashFormVisible As Boolean
        Public Property WaitFormCaption As String
        Public Property WaitFormDescription As String

        Public Sub ShowWaitForm()
            IsSplashFormVisible = True
        End Sub
        Public Sub CloseWaitForm()
            IsSplashFormVisible = False
        End Sub
        Public Sub SetWaitFormCaption(caption As String)
            WaitFormCaption = caption
        End Sub
        Public Sub SetWaitFormDescription(description As String)
            WaitFormDescription = description
        End Sub
    End Class

End Namespace

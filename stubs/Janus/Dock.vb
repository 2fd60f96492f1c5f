' Stand-in for the Janus docking panels (Janus.Windows.UI.Dock), on Windows Forms panels. The manager
' docks each of its panels to the side and size given by the designer's panel info and puts it in
' the container; a group stacks its panels and is hidden while Closed. Floating, auto-hide and
' captions are stored only.
Namespace Janus.Windows.UI.Dock

    Public Enum PanelDockStyle
        Left
        Right
        Bottom
    End Enum

    Public Enum PanelGroupStyle
        Outlook
    End Enum

    Public Enum PanelVisualStyle
        Office2007
    End Enum

    Public Class UIPanelManager
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly Docking As New Dictionary(Of Guid, KeyValuePair(Of PanelDockStyle, Size))

        Public Sub New(container As IContainer)
            container.Add(Me)
        End Sub

        Public Property ContainerControl As Control
        Public Property OfficeCustomColor As Color
        Public Property VisualStyle As PanelVisualStyle
        Public ReadOnly Property Panels As New List(Of UIPanelBase)

        Public Sub BeginPanelInfo()
            Docking.Clear()
        End Sub

        Public Sub AddDockPanelInfo(id As Guid, dock As PanelDockStyle, size As Size, visible As Boolean)
            Docking(id) = New KeyValuePair(Of PanelDockStyle, Size)(dock, size)
        End Sub

        Public Sub AddDockPanelInfo(id As Guid, groupStyle As PanelGroupStyle, dock As PanelDockStyle, autoHide As Boolean, size As Size, visible As Boolean)
            Docking(id) = New KeyValuePair(Of PanelDockStyle, Size)(dock, size)
        End Sub

        ''' <summary>A panel inside a group: the group stacks it, so there is nothing to keep.</summary>
        Public Sub AddDockPanelInfo(id As Guid, groupId As Guid, height As Integer, visible As Boolean)
        End Sub

        ''' <summary>Panels are not floated here, so there is nothing to keep.</summary>
        Public Sub AddFloatingPanelInfo(id As Guid, location As Point, size As Size, visible As Boolean)
        End Sub

        Public Sub EndPanelInfo()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>Docks the panels and adds those not yet in the container.</summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            For Each p In Panels
                Dim d As KeyValuePair(Of PanelDockStyle, Size)
                If Docking.TryGetValue(p.Id, d) Then
                    p.Size = d.Value
                    Select Case d.Key
                        Case PanelDockStyle.Left
                            p.Dock = DockStyle.Left
                        Case PanelDockStyle.Right
                            p.Dock = DockStyle.Right
                        Case PanelDockStyle.Bottom
                            p.Dock = DockStyle.Bottom
                    End Select
                End If
                If p.Parent Is Nothing AndAlso ContainerControl IsNot Nothing Then ContainerControl.Controls.Add(p)
            Next
        End Sub
    End Class

    Public Class UIPanelBase
        Inherits Panel
        Implements ISupportInitialize

        Public Property Id As Guid
        Public Property AutoHide As Boolean

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class UIPanel
        Inherits UIPanelBase

        Private _innerContainer As UIPanelInnerContainer

        Public Property AutoHideButtonVisible As InheritableBoolean
        Public Property CaptionVisible As InheritableBoolean
        Public Property CloseButtonVisible As InheritableBoolean
        Public Property FloatingLocation As Point

        ''' <summary>The panel's content, filling the panel.</summary>
        Public Property InnerContainer As UIPanelInnerContainer
            Get
                Return _innerContainer
            End Get
            Set(value As UIPanelInnerContainer)
                _innerContainer = value
                value.Dock = DockStyle.Fill
                Controls.Add(value)
            End Set
        End Property
    End Class

    Public Class UIPanelGroup
        Inherits UIPanelBase

        Private _closed As Boolean

        Public ReadOnly Property Panels As New List(Of UIPanel)

        ''' <summary>A closed group is hidden.</summary>
        Public Property Closed As Boolean
            Get
                Return _closed
            End Get
            Set(value As Boolean)
                _closed = value
                Visible = Not value
            End Set
        End Property

        ''' <summary>Stacks the group's panels.</summary>
        Public Overrides Sub EndInit()
            For Each p In Panels
                p.Dock = DockStyle.Top
                Controls.Add(p)
            Next
        End Sub
    End Class

    Public Class UIPanelInnerContainer
        Inherits Panel
    End Class

End Namespace

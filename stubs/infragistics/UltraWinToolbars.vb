' Stand-in for the commercial Infragistics controls (which no package registry serves), written
' from its callers: a toolbars manager whose popup menus are shown as ContextMenuStrips.

Namespace Infragistics.Win.UltraWinToolbars

    Public Enum DockedPosition
        Left
        Right
        Top
        Bottom
    End Enum

#Region " Tools "

    Public Class ToolBase
        Private m_key As String

        Public Sub New(ByVal key As String)
            m_key = key
        End Sub

        Public ReadOnly Property Key As String
            Get
                Return m_key
            End Get
        End Property
        ''' <summary>Properties that every tool of this key shares; the manager's tool holds them.</summary>
        Public ReadOnly Property SharedProps As New SharedProps
        Public ReadOnly Property InstanceProps As New InstanceProps
    End Class

    Public Class ButtonTool
        Inherits ToolBase
        Public Sub New(ByVal key As String)
            MyBase.New(key)
        End Sub
    End Class

    Public Class PopupMenuTool
        Inherits ToolBase
        Public Sub New(ByVal key As String)
            MyBase.New(key)
        End Sub
        Public ReadOnly Property Tools As New ToolsCollection
    End Class

    Public Class SharedProps
        Public Property Caption As String
        Public Property Shortcut As Shortcut
        Public Property Visible As Boolean = True
        Public ReadOnly Property AppearancesSmall As New AppearancesSmall
    End Class

    Public Class AppearancesSmall
        Public Property Appearance As Appearance
    End Class

    Public Class InstanceProps
        Public Property IsFirstInGroup As Boolean
    End Class

    Public Class ToolsCollection
        Private m_tools As New List(Of ToolBase)

        Public Sub AddRange(ByVal tools As ToolBase())
            m_tools.AddRange(tools)
        End Sub

        ''' <summary>The tool of that key, or Nothing.</summary>
        Default Public ReadOnly Property Item(ByVal key As String) As ToolBase
            Get
                Return m_tools.Find(Function(t) t.Key = key)
            End Get
        End Property

        Friend ReadOnly Property list As List(Of ToolBase)
            Get
                Return m_tools
            End Get
        End Property
    End Class

    Public Class ToolClickEventArgs
        Inherits EventArgs
        Private m_tool As ToolBase

        Friend Sub New(ByVal tool As ToolBase)
            m_tool = tool
        End Sub

        Public ReadOnly Property Tool As ToolBase
            Get
                Return m_tool
            End Get
        End Property
    End Class

#End Region

#Region " Toolbars "

    Public Class UltraToolbar
        Private m_key As String

        Public Sub New(ByVal key As String)
            m_key = key
        End Sub

        Public Property DockedColumn As Integer
        Public Property DockedRow As Integer
        Public Property Text As String
        Public ReadOnly Property Tools As New ToolsCollection
    End Class

    ''' <summary>Holds no toolbar here: the stand-in draws none.</summary>
    Public Class UltraToolbarsDockArea
        Inherits Control
        Public Property DockedPosition As DockedPosition
        Public Property ToolbarsManager As UltraToolbarsManager
    End Class

    Public Class UltraToolbarsManager
        Inherits Component
        Implements ISupportInitialize

        Private m_menus As New List(Of ContextMenuStrip)

        Public Event ToolClick(ByVal sender As Object, ByVal e As ToolClickEventArgs)

        Public Sub New(ByVal container As IContainer)
            MyBase.New()
            container.Add(Me)
        End Sub

#Region " Properties "

        Public Property DesignerFlags As Integer
        Public Property DockWithinContainer As Control
        Public Property ImageListSmall As ImageList
        Public Property ShowFullMenusDelay As Integer
        Public Property Visible As Boolean = True
        ''' <summary>
        ''' Toolbars and Visible are only stored. This stub draws no toolbar, unlike the
        ''' Infragistics manager, which shows its toolbars in the dock areas. Only popup menu tools
        ''' reach the screen here, as context menus.
        ''' </summary>
        Public ReadOnly Property Toolbars As New List(Of UltraToolbar)
        Public ReadOnly Property Tools As New ToolsCollection

#End Region

#Region " Methods "

        ''' <summary>Gives control a context menu built from the popup menu tool of that key each time it opens.</summary>
        Public Sub SetContextMenuUltra(ByVal control As Control, ByVal key As String)
            control.ContextMenuStrip = newMenu(key)
        End Sub

        ''' <summary>A menu that refills itself from the popup menu tool of that key as it opens.</summary>
        Friend Function newMenu(ByVal key As String) As ContextMenuStrip
            Dim menu As New ContextMenuStrip
            AddHandler menu.Opening, Sub(sender As Object, e As CancelEventArgs)
                                         fillMenu(menu, key)
                                         e.Cancel = (menu.Items.Count = 0)
                                     End Sub
            m_menus.Add(menu)
            Return menu
        End Function

        ''' <summary>
        ''' Each child's caption, shortcut, visibility and image come from the manager's tool of
        ''' the same key, or from the child itself when the manager has none.
        ''' </summary>
        Private Sub fillMenu(ByVal menu As ContextMenuStrip, ByVal key As String)
            menu.Items.Clear()
            Dim popup As PopupMenuTool = TryCast(Tools(key), PopupMenuTool)
            If IsNothing(popup) Then Exit Sub
            For Each child As ToolBase In popup.Tools.list
                Dim tool As ToolBase = Tools(child.Key)
                If IsNothing(tool) Then tool = child
                Dim props As SharedProps = tool.SharedProps
                If Not props.Visible Then Continue For
                If child.InstanceProps.IsFirstInGroup AndAlso menu.Items.Count > 0 Then menu.Items.Add(New ToolStripSeparator)
                Dim item As New ToolStripMenuItem(props.Caption)
                item.ShortcutKeys = CType(props.Shortcut, Keys)
                item.Tag = tool
                Dim app As Appearance = props.AppearancesSmall.Appearance
                If Not IsNothing(ImageListSmall) AndAlso Not IsNothing(app) AndAlso Not IsNothing(app.Image) Then
                    item.Image = ImageListSmall.Images(CInt(app.Image))
                End If
                AddHandler item.Click, AddressOf itemClick
                menu.Items.Add(item)
            Next
        End Sub

        Private Sub itemClick(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent ToolClick(Me, New ToolClickEventArgs(CType(CType(sender, ToolStripItem).Tag, ToolBase)))
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                For Each menu As ContextMenuStrip In m_menus
                    menu.Dispose()
                Next
                m_menus.Clear()
            End If
            MyBase.Dispose(disposing)
        End Sub

#End Region

    End Class

#End Region

End Namespace

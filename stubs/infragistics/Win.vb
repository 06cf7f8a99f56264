' Stand-in for the commercial Infragistics controls (which no package registry serves), written
' from its callers: the appearance type, the shared enums and the two buttons.

Namespace Infragistics.Win

    Public Class Appearance
        ''' <summary>An index into the owner's image list, as an Integer or an enum.</summary>
        Public Property Image As Object
    End Class

    Public Enum UIElementButtonStyle
        Flat
        PopupSoftBorderless
    End Enum

    Public Enum DefaultableBoolean
        [True]
        [False]
    End Enum

End Namespace

Namespace Infragistics.Win.Misc

    Public Class UltraButton
        Inherits Button

#Region " Properties "

        Public Property Appearance As Appearance = New Appearance
        Public Property PressedAppearance As Appearance
        Public Property HotTrackAppearance As Appearance
        Public Property ButtonStyle As UIElementButtonStyle
        Public Property UseFlatMode As DefaultableBoolean
        Public Property UseOsThemes As DefaultableBoolean
        Public Property ShowFocusRect As Boolean
        Public Property ShowOutline As Boolean

#End Region

#Region " Methods "

        Public Sub New()
            MyBase.New()
            TextImageRelation = TextImageRelation.ImageBeforeText
        End Sub

        ''' <summary>Shows the image that Appearance.Image names, then repaints.</summary>
        Public Overrides Sub Refresh()
            applyImage()
            MyBase.Refresh()
        End Sub

        Protected Overrides Sub OnCreateControl()
            applyImage()
            MyBase.OnCreateControl()
        End Sub

        Private Sub applyImage()
            If IsNothing(ImageList) OrElse IsNothing(Appearance) OrElse IsNothing(Appearance.Image) Then Exit Sub
            ImageIndex = CInt(Appearance.Image)
        End Sub

#End Region

    End Class

    ''' <summary>A button whose click drops down the popup menu PopupItemProvider builds for PopupItemKey.</summary>
    Public Class UltraDropDownButton
        Inherits UltraButton

        Private m_menu As ContextMenuStrip

        Public Property PopupItemKey As String
        Public Property PopupItemProvider As UltraWinToolbars.UltraToolbarsManager

        Protected Overrides Sub OnClick(ByVal e As EventArgs)
            MyBase.OnClick(e)
            If IsNothing(PopupItemProvider) Then Exit Sub
            If IsNothing(m_menu) Then m_menu = PopupItemProvider.newMenu(PopupItemKey)
            m_menu.Show(Me, New Point(0, Height))
        End Sub

    End Class

End Namespace

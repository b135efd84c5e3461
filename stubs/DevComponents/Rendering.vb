' Stand-in for the SuperTab colour tables of DevComponents DotNetBar
' (DevComponents.DotNetBar.Rendering): plain holders of the colours the GENEVA client's designer sets.

Namespace DotNetBar.Rendering

    Public Class SuperTabLinearGradientColorTable
        Public Property Colors As Color()
    End Class

    Public Class SuperTabColorTable
        Public Property Background As SuperTabLinearGradientColorTable
        Public Property InnerBorder As Color
        Public Property OuterBorder As Color
    End Class

    Public Class SuperTabPanelItemColorTable
        Public Property OuterBorder As Color
    End Class

    Public Class SuperTabPanelColorTable
        Public Property [Default] As SuperTabPanelItemColorTable
    End Class

    Public Class SuperTabItemStateColorTable
        Public Property Background As SuperTabLinearGradientColorTable
        Public Property OuterBorder As Color
        Public Property SelectionMarker As Color
        Public Property Text As Color
    End Class

    Public Class SuperTabColorStates
        Public Property MouseOver As SuperTabItemStateColorTable
        Public Property Normal As SuperTabItemStateColorTable
        Public Property Selected As SuperTabItemStateColorTable
        Public Property SelectedMouseOver As SuperTabItemStateColorTable
    End Class

    Public Class SuperTabItemColorTable
        Public Property [Default] As SuperTabColorStates
    End Class

End Namespace

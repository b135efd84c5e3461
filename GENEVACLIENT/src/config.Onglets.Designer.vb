Partial Class config
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    Private WithEvents copyright As DevComponents.DotNetBar.LabelX
    Private WithEvents societe As DevComponents.DotNetBar.LabelX
    Private WithEvents LabelX8 As DevComponents.DotNetBar.LabelX
    Private WithEvents NameLabel As DevComponents.DotNetBar.LabelX
    Private WithEvents superTabControl2 As DevComponents.DotNetBar.SuperTabControl
    Private WithEvents superTabControlPanel8 As DevComponents.DotNetBar.SuperTabControlPanel
    Private WithEvents TabNotifier As DevComponents.DotNetBar.SuperTabItem
    Private WithEvents nodeConnector2 As DevComponents.AdvTree.NodeConnector
    Private WithEvents elementStyle2 As DevComponents.DotNetBar.ElementStyle

End Class

Partial Class Main
    Inherits Microsoft.Windows.Controls.Ribbon.RibbonWindow


End Class

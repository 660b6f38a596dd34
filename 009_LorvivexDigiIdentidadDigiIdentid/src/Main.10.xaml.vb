Partial Class Main
    Inherits System.Windows.Controls.Ribbon.RibbonWindow


End Class

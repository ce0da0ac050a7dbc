Partial Class rito
    Inherits System.Windows.Forms.RibbonForm

End Class

Public Class frmMaskColors
    Inherits System.Windows.Forms.Form
End Class

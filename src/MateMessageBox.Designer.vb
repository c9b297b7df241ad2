<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MateMessageBox
    Inherits System.Windows.Forms.Form

End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ErrorReservas
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ListError As System.Windows.Forms.ListBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
End Class

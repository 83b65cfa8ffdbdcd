Namespace Formes.Proprietes
Partial Class SymboleProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    Friend WithEvents HoverGradientButton4 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton8 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton1 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents Button7 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fichier As Selrazo.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents HoverGradientButton2 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents Rotation As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents Tension As Selrazo.Windows.Forms.MyNumericUpDown
    Friend WithEvents HoverGradientButton3 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents Button8 As Selrazo.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents HoverGradientButton5 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton6 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton7 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton15 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton16 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton17 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton18 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton28 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton29 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton30 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents ListGroupes As Selrazo.Windows.Forms.ListView
    Friend WithEvents P As System.Windows.Forms.PictureBox
    Friend WithEvents Qualite As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents HoverGradientButton31 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents PPetit As System.Windows.Forms.PictureBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents P16 As System.Windows.Forms.PictureBox
End Class
End Namespace

Namespace Dessin.Colors
  Partial Class MyToolStripColors
  End Class
End Namespace

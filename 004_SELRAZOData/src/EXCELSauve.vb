Imports Selrazo.Config
Imports Selrazo.Windows


Public Class EXCELSauve
    Inherits UserControl



    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        ' The style must be set before assigning Transparent, or the setter throws.
        BackColor = Color.Transparent
    End Sub

    ''' <summary>
    ''' Set when the dialog returns OK or a name is typed in Base. A cancelled dialog keeps the
    ''' previous values, which start as Nothing.
    ''' </summary>
    Public Nom As String
    Public Librairie As String
    Public Ext As String
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim xy As New Windows.Forms.Librairies.SaveFile
        xy.Filter = LANGMESSAGES.GetStringByNumber("Filtre.16")
        xy.Titre = "Choix du fichier contenant l'export"
        If xy.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            Base.Text = Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(xy.FileName)
            'Ici on verrifie le nom
            If xy.NomFichier.IndexOf(".") > 0 Then
                Nom = xy.NomFichier.Substring(0, xy.NomFichier.LastIndexOf("."))
                Ext = xy.NomFichier.Substring(xy.NomFichier.LastIndexOf(".") + 1).ToLower
            Else
                Nom = xy.NomFichier
                If xy.FileName.LastIndexOf(".") > Math.Max(0, xy.FileName.LastIndexOfAny(New Char() {"\"c, "/"c})) Then
                    Ext = xy.FileName.Substring(xy.FileName.LastIndexOf(".") + 1).ToLower
                Else
                    Ext = "xls"
                End If

            End If
            Librairie = xy.InitialLibrairie
        End If
    End Sub

    ''' <summary>A name typed as the dialog writes it, LIB.name.ext (no extension: xls), sets the same values.</summary>
    Private Sub Base_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Base.TextChanged
        Dim F As String = Config.Fonctions.RenvoiFichier(Base.Text, "xls", False)
        If F = Nothing Then Return
        Librairie = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.GetNomLibrairieFromPath(IO.Path.GetDirectoryName(F))
        Nom = IO.Path.GetFileNameWithoutExtension(F)
        Ext = IO.Path.GetExtension(F).TrimStart("."c).ToLower
    End Sub

    Friend ReadOnly Property Fichier() As String
        Get
            Return Base.Text
        End Get
    End Property
End Class

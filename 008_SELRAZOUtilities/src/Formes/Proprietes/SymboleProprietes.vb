Imports Selrazo.FonctionsMath
Imports Selrazo.Utilities.Symboles
Imports Selrazo.Utilities.Fonctions
Imports Selrazo.Parseur
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities.Filtres.Helper
Imports Selrazo.Windows.Forms.Helper
Namespace Formes.Proprietes
Partial Public Class SymboleProprietes
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' After either constructor, mS is never Nothing, so code in the dialog can use it without a
    ''' check.
    ''' </summary>
    Public mS As MySymbole
    Public mSToAdd As MySymbole
    ''' <summary>
    ''' The selection lists start empty rather than Nothing, so they can be counted or cleared
    ''' before anything is selected.
    ''' </summary>
    Private mSelPoints As MyTriPointArray = New MyTriPointArray()
    Private mSelPointsTemp As MyTriPointArray = New MyTriPointArray()
    Private mPointMove As MyTriPoint
    Private mSelPoint As PointF
    Private IndexPointBefore As Integer
    Private IndexPointAfter As Integer
    Private mAllPoints As MyTriPointArray = New MyTriPointArray() 'pour conserver l'ensemble des points en vrac du symbole
    Private mPoint As Point 'Utile pour la bulle qui apparait lors d'un mouse over (pour éviter qu'elle ne se depose sous notre curseur et donc de recevoir en permanence un event mouseover)
    Private IsAllPoints As Boolean = False 'Pour déterminer si on doit toucher à tout les points ou bien un seul (ex: ghosline, en cliquant sur un point tout les autres bougent aussi
    ''' <summary>
    ''' At class level Dim is the same as Private. The dialog starts with no effect mode active.
    ''' </summary>
    Dim ModeEffet As ModeEffetEnum = ModeEffetEnum.Aucun
    Private ModeDeplace As ModeDeplacementObjet = ModeDeplacementObjet.Milieu

    Public mSelOutil As Symboles.ISymboleItem
    Public mSelOutilSurvol As Symboles.ISymboleItem
    Public mSelOutilOver As Symboles.ISymboleItem
    ''' <summary>
    ''' The selected items and groups are kept in untyped ArrayLists, so every read needs a cast to
    ''' the expected type.
    ''' </summary>
    Private mSelItems As ArrayList = New ArrayList
    Private mSelGroupes As ArrayList = New ArrayList
    Private mSelGroupe As String
    Private PtDeb, PtFin As PointF
    Private HasChanges As Boolean = False

    ''' <summary>
    ''' With no symbol given, editing starts on a new empty MySymbole, and Fichier keeps whatever
    ''' text the designer gave it.
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        mS = New MySymbole()

    End Sub

    ''' <summary>
    ''' The dialog edits mS, the object returned by S.Clone, and not S itself. CType throws if Clone
    ''' returns something other than a MySymbole, and a Nothing S fails here before Fichier is
    ''' filled.
    ''' </summary>
    Public Sub New(ByVal S As MySymbole)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        mS = CType(S.Clone, MySymbole)
        ' This must come after InitializeComponent, which creates the Fichier text box. Before
        ' that, Fichier is Nothing.
        Fichier.Text = mS.Fichier
    End Sub

    Private mTempRectSelection As Rectangle
    Private IsModif As Boolean = False
    Private IsLock As Boolean = True
    Private IsHandled As Boolean = False

    ''' <summary>
    ''' The dialog opens in drawing mode, and IsLock starts True while the other flags start False.
    ''' </summary>
    Private Mode As ModeEnum = ModeEnum.DessinEnCours

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' When disposing is False the call comes from the finalizer, and the components container
        ' must not be touched then.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base Dispose runs on every path, whatever the value of disposing.
        MyBase.Dispose(disposing)
    End Sub

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These controls are WithEvents so that their Handles clauses attach when InitializeComponent
    ''' assigns them.
    ''' </summary>
    Friend WithEvents Button1 As Selrazo.Windows.Forms.Button
    Friend WithEvents Fermer As Selrazo.Windows.Forms.Button
    Friend WithEvents HBBand1 As Selrazo.Windows.Forms.HoverButtonBand
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button2 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button3 As Selrazo.Windows.Forms.Button
    Friend WithEvents ListItem As Selrazo.Windows.Forms.ListView
    Friend WithEvents HoverGradientButton9 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton10 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton11 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton12 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents Button4 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button5 As Selrazo.Windows.Forms.Button
    Friend WithEvents Button6 As Selrazo.Windows.Forms.Button
    Friend WithEvents HoverGradientButton13 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton14 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverButtonBand1 As Selrazo.Windows.Forms.HoverButtonBand
    Friend WithEvents HoverGradientButton19 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton20 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton21 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton22 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton23 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton24 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton25 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton26 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton27 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton33 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton32 As Selrazo.Windows.Forms.HoverGradientButton
    Friend WithEvents HoverGradientButton34 As Selrazo.Windows.Forms.HoverGradientButton

End Class
End Namespace

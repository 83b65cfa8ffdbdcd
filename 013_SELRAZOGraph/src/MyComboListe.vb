' Pairs a caption label with a combo box that shows names with images, fills the combo from a
' catalogue picked by a type keyword, and keeps its text tied to one entry of the shared
' configuration object. ListeType chooses the catalogue, SetListe copies its names and images into
' mListe and mListeImages, and InitListe loads them into the combo and applies the stored value.
' Config and ConfigProperty pick the entry: SetDefaut reads it into the combo, and the selection
' handler writes the combo's text back. Config must be set before ConfigProperty, because the
' ConfigProperty setter reads the entry at once.
Imports Selrazo.Graph.Courbes
Imports Selrazo.Graph.Outils

Imports Selrazo.Windows.Forms

Imports Selrazo.Utilities
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities.Schemas

Imports Selrazo.Config

''' <summary>
''' The control's own layout is handled here, and callers reach the caption through
''' IComboListe.LabelTexte; the Label and Liste controls it arranges and fills are members of the
''' class.
''' </summary>
Public Class MyComboListe
    Implements IComboListe

    ''' <summary>
    ''' Raised before the configuration entry is written, with the inner combo as sender rather than
    ''' this control, so a listener sees the new selection while the configuration still holds the
    ''' old value.
    ''' </summary>
    Public Event SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    ''' <summary>
    ''' Catalogue keyword read by SetListe and compared in upper case, so "puce" and "PUCE" pick the
    ''' same source; with the default "BACKGROUND", SetListe loads MyBackgrounds.
    ''' </summary>
    Private mListeType As String = "BACKGROUND"
    ''' <summary>
    ''' Configuration section, matched in upper case against "CARTE" or "GRAPH"; while it is empty,
    ''' or holds any other value, SetDefaut and the selection handler read and write nothing.
    ''' </summary>
    Private mConfig As String = ""
    ''' <summary>
    ''' Name of the entry inside the section chosen by mConfig, also matched in upper case.
    ''' </summary>
    Private mConfigProperty As String = ""
    ''' <summary>
    ''' Names to show, replaced as a whole by SetListe; it starts empty, which is what makes
    ''' InitListe show its message if no keyword has matched yet.
    ''' </summary>
    Private mListe As New List(Of String)
    ''' <summary>
    ''' Images handed to the combo together with mListe in InitListe.
    ''' </summary>
    Private mListeImages As New List(Of Bitmap)

    ''' <summary>
    ''' Keeps the combo at its own width against the right edge and gives the label the remaining
    ''' 25-pixel-high strip on the left: with a client width of 300 and a combo 120 wide, the label
    ''' becomes 180 wide and the combo moves to x = 180.
    ''' </summary>
    Private Sub MyComboListe_ClientSizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ClientSizeChanged
        Label.Size = New Size(Me.ClientSize.Width - Liste.Width, 25)
        Liste.Location = New System.Drawing.Point(Label.Width, 0)
    End Sub

#Region "Propriétés"
    ''' <summary>
    ''' Setting the section alone reads nothing; the stored value is only pulled into the combo when
    ''' ConfigProperty is set or InitListe runs.
    ''' </summary>
    Public Property Config() As String
        Get
            Return mConfig
        End Get
        Set(ByVal value As String)
            mConfig = value

        End Set
    End Property
    ''' <summary>
    ''' The setter calls SetDefaut right away, so mConfig must already hold the section or no entry
    ''' is matched; if the combo's items are not loaded yet, InitListe applies the value again after
    ''' loading them.
    ''' </summary>
    Public Property ConfigProperty() As String
        Get
            Return mConfigProperty
        End Get
        Set(ByVal value As String)
            mConfigProperty = value
            ' Reads the configuration entry that mConfig and the new value name into the combo's
            ' text.
            SetDefaut()
        End Set
    End Property

    ''' <summary>
    ''' Assigning a keyword does not reload the combo; SetListe has to be called afterwards for the
    ''' new catalogue to appear.
    ''' </summary>
    Public Property ListeType() As String
        Get
            Return mListeType
        End Get
        Set(value As String)
            mListeType = value

        End Set
    End Property
    ''' <summary>
    ''' Passes straight through to the caption label, which is how IComboListe callers label the
    ''' control.
    ''' </summary>
    Public Property LabelTexte() As String Implements IComboListe.LabelTexte
        Get
            Return Label.Text
        End Get
        Set(ByVal value As String)
            Label.Text = value

        End Set
    End Property
#End Region


    ''' <summary>
    ''' Picks the catalogue named by mListeType and hands it to InitListe. Some sources are read
    ''' through a shared Instance (ToStrings and Images) and others through GetListe(False) and
    ''' GetListeImages. A keyword that matches no branch leaves mListe and mListeImages as they
    ''' were, so InitListe shows the previous catalogue again, or shows its empty-list message on a
    ''' first call.
    ''' </summary>
    Public Sub SetListe()


        ' ToUpper is evaluated on each test, so the comparison does not depend on the case the
        ' caller used.
        If mListeType.ToUpper = "BACKGROUND" Then
            mListe = MyBackgrounds.Instance.ToStrings
            mListeImages = MyBackgrounds.Instance.Images


        ElseIf mListeType.ToUpper = "BORD" Then
            mListe = MyBords.Instance.ToStrings
            mListeImages = MyBords.Instance.Images

        ElseIf mListeType.ToUpper = "BACK" Then
            mListe = MyInterieurs.Instance.ToStrings
            mListeImages = MyInterieurs.Instance.Images

        ElseIf mListeType.ToUpper = "TEXTE" Then
            mListe = MyTextes.Instance.ToStrings
            mListeImages = MyTextes.Instance.Images

        ElseIf mListeType.ToUpper = "LEGENDE" Then
            mListe = MyLegend.GetListe(False)
            mListeImages = MyLegend.GetListeImages

        ElseIf mListeType.ToUpper = "SCHEMA" Then
            mListe = MySchemaCouleurs.Instance.ToStrings
            mListeImages = MySchemaCouleurs.Instance.Images
        ElseIf mListeType.ToUpper = "SCHEMAPUCES" Then
            mListe = MySchemaPuces.Instance.ToStrings
            mListeImages = MySchemaPuces.Instance.Images
        ElseIf mListeType.ToUpper = "SCHEMABORD" Then
            mListe = MySchemaBords.Instance.ToStrings
            mListeImages = MySchemaBords.Instance.Images

        ElseIf mListeType.ToUpper = "PUCE" Then
            mListe = MyPuces.Instance.ToStrings
            mListeImages = MyPuces.Instance.Images

        ElseIf mListeType.ToUpper = "CADRE" Then
            mListe = MyCadre.GetListe(False)
            mListeImages = MyCadre.GetListeImages

        ElseIf mListeType.ToUpper = "BARRE" Then
            mListe = MyBarre.GetListe(False)
            mListeImages = MyBarre.GetListeImages

        ElseIf mListeType.ToUpper = "SPLINE" Then
            mListe = MySpline.GetListe(False)
            mListeImages = MySpline.GetListeImages

        ElseIf mListeType.ToUpper = "RADAR" Then
            mListe = MyRadar.GetListe(False)
            mListeImages = MyRadar.GetListeImages

        ElseIf mListeType.ToUpper = "CERCLE" Then
            mListe = MyCercle.GetListe(False)
            mListeImages = MyCercle.GetListeImages

        ElseIf mListeType.ToUpper = "AXE" Then
            mListe = MyAbscisse.GetListe(False)
            mListeImages = MyAbscisse.GetListeImages

        ElseIf mListeType.ToUpper = "LABELAXE" Then
            mListe = MyLabelAbscisse.GetListe(False)
            mListeImages = MyLabelAbscisse.GetListeImages
        ElseIf mListeType.ToUpper = "LABEL" Then
            mListe = MyLabel.GetListe(False)
            mListeImages = MyLabel.GetListeImages

        ElseIf mListeType.ToUpper = "TITRE" Then
            mListe = MyLabelTitre.GetListe(False)
            mListeImages = MyLabelTitre.GetListeImages

        ElseIf mListeType.ToUpper = "PIE" Then
            mListe = MyPie.GetListe(False)
            mListeImages = MyPie.GetListeImages
        ElseIf mListeType.ToUpper = "SLICE" Then
            mListe = MySlice.GetListe(False)
            mListeImages = MySlice.GetListeImages
        ElseIf mListeType.ToUpper = "LIGNE" Then
            mListe = MyLigne.GetListe(False)
            mListeImages = MyLigne.GetListeImages
        ElseIf mListeType.ToUpper = "POINT" Then
            mListe = MyPoint.GetListe(False)
            mListeImages = MyPoint.GetListeImages

        ElseIf mListeType.ToUpper = "COLOR" Then
            mListe = MyColor.GetListe(False)
            mListeImages = MyColor.GetListeImages

        ElseIf mListeType.ToUpper = "FONTFAMILY" Then
            mListe = MyFont.GetListe(False)
            mListeImages = MyFont.GetListeImages
        End If

        ' Runs for every keyword, matched or not, so the combo is always rebuilt from whatever
        ' mListe holds now.
        InitListe()
    End Sub

    ''' <summary>
    ''' Loads the current names and images into the combo and then restores the stored selection. It
    ''' is public, so a caller that fills the lists another way can reload without SetListe; with an
    ''' empty name list nothing in the combo is changed.
    ''' </summary>
    Public Sub InitListe()

        Dim liste As List(Of String) = mListe
        Dim images As List(Of Bitmap) = mListeImages

        ' Only the name count is tested; the image list is passed on as it is.
        If liste.Count > 0 Then
            ' Clearing first keeps a second call from appending to the items of an earlier one.
            Me.Liste.Items.Clear()
            ' Removing before adding leaves the number of subscriptions the same no matter how
            ' often InitListe runs, so a single selection change does not write the configuration
            ' twice.
            RemoveHandler Me.Liste.SelectedIndexChanged, AddressOf Liste_SelectedIndexChanged
            AddHandler Me.Liste.SelectedIndexChanged, AddressOf Liste_SelectedIndexChanged
            '
            ' On charge les couleurs
            '
            Me.Liste.Initialize(liste, images, "")
            ' Applies the stored value only now that the items exist, so the combo can match it
            ' against the loaded names.
            SetDefaut()
        Else
            ' Shown instead of loading when the source returned no names, with the inner combo's
            ' name in the text; the existing items stay in place.
            MsgBox("Liste " & Me.Liste.Name & " vide", MsgBoxStyle.OkOnly + MsgBoxStyle.Information, "Info")
        End If
    End Sub

    ''' <summary>
    ''' Fires on each selection change, including changes made by code. When SetDefaut's text
    ''' assignment moves the selection, this handler runs and writes back the same value it just
    ''' read. The section and entry are matched exactly as in SetDefaut, so each entry handled here
    ''' has a counterpart there.
    ''' </summary>
    Private Sub Liste_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Liste.SelectedIndexChanged
        Try
            ' Listeners are notified before the write below, so they still read the old
            ' configuration value.
            RaiseEvent SelectedIndexChanged(sender, e)
            ' The combo's Text, not its index, is what gets stored, so the configuration holds the
            ' displayed name.
            Dim val As ComboBox = Me.Liste
            ' An unknown section or entry name falls through both Select blocks and nothing is
            ' written.
            Select Case mConfig.ToUpper
                Case "CARTE"
                    Select Case mConfigProperty.ToUpper

                        Case "BACKARRIEREPLAN"

                            Selrazo.Config.Déclarations.CONFIG.Carte.BackArrierePlan = val.Text
                        Case "BACKCADRE"
                            Selrazo.Config.Déclarations.CONFIG.Carte.BackCadre = val.Text
                        Case "BACKMISSING"
                            Selrazo.Config.Déclarations.CONFIG.Carte.BackMissing = val.Text
                        Case "LEGENDE"
                            Selrazo.Config.Déclarations.CONFIG.Carte.Legende = val.Text
                        Case "ETIQUETTE"
                            Selrazo.Config.Déclarations.CONFIG.Carte.Etiquette = val.Text
                        Case "TITRE"


                            Selrazo.Config.Déclarations.CONFIG.Carte.Titre = val.Text
                        Case "DEFAUTZONE"
                            Selrazo.Config.Déclarations.CONFIG.Carte.DefautZone = val.Text
                        Case "DEFAUTPOLYGONE"

                            Selrazo.Config.Déclarations.CONFIG.Carte.DefautPolygone = val.Text
                        Case "DEFAUTBORD"
                            Selrazo.Config.Déclarations.CONFIG.Carte.DefautBord = val.Text

                        Case "DEFAUTPUCE"
                            Selrazo.Config.Déclarations.CONFIG.Carte.DefautPuce = val.Text

                        Case "SURVOLBACK"
                            Selrazo.Config.Déclarations.CONFIG.Carte.SurvolBack = val.Text

                        Case "SURVOLPUCE"
                            Selrazo.Config.Déclarations.CONFIG.Carte.SurvolPuce = val.Text
                        Case "SURVOLBORD"
                            Selrazo.Config.Déclarations.CONFIG.Carte.SurvolBord = val.Text


                        Case "SELECTIONBACK"
                            Selrazo.Config.Déclarations.CONFIG.Carte.SelectionBack = val.Text

                        Case "SELECTIONPUCE"
                            Selrazo.Config.Déclarations.CONFIG.Carte.SelectionPuce = val.Text

                        Case "SELECTIONBORD"
                            Selrazo.Config.Déclarations.CONFIG.Carte.SelectionBord = val.Text

                        Case "SCHEMACOULEURDEFAUT"
                            Selrazo.Config.Déclarations.CONFIG.Carte.SchemaCouleurDefaut = val.Text

                        Case "SCHEMAPUCEDEFAUT"
                            Selrazo.Config.Déclarations.CONFIG.Carte.SchemaPuceDefaut = val.Text


                        Case "SCHEMABORDUREDEFAUT"
                            Selrazo.Config.Déclarations.CONFIG.Carte.SchemaBordureDefaut = val.Text



                    End Select

                ' Several entry names, such as TITRE and BACKARRIEREPLAN, exist in both sections;
                ' mConfig decides which object receives the value.
                Case "GRAPH"

                    Select Case mConfigProperty.ToUpper
                        Case "LABEL"
                            Selrazo.Config.Déclarations.CONFIG.Graph.Label = val.Text
                        Case "LABELAXE"
                            Selrazo.Config.Déclarations.CONFIG.Graph.LabelAxe = val.Text
                        ' In this section the TITRE entry maps to the LabelTitre property, not to
                        ' a property named Titre.
                        Case "TITRE"
                            Selrazo.Config.Déclarations.CONFIG.Graph.LabelTitre = val.Text
                        Case "CADRE"
                            Selrazo.Config.Déclarations.CONFIG.Graph.Cadre = val.Text
                        Case "CERCLE"
                            Selrazo.Config.Déclarations.CONFIG.Graph.Cercle = val.Text
                        Case "BARRES"
                            Selrazo.Config.Déclarations.CONFIG.Graph.Barres = val.Text
                        Case "SPLINE"
                            Selrazo.Config.Déclarations.CONFIG.Graph.Spline = val.Text
                        Case "RADAR"
                            Selrazo.Config.Déclarations.CONFIG.Graph.Radar = val.Text
                        Case "PIE"
                            Selrazo.Config.Déclarations.CONFIG.Graph.Pie = val.Text
                        Case "SLICE"
                            Selrazo.Config.Déclarations.CONFIG.Graph.Slice = val.Text
                        Case "LIGNE"
                            Selrazo.Config.Déclarations.CONFIG.Graph.Ligne = val.Text
                        Case "POINT"
                            Selrazo.Config.Déclarations.CONFIG.Graph.Point = val.Text
                        Case "BACKARRIEREPLAN"
                            Selrazo.Config.Déclarations.CONFIG.Graph.BackArrierePlan = val.Text
                        Case "AXE"
                            Selrazo.Config.Déclarations.CONFIG.Graph.Axe = val.Text
                        Case "COURBE"
                            Selrazo.Config.Déclarations.CONFIG.Graph.Courbe = val.Text
                        Case "HREF"
                            Selrazo.Config.Déclarations.CONFIG.Graph.HRef = val.Text

                        Case "PUCE"
                            Selrazo.Config.Déclarations.CONFIG.Graph.Puce = val.Text
                        Case "DENSITE"
                            Selrazo.Config.Déclarations.CONFIG.Graph.Densite = val.Text
                        Case "NOYAU"
                            Selrazo.Config.Déclarations.CONFIG.Graph.Noyau = val.Text
                        Case "REPARTITION"
                            Selrazo.Config.Déclarations.CONFIG.Graph.Repartition = val.Text
                    End Select
            End Select
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Copies the configuration entry chosen by mConfig and mConfigProperty into the combo's text,
    ''' the reverse of the selection handler. It is called from the ConfigProperty setter and again
    ''' at the end of InitListe, so the value is applied whether the items were loaded before or
    ''' after the property was set.
    ''' </summary>
    Private Sub SetDefaut()
        Try
            Dim val As ComboBox = Me.Liste
            ' With an empty or unknown section nothing is assigned and the combo keeps its current
            ' text.
            Select Case mConfig.ToUpper
                Case "CARTE"
                    Select Case mConfigProperty.ToUpper
                        Case "BACKARRIEREPLAN"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Carte.BackArrierePlan
                        Case "BACKCADRE"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Carte.BackCadre
                        Case "BACKMISSING"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Carte.BackMissing
                        Case "LEGENDE"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Carte.Legende
                        Case "ETIQUETTE"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Carte.Etiquette
                        Case "TITRE"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Carte.Titre
                        Case "DEFAUTZONE"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Carte.DefautZone
                        Case "DEFAUTPOLYGONE"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Carte.DefautPolygone
                        Case "DEFAUTBORD"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Carte.DefautBord
                        Case "DEFAUTPUCE"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Carte.DefautPuce


                        Case "SURVOLBACK"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Carte.SurvolBack

                        Case "SURVOLPUCE"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Carte.SurvolPuce
                        Case "SURVOLBORD"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Carte.SurvolBord


                        Case "SELECTIONBACK"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Carte.SelectionBack

                        Case "SELECTIONPUCE"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Carte.SelectionPuce

                        Case "SELECTIONBORD"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Carte.SelectionBord

                        Case "SCHEMACOULEURDEFAUT"

                            val.Text = Selrazo.Config.Déclarations.CONFIG.Carte.SchemaCouleurDefaut

                        Case "SCHEMAPUCEDEFAUT"

                            val.Text = Selrazo.Config.Déclarations.CONFIG.Carte.SchemaPuceDefaut

                        Case "SCHEMABORDUREDEFAUT"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Carte.SchemaBordureDefaut

                    End Select

                ' Each entry here mirrors the matching case in the selection handler, so a value
                ' written there is read back here.
                Case "GRAPH"
                    Select Case mConfigProperty.ToUpper
                        Case "LABEL"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Graph.Label
                        Case "LABELAXE"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Graph.LabelAxe
                        ' As in the handler, the TITRE entry reads the LabelTitre property of this
                        ' section.
                        Case "TITRE"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Graph.LabelTitre
                        Case "CADRE"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Graph.Cadre
                        Case "CERCLE"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Graph.Cercle
                        Case "BARRES"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Graph.Barres
                        Case "SPLINE"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Graph.Spline
                        Case "RADAR"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Graph.Radar
                        Case "PUCE"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Graph.Puce
                        Case "PIE"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Graph.Pie
                        Case "SLICE"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Graph.Slice
                        Case "LIGNE"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Graph.Ligne
                        Case "POINT"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Graph.Point
                        Case "BACKARRIEREPLAN"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Graph.BackArrierePlan
                        Case "AXE"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Graph.Axe
                        Case "COURBE"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Graph.Courbe
                        Case "HREF"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Graph.HRef
                        Case "DENSITE"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Graph.Densite
                        Case "NOYAU"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Graph.Noyau
                        Case "REPARTITION"
                            val.Text = Selrazo.Config.Déclarations.CONFIG.Graph.Repartition
                    End Select
            End Select
        Catch ex As Exception
        End Try
    End Sub



End Class

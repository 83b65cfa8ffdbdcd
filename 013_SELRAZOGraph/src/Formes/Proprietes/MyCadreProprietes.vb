' Dialog that edits a copy of a MyCadre frame (two backgrounds, a margin switch and four margin
' values) and draws a live preview of it in panel P. The constructor takes the clone, Load fills
' the controls from it and from the list of saved frames, then clears Lock so later control
' changes write back into the copy. Picking an entry in SchRadar loads that saved frame's
' properties into the copy, and Button11 saves the copy under the typed name. OK and Cancel only
' set DialogResult; the edited copy stays in the public mCadre.
Imports System
Imports Selrazo.Config
Imports Selrazo.Windows.Forms

Namespace Formes.Proprietes

    Partial Public Class MyCadreProprietes

        Inherits MyToolBoxStyle

        Public mCadre As MyCadre

        ''' <summary>
        ''' Starts True so the ValueChanged and CheckedChanged events raised while InitProprietes
        ''' fills the controls do not run ReInitProprietes and copy half-loaded control values back
        ''' into mCadre.
        ''' </summary>
        Dim Lock As Boolean = True

#Region "Constructeur"

        Public Sub New(ByVal T As MyCadre)

            MyBase.New()
            InitializeComponent()
            ' The dialog edits the clone, with oParent taken from T because
            ' SchRadar_SelectedIndexChanged passes mCadre.oParent to MyCadre.Open.
            If T IsNot Nothing Then mCadre = CType(T.Clone, MyCadre) : mCadre.oParent = T.oParent

            ' P has no Handles clause, so its paint handler is attached here.
            AddHandler P.Paint, AddressOf P_Paint

        End Sub

#End Region

#Region "Titre"

        Private Sub DessinTitreProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            P.Invalidate()

            InitProprietes()
            ' An unnamed frame gets an empty default, so the list has no preselected entry.
            If mCadre.IsNamed = True Then
                InitListeRadar(mCadre.Nom)
            Else
                InitListeRadar("")
            End If

            Lock = False
        End Sub

        Private Sub InitProprietes()


            ' Each button gets its own clone for display, while the click handlers edit the
            ' instance held by mCadre.
            Me.Button8.IsBack = True
            Me.Button8.Back = CType(mCadre.mBack.Clone, IBackground)

            Me.Button6.IsBack = True
            Me.Button6.Back = CType(mCadre.mBackGround.Clone, IBackground)

            Me.IsMarge.Checked = mCadre.Marge

            Me.MargeBas.Value = mCadre.MargeBas
            Me.MargeHaut.Value = mCadre.MargeHaut
            Me.MargeGauche.Value = mCadre.MargeGauche
            Me.MargeDroite.Value = mCadre.MargeDroite


        End Sub

        Private Sub ReInitProprietes()
            ' Does nothing while the controls are being filled from mCadre.
            If Lock = True Then Exit Sub


            mCadre.Marge = Me.IsMarge.Checked

            ' NumericUpDown.Value is a Decimal and must be converted to the frame's Integer
            ' margins.
            mCadre.MargeBas = Convert.ToInt32(Me.MargeBas.Value)
            mCadre.MargeHaut = Convert.ToInt32(Me.MargeHaut.Value)
            mCadre.MargeGauche = Convert.ToInt32(Me.MargeGauche.Value)
            mCadre.MargeDroite = Convert.ToInt32(Me.MargeDroite.Value)

            Me.P.Invalidate()

        End Sub

        Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
            ' The button copy and the preview are refreshed only when SetBackgroundSimple returns
            ' True.
            If mCadre.mBackGround.SetBackgroundSimple = True Then
                Me.Button6.Back = CType(mCadre.mBackGround.Clone, IBackground)
                Me.Button6.IsBack = True
                Me.Button6.Invalidate()
                Me.P.Invalidate()
            End If
        End Sub


        Private Sub Button8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button8.Click
            If mCadre.mBack.SetBackgroundSimple = True Then
                Me.Button8.Back = CType(mCadre.mBack.Clone, IBackground)
                Me.Button8.IsBack = True
                Me.Button8.Invalidate()
                Me.P.Invalidate()
            End If
        End Sub

        Private Sub Marge_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MargeGauche.ValueChanged, MargeDroite.ValueChanged, MargeBas.ValueChanged, MargeHaut.ValueChanged
            ReInitProprietes()
        End Sub

        Private Sub IsMarge_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsMarge.CheckedChanged
            ReInitProprietes()
        End Sub

        Private Function IsValide() As Boolean

            Return True
        End Function

        Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
            ' IsValide always returns True, so OK always closes the dialog with DialogResult.OK.
            If IsValide() = True Then Me.DialogResult = DialogResult.OK
        End Sub

        Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
            Me.DialogResult = DialogResult.Cancel
        End Sub

#End Region

#Region "Créer l'entete"

        Private Sub Button11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button11.Click
            ' The name is read before saving so that the refreshed list can preselect the frame
            ' just saved.
            Dim NomFichier As String = Me.NomFic.Text

            If SaveXML() = True Then
                InitListeRadar(NomFichier)
            End If

        End Sub

        Private Function SaveXML() As Boolean

            If Me.NomFic.Text = "" Then MsgBox("Vous devez choisir un nom pour le Cadre", MsgBoxStyle.Information, "Couleurs") : Return False

            ' Names that MyPie.IsAssembly reports as built in are refused, so the built-in frame
            ' of that name is not overwritten.
            If MyPie.IsAssembly(Me.NomFic.Text) = False Then
                Me.mCadre.SaveXML(Me.NomFic.Text)
                MsgBox("Le cadre " + Me.NomFic.Text + " est créé.", MsgBoxStyle.Information, "Couleurs")
                Return True
            Else
                MsgBox("Le Cadre " + Me.NomFic.Text + " est un Cadre interne Cynorel." + vbCrLf + "Choisissez un autre nom.", MsgBoxStyle.Information, "Couleurs")
                Return False
            End If

        End Function

#End Region

#Region "Charge les radars prédéfinis"

        Public Sub InitListeRadar(ByVal Defaut As String)
            ' The names and their images are handed to SchRadar together.
            Dim Liste As System.Collections.Generic.List(Of String) = MyCadre.GetListe(False)
            Dim ListeImage As System.Collections.Generic.List(Of Bitmap) = MyCadre.GetListeImages

            Me.SchRadar.Initialize(Liste, ListeImage, Defaut)

        End Sub


        Private Sub SchRadar_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchRadar.SelectedIndexChanged
            ' Open returns Nothing when no frame can be loaded for the selected text, and then the
            ' dialog is left unchanged.
            Dim Radar As MyCadre = MyCadre.Open(mCadre.oParent, CType(Me.SchRadar, System.Windows.Forms.ComboBox).Text)

            If Radar Is Nothing = False Then
                mCadre.GetProprietesFromOpen(Radar)
                mCadre.Nom = Radar.Nom
                Me.NomFic.Text = CType(Me.SchRadar, System.Windows.Forms.ComboBox).Text

                ' Lock guards the reload of the controls, and it is reset to False afterwards
                ' whatever its earlier value was.
                Lock = True
                InitProprietes()
                Lock = False

                Me.P.Invalidate()

            End If
        End Sub

#End Region


        ''' <summary>
        ''' Preview of the edited style, as the sibling dialogs show theirs.
        ''' </summary>
        Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
            ' A fresh preview the size of the panel is built on every paint and disposed of once
            ' it has been drawn.
            Dim B As Bitmap = mCadre.GetApercu(P.Width, P.Height)
            e.Graphics.DrawImage(B, 0, 0)
            B.Dispose()
        End Sub
    End Class

End Namespace

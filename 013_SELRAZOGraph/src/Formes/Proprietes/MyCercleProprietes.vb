' Edits a copy of a circle chart's style in a dialog and previews it live. The constructor clones
' the circle, Load fills the controls from it, and the change handlers write control values back
' through ReInitProprietes, then redraw the preview. The Lock flag stops that write-back while
' controls are being filled from code. Styles can also be loaded from or saved to named entries
' listed in SchRadar. The caller reads the edited result from mCercle after OK.
Imports Selrazo.Graph.Formes
Imports Selrazo.Utilities
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Editeur
Imports Selrazo.Windows.Forms
Imports Selrazo.Config

Namespace Formes.Proprietes
    Public Class MyCercleProprietes
        Inherits MyToolBoxStyle

        ''' <summary>
        ''' Holds the edited clone, not the caller's instance, so Cancel leaves the original
        ''' untouched.
        ''' </summary>
        Public mCercle As MyCercle
        ''' <summary>
        ''' Starts True so the control changes made while Load fills the form do not trigger
        ''' write-back; Load clears it at the end.
        ''' </summary>
        Private Lock As Boolean = True

        Public Sub New(ByVal T As MyCercle)
            Me.InitializeComponent()
            If T IsNot Nothing Then
                ' When T is Nothing, mCercle stays Nothing, yet Load and P_Paint both read it.
                Me.mCercle = T.Clone
            End If
            AddHandler Me.P.Paint, AddressOf Me.P_Paint
        End Sub

        '*************************Instanciation du Cercle************************
        Private Sub DessinTitreProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Me.P.Invalidate()
            Me.InitListeSchemasCouleurs()
            Me.InitProprietes()
            ' An unnamed circle gets an empty name, so the saved-styles list opens with an empty
            ' default selection.
            If Not Me.mCercle.IsNamed Then Me.mCercle.Nom = ""
            Me.InitListeRadar(Me.mCercle.Nom)
            Me.Lock = False
        End Sub
        Private Sub InitProprietes()
            Me.Button6.IsTexte = True : Me.Button6.Text = "Valeurs" : Me.Button6.Texte = Me.mCercle.mPoliceValeurs.Clone
            Me.Button9.IsTexte = True : Me.Button9.Text = "Légende" : Me.Button9.Texte = Me.mCercle.mLegend.mT.Clone
            Me.Button8.Back = Me.mCercle.mBack.Clone : Me.Button8.IsBack = True
            Me.IsSchema.Checked = Me.mCercle.mIsSchema
            Me.Rayon.Text = Me.mCercle.Rayon.ToString
            Me.IsValeur.Checked = Me.mCercle.mIsValuesLabel
            Me.SchCoul.Text = Me.mCercle.mSchema.Nom
        End Sub
        ''' <summary>
        ''' Copies every control value back into mCercle and redraws. The radius conversion expects
        ''' numeric text, which the LostFocus handler restores before calling here.
        ''' </summary>
        Private Sub ReInitProprietes()
            If Me.Lock Then Exit Sub

            Me.mCercle.mIsSchema = Me.IsSchema.Checked
            ' The schema is looked up by the name shown in the combo.
            Me.mCercle.mSchema = MySchemaCouleurs.Instance.Item(Me.SchCoul.Text)
            Me.mCercle.Rayon = CType(Me.Rayon.Text, Double)
            Me.mCercle.mIsValuesLabel = Me.IsValeur.Checked
            Me.P.Invalidate()
        End Sub
        'Parametres de format
        Private Sub Button8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button8.Click
            ' The background editor changes mCercle.mBack itself. Only on success does the button
            ' get a fresh clone for its swatch.
            If Me.mCercle.mBack.SetBackgroundSimple Then
                Me.Button8.Back = Me.mCercle.mBack.Clone
                Me.Button8.IsBack = True
                Me.Button8.Invalidate()
                Me.P.Invalidate()
            End If
        End Sub
        Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
            If Me.mCercle.mLegend.SetProprietes Then
                Me.Button9.Texte = Me.mCercle.mLegend.mT.Clone
                Me.Button9.Invalidate()
                Me.P.Invalidate()
            End If
        End Sub
        Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
            ' The macro text is set before the font dialog opens, so the dialog works on the
            ' values font.
            Me.mCercle.mPoliceValeurs.MacroTexte = "Valeurs"
            If Me.mCercle.mPoliceValeurs.SetProprietes(True, False) Then
                Me.Button6.Texte = Me.mCercle.mPoliceValeurs.Clone
                Me.Button6.Invalidate()
                Me.P.Invalidate()
            End If
        End Sub
        Private Sub PosX_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Rayon.LostFocus
            If Me.Lock Then Exit Sub
            ' Lock is raised while the text is rewritten, so a handler fired by that write cannot
            ' push half-edited values.
            Me.Lock = True
            Dim S As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
            ' A dot is turned into the current decimal separator before the numeric check.
            Dim T As String = S.Text.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            S.Text = T
            Me.Lock = False
            ' Text that is not numeric is reset to "0", and the circle takes that radius too.
            If Not IsNumeric(T) Then S.Text = "0"
            ' Example: typing "2.5" under a culture using "," becomes "2,5", passes IsNumeric, and
            ' sets the radius to 2.5.
            Me.ReInitProprietes()
        End Sub
        Private Sub IsValeur_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsValeur.CheckedChanged, IsSchema.CheckedChanged
            Me.ReInitProprietes()
        End Sub
        Private Sub SchCoul_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
            Me.ReInitProprietes()
        End Sub
        '******************buttons validation*********************
        Private Function IsValide() As Boolean
            Return True
        End Function
        Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
            If Me.IsValide Then Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub
        Private Sub Button4_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button4.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Sub
        '*********************Button Donnees********************
        Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
            ' The data dialog works on mCercle. On OK, the source and series are cloned out of its
            ' mS before Using disposes the dialog.
            Using DialogText As MyDataSourceProprietes = New MyDataSourceProprietes(Me.mCercle)
            If DialogText.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Me.mCercle.mDataSource = CType(DialogText.mS.mDataSource.Clone, MyDataSource)
                Me.mCercle.mSeries = CType(DialogText.mS.mSeries.Clone, MyGraphSerie)
            End If
            End Using
        End Sub
        '***********************SALVARE******************************
        Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
            ' The name is captured before saving, so the reloaded list selects the entry just
            ' written.
            Dim T As String = Me.NomFic.Text
            If Me.SaveXML Then Me.InitListeRadar(T)
        End Sub
        Private Function SaveXML() As Boolean
            If Me.NomFic.Text = "" Then
                MsgBox("Vous devez choisir un nom pour le Cercle", MsgBoxStyle.Information, "Couleurs")
                Return False
            End If
            ' Names that IsAssembly reports as built-in are refused; any other non-empty name is
            ' saved.
            If Not MyCercle.IsAssembly(Me.NomFic.Text) Then
                Me.mCercle.SaveXML(Me.NomFic.Text)
                MsgBox("Le Cercle " & Me.NomFic.Text & " est créé.", MsgBoxStyle.Information, "Couleurs")
                Return True
            Else
                MsgBox("Le Cercle " & Me.NomFic.Text & " est un Cercle interne Cynorel." & _
                       vbCrLf & "Choisissez un autre nom.", MsgBoxStyle.Information, "Couleurs")
                Return False
            End If
        End Function
        '****************************init combos********************************
        Public Sub InitListeSchemasCouleurs()
            Dim T As List(Of String) = Schemas.MySchemaCouleurs.Instance.ToStrings
            Dim I As List(Of Bitmap) = Schemas.MySchemaCouleurs.Instance.Images
            ' The style names and their bitmaps go to the combo together, with no default
            ' selection.
            Me.SchCoul.Initialize(T, I, "")
        End Sub
        Public Sub InitListeRadar(ByVal Defaut As String)
            Dim T As List(Of String) = MyCercle.GetListe(False)
            Dim I As List(Of Bitmap) = MyCercle.GetListeImages()
            Me.SchRadar.Initialize(T, I, Defaut)
        End Sub
        Private Sub SchRadar_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchRadar.SelectedIndexChanged
            ' Open returns Nothing for a name it cannot load, and then the form is left as it was.
            Dim A As MyCercle = MyCercle.Open(Me.SchRadar.Text)
            If A IsNot Nothing Then
                Me.mCercle.GetProprietesFromOpen(A)
                Me.mCercle.Nom = A.Nom
                ' The file name box takes the chosen entry, so a later save reuses that name.
                Me.NomFic.Text = Me.SchRadar.Text
                ' Lock keeps InitProprietes from triggering write-back while the controls are
                ' refilled.
                Me.Lock = True
                Me.InitProprietes()
                Me.Lock = False
                Me.P.Invalidate()
            End If
        End Sub

        ''' <summary>
        ''' Preview of the edited style, as the sibling dialogs show theirs.
        ''' </summary>
        Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
            ' A new bitmap sized to P is rendered on each paint and disposed once drawn.
            Dim B As Bitmap = mCercle.GetApercu(P.Width, P.Height)
            e.Graphics.DrawImage(B, 0, 0)
            B.Dispose()
        End Sub
    End Class 'MyCercleProprietes
End Namespace 'Selrazo.Graph.Formes.Proprietes

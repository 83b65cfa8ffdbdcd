' Dialog that edits a copy of a MyOrdonnee. It shows the values font, the background and the
' value-label flag on two buttons and a checkbox, and repaints panel P as a preview after each
' change. Every edit goes to mOrdonnee, and the caller reads it back after DialogResult is OK.
' SchRadar lists saved styles: picking one loads its properties into the copy, and Button11 saves
' the copy under the name in NomFic and rebuilds the list. The Lock flag stops checkbox events
' from writing back while the controls are being filled.
Namespace Formes.Proprietes
    Partial Public Class MyOrdonneeProprietes
        Inherits Windows.Forms.MyToolBoxStyle
        ''' <summary>
        ''' Working copy that every handler edits; the caller reads it once the dialog returns OK.
        ''' </summary>
        Public mOrdonnee As MyOrdonnee

        Public Sub New(ByVal T As MyOrdonnee)
            MyBase.New()

            'This call is required by the Designer.
            InitializeComponent()

            'Add any initialization after the InitializeComponent() call
            If T IsNot Nothing Then
                ' Cloned so that Cancel leaves the caller's object unchanged.
                Me.mOrdonnee = T.Clone
            End If

            ' Wired here because the preview routine has no Handles clause.
            AddHandler P.Paint, AddressOf P_Paint
        End Sub

        Private Sub DessinTitreProprietes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Me.P.Invalidate()
            InitProprietes()
            ' An unnamed style passes an empty string, not its stored name, as the list's default.
            If mOrdonnee.IsNamed = False Then
                mOrdonnee.Nom = ""
            End If
            InitListeRadar(mOrdonnee.Nom)
            ' From here on, ReInitProprietes copies checkbox changes into mOrdonnee.
            Lock = False
        End Sub

        Private Sub InitProprietes()
            Button6.IsTexte = True
            Button6.Text = "Valeurs"
            ' The buttons get clones, so what they display does not share state with the edited
            ' object.
            Button6.Texte = DirectCast(mOrdonnee.mPoliceValeurs.Clone, Config.ITexte)

            Button1.IsBack = True
            Button1.Back = DirectCast(mOrdonnee.mBack.Clone, Config.IBackground)

            IsValeur.Checked = mOrdonnee.mIsValuesLabel
        End Sub

        Private Sub ReInitProprietes()
            ' Skipped while the controls are being filled from mOrdonnee, so loading does not
            ' overwrite the value just read.
            If Lock = True Then Exit Sub
            mOrdonnee.mIsValuesLabel = IsValeur.Checked
            Me.P.Invalidate()
        End Sub

        Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
            ' The button and the preview refresh only when the background editor returns True.
            If mOrdonnee.mBack.SetBackgroundSimple = True Then
                Button1.IsBack = True
                Button1.Back = DirectCast(mOrdonnee.mBack.Clone, Config.IBackground)
                Button1.Invalidate()
                Me.P.Invalidate()
            End If
        End Sub

        Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
            ' Sets the sample text that the font editor works on before it opens.
            mOrdonnee.mPoliceValeurs.MacroTexte = "Valeurs"
            If mOrdonnee.mPoliceValeurs.SetProprietes(True, False) = True Then
                Button6.Texte = DirectCast(mOrdonnee.mPoliceValeurs.Clone, Config.ITexte)
                Button6.Invalidate()
                Me.P.Invalidate()
            End If
        End Sub
        Private Sub Is3D_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsValeur.CheckedChanged
            ReInitProprietes()
        End Sub

        Private Function IsValide() As Boolean
            Return True
        End Function

        Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
            If IsValide() = True Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
            End If
        End Sub

        Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
            Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        End Sub

        Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
            Using FSF As New MyDataSourceProprietes(mOrdonnee)
            If FSF.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                ' Data source and series are taken as clones from the data dialog's object, and
                ' only on OK.
                mOrdonnee.mDataSource = DirectCast(FSF.mS.mDataSource.Clone, Selrazo.Utilities.MyDataSource)
                mOrdonnee.mSeries = DirectCast(FSF.mS.mSeries.Clone, MyGraphSerie)
            End If
            End Using
        End Sub

        Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
            ' The typed name becomes the default passed when the list is rebuilt after a
            ' successful save.
            Dim FileName As String = NomFic.Text
            If SaveXML() = True Then
                InitListeRadar(FileName)
            End If
        End Sub

        Private Function SaveXML() As Boolean
            If NomFic.Text = "" Then
                MsgBox("Vous devez choisir un nom pour le Ordonnee", MsgBoxStyle.Information, "Couleurs")
                Return False
            ElseIf MyOrdonnee.IsAssembly(NomFic.Text) = False Then
                mOrdonnee.SaveXML(NomFic.Text)
                MsgBox("Le Ordonnee " & NomFic.Text & " est créé.", MsgBoxStyle.Information, "Couleurs")
                Return True
            Else
                MsgBox("Le Ordonnee " & NomFic.Text & " est un Ordonnee interne Cynorel." & vbCrLf & "Choisissez un autre nom.", MsgBoxStyle.Information, "Couleurs")
                Return False
            End If
        End Function

        Public Sub InitListeRadar(ByVal Defaut As String)
            ' Names and preview images come from two separate calls and are handed together to
            ' SchRadar.
            Dim St As List(Of String) = MyOrdonnee.GetListe(False)
            Dim Img As List(Of Bitmap) = MyOrdonnee.GetListeImages
            Me.SchRadar.Initialize(St, Img, Defaut)
        End Sub

        Private Sub SchRadar_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SchRadar.SelectedIndexChanged
            ' This local P hides the preview panel, hence the Me.P below. If Open returns Nothing,
            ' the selection changes nothing.
            Dim P As MyOrdonnee = MyOrdonnee.Open(SchRadar.Text)
            If P IsNot Nothing Then
                mOrdonnee.GetProprietesFromOpen(P)
                mOrdonnee.Nom = P.Nom
                NomFic.Text = SchRadar.Text
                ' Lock is held so that refilling IsValeur does not trigger ReInitProprietes
                ' partway through the load.
                Lock = True
                InitProprietes()
                Lock = False
                Me.P.Invalidate()
            End If
        End Sub
        ''' <summary>
        ''' Preview of the edited style, as the sibling dialogs show theirs.
        ''' </summary>
        Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
            ' A bitmap sized to the panel is built on each paint and disposed after drawing.
            Dim B As Bitmap = mOrdonnee.GetApercu(P.Width, P.Height)
            e.Graphics.DrawImage(B, 0, 0)
            B.Dispose()
        End Sub
    End Class
End Namespace

' Edits an axis object in a dialog. The constructor stores the result of T.Clone in mAbscisse, and
' Load fills the controls from it. Each control handler writes its change back into mAbscisse and
' invalidates the preview panel P, whose Paint handler redraws from mAbscisse. Picking a saved
' entry in SchRadar loads its properties, and Button11 saves under the name in NomFic. OK and
' Cancel only set DialogResult, leaving the edited mAbscisse public for reading.
Imports Selrazo.Config
Imports Selrazo.Utilities

Namespace Formes.Proprietes
Public Class MyAbscisseProprietes
    Public mAbscisse As MyAbscisse

    Sub New(ByVal T As MyAbscisse)
        InitializeComponent()
        If Not (T Is Nothing) Then
            mAbscisse = T.Clone
        End If

        AddHandler P.Paint, AddressOf P_Paint
    End Sub
    ''' <summary>
    ''' While True, ReInitProprietes returns at once, so setting IsValeur.Checked from code is not
    ''' copied back into mAbscisse; it starts True and Load clears it as its last step.
    ''' </summary>
    Dim Lock As Boolean = True

    Private Sub DessinTitreProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        P.Invalidate()
        InitProprietes()
        ' An unnamed object gets an empty Nom, which then becomes the default passed to
        ' InitListeRadar.
        If (Not (mAbscisse.IsNamed)) Then mAbscisse.Nom = ""
        InitListeRadar(mAbscisse.Nom)
        Lock = False
    End Sub
    Private Sub InitProprietes()
        Button6.IsTexte = True
        Button6.Text = "Valeurs"
        Button6.Texte = mAbscisse.mPoliceValeurs.Clone

        Button1.IsBack = True
        Button1.Back = mAbscisse.mBack.Clone
        IsValeur.Checked = mAbscisse.mIsValuesLabel

    End Sub
    Private Sub ReInitProprietes()
        If Lock Then Exit Sub
        mAbscisse.mIsValuesLabel = IsValeur.Checked

        P.Invalidate()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The button and preview are refreshed only when SetBackgroundSimple returns True;
        ' otherwise nothing here changes.
        If (mAbscisse.mBack.SetBackgroundSimple) Then
            Button1.IsBack = True
            Button1.Back = mAbscisse.mBack.Clone
            Button1.Invalidate()
            P.Invalidate()
        End If

    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        mAbscisse.mPoliceValeurs.MacroTexte = "Valeurs"
        ' Button6 takes a new clone of the font settings only when SetProprietes returns True.
        If mAbscisse.mPoliceValeurs.SetProprietes(True, False) Then
            Button6.Texte = mAbscisse.mPoliceValeurs.Clone
            Button6.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Is3D_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles IsValeur.CheckedChanged
        ReInitProprietes()
    End Sub

    Private Function IsValide() As Boolean
        Return True
    End Function
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If Not IsValide() Then Exit Sub
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Using disposes the data source dialog once it closes; data source and series are taken
        ' from its mS only on OK.
        Using mP As New MyDataSourceProprietes(mAbscisse)
        If mP.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            mAbscisse.mDataSource = mP.mS.mDataSource.Clone
            mAbscisse.mSeries = mP.mS.mSeries.Clone
        End If
        End Using
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        ' The name is read before saving so the refreshed list can preselect the entry just saved.
        Dim StNom As String = NomFic.Text
        If Not (SaveXML()) Then Exit Sub
        InitListeRadar(StNom)
    End Sub

    Private Function SaveXML() As Boolean
        ' An empty name, or one for which IsAssembly is True, is refused with a message and
        ' returns False; only otherwise is the object written and True returned, letting Button11
        ' refresh the list.
        If (NomFic.Text = "") Then
            MsgBox("Vous devez choisir un nom pour le Abscisse", MsgBoxStyle.Information, "Couleurs")
            Return False
        Else
            If (Not (MyAbscisse.IsAssembly(NomFic.Text))) Then
                mAbscisse.SaveXML(NomFic.Text)
                MsgBox("Le Abscisse " & NomFic.Text & " est créé.", MsgBoxStyle.Information, "Couleurs")
                Return True
            Else
                MsgBox("Le Abscisse " & NomFic.Text & " est un Abscisse interne Cynorel." & vbCrLf &
                       "Choisissez un autre nom.", MsgBoxStyle.Information, "Couleurs")
                Return False
            End If
        End If
    End Function

    Public Sub InitListeRadar(ByVal Defaut As String)
        ' Names from GetListe(False) are passed with the bitmaps from GetListeImages, and Defaut
        ' names the entry SchRadar starts on.
        Dim mList As List(Of String) = MyAbscisse.GetListe(False)
        Dim mListeImages As List(Of Bitmap) = MyAbscisse.GetListeImages()
        SchRadar.Initialize(mList, mListeImages, Defaut)
    End Sub
    Private Sub SchRadar_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchRadar.SelectedIndexChanged
        Dim mRF As MyAbscisse = MyAbscisse.Open(SchRadar.Text)
        If mRF IsNot Nothing Then
            mAbscisse.GetProprietesFromOpen(mRF)
            mAbscisse.Nom = mRF.Nom
            NomFic.Text = SchRadar.Text
            ' Lock is raised around InitProprietes so that setting IsValeur.Checked does not run
            ' ReInitProprietes mid-reload; the preview is then redrawn once.
            Lock = True
            InitProprietes()
            Lock = False
            P.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Preview of the edited style, as the sibling dialogs show theirs.
    ''' </summary>
    Private Sub P_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        ' A new bitmap the size of P is built on every paint, drawn at the top-left corner and
        ' disposed right after.
        Dim B As Bitmap = mAbscisse.GetApercu(P.Width, P.Height)
        e.Graphics.DrawImage(B, 0, 0)
        B.Dispose()
    End Sub
End Class
End Namespace

' Edits a cloned axis-label object in a dialog and draws a live preview of it in panel P. Each
' change to the clone repaints that preview. The Lock flag holds back write-backs while controls
' are filled, both during Load and when a saved style is picked. Named styles can be saved under
' NomFic's name and reloaded from the SchRadar list, and OK or Cancel closes the dialog through
' DialogResult.
Imports Selrazo.Graph.Formes
Namespace Formes.Proprietes
Public Class MyLabelOrdonneeProprietes
  ''' <summary>
  ''' This is a clone of the constructor argument, so edits stay off the caller's object until the
  ''' caller copies them back; Load dereferences it, so a non-Nothing argument is expected.
  ''' </summary>
  Public mOrdonnee As MyLabelOrdonnee
  ''' <summary>
  ''' Starts True so that nothing is written back while the form is being filled; Load clears it as
  ''' its last step.
  ''' </summary>
  Private Lock As Boolean = True

  Public Sub New(ByVal T As MyLabelOrdonnee)
    MyBase.New()
    InitializeComponent()
    If T IsNot Nothing Then mOrdonnee = CType(T.Clone, MyLabelOrdonnee)
    ' The preview handler is attached here by hand because P_Paint has no Handles clause.
    AddHandler P.Paint, AddressOf P_Paint
  End Sub

  Private Sub DessinTitreProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    P.Invalidate()
    InitProprietes()
    ' An unnamed style gets an empty name, so the list built next selects no saved entry.
    If Not mOrdonnee.IsNamed Then mOrdonnee.Nom = ""
    InitListeRadar(mOrdonnee.Nom)
    Lock = False
  End Sub

  Private Sub InitProprietes()
    Button6.IsTexte = True
    Button6.Text = "Valeurs"
    Button6.Texte = CType(mOrdonnee.mPoliceValeurs.Clone, Selrazo.Config.ITexte)
    RefValue.Text = mOrdonnee.mRefValue.ToString
  End Sub

  Private Sub ReInitProprietes()
    If Lock Then Exit Sub
    ' Parsing uses the current culture, whose separator the LostFocus handler has already put in
    ' place of any dot.
    mOrdonnee.mRefValue = Double.Parse(RefValue.Text)
    P.Invalidate()
  End Sub

  Private Sub PosX_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles RefValue.LostFocus
    If Lock Then Exit Sub
    ' The flag is released before ReInitProprietes is called, because that method exits early
    ' while the flag is set.
    Lock = True
    Dim V As System.Windows.Forms.TextBox = CType(sender, System.Windows.Forms.TextBox)
    ' Dots become the current culture's decimal separator, so a value typed with a dot is checked
    ' and parsed as a decimal value.
    Dim Text As String = V.Text.Replace(".", Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
    V.Text = Text
    Lock = False
    ' For example, under a comma culture "1.5" becomes "1,5" and is stored as 1.5, while "abc" is
    ' replaced by "0" and stores 0.
    If IsNumeric(Text) Then
      ReInitProprietes()
    Else
      V.Text = "0"
      ReInitProprietes()
    End If
  End Sub

  Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
    mOrdonnee.mPoliceValeurs.MacroTexte = "Valeurs"
    ' Only an accepted dialog refreshes the button's text sample and the preview, each time from a
    ' fresh clone.
    If mOrdonnee.mPoliceValeurs.SetProprietes(True, False) Then
      Button6.Texte = CType(mOrdonnee.mPoliceValeurs.Clone, Selrazo.Config.ITexte)
      Button6.Invalidate()
      P.Invalidate()
    End If
  End Sub

  Private Function IsValide() As Boolean
    Return True
  End Function

  Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
    If IsValide() Then
      Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End If
  End Sub

  Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
    Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
  End Sub

  Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
    ' Data source and series are copied back, as clones, only when the sub-dialog closes with OK.
    Using frm As New MyDataSourceProprietes(Me.mOrdonnee)
    If frm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
      Me.mOrdonnee.mDataSource = CType(frm.mS.mDataSource.Clone, Selrazo.Utilities.MyDataSource)
      Me.mOrdonnee.mSeries = CType(frm.mS.mSeries.Clone, MyGraphSerie)
    End If
    End Using
  End Sub

  Private Sub Button11_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button11.Click
    ' The name is read before saving so that the rebuilt list can select the entry just saved.
    Dim mNomFic As String = NomFic.Text
    If SaveXML() Then
      InitListeRadar(mNomFic)
    End If
  End Sub

  Private Function SaveXML() As Boolean
    If NomFic.Text = "" Then
      MsgBox("Vous devez choisir un nom pour les labels des axes", MsgBoxStyle.Information, "Couleurs")
      Return False
    End If
    ' Names reported as built-in are refused, so this dialog cannot overwrite them.
    If Not MyLabelOrdonnee.IsAssembly(NomFic.Text) Then
      mOrdonnee.SaveXML(NomFic.Text)
      MsgBox("les labels des axes " & NomFic.Text & " sont créés.", MsgBoxStyle.Information, "Couleurs")
      Return True
    Else
      MsgBox("les labels des axes " & NomFic.Text & " sont des labels des axes interne Cynorel." & vbNewLine & "Choisissez un autre nom.", MsgBoxStyle.Information, "Couleurs")
      Return False
    End If
  End Function

  Public Sub InitListeRadar(ByVal Defaut As String)
    Dim ListeS As Generic.List(Of String) = MyLabelOrdonnee.GetListe(False)
    Dim ListeImages As Generic.List(Of System.Drawing.Bitmap) = MyLabelOrdonnee.GetListeImages()
    SchRadar.Initialize(ListeS, ListeImages, Defaut)
  End Sub

  Private Sub SchRadar_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchRadar.SelectedIndexChanged
    ' When Open returns Nothing, the edited object and the controls are left unchanged.
    Dim mOr As MyLabelOrdonnee = MyLabelOrdonnee.Open(SchRadar.Text)
    If mOr IsNot Nothing Then
      mOrdonnee.GetProprietesFromOpen(mOr)
      mOrdonnee.Nom = mOr.Nom
      NomFic.Text = SchRadar.Text
      ' Lock keeps the RefValue text written by InitProprietes from being parsed back as a user
      ' edit.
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
        ' A new bitmap at the panel's size is built on every paint and disposed after it is drawn.
        Dim B As Bitmap = mOrdonnee.GetApercu(P.Width, P.Height)
        e.Graphics.DrawImage(B, 0, 0)
        B.Dispose()
    End Sub
End Class
End Namespace

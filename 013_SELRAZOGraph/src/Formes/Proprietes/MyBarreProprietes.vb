' A dialog for editing the look of a bar chart, working on a cloned MyBarre that the caller reads
' back from mBarre once the form closes with OK. Load fills the color-scheme and saved-bars lists,
' copies the model into the controls through InitProprietes and then releases Lock. After that,
' each control change calls ReInitProprietes, which writes every control back into mBarre and
' repaints the preview panel P. The font, background, legend and data-source buttons open their
' own editors on mBarre's members. A style can be saved under a name as XML, and one picked from
' SchRadar is loaded back.
Imports Selrazo.Utilities
Imports Selrazo.Graph.Formes.Proprietes
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Windows.Forms
Namespace Formes.Proprietes
Public Class MyBarreProprietes
    Inherits MyToolBoxStyle
    ''' <summary>
    ''' The style being edited; every handler reads and writes this one object, and the preview is
    ''' drawn from it.
    ''' </summary>
    Public mBarre As MyBarre
    ''' <summary>
    ''' Sert a verrouiller les evenements survenant pendant l'initialisation du Form.
    ''' </summary>
    ''' <remarks></remarks>
    Dim Lock As Boolean = True
    ''' <summary>
    ''' T may be Nothing, in which case mBarre stays unset.
    ''' </summary>
    Public Sub New(ByVal T As MyBarre)

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        If (Not T Is Nothing) Then
            ' Edits go to the object returned by T.Clone(), not to T itself.
            mBarre = T.Clone()
        End If
        ' The preview paint handler is attached by hand here, since P_Paint has no Handles clause.
        AddHandler P.Paint, AddressOf P_Paint
    End Sub
    Private Sub DessinTitreProprietes_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        P.Invalidate()
        ' The scheme list is filled before InitProprietes sets SchCoul.Text to the model's scheme
        ' name.
        InitListeSchemasCouleurs()
        InitProprietes()
        ' An unnamed style gets an empty Nom, which then becomes the default passed to the
        ' saved-bars list.
        If Not mBarre.IsNamed Then
            mBarre.Nom = ""
        End If
        InitListeRadar(mBarre.Nom)
        ' Lock stays True up to this point, so CheckedChanged, ValueChanged and
        ' SelectedIndexChanged events raised while the controls are filled leave mBarre unchanged.
        Lock = False
    End Sub
    ''' <summary>
    ''' Copies mBarre into the controls; it is the reverse of ReInitProprietes.
    ''' </summary>
    Private Sub InitProprietes()
        Button6.IsTexte = True
        Button6.Text = "Valeurs"
        ' Each button shows a clone of the font, background or legend text as its sample,
        ' refreshed after every successful edit.
        Button6.Texte = mBarre.mPoliceValeurs.Clone

        Button7.IsTexte = True
        Button7.Text = "Abscisses"
        Button7.Texte = mBarre.mPoliceAbscisses.Clone

        Button9.IsTexte = True
        Button9.Text = "Légende"
        Button9.Texte = mBarre.mLegend.mT.Clone

        Button8.IsBack = True
        Button8.Back = mBarre.mBack.Clone

        Is3D.Checked = (mBarre.mTypeBarre = MyBarre.TypeDeBarre.Barre3D)
        Epaisseur3D.Value = mBarre.mRapport3D
        Largeur.Text = mBarre.Largeur.ToString
        IsSchema.Checked = mBarre.mIsSchema
        IsValeur.Checked = mBarre.mIsValuesLabel
        IsAbscisses.Checked = mBarre.mIsAbscisseLabel
        IsSchema.Checked = mBarre.mIsSchema
        IsEmpile.Checked = mBarre.mIsEmpile

        SchCoul.Text = mBarre.mSchema.Nom

    End Sub
    ''' <summary>
    ''' Rebuilds all the model's simple properties from the whole set of controls, whichever control
    ''' fired, and then repaints the preview.
    ''' </summary>
    Private Sub ReInitProprietes()
        If Lock Then Exit Sub
        If (Is3D.Checked) Then
            mBarre.mTypeBarre = MyBarre.TypeDeBarre.Barre3D
        Else
            mBarre.mTypeBarre = MyBarre.TypeDeBarre.Flat
        End If
        mBarre.mIsSchema = IsSchema.Checked
        mBarre.mIsValuesLabel = IsValeur.Checked
        mBarre.mIsAbscisseLabel = IsAbscisses.Checked
        mBarre.mIsEmpile = IsEmpile.Checked

        ' The scheme is looked up by its displayed name in the MySchemaCouleurs singleton.
        mBarre.mSchema = MySchemaCouleurs.Instance.Item(SchCoul.Text)

        mBarre.mRapport3D = Epaisseur3D.Value
        ' CDbl reads the text in the current culture; under a comma culture "2,5" gives a width of
        ' 2.5.
        mBarre.Width = CDbl(Largeur.Text)

        P.Invalidate()
    End Sub
    
    ''' <summary>
    ''' The font editor returns True only when a change is accepted; the button sample and the
    ''' preview are refreshed only then.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        If mBarre.mPoliceValeurs.SetProprietes(True, False) Then
            Button6.Texte = mBarre.mPoliceValeurs.Clone
            Button6.Invalidate()
            P.Invalidate()
        End If
    End Sub
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        If mBarre.mBack.SetBackgroundSimple Then
            Button8.Back = mBarre.mBack.Clone
            Button8.IsBack = True
            Button8.Invalidate()
            P.Invalidate()
        End If
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        If mBarre.mPoliceAbscisses.SetProprietes(True, False) Then
            Button7.Texte = mBarre.mPoliceAbscisses.Clone
            Button7.Invalidate()
            P.Invalidate()
        End If
    End Sub
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        If mBarre.mLegend.SetProprietes() Then
            Button9.Texte = mBarre.mLegend.mT.Clone
            Button9.Invalidate()
            P.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Runs when the width box loses focus, so typing alone does not update the model.
    ''' </summary>
    Private Sub PosX_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Largeur.LostFocus
        If Lock Then Exit Sub
        ' Lock is held while the normalized text is written back, then released before
        ' ReInitProprietes, which would otherwise exit at once.
        Lock = True
        ' Dots become the current decimal separator, so "2.5" is held as "2,5" under a comma
        ' culture before IsNumeric and CDbl read it.
        Dim S As String = CType(sender, System.Windows.Forms.TextBox).Text.Replace(".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
        CType(sender, System.Windows.Forms.TextBox).Text = S
        Lock = False
        If IsNumeric(S) Then
            ReInitProprietes()
        Else
            ' Non-numeric text is reset to "0", and mBarre takes that width too.
            CType(sender, System.Windows.Forms.TextBox).Text = "0"
            ReInitProprietes()
        End If
    End Sub
    Private Sub Epaisseur3D_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Epaisseur3D.ValueChanged
        ReInitProprietes()
    End Sub
    ''' <summary>
    ''' One handler serves four check boxes, since each of them just triggers a full rewrite of the
    ''' model.
    ''' </summary>
    Private Sub Is3D_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Is3D.CheckedChanged, IsSchema.CheckedChanged, IsValeur.CheckedChanged, IsAbscisses.CheckedChanged
        ReInitProprietes()
    End Sub
    Private Sub IsEmpile_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IsEmpile.CheckedChanged
        ReInitProprietes()
    End Sub

    Private Sub SchCoul_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchCoul.SelectedIndexChanged
        ReInitProprietes()
    End Sub
    Private Function IsValide() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' IsValide returns True, so OK is always set and the modal form closes; the caller then reads
    ''' mBarre.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If IsValide() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' The data-source dialog gets mBarre, and Using disposes it on every path.
        Using D As New MyDataSourceProprietes(mBarre)
        If D.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' The source and series are taken only on OK, as clones from the dialog's own object.
            mBarre.mDataSource = D.mS.mDataSource.Clone
            mBarre.mSeries = D.mS.mSeries.Clone
        End If
        End Using
    End Sub

    Private Sub Button11_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button11.Click
        ' The name is read before saving so the refreshed list can preselect the new entry.
        Dim TT As String = NomFic.Text
        If Me.SaveXML Then
            InitListeRadar(TT)
        End If
    End Sub
    ''' <summary>
    ''' Returns False, with a message, when the name is empty or is already taken by a built-in type
    ''' according to MyPie.IsAssembly; otherwise it writes mBarre as XML under that name.
    ''' </summary>
    Private Function SaveXML() As Boolean
        If NomFic.Text = "" Then
            MsgBox("Vous devez choisir un nom pour les barres", MsgBoxStyle.Information, "Couleurs")
            Return False
        Else
            If Not MyPie.IsAssembly(NomFic.Text) Then
                mBarre.SaveXML(NomFic.Text)
                MsgBox("Le type barres " & NomFic.Text & " est créé.", MsgBoxStyle.Information, "Couleurs")
                Return True
            Else
                MsgBox("Les barres " & NomFic.Text & " est un type barres interne Cynorel." & vbNewLine & "Choisissez un autre nom.", MsgBoxStyle.Information, "Couleurs")
                Return False
            End If
        End If
    End Function
    Sub InitListeSchemasCouleurs()
        Dim S As List(Of String) = MySchemaCouleurs.Instance.ToStrings
        Dim L As List(Of System.Drawing.Bitmap) = MySchemaCouleurs.Instance.Images
        SchCoul.Initialize(S, L, "")
    End Sub
    ''' <summary>
    ''' Defaut is the entry preselected in the list of saved bar styles; an empty string is passed
    ''' for an unnamed style.
    ''' </summary>
    Sub InitListeRadar(ByVal Defaut As String)
        Dim S As List(Of String) = MyBarre.GetListe(False)
        Dim L As List(Of System.Drawing.Bitmap) = MyBarre.GetListeImages()
        SchRadar.Initialize(S, L, Defaut)
    End Sub

    Private Sub SchRadar_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SchRadar.SelectedIndexChanged
        ' Guarded so that filling the list during Load does not load a saved style over the model.
        If Lock Then Exit Sub
        Dim R As MyBarre = MyBarre.Open(SchRadar.Text)
        If Not R Is Nothing Then
            ' If Open returns Nothing, the model and controls are left as they were.
            mBarre.GetProprietesFromOpen(R)
            mBarre.Nom = R.Nom
            NomFic.Text = SchRadar.Text
            ' Lock is raised so that each control change made by InitProprietes does not call
            ' ReInitProprietes and write half-updated control values, such as the old SchCoul
            ' text, back over the loaded properties.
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
        ' A new bitmap at the panel's current size is rendered on every paint and disposed right
        ' after drawing.
        Dim B As Bitmap = mBarre.GetApercu(P.Width, P.Height)
        e.Graphics.DrawImage(B, 0, 0)
        B.Dispose()
    End Sub
End Class
End Namespace

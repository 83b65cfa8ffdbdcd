' Imports a dBase file and joins its rows onto the attributes of the map layer selected in the map
' control. On load, InitialiseDC builds two grids, then InitDonnees opens the layer's table on the
' left (DCarte) and shows on the right (DDBF) the table file that the import assistant produces
' from the DBF. A column pick on the left sets the layer's identifier through the map control, and
' a pick on the right chooses the identifier in mNomVar and may mark the join as aggregated.
' Jointure checks these choices in IsValide, compiles a type conversion when the two identifiers'
' types differ, and then opens the values on the layer. Choosing a new file resets mFicSELRAZO,
' mNomVar and IsAgrege but keeps the layer side.
Imports Selrazo.Parseur
Imports Selrazo.Data
Imports Selrazo.Config
Imports Selrazo.Utilities
Imports Selrazo.Config.Déclarations
Namespace Formes.Variables
Public Class DonneesImportDBF
  Inherits Selrazo.Windows.Forms.MyToolBoxStyle

    'Contrôles de données
  Private mCC As CartesControl
  ''' <summary>
  ''' Taken from the layer selected in CC when the form is built; it stays Nothing when CC is
  ''' Nothing, and then the layer side is never opened and IsValide always fails.
  ''' </summary>
  Private mIA As Base.Divers.IAttributable
    'fichier où se trouvent les données
  Private mFicDBF As String
    'fichier où se trouvent les données
  Private mFicSELRAZO As String
    'table des données
  Private mBdd As Data.Access.MyDataAccessDBase
  ''' <summary>
  ''' Name of the identifier column chosen in the imported table; empty means none is chosen, which
  ''' IsValide reports and which blocks the join.
  ''' </summary>
  Private mNomVar As String = ""
    'IsLock false signifie que l'utilisateur a choisit l'identifiant et
    'donc ne pas tenir compte du choix système à la sélection d'une variable
  Private IsLock As Boolean = True
  ''' <summary>
  ''' When True, picking a column in DDBF runs SelectColonneDonnees; Button3 switches it and the
  ''' handler together.
  ''' </summary>
  Private IsAutoIdent As Boolean = True
  ''' <summary>
  ''' True only after the user confirms a DBF identifier that DefinirIdentifiant rejected;
  ''' DoJointure then uses OuvreValeurFonction instead of OuvreValeur.
  ''' </summary>
  Private IsAgrege As Boolean = False
  Public Sub New(ByVal CC As CartesControl, ByVal Fic As String)

      ' This call is required by the Windows Form Designer.
    InitializeComponent()

      ' Add any initialization after the InitializeComponent() call.
    If CC IsNot Nothing Then
      mCC = CC
      mIA = CC.GetCoucheFactorySelected
      mFicDBF = Fic
    End If
    ' Hooked even when CC is Nothing, so Load and Closing still run.
    AddHandler Me.Closing, AddressOf DonneesPanel_Closing
    AddHandler Me.Load, AddressOf DonneesPanel_Load
  End Sub

  ''' <summary>
  ''' PanelCarte and PanelDBF come from the designer, while the grids and their header panels are
  ''' built here.
  ''' </summary>
  Private Sub InitialiseDC()
    DCarte = New DonneeControl
    DDBF = New DonneeControl
    Label1 = New System.Windows.Forms.Label
    Label2 = New System.Windows.Forms.Label
    Panel2 = New System.Windows.Forms.Panel
    Panel3 = New System.Windows.Forms.Panel
    PanelCarte.SuspendLayout()
    PanelDBF.SuspendLayout()
    Panel2.SuspendLayout()
    Panel3.SuspendLayout()

    ' Each grid is added before its header panel because docking is laid out from the last-added
    ' control: the Top panel takes its strip first and the Fill grid gets the rest.
    PanelCarte.Controls.Add(DCarte)
    PanelCarte.Controls.Add(Panel2)

    PanelDBF.Controls.Add(DDBF)
    PanelDBF.Controls.Add(Panel3)

    'Label1
    '
    Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Label1.ForeColor = System.Drawing.Color.Firebrick
    Label1.Location = New System.Drawing.Point(0, 0)
    Label1.Name = "Label1"
    Label1.Size = New System.Drawing.Size(216, 24)
    Label1.TabIndex = 0
    Label1.Text = "Données du fond de carte"
    Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Label2
    '
    Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Label2.ForeColor = System.Drawing.Color.Firebrick
    Label2.Location = New System.Drawing.Point(0, 0)
    Label2.Name = "Label2"
    Label2.Size = New System.Drawing.Size(216, 24)
    Label2.TabIndex = 1
    Label2.Text = "Données à importer"
    Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'Panel2
    '
    Panel2.Controls.Add(Label1)
    Panel2.Dock = System.Windows.Forms.DockStyle.Top
    Panel2.Location = New System.Drawing.Point(0, 0)
    Panel2.Name = "Panel2"
    Panel2.Size = New System.Drawing.Size(384, 24)
    Panel2.TabIndex = 0
    '
    'Panel3
    '
    Panel3.Controls.Add(Label2)
    Panel3.Dock = System.Windows.Forms.DockStyle.Top
    Panel3.Location = New System.Drawing.Point(0, 0)
    Panel3.Name = "Panel3"
    Panel3.Size = New System.Drawing.Size(784, 24)
    Panel3.TabIndex = 1
    '
    'DCarte
    '
    DCarte.AllowDrop = True
    DCarte.Dock = System.Windows.Forms.DockStyle.Fill
    DCarte.Location = New System.Drawing.Point(0, 0)
    DCarte.Name = "DCarte"
    DCarte.Size = New System.Drawing.Size(664, 461)
    DCarte.TabIndex = 0
    '
    'DDBF
    '
    DDBF.AllowDrop = True
    DDBF.Dock = System.Windows.Forms.DockStyle.Fill
    DDBF.Location = New System.Drawing.Point(0, 0)
    DDBF.Name = "DDBF"
    DDBF.Size = New System.Drawing.Size(664, 461)
    DDBF.TabIndex = 0
    PanelCarte.ResumeLayout(False)
    PanelDBF.ResumeLayout(False)
    Panel2.ResumeLayout(False)
    Panel3.ResumeLayout(False)
  End Sub

  ''' <summary>
  ''' Fills the left grid from the layer's table file, marks it as the base side and preselects the
  ''' column at IDIndex; an IDIndex of -1 means the layer has no identifier, so none is set.
  ''' </summary>
  Private Sub OuvreDonneesIA()

    DCarte.OuvreDonnees(mIA.TableSELRAZO.Fichier)
    DCarte.IsFond = True
    'defini la variable IDVAR comme Colonne Identifiante

    If mIA.IDIndex <> -1 Then
      Dim v As MyVariable = mIA.TableSELRAZO.VariablesAttributs()(mIA.IDIndex)
      If v IsNot Nothing Then
        DCarte.SetID(v.Nom)
      End If
    End If
  End Sub

  ''' <summary>
  ''' A missing file, a Nothing result or a result without a table leaves mFicSELRAZO as it was;
  ''' OuvreFichier clears it first, so a failed import leaves it empty.
  ''' </summary>
  Private Sub InitClasseDBF()
    'OUVERTURE et LECTURE du fichier dbf
    'vérification de l'existence du fichier
    If IO.File.Exists(mFicDBF) Then
      ' The assistant may return Nothing or no table; mFicSELRAZO is set only when a table exists.
      mBdd = Data.Access.MyDataAccessDBase.AssistantImportDBF(mFicDBF)
      If mBdd IsNot Nothing AndAlso mBdd.Table IsNot Nothing Then
        mFicSELRAZO = mBdd.Table.Fichier
      End If
    End If
  End Sub
  Private Sub Fermer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Fermer.Click
    DialogResult = DialogResult.OK
  End Sub

  ''' <summary>
  ''' When DefinirIdentifiant(False) succeeds, the join is direct and mNomVar is not set here.
  ''' Otherwise the user confirms through message Carte.126, the column becomes the identifier and
  ''' the join is aggregated. Cancelling changes nothing.
  ''' </summary>
  Private Sub SelectColonneDonnees(ByVal NomVar As String)
    If DDBF.DefinirIdentifiant(False) Then
      IsAgrege = False
    Else
      If LANGMESSAGES.GetOkCancel("Carte.126") = DialogResult.OK Then
        SetIdExcel(NomVar)
        IsAgrege = True
      End If
    End If
  End Sub
  ''' <summary>
  ''' récupère l'id excel pour l'insérer dans la table fonction automatiquement
  ''' </summary>
  ''' <remarks></remarks>
  Private Sub SetIdExcel(ByVal NomVar As String)
    mNomVar = NomVar
  End Sub

  Private Sub SelectColonneCarte(ByVal NomVar As String)
    mCC.SetIDVar(NomVar)
  End Sub

  ''' <summary>
  ''' Builds the two grids, converts the DBF file and fills them, then lets column picks choose
  ''' the identifiers: the layer's on the left, the DBF's on the right.
  ''' </summary>
  Private Sub DonneesPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs)
    InitialiseDC()
    InitDonnees(False)
    ' SelectColonneDonnees is hooked only while IsAutoIdent is set, matching what Button3 adds and
    ' removes.
    AddHandler DCarte.SelectedColonne, AddressOf SelectColonneCarte
    AddHandler DDBF.ChangeID, AddressOf SetIdExcel
    If IsAutoIdent Then AddHandler DDBF.SelectedColonne, AddressOf SelectColonneDonnees
  End Sub

  Private Sub DonneesPanel_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
    DDBF.Close()
    DCarte.Close()
  End Sub

  ''' <summary>
  ''' Converts the DBF file into a table and shows it beside the layer's data. With
  ''' IsNouveauFichier only the DBF side changes: its identifier is chosen again.
  ''' </summary>
  Private Sub InitDonnees(ByVal IsNouveauFichier As Boolean)
    ' A new file closes only the DBF grid and clears its choices; the layer grid stays open.
    If IsNouveauFichier Then
      DDBF.Close()
      mNomVar = ""
      IsAgrege = False
    ElseIf mIA IsNot Nothing AndAlso mIA.TableSELRAZO IsNot Nothing Then
      OuvreDonneesIA()
    End If
    InitClasseDBF()
    ' File.Exists returns False for an empty or Nothing path, so the grid opens only when the
    ' import produced a file.
    If IO.File.Exists(mFicSELRAZO) Then DDBF.OuvreDonnees(mFicSELRAZO)
  End Sub

  ''' <summary>
  ''' True only when the imported file exists, the layer has an identifier, and mNomVar names a
  ''' variable of that file with at least one row. It warns with Carte.124 when no column is chosen
  ''' and with Carte.123 when the column is absent or the table is empty; other failures return
  ''' False silently.
  ''' </summary>
  Private Function IsValide() As Boolean
    If IO.File.Exists(mFicSELRAZO) Then

      If mIA IsNot Nothing AndAlso _
         mIA.TableSELRAZO IsNot Nothing AndAlso _
         mIA.IDIndex > -1 Then
        Dim v As MyVariable = mIA.TableSELRAZO.VariablesAttributs()(mIA.IDIndex)
        If v IsNot Nothing Then
          If mNomVar <> "" Then

              'creer une table
            Dim t As New MyTable
              'passer le fichier
            t.Fichier = mFicSELRAZO
            ' And, not AndAlso, so t.N is read even when the variable does not exist.
            If (t.VariablesAttributs.VariableExiste(mNomVar) And t.N > 0) Then
              Dim v2 As MyVariable = t.VariablesAttributs.Variable(mNomVar)
              t.CloseTable()
              If v2 IsNot Nothing Then
                Return True
              End If
            Else
              t.CloseTable()
              LANGMESSAGES.GetAvertissement("Carte.123", "VAR", mNomVar)
            End If
          Else
            LANGMESSAGES.GetAvertissement("Carte.124")
          End If
        End If
      End If
    End If
    Return False
  End Function

    ''' <summary>
    ''' Convertit les anciennes valeurs en fonction des nouvelles lors de la jointure
    ''' </summary>
    ''' <remarks></remarks>
  Private Function SetTypes() As Boolean
    ' When the DBF identifier's type differs from the layer identifier's, fills the embedded
    ' ChangeType program and compiles it through the map control. The function sets no return
    ' value, so it yields False, and DoJointure ignores it.
    Dim v1 As MyVariable = mIA.TableSELRAZO.VariablesAttributs()(mIA.IDIndex)
    If v1 IsNot Nothing Then
      If mNomVar <> "" Then
      'creer une table
        Dim t As New MyTable
      'passer le fichier
        t.Fichier = mFicSELRAZO
        If (t.VariablesAttributs.VariableExiste(mNomVar) And t.N > 0) Then
          Dim v2 As MyVariable = t.VariablesAttributs.Variable(mNomVar)
          t.CloseTable()
          If v2 IsNot Nothing AndAlso v2.mType <> v1.mType Then
            Dim asm As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
            Dim s As System.IO.Stream = asm.GetManifestResourceStream("Selrazo.Carte.PGM.ChangeType.mat")
            Dim sr As New System.IO.StreamReader(s)
            Dim code As String = sr.ReadToEnd
            sr.Close()
            ' Source and output name the same library, so the conversion rewrites the imported
            ' table itself.
            code = code.Replace("##SOURCE##", Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(mFicSELRAZO))
            code = code.Replace("##SORTIE##", Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(mFicSELRAZO))
            code = code.Replace("##VAR##", mNomVar)
            code = code.Replace("##TYPE##", v1.mType.ToString)
            ' A numeric target gets a Format clause and loses ##LONGUEUR##; any other type gets a
            ' Longueur clause and loses ##FORMAT##. For example, a text identifier of length 8
            ' turns ##LONGUEUR## into "Longueur = 8".
            If MyVariable.IsTypeNumeric(v1.mType) Then
              code = code.Replace("##FORMAT##", "Format = '" & MyCodeFonctions.SetEchappement(v1.mFormat) & "'")
              code = code.Replace("##LONGUEUR##", "")
            Else
              code = code.Replace("##LONGUEUR##", "Longueur = " & v1.Longueur.ToString)
              code = code.Replace("##FORMAT##", "")

            End If
            mCC.onCompile(code, True, True)
          End If
        Else
          t.CloseTable()
        End If
      End If
    End If

  End Function

  Private Sub DoJointure()
    Dim indexID As Integer
    If IsValide() Then
      Me.Cursor = Cursors.WaitCursor
      ' The conversion runs before the index is read, so the index comes from the converted file.
      SetTypes()

        'recupere l'indice de la variable id excel dans la table de donnees
      Dim t As New MyTable()
      t.Fichier = mFicSELRAZO
      indexID = t.VariablesAttributs.IndiceVariable(mNomVar)
      t.CloseTable()
      If indexID > -1 Then
        ' Aggregated joins go through OuvreValeurFonction; direct joins go through OuvreValeur
        ' with -1 as its third argument.
        If IsAgrege Then
          mIA.OuvreValeurFonction(mFicSELRAZO, indexID, False)
        Else
          mIA.OuvreValeur(mFicSELRAZO, indexID, -1, False)
        End If
        ' Reopens the layer grid so it shows the joined columns, then refreshes the map control's
        ' panel and binding.
        OuvreDonneesIA()
        mCC.mPanelDC_GroupeChanged(mIA.TypeParent.ToString, False)
        mCC.DCBind()
        'end defini la variable IDVAR comme Colonne Identifiante
        mCC.mPanelDC.IsLoadPoints = False
      End If

      Me.Cursor = Cursors.Default
    End If

  End Sub

  Private Sub Jointure_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Jointure.Click
    DoJointure()
  End Sub

  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    OuvreFichier()
  End Sub
  ''' <summary>
  ''' Returns True when a file was chosen. mFicSELRAZO is cleared before InitDonnees(True) so the
  ''' previous import cannot stay in use.
  ''' </summary>
  Private Function OuvreFichier() As Boolean
    'Ouverture et lecture du fichier sélectionné
    Dim f As New Selrazo.Windows.Forms.Librairies.OpenFile
    f.Filter = "Fichier DBase (*.dbf)|*.dbf"
    If f.ShowDialog() = DialogResult.OK Then
      mFicDBF = f.FileName
      mFicSELRAZO = ""
      InitDonnees(True)
      Return True
    End If
    Return False

  End Function

  Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
    ' Adding a variable needs the imported table, so the button does nothing before an import
    ' succeeds.
    If IO.File.Exists(mFicSELRAZO) Then
      DDBF.AjouteVar()
    End If
  End Sub

  ''' <summary>
  ''' The button's text and image describe what the next click will do, not the current state.
  ''' </summary>
  Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
    If IsAutoIdent Then
      RemoveHandler DDBF.SelectedColonne, AddressOf SelectColonneDonnees
      Button3.Text = "Activer la sélection automatique d'identifiant"
      IsAutoIdent = False
      Button3.ImageString = "Identifiants"
    Else
      AddHandler DDBF.SelectedColonne, AddressOf SelectColonneDonnees
      Button3.Text = "Désactiver la sélection automatique d'identifiant"
      IsAutoIdent = True
      Button3.ImageString = "SupprimerIdentifiants"

    End If
  End Sub

  Private Sub DonneesImport_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

    If PanelCarte IsNot Nothing Then
      ' The division gives a Double that is converted implicitly with banker's rounding: a width
      ' of 801 with Panel4 at 200 gives 601 / 2 = 300.5, which rounds to 300.
      PanelCarte.Width = (Me.Width - Panel4.Width) / 2
    End If

  End Sub

End Class
End Namespace

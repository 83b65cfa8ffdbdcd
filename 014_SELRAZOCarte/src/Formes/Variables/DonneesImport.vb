' Joins an external data file onto the attribute table of the map layer selected in a
' CartesControl. On load it builds two grids side by side: the layer's table, marked as
' background, and the file to import. Column clicks choose the identifiers, the layer's through
' the map control and the file's into mNomVar. Jointure checks the file, the layer identifier and
' the chosen column, converts that column's type through a compiled script when it differs from
' the layer's, then loads the values into the layer and refreshes the map panel. Picking another
' file resets the chosen identifier.
Imports System.Drawing.Drawing2D
Imports Selrazo.Graph
Imports Selrazo.Config
Imports Selrazo.Utilities
Imports Selrazo.Parseur
Imports Selrazo.Data
Imports Selrazo.Geocodage
Imports Selrazo.Editeur

Namespace Formes.Variables
Partial Public Class DonneesImport
    Private mCC As CartesControl
    ''' <summary>
    ''' Captured once at construction, so every later read and join targets this layer even if the
    ''' selection in the map control changes while the dialog is open.
    ''' </summary>
    Private mIA As Base.Divers.IAttributable
    Private mFic As String
    Private mNomVar As String = ""
    ''' <summary>
    ''' Set only by the second constructor and left empty otherwise; Fermer deletes it only when
    ''' IsDeleteAfter is True.
    ''' </summary>
    Private mFicTemp As String = ""
    Private IsDeleteAfter As Boolean = False
    ''' <summary>
    ''' When True, a column click in the import grid goes through SelectColonneDonnees; Button3
    ''' flips it and adds or removes that handler to match.
    ''' </summary>
    Private IsAutoIdent As Boolean = True

    ''' <summary>
    ''' With a null CC, mCC, mIA and mFic stay unset, so InitDonnees loads no layer table and
    ''' IO.File.Exists(Nothing) returns False, leaving both grids empty.
    ''' </summary>
    Public Sub New(ByVal CC As CartesControl, ByVal Fic As String)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        If CC Is Nothing = False Then
            mCC = CC
            mIA = CC.GetCoucheFactorySelected()
            mFic = Fic
        End If
        AddHandler Me.Load, AddressOf DonneesPanel_Load
        AddHandler Me.Closing, AddressOf DonneesPanel_Closing
    End Sub

    ''' <summary>
    ''' CC is dereferenced without a check here, so it must not be Nothing.
    ''' </summary>
    Public Sub New(ByVal CC As CartesControl, ByVal Fic As String, ByVal IsDeleteAfter As Boolean)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mCC = CC
        mIA = CC.GetCoucheFactorySelected()
        mFic = Fic
        ' The path is copied so the deletion on close still targets this file after mFic is
        ' replaced through the open dialog.
        mFicTemp = Fic
        Me.IsDeleteAfter = IsDeleteAfter
        AddHandler Me.Load, AddressOf DonneesPanel_Load
        AddHandler Me.Closing, AddressOf DonneesPanel_Closing
    End Sub

    ''' <summary>
    ''' Builds the grids and header strips in code at load time rather than in the designer; Load
    ''' runs this before InitDonnees, which needs DCarte and DExcel to exist.
    ''' </summary>
    Private Sub InitialiseDC()
        DCarte = New Selrazo.Data.DonneeControl
        DExcel = New Selrazo.Data.DonneeControl
        Label1 = New System.Windows.Forms.Label
        Label2 = New System.Windows.Forms.Label
        Panel2 = New System.Windows.Forms.Panel
        Panel3 = New System.Windows.Forms.Panel

        Me.PanelCarte.SuspendLayout()
        Me.PanelExcel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()

        Me.PanelCarte.Controls.Add(Me.DCarte)
        ' The Top-docked header is added after the Fill-docked grid, so it is docked first and
        ' takes the top strip before the grid fills the rest; with the order reversed the grid
        ' would cover the header.
        Me.PanelCarte.Controls.Add(Me.Panel2)

        Me.PanelExcel.Controls.Add(Me.DExcel)
        Me.PanelExcel.Controls.Add(Me.Panel3)

        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Firebrick
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(216, 24)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Données du fond de carte"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Firebrick
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(216, 24)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Données à importer"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft

        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(384, 24)
        Me.Panel2.TabIndex = 0
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Label2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(784, 24)
        Me.Panel3.TabIndex = 1
        '
        'DCarte
        '
        Me.DCarte.AllowDrop = True
        Me.DCarte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DCarte.Location = New System.Drawing.Point(0, 0)
        Me.DCarte.Name = "DCarte"
        Me.DCarte.Size = New System.Drawing.Size(664, 461)
        Me.DCarte.TabIndex = 0
        '
        'DExcel
        '
        Me.DExcel.AllowDrop = True
        Me.DExcel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DExcel.Location = New System.Drawing.Point(0, 0)
        Me.DExcel.Name = "DExcel"
        Me.DExcel.Size = New System.Drawing.Size(664, 461)
        Me.DExcel.TabIndex = 0

        Me.PanelCarte.ResumeLayout(False)
        Me.PanelExcel.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
    End Sub

    ''' <summary>
    ''' Also called after a join, so the left grid shows the columns the join added; the identifier
    ''' column is marked only when IDIndex is not -1 and the variable exists.
    ''' </summary>
    Private Sub OuvreDonneesIA()
        DCarte.OuvreDonnees(mIA.TableSELRAZO.Fichier)
        DCarte.IsFond = True
        If mIA.IDIndex <> -1 Then
            Dim V As MyVariable = mIA.TableSELRAZO.VariablesAttributs.Item(mIA.IDIndex)
            If V Is Nothing = False Then DCarte.SetID(V.Nom)
        End If
    End Sub

    ''' <summary>
    ''' If the grid accepts the clicked column as identifier, the join is a plain one; otherwise the
    ''' Carte.126 prompt offers an aggregate join on that column, and Cancel leaves mNomVar and
    ''' IsAgrege as they were.
    ''' </summary>
    Private Sub SelectColonneDonnees(ByVal NomVar As String)
        If DExcel.DefinirIdentifiant(False) Then
            IsAgrege = False
        Else
            Dim d As System.Windows.Forms.DialogResult = Déclarations.LANGMESSAGES.GetOkCancel("Carte.126")
            If d = System.Windows.Forms.DialogResult.OK Then
                SetIdExcel(NomVar)
                IsAgrege = True
            End If
        End If
    End Sub

    Private Sub SetIdExcel(ByVal NomVar As String)
        mNomVar = NomVar
    End Sub

    Private Sub SelectColonneCarte(ByVal NomVar As String)
        ' The layer's identifier is chosen by the map control, not stored in this dialog.
        mCC.SetIDVar(NomVar)
    End Sub

    ''' <summary>
    ''' Builds the two grids, fills them, then lets column picks choose the identifiers: the
    ''' layer's on the left, the file's on the right (recorded when the grid accepts it as
    ''' identifier, or through the aggregate prompt).
    ''' </summary>
    Private Sub DonneesPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        InitialiseDC()
        InitDonnees(False)
        AddHandler DCarte.SelectedColonne, AddressOf SelectColonneCarte
        AddHandler DExcel.ChangeID, AddressOf SetIdExcel
        If IsAutoIdent Then AddHandler DExcel.SelectedColonne, AddressOf SelectColonneDonnees
    End Sub

    Private Sub DonneesPanel_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Both grids are closed so their open tables are released when the dialog ends.
        DExcel.Close()
        DCarte.Close()
    End Sub

    ''' <summary>
    ''' Shows the layer's data and the table to import. With IsNouveauFichier only the table to
    ''' import changes: the identifier chosen for the previous one is forgotten.
    ''' </summary>
    Private Sub InitDonnees(ByVal IsNouveauFichier As Boolean)
        If IsNouveauFichier Then
            DExcel.Close()
            mNomVar = ""
            IsAgrege = False
        ElseIf mIA IsNot Nothing AndAlso mIA.TableSELRAZO IsNot Nothing Then
            OuvreDonneesIA()
        End If
        ' Reached in both modes; a missing path leaves the import grid empty, and after a new
        ' pick, closed.
        If IO.File.Exists(mFic) Then DExcel.OuvreDonnees(mFic)
    End Sub

    ''' <summary>
    ''' True only when the file exists, the layer has a table with IDIndex above -1 pointing to an
    ''' existing variable, mNomVar is set and that column exists in the file. Only the last two
    ''' failures warn the user (Carte.124 for no identifier, Carte.123 with VAR replaced by the
    ''' column name); the others return False silently.
    ''' </summary>
    Private Function IsValide() As Boolean
        If IO.File.Exists(mFic) = True Then
            If mIA Is Nothing = False AndAlso mIA.TableSELRAZO Is Nothing = False AndAlso mIA.IDIndex > -1 Then
                Dim V As MyVariable = mIA.TableSELRAZO.VariablesAttributs.Item(mIA.IDIndex)
                If V Is Nothing = False Then
                    If mNomVar <> "" Then
                        Dim T As New MyTable
                        T.Fichier = mFic
                        Try
                            If T.VariablesAttributs.VariableExiste(mNomVar) Then
                                Dim VV As MyVariable = T.VariablesAttributs.Variable(mNomVar)
                                If VV Is Nothing = False Then
                                    Return True
                                End If
                            Else
                                Déclarations.LANGMESSAGES.GetAvertissement("Carte.123", "VAR", mNomVar)
                            End If
                        Finally
                            T.CloseTable()
                        End Try
                    Else
                        Déclarations.LANGMESSAGES.GetAvertissement("Carte.124")
                    End If
                End If
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' When the file's identifier column has a different type from the layer's identifier, fills
    ''' the embedded ChangeType template with the file, column and target type and compiles it
    ''' through the map control, so both keys share a type before the join.
    ''' </summary>
    Private Function SetTypes() As Boolean
        Dim V As MyVariable = mIA.TableSELRAZO.VariablesAttributs.Item(mIA.IDIndex)
        If V Is Nothing = False AndAlso mNomVar <> "" Then
            Dim T As New MyTable
            T.Fichier = mFic
            If T.VariablesAttributs.VariableExiste(mNomVar) Then
                Dim VV As MyVariable = T.VariablesAttributs.Variable(mNomVar)
                If VV Is Nothing = False AndAlso VV.mType <> V.mType Then
                    'exemple:
                    '<CartoSelrazo>
                    '<Source>ADR2000_DOM_COMPL_BIS.selrazo</Source>
                    '<Sortie>ADR2000_DOM_COMPL_BIS.selrazo</Sortie>
                    '<Var>DOM_REF</Var>
                    '<Type>Numeric</Type>
                    '<Format>9999999</Format>
                    '</CartoSelrazo>'
                    Dim MyAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
                    Dim Stream As IO.Stream = MyAssembly.GetManifestResourceStream("Selrazo.Carte.PGM.ChangeType.mat")
                    Dim SR As New IO.StreamReader(Stream)
                    Dim F As String = SR.ReadToEnd
                    SR.Close()
                    ' Source and output are both derived from mFic, so the script rewrites the
                    ' column in the same table that the join then reads.
                    F = F.Replace("##SOURCE##", Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(mFic))
                    F = F.Replace("##SORTIE##", Selrazo.Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(mFic))
                    F = F.Replace("##VAR##", mNomVar)
                    F = F.Replace("##TYPE##", V.mType.ToString)
                    ' Numeric targets get a Format clause and an empty length; any other type gets
                    ' a Longueur clause from the layer variable and an empty format, so every
                    ' placeholder is replaced.
                    If MyVariable.IsTypeNumeric(V.mType) Then
                        F = F.Replace("##FORMAT##", "Format = '" & MyCodeFonctions.SetEchappement(V.mFormat) & "'")
                        F = F.Replace("##LONGUEUR##", "")
                    Else
                        F = F.Replace("##LONGUEUR##", "Longueur = " & V.Longueur.ToString)
                        F = F.Replace("##FORMAT##", "")
                    End If
                    T.CloseTable()
                    mCC.onCompile(F, True, True)
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' The order matters: validate, convert the column type, then reopen the file to read the
    ''' column index, so the index reflects the converted table.
    ''' </summary>
    Private Sub DoJointure()
        If IsValide() Then
            Me.Cursor = Cursors.WaitCursor
            SetTypes()
            Dim IDVAR As Integer
            Dim T As New MyTable
            T.Fichier = mFic
            IDVAR = T.VariablesAttributs.IndiceVariable(mNomVar)
            T.CloseTable()
            ' An index of -1 skips the join and all refreshes without a message.
            If IDVAR > -1 Then
                ' Aggregate mode, set when the grid refused the column as a plain identifier, goes
                ' through OuvreValeurFonction; otherwise OuvreValeur is called with -1 as its
                ' third argument.
                If IsAgrege Then
                    mIA.OuvreValeurFonction(mFic, IDVAR, False)
                Else
                    mIA.OuvreValeur(mFic, IDVAR, -1, False)
                End If
                OuvreDonneesIA()
                'suite de la routine mPanelDC_GroupeChanged
                mCC.mPanelDC_GroupeChanged(mIA.TypeParent.ToString, False)
                mCC.DCBind()
                'pour ne pas que mPanelDC_GroupeChanged dans mPanelDC charge à nouveau les données car le changement de couche 
                'dans le combo de couche déclenche cette procédure qui n'est pas comprise dans le groupe
                mCC.mPanelDC.IsLoadPoints = False
            End If
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub Jointure_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Jointure.Click
        DoJointure()
    End Sub

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Fermer.Click
        ' The file deleted is the one passed to the constructor, not a file later picked
        ' in the open dialog.
        If Me.IsDeleteAfter Then If IO.File.Exists(mFicTemp) = True Then IO.File.Delete(mFicTemp)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        OuvreFichier()
    End Sub

    ''' <summary>
    ''' Cancelling keeps the current file and identifier; a new pick replaces mFic and, through
    ''' InitDonnees(True), drops the identifier and aggregate mode chosen for the old file.
    ''' </summary>
    Private Function OuvreFichier() As Boolean
        Dim Ouvre As New Selrazo.Windows.Forms.Librairies.OpenFile
        Ouvre.Filter = Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.8")
        If Ouvre.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            mFic = Ouvre.FileName
            InitDonnees(True)
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        If System.IO.File.Exists(mFic) Then
            ' Adding a variable is offered only when a file is loaded.
            DExcel.AjouteVar()
        End If
    End Sub

    ''' <summary>
    ''' Load subscribes the handler only when IsAutoIdent is True and each branch here does the
    ''' opposite of the current state, so at most one subscription exists; the button text names the
    ''' next action.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        If IsAutoIdent Then
            RemoveHandler DExcel.SelectedColonne, AddressOf SelectColonneDonnees
            Button3.Text = "Activer la sélection automatique d'identifiant"
            IsAutoIdent = False
            Button3.ImageString = "Identifiants"
        Else
            AddHandler DExcel.SelectedColonne, AddressOf SelectColonneDonnees
            Button3.Text = "Désactiver la sélection automatique d'identifiant"
            IsAutoIdent = True
            Button3.ImageString = "SupprimerIdentifiants"
        End If
    End Sub

    ''' <summary>
    ''' Set by SelectColonneDonnees, reset by InitDonnees(True), and read by DoJointure to choose
    ''' the aggregate load.
    ''' </summary>
    Private IsAgrege As Boolean = False

#Region "Resize"

    Private Sub DonneesImport_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If PanelCarte Is Nothing = False Then
            ' The left panel gets half of the width not used by Panel4: with a width of 801 and
            ' Panel4 at 200, 601 / 2 gives 300.5, which the Integer Width rounds to even, giving
            ' 300.
            PanelCarte.Width = (Me.Width - Panel4.Width) / 2
        End If
    End Sub

#End Region

End Class
End Namespace

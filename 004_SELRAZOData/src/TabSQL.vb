' A Windows Forms dialog for picking a data provider and its connection settings, browsing that
' source's tables and columns, and building a SELECT, FROM and WHERE that GetSyntaxe merges into
' program text from an embedded template. Each browse action goes through Connexion, which
' rebuilds mBDD from the current form fields, then ListeTables or ListeVariables, then
' CloseConnexion, so mBDD only holds an open connection during one of those sequences. Choosing a
' file with Button4 sets the provider from its extension and joins the same path.
' Pilote_TextChanged shows or hides the header checkbox and the server credential fields to suit
' the chosen provider.
Imports Selrazo.Data.Declarations
Imports Selrazo.Config.Fonctions
Imports Selrazo.Config.Déclarations
Imports Selrazo.Data.Access


Public Class TabSQL


  ''' <summary>
  ''' Data access object recreated by every Connexion call; ListeTables, ListeVariables and the
  ''' event handlers assume Connexion has just succeeded before they read it.
  ''' </summary>
  Private mBDD As IDataAccess

  ''' <summary>
  ''' Fills Pilote with each ProviderEnum name in declaration order, then prefills the connection
  ''' fields from the general SQL configuration; if assigning Pilote.Text changes its text,
  ''' Pilote_TextChanged adjusts field visibility for that provider.
  ''' </summary>
  Private Sub TabSQL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    Dim Valeur As String
    Dim i As Int32

    Pilote.Items.Clear()

    ' Enum names are used as items so that Pilote.Text matches the ProviderEnum.X.ToString
    ' comparisons elsewhere and can be read back by ProviderFromString.
    Dim colArr() As String = [Enum].GetNames(GetType(ProviderEnum))
    For i = 0 To colArr.Length - 1
      Valeur = colArr(i)
      Pilote.Items.Add(Valeur)
    Next

    ' Valeurs par defaut
    Serveur.Text = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mSQLParms.Server
    Base.Text = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mSQLParms.Base
    ID.Text = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mSQLParms.User
    PWD.Text = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mSQLParms.Pwd
    Pilote.Text = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mSQLParms.Provider
    ConnStr.Text = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mSQLParms.ConnexionString


  End Sub

  ''' <summary>
  ''' Builds mBDD from the provider named in Pilote, copies the form fields into it and opens it; on
  ''' success it returns True and shows the resolved base in TabName, on failure it writes the
  ''' message to Info, clears TabName and returns False.
  ''' </summary>
  Private Function Connexion() As Boolean
    mBDD = MyDataAccessFactory.GetIDataAccess(MyDataAccessFactory.ProviderFromString(Pilote.Text))
    ' The header flag is copied for Excel and text sources only, so HDR's state at connection time
    ' decides whether the first row is read as column names.
    If TypeOf mBDD Is MyDataAccessExcel Or TypeOf mBDD Is MyDataAccessText Then CType(mBDD, MyDataAccessFactory).HeaderForExcel = HDR.Checked

    mBDD.User = ID.Text
    ' For SAS and dBase the base may be a folder: the resolved path is kept when it exists as a
    ' directory, or when it contains a backslash after its first character; otherwise Base is left
    ' as the new object set it.
    If mBDD.Provider = ProviderEnum.SAS Or _
        mBDD.Provider = ProviderEnum.DBASES Then
      Dim mPath As String = RenvoiFichier(Base.Text, ".selrazo", False)
      If System.IO.Directory.Exists(mPath) Then
        mBDD.Base = mPath
      Else
        If mPath.IndexOf("\") > 0 Then
          mBDD.Base = mPath
        End If
      End If
    ElseIf mBDD.Provider = ProviderEnum.EXCEL Or _
        mBDD.Provider = ProviderEnum.SELRAZO Or mBDD.Provider = ProviderEnum.TEXT Then
      ' File-based providers resolve Base.Text through RenvoiFichier with the .selrazo default,
      ' while server providers take Base.Text exactly as typed.
      mBDD.Base = RenvoiFichier(Base.Text, ".selrazo", False)
    Else
      mBDD.Base = Base.Text
    End If

    mBDD.PassWord = PWD.Text
    mBDD.ConnectionString = ConnStr.Text
    mBDD.Server = Serveur.Text

    If mBDD.Connexion Then
      Info.Text = "Connexion établie."
      TabName.Text = mBDD.Base
    Else
      Info.Text = "La connexion à la base " & Base.Text & " a échoué."
      TabName.Text = ""
      Return False
    End If
    Return True
  End Function

  ''' <summary>
  ''' Fills Liste with table names using one of four strategies: the provider's ListeDesTables into
  ''' LTables, an ADODB recordset for TEXT, a folder scan for SAS, or, for any provider not named in
  ''' the other cases, a SQL query whose stored result is shown with all its columns.
  ''' </summary>
  Private Function ListeTables()
    Dim reqSQL As String

    ' The query chosen in this block is read only by the Case Else branch; the providers handled
    ' by named cases below ignore it.
    If mBDD.Provider = ProviderEnum.ORACLE Then
      reqSQL = "SELECT table_name FROM user_tables"
    ElseIf mBDD.Provider = ProviderEnum.ACCESS _
        Or mBDD.Provider = ProviderEnum.EXCEL _
        Or mBDD.Provider = ProviderEnum.TEXT _
        Or mBDD.Provider = ProviderEnum.DBASES Then
      ' Par la suite
    ElseIf mBDD.Provider = ProviderEnum.MYSQL Then
      reqSQL = "SHOW TABLES"
    ElseIf mBDD.Provider = ProviderEnum.SELRAZO Then
      reqSQL = "SHOW TABLES"
    ElseIf mBDD.Provider = ProviderEnum.SAS Then

    ElseIf mBDD.Provider = ProviderEnum.SQLSERVER Then
      reqSQL = "Select * from INFORMATION_SCHEMA.tables"
    End If

    ' Headers, items and drawing are reset so each call replaces the previous listing; each early
    ' exit below calls EndUpdate so the list is not left suspended.
    Liste.Columns.Clear()
    Liste.BeginUpdate()
    Liste.Items.Clear()

    Dim i As Int32
    Dim Item As ListViewItem


    Select Case mBDD.Provider
      Case ProviderEnum.ORACLE, ProviderEnum.ACCESS, ProviderEnum.EXCEL, ProviderEnum.SQLSERVER, ProviderEnum.MYSQL, ProviderEnum.SELRAZO, ProviderEnum.DBASES
        mBDD.ListeDesTables()
        ' No table list leaves Liste empty and without a header column.
        If mBDD.LTables Is Nothing Then
          Liste.EndUpdate()
          Exit Function
        End If
        ' Titre
        Liste.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.FEUILLES"), 200, HorizontalAlignment.Left)
        ' Ajout
        For i = 0 To mBDD.LTables.Count - 1
          Item = New ListViewItem(mBDD.LTables(i))
          Liste.Items.Add(Item).ImageIndex = 2
        Next
        Liste.EndUpdate()
      Case ProviderEnum.TEXT
        mBDD.ListeDesTables()
        If Not mBDD.IsRSActivated Then
          Liste.EndUpdate()
          Exit Function
        End If

        ' Titre
        Dim RS As ADODB.Recordset
        ' For TEXT the recordset column named exactly TABLE_NAME gets the header and its index
        ' goes into F; if no column has that name, F stays 0 and the first field is read.
        RS = CType(mBDD, IDataADODB).RecordSet
        Dim F As Int16
        For i = 0 To RS.Fields.Count - 1
          If RS.Fields(i).Name = "TABLE_NAME" Then
            Liste.Columns.Add(RS.Fields(i).Name, 200, HorizontalAlignment.Left)
            F = i
          End If
        Next
        ' Ajout
        Do While Not RS.EOF
          Item = New ListViewItem(CStr(RS.Fields(F).Value))
          Liste.Items.Add(Item).ImageIndex = 2
          RS.MoveNext()
        Loop
        RS = Nothing
      Case ProviderEnum.SAS
        ' Base.Text is either the SAS folder or a path inside it. SAS tables are the .sas7bdat files in that folder,
        ' listed without their extension.
        Dim Pth As String = Base.Text
        ' A path that is not a folder is cut at its last backslash, e.g. C:\sas\lib\t1.sas7bdat
        ' becomes C:\sas\lib, before the folder is checked again.
        If Not System.IO.Directory.Exists(Pth) AndAlso Pth.LastIndexOf("\") >= 0 Then Pth = Pth.Substring(0, Pth.LastIndexOf("\"))
        If Not System.IO.Directory.Exists(Pth) Then
          Liste.EndUpdate()
          Exit Function
        End If
        Dim DI As New System.IO.DirectoryInfo(Pth)
        Dim FIS As System.IO.FileInfo() = DI.GetFiles
        If FIS.Length = 0 Then
          Liste.EndUpdate()
          Exit Function
        End If
        Liste.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.TABLE"), 200, HorizontalAlignment.Left)
        For Each FL As System.IO.FileInfo In FIS
          ' The extension test ignores case, and the shown name drops the extension, e.g.
          ' Ventes.sas7bdat is listed as Ventes.
          If FL.Extension.ToUpper() = ".SAS7BDAT" Then
            Item = New ListViewItem(FL.Name.Substring(0, FL.Name.LastIndexOf(".")))
            Liste.Items.Add(Item).ImageIndex = 2
          End If
        Next
        Liste.EndUpdate()
      Case Else
        ' The query result is stored in a temporary file named by GetFreeFile under TEMP, so rows
        ' can be read back as text through MyTable.
        mBDD.Table = New MyTable
        mBDD.Table.Fichier = GetFreeFile("TEMP", "_ListeTables", ".selrazo")
        mBDD.RequeteSql(reqSQL)
        If Not mBDD.IsRSActivated Then
          Liste.EndUpdate()
          Exit Function
        End If
        mBDD.StockDansTable()
        If mBDD.Table.N > 0 Then
          Dim Ligne As Int32
          Dim Cellule As Int16
          ' Titre
          For Cellule = 0 To mBDD.Table.mVariables.Count - 1
            Liste.Columns.Add(mBDD.Table.mVariables.Item(Cellule).Nom, 200, HorizontalAlignment.Left)
          Next
          ' Ajout
          For Ligne = 1 To mBDD.Table.N
            Dim Lignes() As String
            Lignes = mBDD.Table.RecupLigneTexte(Ligne)
            Item = New ListViewItem(Lignes(0))
            For Cellule = 1 To Lignes.Length - 1
              Item.SubItems.Add(Lignes(Cellule))
            Next
            Liste.Items.Add(Item).ImageIndex = 2
          Next
          ' The temporary table is closed, its file deleted and the reference cleared once its
          ' rows are shown.
          mBDD.Table.CloseTable()
          mBDD.Table.EffaceFichier()
          mBDD.Table = Nothing
        End If
    End Select
    Liste.EndUpdate()
    ' Fermeture de la table temporaire
    If TypeOf mBDD Is IDataADODB Then
      ' The ADODB recordset left by the listing is closed here for every ADODB provider except SQL
      ' Server.
      If mBDD.Provider <> ProviderEnum.SQLSERVER Then CType(mBDD, IDataADODB).RecordSet.Close()
    End If
  End Function

  ''' <summary>
  ''' Fills ListVar with the columns of the chosen table; SELRAZO, DBASES when its path exists,
  ''' EXCEL and SQLSERVER read column metadata directly and return, while the other providers run a
  ''' query and show its result rows with the result's column names as headers.
  ''' </summary>
  Private Sub ListeVariables(ByVal Table As String)
    Dim reqSQL As String
    Dim Item As ListViewItem

    If mBDD.Provider = ProviderEnum.SELRAZO Then
      Dim mF As String = RenvoiFichier(Base.Text, ".selrazo", False)
      If System.IO.File.Exists(mF) Then
        Dim FI As New System.IO.FileInfo(mF)
        Dim DI As System.IO.DirectoryInfo = FI.Directory
        ' For SELRAZO, the chosen table is looked up in the folder of the current base, and
        ' Base.Text is overwritten with it. Later connections and GetSyntaxe then use that table's
        ' file.
        Base.Text = Get_Librairie_Dot_Nom_FromFile(System.IO.Path.Combine(DI.FullName, Table))
        If Not Base.Text.ToUpper.EndsWith(".SELRAZO") Then
          Base.Text &= ".selrazo"
        End If
        mBDD.Base = RenvoiFichier(Base.Text, ".selrazo", False)
        ' The reconnect uses the switched base, and the SELRAZO table's VariablesAttributs give
        ' each column's name, length, type and format.
        If mBDD.Connexion Then
          Dim dt As MyTable = CType(mBDD, MyDataAccessSELRAZO).dt
          ListVar.BeginUpdate()
          ListVar.Items.Clear()
          ListVar.Columns.Clear()
          ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.COLONNE"), 200, HorizontalAlignment.Left)
          ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.LENGTH"), 50, HorizontalAlignment.Left)
          ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Type"), 50, HorizontalAlignment.Left)
          ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Format"), 200, HorizontalAlignment.Left)
          For Cur As Int16 = 0 To dt.VariablesAttributs.Count - 1
            Dim Att As Selrazo.Parseur.MyVariable = dt.VariablesAttributs.Item(Cur)
            Item = New ListViewItem(Att.Nom)
            Item.SubItems.Add(Att.Longueur.ToString())
            Item.SubItems.Add(Att.mType.ToString())
            Item.SubItems.Add(Att.mFormat.ToString())
            ListVar.Items.Add(Item).ImageIndex = 0
          Next Cur
          ListVar.EndUpdate()
        End If
      End If
      Exit Sub
    ElseIf mBDD.Provider = ProviderEnum.ORACLE Then
      ' Oracle columns come from ALL_TAB_COLUMNS filtered on table name and on the user ID in
      ' upper case as owner; single quotes are doubled, so O'BRIEN becomes O''BRIEN inside the
      ' literal.
      reqSQL = "Select  * From ALL_TAB_COLUMNS where TABLE_NAME = '" & Table.Replace("'", "''") & "' and OWNER='" & ID.Text.ToUpper.Replace("'", "''") & "'"
    ElseIf mBDD.Provider = ProviderEnum.ACCESS Then
      ' Directement par la suite
      reqSQL = "select * from " & Table
    ElseIf mBDD.Provider = ProviderEnum.DBASES Then
      Dim mF As String = RenvoiFichier(Base.Text, ".selrazo", False)
      If System.IO.File.Exists(mF) Or System.IO.Directory.Exists(mF) Then
        Dim FI As New System.IO.FileInfo(mF)
        ' A resolved path that is itself a folder is used directly; a file path gives its parent
        ' folder.
        Dim DI As System.IO.DirectoryInfo = If(System.IO.Directory.Exists(mF), New System.IO.DirectoryInfo(mF), FI.Directory)
        ' As for SELRAZO, Base.Text is switched to the chosen .dbf in the same folder before
        ' reconnecting.
        Base.Text = Get_Librairie_Dot_Nom_FromFile(System.IO.Path.Combine(DI.FullName, Table))
        If Not Base.Text.ToUpper.EndsWith(".DBF") Then
          Base.Text &= ".dbf"
        End If
        mBDD.Base = RenvoiFichier(Base.Text, ".selrazo", False)
        If mBDD.Connexion Then
          Dim dt As System.Data.DataTable = CType(mBDD, MyDataAccessDBase).dt
          ListVar.BeginUpdate()
          ListVar.Items.Clear()
          ListVar.Columns.Clear()
          ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.COLONNE"), 200, HorizontalAlignment.Left)
          ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Type"), 200, HorizontalAlignment.Left)
          ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.LENGTH"), 50, HorizontalAlignment.Left)
          For Cur As Int16 = 0 To dt.Columns.Count - 1
            Dim Att As System.Data.DataColumn = dt.Columns(Cur)
            Item = New ListViewItem(Att.ColumnName)
            Item.SubItems.Add(Att.DataType.ToString())
            Item.SubItems.Add(Att.MaxLength.ToString())
            ListVar.Items.Add(Item).ImageIndex = 0
          Next Cur
          ListVar.EndUpdate()
        End If
        Exit Sub
      End If
    ElseIf mBDD.Provider = ProviderEnum.EXCEL Then
      ' Excel columns come from the provider's ListeColonnes and are shown with type before
      ' length, unlike the SELRAZO listing.
      Dim R As List(Of Selrazo.Parseur.MyVariable) = CType(mBDD, MyDataAccessExcel).ListeColonnes(Table)
      ListVar.BeginUpdate()
      ListVar.Items.Clear()
      ListVar.Columns.Clear()
      ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.COLONNE"), 200, HorizontalAlignment.Left)
      ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Type"), 200, HorizontalAlignment.Left)
      ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.LENGTH"), 50, HorizontalAlignment.Left)
      For Cur As Int16 = 0 To R.Count - 1
        Dim Att As Selrazo.Parseur.MyVariable = R(Cur)
        Item = New ListViewItem(Att.Nom)
        Item.SubItems.Add(Att.mType.ToString())
        Item.SubItems.Add(Att.Longueur.ToString())
        ListVar.Items.Add(Item).ImageIndex = 0
      Next Cur
      ListVar.EndUpdate()
      Exit Sub
    ElseIf mBDD.Provider = ProviderEnum.TEXT Then
      reqSQL = "select * from " & Table
    ElseIf mBDD.Provider = ProviderEnum.MYSQL Then
      reqSQL = "SHOW COLUMNS FROM " & Table
    ElseIf mBDD.Provider = ProviderEnum.SAS Then
      ' For SAS the table name itself is passed as the request.
      reqSQL = Table
    ElseIf mBDD.Provider = ProviderEnum.SQLSERVER Then
      reqSQL = "select * from " & Table
      ' SQL Server columns come from ListeColonnes as DataColumns, shown with their .NET type and
      ' MaxLength.
      Dim R As List(Of System.Data.DataColumn) = CType(mBDD, MyDataAccessSqlServer).ListeColonnes(Table)
      ListVar.BeginUpdate()
      ListVar.Items.Clear()
      ListVar.Columns.Clear()
      ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.COLONNE"), 200, HorizontalAlignment.Left)
      ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Type"), 200, HorizontalAlignment.Left)
      ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.LENGTH"), 50, HorizontalAlignment.Left)
      For Cur As Int16 = 0 To R.Count - 1
        Dim Att As System.Data.DataColumn = R(Cur)
        Item = New ListViewItem(Att.ColumnName)
        Item.SubItems.Add(Att.DataType.ToString())
        Item.SubItems.Add(Att.MaxLength.ToString())
        ListVar.Items.Add(Item).ImageIndex = 0
      Next Cur
      ListVar.EndUpdate()
      Exit Sub
    End If

    ' When the request yields no result the method returns before any temporary table is created,
    ' so ListVar keeps its previous contents.
    mBDD.RequeteSql(reqSQL)
    If Not mBDD.IsRSActivated Then Exit Sub

    mBDD.Table = New MyTable
    mBDD.Table.Fichier = GetFreeFile("TEMP", "_ListeColonnes", ".selrazo")
    mBDD.StockDansTable()

    Dim Cellule As Int16
    Dim Ligne As Int32

    ListVar.BeginUpdate()
    ' An exception while filling ListVar is shown in Info, and Finally always resumes drawing and
    ' closes, deletes and clears the temporary table.
    Try
      ' Effacement de la liste
      ListVar.Items.Clear()
      ListVar.Columns.Clear()


      ' Titre
      For Cellule = 0 To mBDD.Table.mVariables.Count - 1
        ListVar.Columns.Add(mBDD.Table.mVariables.Item(Cellule).Nom, 200, HorizontalAlignment.Left)
      Next
      If mBDD.Table.N > 0 Then
        ' Ajout
        For Ligne = 1 To mBDD.Table.N
          Dim Lignes() As String
          Lignes = mBDD.Table.RecupLigneTexte(Ligne)
          Item = New ListViewItem(Lignes(0))
          For Cellule = 1 To Lignes.Length - 1
            Item.SubItems.Add(Lignes(Cellule))
          Next
          ListVar.Items.Add(Item).ImageIndex = 0
        Next
      End If

    Catch ex As Exception
      Info.Text = ex.Message
    Finally
      ListVar.EndUpdate()
      mBDD.Table.CloseTable()
      mBDD.Table.EffaceFichier()
      mBDD.Table = Nothing
    End Try

  End Sub

  ''' <summary>
  ''' Sets the provider from the chosen file's extension, ignoring case, and lists its tables
  ''' through Button3_Click; an unrecognised extension leaves Pilote unchanged and lists nothing,
  ''' and HDR ends visible only for Excel and text files.
  ''' </summary>
  Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
    HDR.Visible = False
    Dim dlg As New Selrazo.Windows.Forms.Librairies.OpenFile
    dlg.InitialLibrairie = "WORK"
    If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
      Base.Text = Get_Librairie_Dot_Nom_FromFile(dlg.FileName)
      If Base.Text.ToUpper.EndsWith(".DBF") Then
        Pilote.Text = ProviderEnum.DBASES.ToString
        Button3_Click(Nothing, Nothing)
      ElseIf Base.Text.ToUpper.EndsWith(".XLS") Or Base.Text.ToUpper.EndsWith(".XLSX") Then
        Pilote.Text = ProviderEnum.EXCEL.ToString
        HDR.Visible = True
        Button3_Click(Nothing, Nothing)
      ElseIf Base.Text.ToUpper.EndsWith(".MDB") Then
        Pilote.Text = ProviderEnum.ACCESS.ToString
        Button3_Click(Nothing, Nothing)
      ElseIf Base.Text.ToUpper.EndsWith(".SELRAZO") Then
        Pilote.Text = ProviderEnum.SELRAZO.ToString
        Button3_Click(Nothing, Nothing)
      ElseIf Base.Text.ToUpper.EndsWith(".CSV") Or Base.Text.ToUpper.EndsWith(".DAT") Or Base.Text.ToUpper.EndsWith(".TXT") Then
        Pilote.Text = ProviderEnum.TEXT.ToString
        HDR.Visible = True
        Button3_Click(Nothing, Nothing)
      End If
    End If
  End Sub

  ''' <summary>
  ''' The chosen file becomes the output table name, which GetSyntaxe writes into the ##SORTIE##
  ''' placeholder.
  ''' </summary>
  Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
    Dim dlg As New Selrazo.Windows.Forms.Librairies.OpenFile
    dlg.InitialLibrairie = "WORK"
    If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
      TableSELRAZO.Text = Get_Librairie_Dot_Nom_FromFile(dlg.FileName)
    End If
  End Sub

  Private Sub Base_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Base.TextChanged


  End Sub

  ''' <summary>
  ''' Connect, list tables, close; a failed connection leaves the failure message already written to
  ''' Info by Connexion.
  ''' </summary>
  Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click

    If Not Connexion() Then Exit Sub
    ' Liste des tables accédées
    ListeTables()
    ' Fermeture de la connexion
    mBDD.CloseConnexion()
  End Sub

  ''' <summary>
  ''' Works from the focused item rather than the sender, so HDR_CheckedChanged can call it with
  ''' Nothing arguments to refresh the columns.
  ''' </summary>
  Private Sub Liste_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Liste.Click
    ' Récup de la table
    If Liste.FocusedItem Is Nothing Then Exit Sub
    Dim Table As String = Liste.FocusedItem.Text
    If Table = "" Then Exit Sub
    If Not Connexion() Then Exit Sub
    ' Réalisation de la liste des variables
    ListeVariables(Table)
    ' Fermeture de la connexion
    mBDD.CloseConnexion()
  End Sub

  Private Sub HDR_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles HDR.CheckedChanged
    If Pilote.Text = ProviderEnum.EXCEL.ToString Then
      ' Connexion in Liste_Click rebuilds mBDD and reads HDR.Checked again, so the refresh below
      ' uses the new header setting.
      If TypeOf mBDD Is MyDataAccessExcel Then CType(mBDD, MyDataAccessExcel).HeaderForExcel = HDR.Checked
      Liste_Click(Nothing, Nothing)
    ElseIf Pilote.Text = ProviderEnum.TEXT.ToString Then
      If TypeOf mBDD Is MyDataAccessText Then CType(mBDD, MyDataAccessText).HeaderForExcel = HDR.Checked
      Liste_Click(Nothing, Nothing)
    End If
  End Sub

  ''' <summary>
  ''' Opens and closes a connection for the focused table and column whichever mouse button is
  ''' pressed.
  ''' </summary>
  Private Sub ListVar_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ListVar.MouseDown
    ' Récup de la table
    Dim Table As String = Liste.FocusedItem.Text
    Dim Variable As String = ListVar.FocusedItem.Text
    If Table = "" Or Variable = "" Then Exit Sub
    If Not Connexion() Then Exit Sub

    If e.Button = System.Windows.Forms.MouseButtons.Right Then

      ' Fermeture de la connexion
      mBDD.CloseConnexion()

    Else
      mBDD.CloseConnexion()
    End If
  End Sub
  Private Sub ListVar_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles ListVar.DoubleClick
    AddSelectedVar()
  End Sub

  ''' <summary>
  ''' A column is added only when both lists hold items; otherwise warning Data.20 is shown.
  ''' </summary>
  Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
    If Liste.Items.Count > 0 Then
      If ListVar.Items.Count > 0 Then
        AddSelectedVar()
      Else
        LANGMESSAGES.GetAvertissement("Data.20")
      End If
    Else
      LANGMESSAGES.GetAvertissement("Data.20")
    End If
  End Sub
  ''' <summary>
  ''' Adds the focused table to From, first as its whole text and then as a further comma-separated
  ''' entry; Excel names are bracketed, e.g. Ventes becomes [Ventes].
  ''' </summary>
  Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
    ' Récup de la table
    If Liste.Items.Count > 0 Then
      Dim table As String = Liste.FocusedItem.Text
      If Pilote.Text = "EXCEL" Then table = "[" & table & "]"
      If table = "" Then Exit Sub

      If From.Text = "" Then
        From.Text = table
      Else
        TryAddVar(From, table)
      End If
    Else
      LANGMESSAGES.GetAvertissement("Data.20")
    End If
  End Sub
  ''' <summary>
  ''' Adds the focused column to Sel without duplicates and sets From to the focused table only
  ''' while From is empty, so an existing From is never extended here; any exception, such as a
  ''' missing focused item, is ignored.
  ''' </summary>
  Private Sub AddSelectedVar()
    Try

      ' Récup de la table
      Dim Table As String = Liste.FocusedItem.Text
      Dim Variable As String = ListVar.FocusedItem.Text
      If Table = "" Or Variable = "" Then Exit Sub

      ' Sélection
      If Sel.Text = "" Then
        Sel.Text = Variable
      Else
        TryAddVar(Sel, Variable)
      End If
      ' FROM


      If Pilote.Text = "EXCEL" Then Table = "[" & Table & "]"


      If From.Text = "" Then
        From.Text = Table
      End If
    Catch ex As Exception

    End Try
  End Sub


  ''' <summary>
  ''' Compares V with each trimmed comma-separated entry, ignoring case, and appends it upper-cased
  ''' only if absent; e.g. with T = "Nom, age", V = "AGE" matches the entry "AGE" and nothing is
  ''' added, while V = "Ville" gives "Nom, age, VILLE".
  ''' </summary>
  Private Sub TryAddVar(ByVal T As Selrazo.Windows.Forms.TextBox, ByVal V As String)
    Dim L() As String = T.Text.ToUpper.Split(","c)
    Dim Trouve As Boolean = False
    For Each P As String In L
      If P.Trim = V.ToUpper Then
        Trouve = True
        Exit For
      End If
    Next
    If Not Trouve Then
      T.Text &= ", " & V.ToUpper
    End If
  End Sub

  ''' <summary>
  ''' HDR is shown for Excel and text; the server, user, password and connection string fields are
  ''' hidden for the file providers EXCEL, TEXT, DBASES and SELRAZO, though they keep their text,
  ''' which GetSyntaxe still writes out when not empty.
  ''' </summary>
  Private Sub Pilote_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Pilote.TextChanged
    If Pilote.Text = ProviderEnum.EXCEL.ToString _
        Or Pilote.Text = ProviderEnum.TEXT.ToString Then
      HDR.Visible = True
    Else
      HDR.Visible = False
    End If
    If Pilote.Text = ProviderEnum.EXCEL.ToString _
        Or Pilote.Text = ProviderEnum.TEXT.ToString _
        Or Pilote.Text = ProviderEnum.DBASES.ToString _
        Or Pilote.Text = ProviderEnum.SELRAZO.ToString _
        Then
      labelServeur.Visible = False
      LabelID.Visible = False
      LabelPWD.Visible = False
      LabelConnexion.Visible = False
      Serveur.Visible = False
      ID.Visible = False
      PWD.Visible = False
      ConnStr.Visible = False
    Else
      labelServeur.Visible = True
      LabelID.Visible = True
      LabelPWD.Visible = True
      LabelConnexion.Visible = True
      Serveur.Visible = True
      ID.Visible = True
      PWD.Visible = True
      ConnStr.Visible = True
    End If
  End Sub

  ''' <summary>
  ''' Returns the program text built from the embedded template, or Nothing after a warning when
  ''' From or the output table is empty; each non-empty setting becomes Key = 'value' with single
  ''' quotes escaped by a backslash, e.g. Serveur srv gives Serveur = 'srv', and an empty one
  ''' replaces its placeholder with nothing.
  ''' </summary>
  Public Function GetSyntaxe() As String
    If From.Text = "" Then
      LANGMESSAGES.GetAvertissement("Data.21")
      Exit Function
    End If
    If TableSELRAZO.Text = "" Then
      LANGMESSAGES.GetAvertissement("Data.22")
      Exit Function
    End If
    Dim DossierMat As String
    Dim Server As String
    Dim User As String
    Dim MotDePasse As String
    Dim ConnexionString As String

    Dim TexteCode As String = "$ Code généré le " & Now.ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbCrLf & vbCrLf
    TexteCode &= vbCrLf

    Dim myassembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
    ' GetManifestResourceStream returns Nothing when no resource has this exact name, and the
    ' StreamReader then throws.
    Dim expcode As System.IO.Stream = myassembly.GetManifestResourceStream("Selrazo.Data.PGM.SQL.mat")
    Dim r As New System.IO.StreamReader(expcode)
    TexteCode &= r.ReadToEnd()
    r.Close()

    ' The output placeholder receives the library-qualified name without its extension.
    TexteCode = TexteCode.Replace("##SORTIE##", Get_Librairie_Dot_Nom_FromFileWithOutExtension(RenvoiFichier(TableSELRAZO.Text, ".selrazo", False)))
    TexteCode = TexteCode.Replace("##PILOTE##", Pilote.Text)
    Dim Head As String = ""
    If (Pilote.Text = ProviderEnum.EXCEL.ToString Or _
        Pilote.Text = ProviderEnum.TEXT.ToString) _
        AndAlso HDR.Checked Then
      Head = "Header"
    End If
    TexteCode = TexteCode.Replace("##HEADER##", Head)
    DossierMat = IIf(Base.Text <> "", "Nom = '" & Base.Text.Replace("'", "\'") & "'", "")
    Server = IIf(Serveur.Text <> "", "Serveur = '" & Serveur.Text.Replace("'", "\'") & "'", "")
    User = IIf(ID.Text <> "", "Utilisateur = '" & ID.Text.Replace("'", "\'") & "'", "")
    MotDePasse = IIf(PWD.Text <> "", "MotDePasse = '" & PWD.Text.Replace("'", "\'") & "'", "")
    ConnexionString = IIf(ConnStr.Text <> "", "ConnexionString = '" & ConnStr.Text.Replace("'", "\'") & "'", "")
    TexteCode = TexteCode.Replace("##BASE##", DossierMat)
    TexteCode = TexteCode.Replace("##SERVEUR##", Server)
    TexteCode = TexteCode.Replace("##USER##", User)
    TexteCode = TexteCode.Replace("##PWD##", MotDePasse)
    TexteCode = TexteCode.Replace("##CONNEXION##", ConnexionString)
    ' The table placeholder is always emptied, since the table appears in the generated query text
    ' instead.
    TexteCode = TexteCode.Replace("##TABLE##", "")


    ' Builds the query literal, e.g. Sel "NOM, AGE", From "CLIENTS", Where "VILLE = 'Lyon'" gives
    ' Texte = 'Select NOM, AGE From CLIENTS Where VILLE = \'Lyon\' ' with only the Where text
    ' having its quotes escaped.
    Dim TexteSQL As String = "Texte = '"
    TexteSQL += IIf(Sel.Text <> "", "Select " & Sel.Text & " ", "Select * ")
    TexteSQL &= "From " & From.Text & " "
    TexteSQL += IIf(Where.Text <> "", "Where " & Where.Text.Replace("'", "\'") & " ", "")
    TexteSQL &= "'"
    TexteCode = TexteCode.Replace("##TEXTE##", TexteSQL)
    Return TexteCode


  End Function

End Class

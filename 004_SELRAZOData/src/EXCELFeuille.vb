' Lists the sheets of an Excel workbook, lets the user pick one, and shows that sheet's columns
' with their type, length and a numeric or text icon. Setting Fichier or BDD, or toggling HDR,
' runs RelanceTestFichier. It pushes the header flag and path into mBDD, fills Liste with the
' sheet names, puts the first sheet into NomFeuille, then lists its columns into ListVar. Clicking
' a sheet lists its columns again and raises OKForSuivant only when at least one column appears;
' otherwise it raises NotOKForSuivant. NomFeuille's text is the state shared between the sheet
' list and the column listing.
Imports SELRAZO.Config
Imports SELRAZO.Data.Access

Public Class EXCELFeuille
    Public Sub New()
        InitializeComponent()
        SetStyle(ControlStyles.SupportsTransparentBackColor, True)
        BackColor = Color.Transparent
        ' The image order fixes the indexes used below: 0 for numeric columns, 1 for text columns,
        ' 2 for sheet names.
        IL1.Images.Clear()
        IL1.Images.Add(Symboles.MySymbole.GetBitmap("Numerique", True, New System.Drawing.RectangleF(0, 0, 16, 16)))
        IL1.Images.Add(Symboles.MySymbole.GetBitmap("Caractere", True, New System.Drawing.RectangleF(0, 0, 16, 16)))
        IL1.Images.Add(Symboles.MySymbole.GetBitmap("VariableAnalyse", True, New System.Drawing.RectangleF(0, 0, 16, 16)))
    End Sub

#Region " Variables "
    Private mFichier As String
    Private mBDD As New MyDataAccessExcel
#End Region

    Friend Property Fichier() As String
        Get
            Return mFichier
        End Get
        Set(ByVal value As String)
            ' The Fichier setter checks mBDD and the BDD setter checks mFichier, so whichever is
            ' assigned last triggers the reload.
            mFichier = value
            If Not mBDD Is Nothing Then
                RelanceTestFichier()
            End If
        End Set
    End Property

    Public ReadOnly Property TableOut() As MyTable
        Get
            ' Returns whatever table mBDD holds now, which after ListeVariables is the newly
            ' created table rather than an earlier one.
            Return mBDD.Table
        End Get
    End Property

    Friend Property BDD() As MyDataAccessExcel
        Get
            Return mBDD
        End Get
        Set(ByVal value As MyDataAccessExcel)
            mBDD = value
            ' VB compares a Nothing string as empty, so both Nothing and "" skip the reload.
            If mFichier <> Nothing Then
                RelanceTestFichier()
            End If
        End Set
    End Property

    Private Sub HDR_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HDR.CheckedChanged
        If Not mBDD Is Nothing Then
            If mFichier <> Nothing Then
                RelanceTestFichier()
            End If
        End If
    End Sub

#Region " Interface Graphiques "

    Public  Event OKForSuivant()
    Public  Event NotOKForSuivant()

    Private Sub Liste_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Liste.Click
        ' An exception while reading the chosen sheet clears the sheet name and the column list,
        ' then falls through to NotOKForSuivant.
        If Liste.Items.Count > 0 AndAlso Not mBDD Is Nothing Then
            Try
                NomFeuille.Text = Liste.FocusedItem.Text
                ListVar.Items.Clear()
                ListeVariables()
                If ListVar.Items.Count > 0 Then
                    RaiseEvent OKForSuivant()
                    Exit Sub
                End If
            Catch ex As Exception
                NomFeuille.Text = ""
                ListVar.Items.Clear()
            End Try
        End If
        RaiseEvent NotOKForSuivant()
    End Sub

    ''' <summary>
    ''' The order matters: HeaderForExcel and Base must be set before ListeDesTables fills LTables.
    ''' ListeFeuilles then sets NomFeuille from LTables, and ListeVariables reads it. This path
    ''' never raises OKForSuivant.
    ''' </summary>
    Private Sub RelanceTestFichier()
        With mBDD
            .HeaderForExcel = HDR.Checked
            .Base = mFichier
            .ListeDesTables()
            ListeFeuilles()
            ListeVariables()
        End With
    End Sub

    Private Sub ListeFeuilles()
        Dim i As Integer
        Dim Item As System.Windows.Forms.ListViewItem

        Liste.Columns.Clear()
        Liste.BeginUpdate()

        Liste.Items.Clear()
        Liste.Columns.Add("Nom de feuille", 200, 0)
        For i = 0 To mBDD.LTables.Count - 1
            Item = New ListViewItem(mBDD.LTables(i))
            Liste.Items.Add(Item).ImageIndex = 2
        Next

        ' A non-zero Count converts to True; with no sheets NomFeuille keeps its previous text.
        If mBDD.LTables.Count Then
            NomFeuille.Text = mBDD.LTables.Item(0)
        End If

        Liste.EndUpdate()
    End Sub

    Private Sub ListeVariables()
        Dim StrSql As String
        Dim i As Int16
        Dim Item As System.Windows.Forms.ListViewItem
        Dim L As List(Of Parseur.MyVariable)
        Dim ex As Exception

        ' An empty sheet name, or a query that leaves no active recordset, returns without raising
        ' either event.
        If NomFeuille.Text <> "" Then
            ' The square brackets let the sheet name be used as a table name in the query even
            ' when it contains spaces.
            StrSql = "select * from [" & NomFeuille.Text & "]"
            mBDD.RequeteSql(StrSql)

            If mBDD.IsRSActivated Then
                '2016/01/31 -> Nécessité de créer une nouvelle table afin d'éviter d'altérer la matrice de travail
                mBDD.Table = New MyTable
                '2016/01/31
                mBDD.Table.Fichier = GetFreeFile("TEMP", "_ListeColonnes", ".selrazo")
                mBDD.StockDansTable()
                ' When the query stored no rows, no columns are listed and NotOKForSuivant is
                ' raised.
                If mBDD.mTable.N > 0 Then
                    mBDD.Feuille = NomFeuille.Text
                    ListVar.BeginUpdate()
                    ListVar.Items.Clear()
                    ListVar.Columns.Clear()
                    Try
                        ' If ListeColonnes or the loop throws, a driver-installation message is
                        ' shown and ListVar is emptied; Finally ends the BeginUpdate in every
                        ' case.
                        L = mBDD.ListeColonnes(NomFeuille.Text)
                        ListVar.Columns.Add("COLONNE", 200, 0)
                        ListVar.Columns.Add("TYPE", 200, 0)
                        ListVar.Columns.Add("LENGTH", 50, 0)
                        For i = 0 To L.Count - 1
                            Item = New ListViewItem(L.Item(i).Nom)
                            Item.SubItems.Add(L.Item(i).mType.ToString)
                            Item.SubItems.Add(L.Item(i).Longueur.ToString)
                            ' IsTypeNumeric chooses icon 0 for numeric columns and icon 1 for all
                            ' others.
                            If Parseur.MyVariable.IsTypeNumeric(L.Item(i).mType) Then
                                ListVar.Items.Add(Item).ImageIndex = 0
                            Else
                                ListVar.Items.Add(Item).ImageIndex = 1
                            End If
                        Next
                    Catch ex
                        MsgBox("Un problème d'accès aux données Excel est survenu !" & vbCrLf & _
                                  "Essayer d'installer les pilotes correspondant à votre environnement (32 ou 64 bits) en suivant le lien ci-dessous :" & vbCrLf & _
                                  "http://www.microsoft.com/fr-FR/download/details.aspx?id=13255", MsgBoxStyle.Exclamation, "Accès aux données")
                        ListVar.Items.Clear()
                    Finally
                        ListVar.EndUpdate()
                    End Try
                Else
                    RaiseEvent NotOKForSuivant()

                End If
            End If
        End If
    End Sub

#End Region
End Class

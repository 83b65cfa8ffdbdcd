' A user control that picks a .selrazo table and lists its variables. The table can come from text
' dropped on NomTab, a double-click in the Explo1 explorer, the Table property, or typed table and
' library names. Each route sets mTa and calls PathEtFile, which fills the name boxes. InitListe
' then fills ListVar, from which GetSelectedVars reads the selected names. Setting the name boxes
' fires their TextChanged handlers. PathFileInChanged stops those handlers from calling PathEtFile
' again while it is running.
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Config.Symboles
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Fonctions
Imports Selrazo.Editeur
Imports Selrazo.Windows.Forms
Imports Selrazo.Data.Formes

Public Class TableDrop
    Inherits System.Windows.Forms.UserControl
    Private mPath As String
    Private mFile As String
    Private mTa As MyTable
    ''' <summary>
    ''' True only while PathEtFile is writing NomTab and NomLib, so the TextChanged handlers it
    ''' triggers skip their own PathEtFile call.
    ''' </summary>
    Private PathFileInChanged As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.SetStyle(ControlStyles.SupportsTransparentBackColor, True) ' Add This
        Me.BackColor = Color.Transparent ' And this

        ' Image order matters: index 0 is the numeric icon and index 1 the character icon, as
        ' InitListe assigns them.
        IL1.Images.Clear()
        IL1.Images.Add(MySymbole.GetBitmap("Numerique", True, New RectangleF(0, 0, 16, 16)))
        IL1.Images.Add(MySymbole.GetBitmap("Caractere", True, New RectangleF(0, 0, 16, 16)))
    End Sub


    Public Sub Init_Explorateur()
        ' Column order Nom, Format, Label matches the subitems InitListe adds, so this must run
        ' before a table is shown.
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Nom"), 150, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Format"), 40, HorizontalAlignment.Left)
        ListVar.Columns.Add(LANGMESSAGES.GetStringByNumber("Colonne.Label"), 100, HorizontalAlignment.Left)
        Explo1.Init_Explorateur("*.selrazo")
    End Sub

    Private Sub InitListe()
        Dim i As Short
        Dim Ch As String
        Dim mVar As MyVariable
        Dim itmx As ListViewItem
        ListVar.BeginUpdate()
        ListVar.Items.Clear()
        NomTab.Text = mFile.Substring(0, mFile.LastIndexOf("."))
        NomLib.Text = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.Nom(mPath)
        ' Variables are read from mVariables at zero-based positions 0 to mTa.P - 1.
        For i = 1 To mTa.P
            mVar = mTa.mVariables(i - 1)
            Ch = mVar.Nom
            itmx = New ListViewItem(Ch)
            itmx.SubItems.Add(mVar.mFormat)
            itmx.SubItems.Add(mVar.Label)
            If MyVariable.IsTypeNumeric(mVar.mType) Then
                ListVar.Items.Add(itmx).ImageIndex = 0
            Else
                ListVar.Items.Add(itmx).ImageIndex = 1
            End If
        Next i
        ListVar.EndUpdate()
    End Sub
    Private Sub PathEtFile(ByVal Chemin As String)
        PathFileInChanged = True
        ' Splits into folder and file name, e.g. "dir\sub\t.selrazo" gives mPath "dir\sub" and mFile
        ' "t.selrazo".
        mFile = System.IO.Path.GetFileName(Chemin)
        mPath = System.IO.Path.GetDirectoryName(Chemin)
        NomTab.Text = mFile.Substring(0, mFile.LastIndexOf("."))
        NomLib.Text = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.Nom(mPath)
        ' Reset here so later edits by the user again resolve the path through PathEtFile.
        PathFileInChanged = False
    End Sub

    Private Sub NomTab_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles NomTab.DragEnter
        ' Without Copy the effect stays None, and NomTab_DragDrop is not raised for that drop.
        If e.Data.GetDataPresent("Text") Then
            e.Effect = DragDropEffects.Copy
        End If
    End Sub

    Private Sub NomTab_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles NomTab.DragDrop
        Dim chaine As String
        chaine = e.Data.GetData("System.String", True).ToString
        ' Only files ending in .selrazo, in any case, are loaded; other dropped text is ignored.
        If chaine.ToUpper.EndsWith(".SELRAZO") Then
            mTa = New MyTable
            mTa.Fichier = chaine
            Call PathEtFile(chaine)
            Call InitListe()
        End If
    End Sub

    Public Function GetSelectedVars() As String()
        Dim Tab() As String
        ReDim Tab(0)
        For Each Itm As ListViewItem In ListVar.Items
            If Itm.Selected Then
                Tab(UBound(Tab)) = Itm.Text
                ReDim Preserve Tab(UBound(Tab) + 1)
            End If
        Next
        ReDim Preserve Tab(UBound(Tab) - 1)
        Return Tab
    End Function

    Public Function GetNomTable() As String
        GetNomTable = mFile
    End Function
    Public Function GetLibTable() As String
        GetLibTable = mPath
    End Function
    Public Function GetTable() As MyTable
        GetTable = mTa
    End Function
    ''' <summary>
    ''' Setting the texts in PathEtFile fires the TextChanged handlers. When RenvoiFichier finds the
    ''' file, they replace mTa with a freshly loaded MyTable before InitListe runs.
    ''' </summary>
    Public Property Table() As MyTable
        Get
            Table = mTa
        End Get
        Set(ByVal value As MyTable)
            mTa = value
            Call PathEtFile(mTa.Fichier)
            Call InitListe()
        End Set
    End Property
    Private Sub NomTab_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NomTab.TextChanged
        'Si c'est une table alors tout se déclenche !
        Dim tmpLib As String
        ' An empty library box falls back to the CARTES library. The table is looked up as
        ' "library.table" with the .selrazo extension.
        tmpLib = "CARTES"
        If NomLib.Text <> "" Then tmpLib = NomLib.Text
        If System.IO.File.Exists(RenvoiFichier(tmpLib + "." + NomTab.Text, ".selrazo", False)) Then
            mTa = New MyTable
            mTa.Fichier = RenvoiFichier(tmpLib + "." + NomTab.Text, ".selrazo", False)
            If Not PathFileInChanged Then Call PathEtFile(mTa.Fichier)
            Call InitListe()
        Else
            ' When no file matches, only the list is cleared and mTa keeps the last loaded table.
            ListVar.Items.Clear()
        End If
    End Sub
    Private Sub NomLib_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles NomLib.TextChanged
        If System.IO.File.Exists(RenvoiFichier(NomLib.Text + "." + NomTab.Text, ".selrazo", False)) Then
            mTa = New MyTable
            mTa.Fichier = RenvoiFichier(NomLib.Text + "." + NomTab.Text, ".selrazo", False)
            If Not PathFileInChanged Then Call PathEtFile(mTa.Fichier)
            Call InitListe()
        Else
            ListVar.Items.Clear()
        End If
    End Sub
    Private Sub Explo1_SELRAZO_DblClick(ByVal Path As String, ByVal Fichier As String) Handles Explo1.SELRAZO_DblClick
        mTa = New MyTable
        ' Path and Fichier are joined as given, with no separator added.
        mTa.Fichier = Path + Fichier
        Call PathEtFile(Path + Fichier)
        Call InitListe()
    End Sub
End Class

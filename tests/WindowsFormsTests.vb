Imports System.IO
Imports System.Windows.Forms
Imports Selrazo.Config
Imports Xunit

''' <summary>
''' The controls of 003 that the jobs rest on. The library browser reads the shared configuration
''' (Déclarations), so these tests run in the same collection as the other Config tests.
''' </summary>
<Collection("Config")>
Public Class WindowsFormsTests

    ''' <summary>
    ''' A number box that reports whether a typed character goes into the text.
    ''' </summary>
    Private Class Saisie
        Inherits Selrazo.Windows.Forms.TextBoxNumber
        Public Function Tape(ByVal C As Char) As Boolean
            Dim E As New KeyPressEventArgs(C)
            OnKeyPress(E)
            Return Not E.Handled
        End Function
    End Class

    <Fact>
    Public Sub TextBoxNumberPrendChiffresSigneSeparateurEtEffacement()
        Dim T As New Saisie
        For Each C As Char In "0123456789-+,." & ChrW(8)
            Assert.True(T.Tape(C), "refusé : " & C)
        Next
    End Sub

    <Fact>
    Public Sub TextBoxNumberRefuseLettresEtSymboles()
        Dim T As New Saisie
        For Each C As Char In "aZé %/"
            Assert.False(T.Tape(C), "accepté : " & C)
        Next
    End Sub

    ''' <summary>
    ''' The open dialog lists the files of the chosen library that match its filter.
    ''' </summary>
    <Fact>
    Public Sub OpenFileListeLaLibrairieSelonLeFiltre()
        Dim D As String = Path.Combine(Path.GetTempPath(), "SelrazoLib_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(D)
        For Each F As String In {"Communes.selrazo", "Villes.csv", "Notes.txt"}
            File.WriteAllText(Path.Combine(D, F), "x")
        Next
        Déclarations.CONFIG.GENERAL.mLibs.Add("ESSAI", D)
        Using O As New Selrazo.Windows.Forms.Librairies.OpenFile
            O.Filter = "Tables|*.selrazo|Textes|*.csv"
            O.InitialLibrairie = "essai"
            O.Show()
            Dim L = CType(O.Controls.Find("ListFile", True)(0), Selrazo.Windows.Forms.ListView)
            Dim Noms = (From I As ListViewItem In L.Items Select I.Text Order By Text).ToList
            Assert.Equal({"Communes.selrazo", "Villes.csv"}, Noms)
        End Using
    End Sub

    ''' <summary>
    ''' Saving a GPS trace: the save dialog takes its types from the language file's filter, and
    ''' the type chosen gives the file its extension, which decides the format written.
    ''' </summary>
    <Fact>
    Public Sub SaveFileNommeLaTraceSelonLeTypeChoisi()
        Dim D As String = Path.Combine(Path.GetTempPath(), "SelrazoLib_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(D)
        Déclarations.CONFIG.GENERAL.mLibs.Add("TRACES", D)
        Using S As New Selrazo.Windows.Forms.Librairies.SaveFile
            S.Filter = Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.3")
            S.InitialLibrairie = "TRACES"
            S.NomFichier = "Parcours"
            S.Show()
            CType(S.Controls.Find("FiltreItem", True)(0), ComboBox).SelectedIndex = 1
            CType(S.Controls.Find("Button2", True)(0), System.Windows.Forms.Button).PerformClick()
            Assert.Equal(Path.Combine(D, "Parcours.gpx"), S.FileName)
        End Using
    End Sub

    ''' <summary>
    ''' Refresh in the file list's menu reads the library shown again, also when none was clicked in the
    ''' library list, as when the dialog opens on its initial directory.
    ''' </summary>
    <Fact>
    Public Sub SaveFileActualiseLaLibrairieOuverte()
        Dim D As String = Path.Combine(Path.GetTempPath(), "SelrazoLib_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(D)
        Déclarations.CONFIG.GENERAL.mLibs.Add("PROGRAMMES", D)
        Using S As New Selrazo.Windows.Forms.Librairies.SaveFile
            S.Filter = Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.10")
            S.InitialDirectory = D
            S.Show()
            File.WriteAllText(Path.Combine(D, "Essai.mat"), "x")
            S.ContexteMenuListFile()
            Dim L = CType(S.Controls.Find("ListFile", True)(0), Selrazo.Windows.Forms.ListView)
            L.ContextMenuStrip.Show(L, Point.Empty)
            L.ContextMenuStrip.Items(4).PerformClick()
            Assert.Equal({"Essai.mat"}, From I As ListViewItem In L.Items Select I.Text)
        End Using
    End Sub

    ''' <summary>
    ''' The open dialog's shell record has the fixed name buffers the shell writes into, so the
    ''' size it passes covers them.
    ''' </summary>
    <Fact>
    Public Sub OpenFileReserveLesNomsDuShell()
        Assert.True(Runtime.InteropServices.Marshal.SizeOf(GetType(Selrazo.Windows.Forms.Librairies.OpenFile.SHFILEINFO)) >= IntPtr.Size + 8 + 260 + 80)
    End Sub

    ''' <summary>
    ''' With a single file type, a name typed with another extension gets the type's extension.
    ''' </summary>
    <Fact>
    Public Sub SaveFileAjouteLExtensionDuTypeUnique()
        Dim D As String = Path.Combine(Path.GetTempPath(), "SelrazoLib_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(D)
        Déclarations.CONFIG.GENERAL.mLibs.Add("PLANS", D)
        Using S As New Selrazo.Windows.Forms.Librairies.SaveFile
            S.Filter = Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.1")
            S.InitialLibrairie = "PLANS"
            S.NomFichier = "Lyon.2024"
            S.Show()
            CType(S.Controls.Find("Button2", True)(0), System.Windows.Forms.Button).PerformClick()
            Assert.Equal(Path.Combine(D, "Lyon.2024.mic"), S.FileName)
        End Using
    End Sub

    ''' <summary>
    ''' A file index built in descending order sorts the names from Z to A.
    ''' </summary>
    <Fact>
    Public Sub IndexDeFichiersDansLOrdreDescendant()
        Dim Desc As New Selrazo.Config.Index.MyOrderValueArray
        Desc.Add(Selrazo.Config.Index.MyIndexValueFactory.SortOrder.Desc)
        Dim D As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "SelrazoLib_" & Guid.NewGuid().ToString("N"))).FullName
        Dim V = {"Albi.mic", "Caen.mic", "Brest.mic"}.Select(Function(N)
                                                                 File.WriteAllText(Path.Combine(D, N), "x")
                                                                 Return New Selrazo.Windows.Forms.MyFileInfoIndexValue(New Selrazo.Windows.Forms.MyFileInfo(New FileInfo(Path.Combine(D, N))), Desc)
                                                             End Function).ToArray
        Array.Sort(V, New Selrazo.Windows.Forms.MyFileInfoIndexValueComparer)
        Assert.Equal({"Caen.mic", "Brest.mic", "Albi.mic"}, V.Select(Function(I) CType(I.Item(0), Selrazo.Windows.Forms.MyFileInfo).Name))
    End Sub

    ''' <summary>
    ''' A toolbar button whose text is on the left draws its icon on its right side.
    ''' </summary>
    <Fact>
    Public Sub ToolBarDessineLIconeADroiteDuTexteAGauche()
        Using Il As New ImageList, Rouge As New Bitmap(16, 16), T As New Selrazo.Windows.Forms.ToolBar, Img As New Bitmap(300, 40)
            Using G = Graphics.FromImage(Rouge)
                G.Clear(Color.Red)
            End Using
            Il.Images.Add(Rouge)
            T.ImageList = Il
            T.Size = New Size(300, 40)
            Dim B = T.Items.Add("Zoom", Color.Black, 0, "ZOOM", Selrazo.Windows.Forms.ToolBarButton.TailleImages.T16, Selrazo.Windows.Forms.ToolBarButton.TextPosition.Left)
            T.DrawToBitmap(Img, New Rectangle(0, 0, 300, 40))
            Dim P As Color = Img.GetPixel(B.Rectangle.Right - 12, B.Rectangle.Y + B.Rectangle.Height \ 2)
            Assert.True(P.R > 200 AndAlso P.G < 80, P.ToString)
        End Using
    End Sub

    ''' <summary>
    ''' The import assistant's preview draws a table of more lines than a 16-bit offset holds.
    ''' </summary>
    <Fact>
    Public Sub ImportDonneesDessineUneLongueTable()
        Using P As New Selrazo.Windows.Forms.ImportDonnees
            P.Size = New Size(400, 300)
            P.Tableau = String.Join(vbLf, Enumerable.Repeat("Lyon;69", 3000))
            Using B As New Bitmap(400, 300)
                P.DrawToBitmap(B, New Rectangle(0, 0, 400, 300))
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' On a floating (Fill) data panel, which has no dock item, the menu's first item hides it.
    ''' </summary>
    <Fact>
    Public Sub PanneauFlottantMasqueParSonMenu()
        Using F As New Form, P As New Selrazo.Windows.Forms.MyDockFormPanelCarteNew, M As New Selrazo.Windows.Forms.MyPanel
            P.Dock = DockStyle.Fill
            F.Controls.Add(P)
            F.Controls.Add(M)
            F.Show()
            P.ContexteMenu(M, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
            M.ContextMenuStrip.Items(0).PerformClick()
            Assert.False(P.Visible)
        End Using
    End Sub

    ''' <summary>
    ''' The DIALOG procedure's window gives back one %Let line an input, a number kept within its
    ''' bounds.
    ''' </summary>
    <Fact>
    Public Sub MyDialogRendUnLetParSaisie()
        Using F As New Selrazo.Windows.Forms.MyDialog
            F.AddControl(Selrazo.Windows.Forms.MyDialog.TypeControl.Texte, "VILLE", New Point(10, 0), 300, 40, "Lyon", "Ville", False)
            Dim N = CType(F.AddControl(Selrazo.Windows.Forms.MyDialog.TypeControl.Numeric, "N", New Point(10, 45), 300, 40, "1", "Classes", False), Selrazo.Windows.Forms.MyNumericControl)
            N.MaxValue = 10
            N.ControlText = "12"
            F.AddControl(Selrazo.Windows.Forms.MyDialog.TypeControl.YesNo, "OK", New Point(10, 90), 300, 40, "", "Continuer", False)
            Assert.Equal("%Let VILLE = Lyon ;" & vbCrLf & "%Let N = 10 ;" & vbCrLf & "%Let OK = 1 ;" & vbCrLf, F.GetSyntaxe)
        End Using
    End Sub

    ''' <summary>A window that a taskbar button lists.</summary>
    Private Class Fenetre
        Inherits Form
        Implements Selrazo.Windows.Forms.IMyForm
        Public Property ImageString As String Implements Selrazo.Windows.Forms.IMyForm.ImageString
        Public Property Texte As String Implements Selrazo.Windows.Forms.IMyForm.Texte
        Public ReadOnly Property TypeFenetre As Selrazo.Windows.Forms.ToolStrip.TypeDeFenetre Implements Selrazo.Windows.Forms.IMyForm.TypeFenetre
    End Class

    ''' <summary>
    ''' The list of a taskbar button's windows: a click on the top pixel of the second row gives
    ''' the second window, and the list still paints once the hovered last window is closed.
    ''' </summary>
    <Fact>
    Public Sub ListeDesFenetresDonneLaFenetreDeLaLigne()
        Using T As New Selrazo.Windows.Forms.MyListFormToolTip, A As New Fenetre With {.Text = "Carte"}, B As New Fenetre With {.Text = "Table"}
            T.AddItem(A)
            T.AddItem(B)
            Dim Clic As Form = Nothing
            AddHandler T.Click, Sub(F As Form) Clic = F
            Dim P = T.Controls.OfType(Of PictureBox).Single
            CarteGeorefTests.Souris(P, "OnMouseDown", 5, 22, MouseButtons.Left)
            Assert.Same(B, Clic)
            CarteGeorefTests.Souris(P, "OnMouseMove", 5, 30, MouseButtons.None)
            T.RemoveItem(B)
            Using Bmp As New Bitmap(100, 50), G = Graphics.FromImage(Bmp)
                GetType(Control).GetMethod("OnPaint", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(P, {New PaintEventArgs(G, New Rectangle(0, 0, 100, 50))})
            End Using
        End Using
    End Sub

    Private Class Fiche
        Inherits Selrazo.Windows.Forms.MyToolBoxStyle
    End Class

    ''' <summary>
    ''' A window's texts written to its language file come back from it, an ampersand included.
    ''' </summary>
    <Fact>
    Public Sub FichierDeLangueRendLesTextesEcrits()
        Dim Racine As String = Déclarations.AppRacine
        Dim D As String = Path.Combine(Path.GetTempPath(), "SelrazoXml_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(D, "XML"))
        Déclarations.AppRacine = D
        Try
            Using F As New Fiche
                Dim L As New Label With {.Name = "Villes", .Text = "Villes & communes"}
                F.PanelControls.Controls.Add(L)
                F.LoadLangues(True)
                L.Text = ""
                F.LoadLangues(False)
                Assert.Equal("Villes & communes", L.Text)
            End Using
        Finally
            Déclarations.AppRacine = Racine
        End Try
    End Sub
End Class

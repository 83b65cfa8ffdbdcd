Imports System.Windows.Forms
Imports SELRAZO.Editeur
Imports Xunit

''' <summary>
''' The Programme window of Cynorel started as Main starts it (the fixture of CynorelFenetresTests), colouring turned on
''' (Activer la colorisation), a script typed a key at a time.
''' </summary>
<Collection("Cynorel")>
Public Class EditeurProgrammeTests

    ''' <summary>Types Texte in the script editor a key at a time, each text box event raised as the key raises it.</summary>
    Private Shared Function Tape(ByVal Texte As String) As RichTextBox
        Dim RT As RichTextBox = CynorelFenetresTests.Controle(Of EditeurControl_old)(Cynorel.Champs.PGM(0), "RT").Text1
        Cynorel.Champs.PGM(0).ActiverDesactiverColorisation()
        For Each C As Char In Texte
            Dim K As Keys = If(Char.IsLetterOrDigit(C), CType(AscW(Char.ToUpper(C)), Keys), If(C = " "c, Keys.Space, If(C = ";"c, Keys.OemSemicolon, If(C = ChrW(10), Keys.Enter, Keys.Oemplus))))
            Touche(RT, "OnKeyDown", K)
            RT.SelectedText = C
            Touche(RT, "OnKeyUp", K)
            Application.DoEvents()
        Next
        Return RT
    End Function

    ''' <summary>
    ''' Programme: Enter after a line whose last statement the editor writes shorter ('1 + 2' as '1+2'): the next
    ''' statement stands on the new line.
    ''' </summary>
    <Fact>
    Public Sub EntreeApresUneLigneReformateeOuvreUneNouvelleLigne()
        Using Fenetres As New CynorelFenetresTests
            Fenetres.Fenetre(3)
            Dim RT As RichTextBox = Tape("Tab ESSAI ;" & vbLf & "A = 1 ; N = 1 + 2 ;" & vbLf & "Z = 3 ;")
            Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
            Assert.Equal("Z = 3 ;", RT.Lines(2).Replace("  ", " "))
        End Using
    End Sub

    ''' <summary>Programme: names that begin with a keyword (or, in, and) typed a key at a time keep their case.</summary>
    <Fact>
    Public Sub UnNomTapeGardeSaCasse()
        Using Fenetres As New CynorelFenetresTests
            Fenetres.Fenetre(3)
            Dim RT As RichTextBox = Tape("Tab ORIGINES ; INDICE = 1 ; ANDES = 2 ;")
            Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
            Assert.Equal("Tab ORIGINES ; INDICE = 1 ; ANDES = 2 ;", RT.Text.Replace("  ", " "))
        End Using
    End Sub

    ''' <summary>Programme: "(" typed after a function of a TAB step shows the function's help tip (user32's ShowWindow ended the program).</summary>
    <Fact>
    Public Sub ParentheseApresUneFonctionAfficheSonAide()
        Using Fenetres As New CynorelFenetresTests
            Fenetres.Fenetre(3)
            Tape("Tab ESSAI ;" & vbLf & "X = ABS (")
            Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
            Assert.True(Cynorel.Champs.PGM(0).Controls.OfType(Of Selrazo.Windows.Forms.MyEditorFoncToolTip).Single.Visible)
        End Using
    End Sub
End Class

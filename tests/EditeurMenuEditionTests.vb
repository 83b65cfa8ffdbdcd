Imports System.Windows.Forms
Imports SELRAZO.Config
Imports SELRAZO.Editeur
Imports Xunit

''' <summary>
''' The Bases de données window of Cynorel started as Main starts it (the fixture of CynorelFenetresTests): Édition >
''' Effacer tout after a run, then statements typed a key at a time; a right click in the editors.
''' </summary>
<Collection("Cynorel")>
Public Class EditeurMenuEditionTests

    ''' <summary>Types Texte in the SQL editor a key at a time, each text box event raised as the key raises it.</summary>
    Private Shared Sub Tape(ByVal RT As RichTextBox, ByVal Texte As String)
        For Each C As Char In Texte
            Dim K As Keys = If(Char.IsLetterOrDigit(C), CType(AscW(Char.ToUpper(C)), Keys), If(C = " "c, Keys.Space, If(C = ";"c, Keys.OemPeriod, If(C = ChrW(10), Keys.Enter, Keys.D5))))
            Touche(RT, "OnKeyDown", K)
            RT.SelectedText = C
            Touche(RT, "OnKeyUp", K)
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Bases de données: a statement run by Outils > Exécuter (its wait screen took the keyboard focus and kept it
    ''' under Mono), then Édition > Effacer tout: the empty editor has the keyboard focus, and the statements typed
    ''' next stand there, each on its line, formatted.
    ''' </summary>
    <Fact>
    Public Sub ApresEffacerToutLesInstructionsTapeesSAffichent()
        Using Fenetres As New CynorelFenetresTests
            Fenetres.Fenetre(4)
            Dim RT As RichTextBox = CynorelFenetresTests.Controle(Of DatabaseEditeurControl)(Cynorel.Champs.BDD(0), "RT").Text1
            RT.Focus()
            Tape(RT, "Use SOURCES ;" & vbLf)
            RT.Select(0, RT.TextLength)
            Fenetres.Clic(NEWLANG.GetStringByNumber("BDD.5"), 0)
            Fenetres.Clic(NEWLANG.GetStringByNumber("BDD.2"), 6)
            Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
            Assert.True(RT.Focused)
            Tape(RT, "Create Table RAYONS (RAYON VARCHAR(3)) ;" & vbLf & "Select RAYON From RAYONS ;")
            Assert.Equal("Create Table RAYONS(RAYON VARCHAR(3)) ;" & vbLf & "Select RAYON From RAYONS ;", RT.Text)
        End Using
    End Sub

    ''' <summary>A right click in the Programme and Bases de données editors opens their Édition menu at the mouse.</summary>
    <Fact>
    Public Sub UnClicDroitDansLesEditeursOuvreLeurMenu()
        Using Fenetres As New CynorelFenetresTests
            Fenetres.Fenetre(3)
            Fenetres.Fenetre(4)
            For Each RT As UserControl In {CynorelFenetresTests.Controle(Of EditeurControl_old)(Cynorel.Champs.PGM(0), "RT"), CynorelFenetresTests.Controle(Of DatabaseEditeurControl)(Cynorel.Champs.BDD(0), "RT")}
                Dim Texte As RichTextBox = CType(RT.GetType.GetMethod("Text1").Invoke(RT, Nothing), RichTextBox)
                GetType(Control).GetMethod("OnMouseUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Texte, {New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0)})
                Assert.True(RT.ContextMenuStrip.Visible)
                RT.ContextMenuStrip.Close()
            Next
        End Using
    End Sub
End Class

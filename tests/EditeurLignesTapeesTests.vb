Imports System.Windows.Forms
Imports SELRAZO.Editeur
Imports Xunit

''' <summary>
''' The Programme window (colouring turned on, Activer la colorisation) and the Bases de données window of Cynorel
''' started as Main starts it (the fixture of CynorelFenetresTests): lines of several statements typed a key at a time,
''' ';' sent as Mono sends the key of the French layout (Oem1; Windows sends OemPeriod).
''' </summary>
<Collection("Cynorel")>
Public Class EditeurLignesTapeesTests

    ''' <summary>Types Texte in an editor a key at a time, each text box event raised as the key raises it.</summary>
    Private Shared Sub Tape(ByVal RT As RichTextBox, ByVal Texte As String)
        For Each C As Char In Texte
            Dim K As Keys = If(Char.IsLetterOrDigit(C), CType(AscW(Char.ToUpper(C)), Keys), If(C = " "c, Keys.Space, If(C = ";"c, Keys.Oem1, If(C = ChrW(10), Keys.Enter, Keys.Oemplus))))
            Touche(RT, "OnKeyDown", K)
            RT.SelectedText = C
            Touche(RT, "OnKeyUp", K)
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Programme: the lines typed after Enter on lines of several statements (IN and AND names among them) keep their
    ''' words, with no warning (the statement list fell behind the text and had gaps: NouvelleLigne's warning took the
    ''' next word typed).
    ''' </summary>
    <Fact>
    Public Sub LignesTapeesApresEntreeGardentLeursMots()
        Using Fenetres As New CynorelFenetresTests
            Fenetres.Fenetre(3)
            Dim RT As RichTextBox = CynorelFenetresTests.Controle(Of EditeurControl_old)(Cynorel.Champs.PGM(0), "RT").Text1
            Cynorel.Champs.PGM(0).ActiverDesactiverColorisation()
            Tape(RT, "Tab T10 ; INDEX5 = 1 ; ANDES = 3 ;" & vbLf & "X = 1 ; Y = 2 ; Z = 3 ;" & vbLf & "W = 7 ;" & vbLf & "FinTab ;")
            Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
            Assert.Equal({"X = 1 ; Y = 2 ; Z = 3 ;", "W = 7 ;", "FINTAB ;"}, {RT.Lines(1).Replace("  ", " "), RT.Lines(2).Replace("  ", " "), RT.Lines(3).ToUpper})
        End Using
    End Sub

    ''' <summary>Bases de données: the same in the SQL editor, lines of three statements then one.</summary>
    <Fact>
    Public Sub LignesSqlTapeesApresEntreeGardentLeursMots()
        Using Fenetres As New CynorelFenetresTests
            Fenetres.Fenetre(4)
            Dim RT As RichTextBox = CynorelFenetresTests.Controle(Of DatabaseEditeurControl)(Cynorel.Champs.BDD(0), "RT").Text1
            Tape(RT, "Use A ; Use B ; Use C ;" & vbLf & "Use INDEX5 ; Use ANDES ; Use D ;" & vbLf & "Use E ;" & vbLf & "Use F ;")
            Assert.True(Fenetres.Messages.Count = 0, String.Join(vbLf, Fenetres.Messages))
            Assert.Equal({"Use E ;", "Use F ;"}, {RT.Lines(2), RT.Lines(3)})
        End Using
    End Sub
End Class

Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports SELRAZO.Config
Imports SELRAZO.Editeur
Imports Xunit

''' <summary>
''' The script editor, the SQL editor and the journal window as the program hosts them (shown on a form): a drop
''' from another program, Copy then Undo, a journal longer than one page, one line of the journal copied.
''' </summary>
<Collection("Config")>
Public Class EditeurDeposeEtJournalTests

    ''' <summary>Raises a drag event of the text box with Data, as a drop from another program raises it.</summary>
    Private Shared Sub Depose(ByVal RT As RichTextBox, ByVal Evenement As String, ByVal Data As DragEventArgs)
        GetType(Control).GetMethod(Evenement, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(RT, {Data})
    End Sub

    ''' <summary>
    ''' The path of a script dragged from another program onto the script editor or the SQL editor opens that script
    ''' (the drop was taken as a move within the text: no RTF in the data, so it threw).
    ''' </summary>
    <Fact>
    Public Sub UnScriptDeposeDepuisUnAutreProgrammeSOuvre()
        Dim Fichier As String = Path.Combine(Path.GetTempPath(), "depose_" & Guid.NewGuid.ToString("N") & ".mat")
        File.WriteAllText(Fichier, "Proc TRI;" & vbLf & "Finproc;")
        For Each E As UserControl In {Affiche(New EditeurControl_old), Affiche(New DatabaseEditeurControl)}
            Dim RT As RichTextBox = CType(E.GetType.GetMethod("Text1").Invoke(E, Nothing), RichTextBox)
            RT.Text = "Tab a;"
            RT.Select(0, 3)
            Dim Glisse As New DragEventArgs(New DataObject(Fichier), 0, 10, 10, DragDropEffects.Copy Or DragDropEffects.Move, DragDropEffects.None)
            Depose(RT, "OnDragEnter", Glisse)
            Depose(RT, "OnDragDrop", Glisse)
            Assert.Equal("Proc TRI;" & vbLf & "Finproc;", RT.Text)
            Assert.Equal(Path.GetFileName(Fichier), CStr(E.GetType.GetMethod("File").Invoke(E, Nothing)))
        Next
    End Sub

    ''' <summary>Script editor: Édition > Copier, a key typed, then Annuler gives back the script with its lines and colours.</summary>
    <Fact>
    Public Sub AnnulerApresCopierRendLeScriptAvecSesLignes()
        Dim E As EditeurControl_old = Affiche(New EditeurControl_old)
        E.mClasseEditeur.IsActive = True
        Dim RT As RichTextBox = E.Text1
        E.OuvrePGM(Script("Tab a;" & vbLf & "x = 1;" & vbLf & "Fintab;"))
        RT.Select(0, 3)
        E.Copy()
        RT.Select(RT.TextLength, 0)
        RT.SelectedText = "y"
        E.Undo()
        Assert.Equal("Tab a;" & vbLf & "x = 1;" & vbLf & "Fintab;", RT.Text)
        Assert.Equal(Déclarations.CONFIG.EDITEUR.TabProc.Couleur.ToArgb, Couleur(RT, "Tab").ToArgb)
    End Sub

    ''' <summary>A journal of more than 500 lines: line 501 and the lines of the next pages are read where they stand.</summary>
    <Fact>
    Public Sub UnLongJournalSeLitLigneALigne()
        Dim Fichier As String = Path.Combine(Path.GetTempPath(), "journal_" & Guid.NewGuid.ToString("N") & ".log")
        File.WriteAllLines(Fichier, Enumerable.Range(1, 1005).Select(Function(i) "NOTE: ligne " & i))
        Dim L As LogControl = Affiche(New LogControl)
        L.OuvreJOURNAL(Fichier, True)
        Assert.Equal({"NOTE: ligne 500", "NOTE: ligne 501", "NOTE: ligne 502", "NOTE: ligne 1001"},
                     {L.Log.RecupLigne(500), L.Log.RecupLigne(501), L.Log.RecupLigne(502), L.Log.RecupLigne(1001)})
    End Sub

    ''' <summary>Journal: one line clicked, then Copier puts that line on the clipboard.</summary>
    <Fact>
    Public Sub UneLigneDuJournalSeCopie()
        Dim Fichier As String = Path.Combine(Path.GetTempPath(), "journal_" & Guid.NewGuid.ToString("N") & ".log")
        File.WriteAllLines(Fichier, {"NOTE: table lue", "ERREUR: variable X inconnue", "NOTE: fin"})
        Dim L As LogControl = Affiche(New LogControl)
        L.OuvreJOURNAL(Fichier, True)
        Clipboard.SetText("rien")
        Dim Lignes As Control = L.Controls.Find("Pold", True)(0)
        For Each Evenement As String In {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(Evenement, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Lignes, {New MouseEventArgs(MouseButtons.Left, 1, 60, 20, 0)})
        Next
        L.Copier()
        Assert.Equal("ERREUR: variable X inconnue", Clipboard.GetText())
    End Sub
End Class

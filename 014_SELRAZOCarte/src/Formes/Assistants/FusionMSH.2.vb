' Dialog for choosing groups of a map layer to merge and a destination .msh file. The constructor
' records the group collection and its kind in mIC and TP. On Load, the eligible group keys are
' gathered into A, and ReInitListe shows A in ListeGrIN and B in ListeGrOUT. AddGr and SupprGr
' move one key between A and B and redraw both lists. The OK button closes the dialog with
' DialogResult.OK only when the destination path is valid and B holds at least two keys, leaving
' the chosen keys in the public B.
Namespace Formes.Assistants
Public Class FusionMSH
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Only the three collection types tested below are recognised. Any other type leaves TP at
    ''' Aucun and mIC unset, so Load matches no case and the input list stays empty.
    ''' </summary>
    Sub New(ByVal IC As SELRAZO.Carte.Couches.ICoucheGroupeMSH)
        MyBase.New()

        Me.InitializeComponent()

        If (TypeOf IC Is SELRAZO.Carte.Couches.Polygones.MyGroupesPolygones) Then
            TP = SELRAZO.Carte.Formes.Fonctions.TypeDeParent.Polygone
            mIC = IC
        ElseIf (TypeOf IC Is SELRAZO.Carte.Couches.Reseaux.MyGroupesReseaux) Then
            TP = SELRAZO.Carte.Formes.Fonctions.TypeDeParent.Reseau
            mIC = IC
        ElseIf (TypeOf IC Is Couches.Points.MyGroupesVilles) Then
            TP = SELRAZO.Carte.Formes.Fonctions.TypeDeParent.Point
            mIC = IC
        End If

    End Sub


    ''' <summary>
    ''' Row index to reselect in each list after a rebuild. The value -1 matches no row, so nothing
    ''' is preselected at first.
    ''' </summary>
    Private iSelectedIN As Integer = -1
    Private iSelectedOUT As Integer = -1

    Public TP As SELRAZO.Carte.Formes.Fonctions.TypeDeParent = SELRAZO.Carte.Formes.Fonctions.TypeDeParent.Aucun
    Public mIC As SELRAZO.Carte.Couches.ICoucheGroupeMSH

    ''' <summary>
    ''' A holds the keys still available and B the keys chosen for merging. The move handlers take a
    ''' key out of one list before adding it to the other.
    ''' </summary>
    Private A As ArrayList = New ArrayList()
    Public B As ArrayList = New ArrayList()

    ''' <summary>
    ''' A is rebuilt from scratch on each load, but B is not cleared here. A group is listed only if
    ''' it has a TableSELRAZO, is not flagged IsDessine and holds at least one element. Its
    ''' dictionary key, not the group object, is what gets stored.
    ''' </summary>
    Private Sub FusionMSH_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        A.Clear()

        Select Case TP
            Case Carte.Formes.Fonctions.TypeDeParent.Point
                Dim pGrPts As Couches.Points.MyGroupesVilles
                pGrPts = mIC
                For Each de As DictionaryEntry In pGrPts
                    Dim pVille As SELRAZO.Carte.Couches.Points.MyVilles
                    pVille = pGrPts.Item(de.Key)
                    If pVille.TableSELRAZO Is Nothing Or pVille.IsDessine = True Or pVille.Count = 0 Then Continue For
                    A.Add(de.Key)
                Next

            Case Carte.Formes.Fonctions.TypeDeParent.Polygone
                Dim pGrPolys As Couches.Polygones.MyGroupesPolygones
                pGrPolys = mIC
                For Each de As DictionaryEntry In pGrPolys
                    Dim mypoly As SELRAZO.Carte.Couches.Polygones.MyPolygones
                    mypoly = pGrPolys.Item(de.Key)
                    If mypoly.TableSELRAZO Is Nothing Or mypoly.IsDessine = True Or mypoly.Count = 0 Then Continue For
                    A.Add(de.Key)
                Next

            Case Carte.Formes.Fonctions.TypeDeParent.Reseau
                Dim pGrRes As Couches.Reseaux.MyGroupesReseaux = mIC
                For Each de As DictionaryEntry In pGrRes
                    Dim myRes As SELRAZO.Carte.Couches.Reseaux.MyReseaux
                    myRes = pGrRes.Item(de.Key)
                    If myRes.TableSELRAZO Is Nothing Or myRes.IsDessine = True Or myRes.Count = 0 Then Continue For
                    A.Add(de.Key)
                Next
        End Select

        ReInitListe()

    End Sub

    ''' <summary>
    ''' Clears and refills both ListViews from A and B in their current order, each with a single
    ''' column as wide as the control. BeginUpdate and EndUpdate hold off repainting while the rows
    ''' are added.
    ''' </summary>
    Private Sub ReInitListe()

        Dim TableItBack As Integer

        'ListeGrIN
        With Me.ListeGrIN
            .Columns.Clear()

            .BeginUpdate()
            .Items.Clear()
            .Columns.Add("Groupes", .Width, HorizontalAlignment.Left)


            For TableItBack = 0 To A.Count - 1
                Dim lviw As New ListViewItem(CStr(A.Item(TableItBack)))

                ' Restores the selection set by the last move, so the user can keep clicking the
                ' button.
                If TableItBack = iSelectedIN Then lviw.Selected = True

                .Items.Add(lviw)
            Next
            .EndUpdate()
        End With

        'ListeGrOUT
        With Me.ListeGrOUT
            .Columns.Clear()

            .BeginUpdate()
            .Items.Clear()
            .Columns.Add("Groupes", .Width, HorizontalAlignment.Left)


            For TableItBack = 0 To B.Count - 1
                Dim lviw As New ListViewItem(CStr(B.Item(TableItBack)))

                If TableItBack = iSelectedOUT Then lviw.Selected = True

                .Items.Add(lviw)
            Next
            .EndUpdate()
        End With

    End Sub

    ''' <summary>
    ''' Moves only the first selected row of ListeGrIN into B, then stops. The row above the removed
    ''' one becomes selected: moving row 2 leaves row 1 selected, and moving row 0 keeps row 0,
    ''' which now holds the former row 1.
    ''' </summary>
    Private Sub AddGr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddGr.Click

        Dim i As Integer
        For i = 0 To ListeGrIN.Items.Count - 1

            If ListeGrIN.Items(i).Selected = True Then

                'sélection
                Dim sSelect As String = ListeGrIN.Items(i).Text

                If A.Contains(sSelect) = True Then

                    A.Remove(sSelect)

                    If i > 0 Then iSelectedIN = i - 1 Else iSelectedIN = 0

                End If

                ' This check keeps B free of duplicates.
                If B.Contains(sSelect) = False Then

                    B.Add(sSelect)

                End If

                ReInitListe()
                Exit For

            End If

        Next

    End Sub

    ''' <summary>
    ''' Mirror of AddGr, except that the key returns to the end of A rather than to its original
    ''' position.
    ''' </summary>
    Private Sub SupprGr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SupprGr.Click

        Dim i As Integer

        For i = 0 To ListeGrOUT.Items.Count - 1

            If ListeGrOUT.Items(i).Selected = True Then

                'sélection
                Dim sSelect As String = ListeGrOUT.Items(i).Text

                If B.Contains(sSelect) Then

                    B.Remove(sSelect)

                    If i > 0 Then iSelectedOUT = i - 1 Else iSelectedOUT = 0

                End If

                If A.Contains(sSelect) = False Then

                    A.Add(sSelect)

                End If

                ReInitListe()
                Exit For

            End If

        Next

    End Sub

    ''' <summary>
    ''' FDest is filled only with a path that MyFichier accepts; a cancelled dialog leaves it
    ''' unchanged.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim sf As New SELRAZO.Windows.Forms.Librairies.SaveFile()

        With sf

            .InitialDirectory = Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
            .Filter = "Fichier Cynorel Shapes(*.msh)|*.msh"
            .IsValideNameCouche = True

            If .ShowDialog() = DialogResult.OK Then

                If SELRAZO.Carte.Base.MyFichier.IsValidePathMSHorSELRAZO(.FileName) Then
                    Me.FDest.Text = .FileName
                Else
                    MsgBox("Le nom de fichier n'est pas valide", MsgBoxStyle.Information, "Sauvegarde")
                End If

            End If
        End With

    End Sub

    ''' <summary>
    ''' Setting DialogResult closes a form shown modally. When validation fails, the form stays open
    ''' after the message.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click

        If IsValide() Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If

    End Sub

    Private Function IsValide() As Boolean
        If Not SELRAZO.Carte.Base.MyFichier.IsValidePathMSHorSELRAZO(Me.FDest.Text) Then
            MsgBox("Le nom de fichier n'est pas valide", MsgBoxStyle.Information, "Fusion")
            Return False
        End If

        If Me.B.Count < 2 Then
            MsgBox("Vous devez sélectionner au moins deux couches", MsgBoxStyle.Information, "Fusion")
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Closes with Cancel and leaves B and FDest as they are.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub
End Class
End Namespace

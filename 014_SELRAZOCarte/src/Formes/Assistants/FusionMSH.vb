' A modal dialog lets the user choose at least two layers of one kind (points, polygons or
' networks) from mIC and pick a destination file. On Load it fills A with the keys of the eligible
' layers. Two buttons move one name at a time between A (source list) and B (chosen list), and
' ReInitListe redraws both list views after each move. The OK button closes the dialog only when
' IsValide accepts the path in FDest and B holds two or more names; B is public, so it stays
' readable afterwards.
Imports Selrazo.Config

Namespace Formes.Assistants
Public Class FusionMSH
    Inherits Selrazo.Windows.Forms.MyToolBoxStyle

#Region "Déclaration"
    ''' <summary>
    ''' Row to reselect in ListeGrIN on the next rebuild. The value -1 matches no row, so nothing is
    ''' selected until a move sets it.
    ''' </summary>
    Private iSelectedIN As Integer = -1
    Private iSelectedOUT As Integer = -1
    ''' <summary>
    ''' Selects which collection of mIC the Load handler scans. With the default Aucun no Case
    ''' matches, so A stays empty.
    ''' </summary>
    Public TP As FonctionS.TypeDeParent = global.Selrazo.Carte.FonctionS.TypeDeParent.Aucun
    ''' <summary>
    ''' A holds names not yet chosen and B holds chosen ones. Contains checks before each Add keep a
    ''' name from being added twice to the same list.
    ''' </summary>
    Private A As New ArrayList
    Private mIC As Couches.MyListeCouches
    Public B As New ArrayList
#End Region

#Region "Constructeur"
    Public Sub New(ByVal IC As Couches.MyListeCouches, _
                   ByVal TP As FonctionS.TypeDeParent)

        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        'Add any initialization after the InitializeComponent() call
        Me.TP = TP
        Me.mIC = IC

    End Sub
#End Region

#Region "Position"

#End Region

#Region "Evènemementiel"
    Private Sub FusionMSH_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        A.Clear()
        Dim itemCS As DictionaryEntry
        Dim itemV As Couches.MyVilles
        Dim itemCP As DictionaryEntry
        Dim itemV1 As Couches.MyPolygones
        Dim itemCR As DictionaryEntry
        Dim itemV2 As Couches.MyReseaux
        Select Case TP
            Case FonctionS.TypeDeParent.Point
                For Each itemCS In mIC.Points
                    itemV = mIC.Points(itemCS.Key)
                    ' A layer is skipped if it has no TableSELRAZO, has IsDessine set or has a
                    ' Count of zero. The Then branch is empty, so only the Else adds its key.
                    If itemV.TableSELRAZO Is Nothing Or itemV.IsDessine Or itemV.Count = 0 Then
                    Else
                        Me.A.Add(itemCS.Key)
                    End If
                Next
            Case FonctionS.TypeDeParent.Polygone
                For Each itemCP In mIC.Polygones
                    itemV1 = mIC.Polygones(itemCP.Key)
                    If itemV1.TableSELRAZO Is Nothing Or itemV1.IsDessine Or itemV1.Count = 0 Then
                    Else
                        Me.A.Add(itemCP.Key)
                    End If
                Next

            Case FonctionS.TypeDeParent.Reseau
                For Each itemCR In mIC.Reseaux
                    itemV2 = mIC.Reseaux(itemCR.Key)
                    If itemV2.TableSELRAZO Is Nothing Or itemV2.IsDessine Or itemV2.Count = 0 Then
                    Else
                        Me.A.Add(itemCR.Key)
                    End If
                Next
        End Select
        ' A is cleared here but B is not, so B keeps its names if the form loads again.
        Me.ReInitListe()
    End Sub
    Private Sub ReInitListe()
        Me.ListeGrIN.Columns.Clear()
        ' Columns are cleared and rebuilt as a single column as wide as the control. BeginUpdate
        ' and EndUpdate hold off repainting while the items are refilled.
        Me.ListeGrIN.BeginUpdate()
        Me.ListeGrIN.Items.Clear()
        Me.ListeGrIN.Columns.Add(Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Groupes"), Me.ListeGrIN.Width, HorizontalAlignment.Left)
        For i As Integer = 0 To A.Count - 1
            Dim item As New ListViewItem(CStr(A.Item(i)))
            ' The stored index is compared with positions in the rebuilt list. It does not follow
            ' a particular name.
            If i = iSelectedIN Then
                item.Selected = True
            End If
            Me.ListeGrIN.Items.Add(item)
        Next
        Me.ListeGrIN.EndUpdate()


        Me.ListeGrOUT.Columns.Clear()
        Me.ListeGrOUT.BeginUpdate()
        Me.ListeGrOUT.Items.Clear()
        Me.ListeGrOUT.Columns.Add(Déclarations.LANGMESSAGES.GetStringByNumber("Colonne.Groupes"), Me.ListeGrOUT.Width, HorizontalAlignment.Left)
        For i As Integer = 0 To B.Count - 1
            Dim item As New ListViewItem(CStr(B.Item(i)))
            If i = iSelectedOUT Then
                item.Selected = True
            End If
            Me.ListeGrOUT.Items.Add(item)
        Next

        Me.ListeGrOUT.EndUpdate()
    End Sub

    Private Sub AddGr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddGr.Click
        ' Exit For means only the first selected row is moved, even when several are selected.
        For i As Integer = 0 To Me.ListeGrIN.Items.Count - 1
            If Me.ListeGrIN.Items(i).Selected Then
                Dim item As String = Me.ListeGrIN.Items(i).Text
                If Me.A.Contains(item) Then
                    A.Remove(item)
                    ' Selection moves up one row. For example, moving row 2 out of four sets
                    ' iSelectedIN to 1, so the row that was above it becomes selected. Moving row
                    ' 0 keeps 0.
                    If i > 0 Then
                        iSelectedIN = i - 1
                    Else
                        iSelectedIN = 0
                    End If
                End If
                If Not B.Contains(item) Then
                    B.Add(item)
                End If
                Me.ReInitListe()
                Exit For
            End If
        Next
    End Sub

    Private Sub SupprGr_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SupprGr.Click
        For i As Integer = 0 To Me.ListeGrOUT.Items.Count - 1
            If Me.ListeGrOUT.Items(i).Selected Then
                Dim item As String = Me.ListeGrOUT.Items(i).Text
                If B.Contains(item) Then
                    B.Remove(item)
                    ' This mirrors AddGr_Click for the chosen list, with iSelectedOUT tracking the
                    ' row to reselect.
                    If i > 0 Then
                        iSelectedOUT = i - 1
                    Else
                        iSelectedOUT = 0
                    End If
                End If
                If Not A.Contains(item) Then
                    A.Add(item)
                End If
                Me.ReInitListe()
                Exit For
            End If
        Next
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim dlg As New Selrazo.Windows.Forms.Librairies.SaveFile
        dlg.Filter = Déclarations.LANGMESSAGES.GetStringByNumber("Filtre.2")
        dlg.IsValideNameCouche = True
        If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' The path is checked with the same test IsValide applies later. If it fails, a
            ' warning is shown and FDest keeps its old text.
            If Base.MyFichier.IsValidePathMSHorSELRAZO(dlg.FileName) Then
                Me.FDest.Text = dlg.FileName
            Else
                Déclarations.LANGMESSAGES.GetAvertissement("Carte.57")
            End If
        End If
    End Sub

    Private Sub Button6_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button6.Click
        If IsValide() Then
            ' Setting DialogResult closes the modal form. If validation fails, the form stays open
            ' after the message box.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
        End If
    End Sub
    Private Function IsValide() As Boolean
        If Not Base.MyFichier.IsValidePathMSHorSELRAZO(Me.FDest.Text) Then
            MsgBox("Le nom de fichier n'est pas valide", MsgBoxStyle.Information, "Fusion")
            Return False
        End If
        ' Fewer than two chosen layers is rejected.
        If Me.B.Count < 2 Then
            MsgBox("Vous devez sélectionner au moins deux couches", MsgBoxStyle.Information, "Fusion")
            Return False
        End If
        Return True
    End Function
    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Returns Cancel without checking the path or the lists.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
    End Sub


#End Region
End Class
End Namespace

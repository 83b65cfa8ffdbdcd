' Shows a property grid for one map, image or title object, paired with a combo list that names
' every object of the same kind. Editing a property triggers the matching redraw on the map held
' by mGR, and then invalidates its panel. Changing the grid selection refills the list and shows
' the selected name. Picking a name in the list selects that object in the grid. SetCarteControl
' has to run before the grid receives any object.
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Images
Imports Selrazo.Carte.Couches.Titres
Imports Selrazo.Config.Déclarations
Imports Selrazo.Carte.Base
Imports System.Drawing

Namespace Formes.Divers

    Public Class LObj
        Inherits System.Windows.Forms.Form
        ''' <summary>
        ''' Assigned only by SetCarteControl, and every grid and list handler dereferences it.
        ''' </summary>
        Private mGR As CartesControl
        Public IsImage As Boolean = False
        Public IsCarte As Boolean = True

#Region " Procédures Windows Form générées par le Concepteur "

        Public Sub New()
            MyBase.New()

            'Cet appel est requis par le Concepteur Windows Form.
            InitializeComponent()
            ' Kept above other windows but created hidden, so showing it is left to the caller.
            Me.TopMost = True
            Me.Visible = False

        End Sub

#End Region

        Private Sub ListeObj_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        End Sub
        Public Sub SetCarteControl(ByVal GR As CartesControl)
            mGR = GR
        End Sub
        Public Sub SetMDI(ByVal Appliform As Form)
            Me.Owner = Appliform
        End Sub

        ''' <summary>
        ''' A title or image redraws its own layer and then the final bitmap, while a map object
        ''' triggers a full ReDraw. In every case the panel P is invalidated so the change appears.
        ''' </summary>
        Private Sub propGrid_PropertyValueChanged(ByVal s As Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles propGrid.PropertyValueChanged
            If TypeOf propGrid.SelectedObject Is MyTitre2 Then
                mGR.mCarte.RedrawTitres()
                mGR.mCarte.RedrawBMPFinal()
            ElseIf TypeOf propGrid.SelectedObject Is MyCarte Then
                mGR.mCarte.ReDraw()
            ElseIf TypeOf propGrid.SelectedObject Is MyImage Then
                mGR.mCarte.RedrawImage()
                mGR.mCarte.RedrawBMPFinal()
            End If
            mGR.P.Invalidate()

        End Sub

        ''' <summary>
        ''' MAJComboBox runs before the null check so that an empty selection still clears the list.
        ''' Setting Liste.Text afterwards raises Liste_TextChanged.
        ''' </summary>
        Private Sub propGrid_SelectedObjectsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles propGrid.SelectedObjectsChanged
            MAJComboBox()
            If propGrid.SelectedObject Is Nothing Then Return
            If TypeOf propGrid.SelectedObject Is MyCarte Then
                Me.Liste.Text = DirectCast(propGrid.SelectedObject, MyCarte).Identifiant
            ElseIf TypeOf propGrid.SelectedObject Is MyImage Then
                Me.Liste.Text = DirectCast(propGrid.SelectedObject, MyImage).Calque
            ElseIf TypeOf propGrid.SelectedObject Is MyTitre2 Then
                Me.Liste.Text = String.Empty

            End If
        End Sub
        ''' <summary>
        ''' Titles leave the list empty, and any other kind of object only clears it.
        ''' </summary>
        Sub MAJComboBox()
            Me.Liste.Items.Clear()
            If propGrid.SelectedObject Is Nothing Then Exit Sub

            If TypeOf propGrid.SelectedObject Is MyCarte Then
                Try

                    For Each MyCarte As MyCarte In mGR.mCarte

                        Me.Liste.Items.Add(MyCarte.Identifiant)
                    Next
                Catch ex As Exception
                    ' The list keeps whatever entries were added before the error.
                    MsgBox("Il se peut que deux ID aient la même valeur, vous devez modifier la table Cynorel du fond de carte", MsgBoxStyle.Exclamation, LANGMESSAGES.GetStringByNumber("Avertissement"))
                End Try
            ElseIf TypeOf propGrid.SelectedObject Is MyImage Then
                Try

                    For Each MyImage As MyImage In mGR.mCarte.mImages

                        Me.Liste.Items.Add(MyImage.Calque)
                    Next
                Catch ex As Exception
                End Try
            ElseIf TypeOf propGrid.SelectedObject Is MyTitre2 Then

            End If
        End Sub

        ''' <summary>
        ''' The loop does not stop on a match, so if several names are equal the last one is
        ''' selected. When nothing matches, the selection is unchanged.
        ''' </summary>
        Private Sub Liste_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Liste.TextChanged
            If TypeOf propGrid.SelectedObject Is MyImage Then
                For Each MyImage As MyImage In mGR.mCarte.mImages
                    If MyImage.Calque = Me.Liste.Text Then
                        propGrid.SelectedObject = MyImage
                    End If
                Next

            ElseIf TypeOf propGrid.SelectedObject Is MyCarte Then
                For Each MyCarte As MyCarte In mGR.mCarte
                    If MyCarte.Identifiant = Me.Liste.Text Then
                        propGrid.SelectedObject = MyCarte
                    End If
                Next
            End If

        End Sub


    End Class
End Namespace

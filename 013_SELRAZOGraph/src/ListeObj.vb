' A floating window with a property grid (propGrid) for editing the items of the graph held by a
' GraphControl. When a grid value changes, the edited item becomes the graph's selected object.
' Its appearance is copied to every other item that shares its group and type, and then a snapshot
' is saved, the graph is redrawn and the control's P is invalidated. All of this goes through
' mCTL, so a control must be supplied before any edit. mTailleLabelOrigine records the font size
' of the label-type object most recently selected or used as a source.
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Windows.Forms
Public Class ListeObj

    Dim mTailleLabelOrigine As Single
    ''' <summary>
    ''' The graph control being edited. The constructor writes this field directly, so Owner is not
    ''' set there; use CTL or SetMDI to attach the window to a form.
    ''' </summary>
    Dim mCTL As GraphControl


    Public Sub New(ByVal CTL As GraphControl)

        ' Cet appel est necessaire au concepteur.
        InitializeComponent()

        mCTL = CTL
        TopMost = True
    End Sub
    Private Sub ListeObj_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' The setter sets Owner to the control's parent form only when both the control and that form
    ''' exist; otherwise the previous Owner stays.
    ''' </summary>
    Friend Property CTL() As GraphControl
        Get
            Return mCTL
        End Get
        Set(ByVal Value As GraphControl)
            mCTL = Value
            If mCTL IsNot Nothing Then
                If mCTL.ParentForm IsNot Nothing Then
                    Me.Owner = mCTL.ParentForm
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Replaces the owner with any given form, for example a host form other than the control's
    ''' parent.
    ''' </summary>
    Public Overloads Sub SetMDI(ByVal F As Form)
        Me.Owner = F
    End Sub
    ''' <summary>
    ''' The order matters: the edited object is marked as selected before redraw, and the snapshot
    ''' is taken after ChangeGroupe so it includes the group-wide copy. The handler expects mCTL to
    ''' be set and the selected object to be a MyGraphItemFactory.
    ''' </summary>
    Private Sub propGrid_PropertyValueChanged(ByVal s As System.Object, ByVal e As System.Windows.Forms.PropertyValueChangedEventArgs) Handles propGrid.PropertyValueChanged
        Dim Ob As MyGraphItemFactory
        Ob = propGrid.SelectedObject
        'Pour le redraw
        mCTL.Graph.mSelectedObj = Ob
        ChangeGroupe(Ob, mCTL.Graph)
        mCTL.Graph.SaveSnapshot()
        mCTL.Graph.ReDraw()

        mCTL.P.Invalidate()
    End Sub
    ''' <summary>
    ''' Walks every item of mGr and copies the type-specific appearance of Ob onto each other item
    ''' with the same Groupe and Type. For example, editing a Barre in group 1 restyles every Barre
    ''' in group 1, but leaves group-0 Barres and group-1 Cercles as they were. Types with no Case
    ''' here, such as GradX, Titre, Cadre, Radar and Pie, are matched but receive nothing.
    ''' </summary>
    Private Sub ChangeGroupe(ByVal Ob As MyGraphItemFactory, ByVal mGr As MyGraph)
        For Each O As MyGraphItemFactory In mGr.mItems
            ' A reference comparison skips the edited object itself.
            If O IsNot Ob Then
                If O.Groupe = Ob.Groupe AndAlso O.Type = Ob.Type Then
                    Select Case O.Type
                        Case IGraphItem.TypeItem.Barre
                            Dim NouvOb As MyBarre = O
                            Dim Bar As MyBarre = Ob
                            NouvOb.TypeBarre = Bar.TypeBarre
                            NouvOb.mBack.GetProprietesFrom(Bar.mBack)

                        Case IGraphItem.TypeItem.Cercle
                            Dim NouvOB As MyCercle = O
                            Dim A As MyCercle = Ob
                            NouvOB.mBack.GetProprietesFrom(A.mBack)

                        Case IGraphItem.TypeItem.Point
                            Dim NouvOB As MyPoint = O
                            Dim A As MyPoint = Ob
                            NouvOB.mBack.GetProprietesFrom(A.mBack)
                            NouvOB.Puce = A.Puce.Clone()

                        Case IGraphItem.TypeItem.Label
                            Dim NouvOB As MyLabel = O
                            Dim A As MyLabel = Ob
                            NouvOB.mPoliceValeurs.GetProprietesFrom(A.mPoliceValeurs, True)
                            ' Each matching label overwrites mTailleLabelOrigine with the source
                            ' label's size, so after the loop it holds Ob's font size.
                            mTailleLabelOrigine = A.mPoliceValeurs.F.Size

                        Case IGraphItem.TypeItem.LabelAbscisse
                            Dim NouvOB As MyLabelAbscisse = O
                            Dim A As MyLabelAbscisse = Ob
                            NouvOB.mPoliceValeurs.GetProprietesFrom(A.mPoliceValeurs, True)
                            mTailleLabelOrigine = A.mPoliceValeurs.F.Size

                        Case IGraphItem.TypeItem.LabelOrdonnee
                            Dim NouvOB As MyLabelOrdonnee = O
                            Dim A As MyLabelOrdonnee = Ob
                            NouvOB.mPoliceValeurs.GetProprietesFrom(A.mPoliceValeurs, True)
                            mTailleLabelOrigine = A.mPoliceValeurs.F.Size

                        Case IGraphItem.TypeItem.Ligne
                            Dim NouvOB As MyLigne = O
                            Dim Al As MyLigne = Ob
                            NouvOB.Bord.GetProprietesFrom(Al.Bord)

                        Case IGraphItem.TypeItem.Abscisse
                            Dim NouvOB As MyAbscisse = O
                            Dim Al As MyAbscisse = Ob
                            NouvOB.Bord.GetProprietesFrom(Al.Bord)

                        Case IGraphItem.TypeItem.Ordonnee
                            Dim NouvOB As MyOrdonnee = O
                            Dim Al As MyOrdonnee = Ob
                            NouvOB.Bord.GetProprietesFrom(Al.Bord)

                        Case IGraphItem.TypeItem.Slice
                            Dim NouvOB As MySlice = O
                            Dim Al As MySlice = Ob
                            NouvOB.mBack.GetProprietesFrom(Al.mBack)

                        Case IGraphItem.TypeItem.Spline
                            Dim NouvOB As MySpline = O
                            Dim Al As MySpline = Ob
                            NouvOB.mBack.GetProprietesFrom(Al.mBack)
                    End Select
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Only the three label types update mTailleLabelOrigine; selecting any other object keeps the
    ''' earlier value, and a cleared selection exits at once.
    ''' </summary>
    Private Sub propGrid_SelectedObjectsChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles propGrid.SelectedObjectsChanged
        If propGrid.SelectedObject Is Nothing Then Exit Sub
        If TypeOf (propGrid.SelectedObject) Is MyLabel Then
            Dim Al As MyLabel = propGrid.SelectedObject
            mTailleLabelOrigine = Al.mPoliceValeurs.F.Size
        ElseIf TypeOf (propGrid.SelectedObject) Is MyLabelAbscisse Then
            Dim Al As MyLabelAbscisse = propGrid.SelectedObject
            mTailleLabelOrigine = Al.mPoliceValeurs.F.Size
        ElseIf TypeOf (propGrid.SelectedObject) Is MyLabelOrdonnee Then
            Dim Al As MyLabelOrdonnee = propGrid.SelectedObject
            mTailleLabelOrigine = Al.mPoliceValeurs.F.Size
        End If
    End Sub
End Class

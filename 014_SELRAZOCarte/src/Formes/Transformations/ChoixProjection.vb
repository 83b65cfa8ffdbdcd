' A form that sets the projection of the map held by an ICarteControl, either by simply assigning
' a projection or by reprojecting the map's data from a source projection to a destination one.
' Init fills the unit, coordinate-type, country and projection-type combos and then shows the
' map's current projection. The country and type combos filter the destination list through
' ReInitListeProjections. The unit and coordinate combos write the fields A, U and DC, which the
' apply buttons read instead of the combo text. Both apply buttons end by calling Init again and
' then onProjectionChanged.
Imports Selrazo.Carte.Base
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports Selrazo.Windows.Forms.Librairies
Imports Selrazo.Parseur.GeoProjections
Namespace Formes.Transformations
Public Class ChoixProjection
    ''' <summary>
    ''' Map control whose Carte projection this form reads and replaces; it is set once, in the
    ''' constructor.
    ''' </summary>
    Public mCC As Base.Divers.ICarteControl
    ''' <summary>
    ''' A, U and DC are kept in step with the Angle, Unite and CoordDestination combos by their
    ''' SelectedIndexChanged handlers, and are copied onto every destination projection built by the
    ''' apply buttons.
    ''' </summary>
    Public A As IProjection.UniteAngle
    Public U As IProjection.UniteLongueur
    Public SC As IProjection.TypeCoordonnees
    Public DC As IProjection.TypeCoordonnees

    ''' <summary>
    ''' Filter passed to Projections.GetSortedArray; these are the values used before any country or
    ''' projection type is chosen.
    ''' </summary>
    Private ActivePays As Int16 = -1
    Private ActiveTransfo As String = ""

    Public Sub New(ByVal CC As Base.Divers.ICarteControl)
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        'Ajoutez une initialisation quelconque après l'appel InitializeComponent()
        mCC = CC
    End Sub

    ''' <summary>
    ''' Init also runs again after each apply, so the combos always reflect the projection just set.
    ''' </summary>
    Private Sub Rotation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Init()
    End Sub

    Private Sub Init()
        Dim str As String
        Dim i As Integer
        Angle.Items.Clear()
        For Each str In System.Enum.GetNames(GetType(IProjection.UniteAngle))
            Angle.Items.Add(str)
        Next
        ' CType(0, ...).ToString gives the name of the enum member with value 0, which matches one
        ' of the items just added; it is overwritten further down when the map already has a
        ' projection.
        Angle.Text = CType(0, IProjection.UniteAngle).ToString

        Unite.Items.Clear()
        For Each str In System.Enum.GetNames(GetType(IProjection.UniteLongueur))
            Unite.Items.Add(str)
        Next
        Unite.Text = CType(0, IProjection.UniteLongueur).ToString

        CoordDestination.Items.Clear()
        For Each str In System.Enum.GetNames(GetType(IProjection.TypeCoordonnees))
            CoordDestination.Items.Add(str)
        Next
        ' The default destination coordinate type is the member with value 2, the same value
        ' DC_SelectedIndexChanged falls back to.
        CoordDestination.Text = CType(2, IProjection.TypeCoordonnees).ToString

        Pays.Items.Clear()
        Dim o() As Object
        o = Declarations.Pays.GetSortedArray
        For i = 0 To o.Length - 1
            Pays.Items.Add(CStr(o(i)))
        Next

        Transfo.Items.Clear()
        Transfo.Items.Add("Aucun filtre")
        Dim s() As Object
        s = ListeTypeProjections.GetSortedArray
        For i = 0 To s.Length - 1
            Transfo.Items.Add(CStr(s(i)))
        Next

        ' The destination list must be rebuilt before Items(0) is read below, and reading Items(0)
        ' requires the filtered list to hold at least one name.
        ReInitListeProjections()
        If mCC.Carte.Projection Is Nothing Then
            ' Button1_Click tests this text without regard to case to choose plain assignment over
            ' reprojection.
            ProjectionSource.Text = "Aucune"
            ProjectionDestination.Text = CStr(ProjectionDestination.Items(0))
            ProjID.Text = ""
        Else
            ProjectionSource.Text = mCC.Carte.Projection.Nom
            ProjectionDestination.Text = mCC.Carte.Projection.Nom
            Angle.Text = mCC.Carte.Projection.AngleUnite.ToString
            Unite.Text = mCC.Carte.Projection.Unite.ToString
            CoordSource.Text = mCC.Carte.Projection.TypeCoord.ToString
            CoordDestination.Text = mCC.Carte.Projection.TypeCoord.ToString
            ProjID.Text = mCC.Carte.Projection.ProjID.ToString
        End If
    End Sub
    ''' <summary>
    ''' Rebuilt from scratch on each call with the current country and type filter; it is called
    ''' from Init, from both filter handlers and after the editor dialog closes.
    ''' </summary>
    Private Sub ReInitListeProjections()
        Dim i As Integer
        ProjectionDestination.Items.Clear()
        Dim s() As Object
        s = Projections.GetSortedArray(ActivePays, ActiveTransfo)
        For i = 0 To s.Length - 1
            ProjectionDestination.Items.Add(CStr(s(i)))
        Next

    End Sub
    ''' <summary>
    ''' Returns True in every case, so the checks in the apply buttons never stop them.
    ''' </summary>
    Private Function IsValideAngle() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' With no source projection, this only assigns the destination projection; otherwise it builds
    ''' a source-to-destination transform and runs it over the map. Nothing happens when a needed
    ''' name is not a key in Projections.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim TP2 As IProjection
        Dim TP1 As IProjection
        Dim OrigineBounds As MyRectangleF
        OrigineBounds = mCC.Carte.OrigineBounds
        If IsValideAngle() Then

            If ProjectionSource.Text.ToUpper = "AUCUNE" Then
                If Projections.CleExiste(ProjectionDestination.Text) Then
                    TP1 = CType(Projections.Item(ProjectionDestination.Text).Clone, IProjection)
                    TP1.AngleUnite = Me.A
                    TP1.Unite = Me.U
                    TP1.TypeCoord = DC
                    mCC.Carte.Projection = TP1
                    Init()
                    ' The final argument is False here and True in the reprojection path below;
                    ' that flag is the only difference between the two calls.
                    If TypeOf mCC Is CartesControl Then CType(mCC, CartesControl).GenereSyntaxeSETPROJECTION(TP1.ProjID, TP1.Unite, TP1.AngleUnite, TP1.TypeCoord, False)
                    mCC.onProjectionChanged()
                End If

            ElseIf Projections.CleExiste(ProjectionSource.Text) And _
                    Projections.CleExiste(ProjectionDestination.Text) Then
                Dim r As New MyProjectionTransform
                mCC.Carte.SetProjectionBeforeProjecting()
                'definition de la projection d'origine
                TP2 = CType(Projections.Item(ProjectionSource.Text).Clone, IProjection)
                ' The source keeps the map's current units when it has a projection, otherwise the
                ' chosen ones; Enum.Parse on the next line throws if CoordSource holds text that
                ' is not a member name.
                If Not (mCC.Carte.Projection Is Nothing) Then
                    TP2.AngleUnite = mCC.Carte.Projection.AngleUnite
                    TP2.Unite = mCC.Carte.Projection.Unite
                Else
                    TP2.AngleUnite = Me.A
                    TP2.Unite = Me.U
                End If
                TP2.TypeCoord = CType(System.Enum.Parse(GetType(IProjection.TypeCoordonnees),
                                                    CoordSource.Text), IProjection.TypeCoordonnees)
                r.ProjectionSource = TP2
                TP1 = CType(Projections.Item(ProjectionDestination.Text).Clone, IProjection)
                TP1.AngleUnite = Me.A
                TP1.Unite = Me.U
                TP1.TypeCoord = DC

                r.ProjectionDestination = TP1

                ' The map's projection is replaced before its data is projected, so the redraw at
                ' the end uses the destination.
                mCC.Carte.Projection = TP1
                If TypeOf mCC Is CartesControl Then CType(mCC, CartesControl).GenereSyntaxeSETPROJECTION(TP1.ProjID, TP1.Unite, TP1.AngleUnite, TP1.TypeCoord, True)
                ' A map holding layers has its data transformed; an empty map only has its origin
                ' bounds transformed.
                If mCC.Carte.Count > 0 Then
                    If mCC.Carte.ProjectSansRedraw(r) Then
                        If TypeOf mCC Is CartesControl Then
                            Dim nomfichier As String = CType(mCC, CartesControl).mCarte.FichierSourceMSH
                            Dim SaveF As New SaveFile()
                            SaveF.FileName = nomfichier
                            SaveF.Filter = LANGMESSAGES.GetStringByNumber("Filtre.2")
                            If SaveF.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                                nomfichier = SaveF.FileName
                                CType(mCC, CartesControl).mCarte.SauverMSH(nomfichier)
                                CType(mCC, CartesControl).mCarte.FichierSourceMSH = nomfichier
                                ' The table path keeps the chosen name and swaps the extension:
                                ' carte.msh gives carte.selrazo.
                                CType(mCC, CartesControl).mCarte.PathTableSELRAZO = nomfichier.Substring(0, nomfichier.LastIndexOf(".")) & ".selrazo"
                                CType(mCC, CartesControl).mCarte.SetLibrairieEtNom()
                            Else
                                ' If the save dialog is cancelled, the data is still written, next
                                ' to the source, with the projection id appended: carte.msh with
                                ' ProjID 27 becomes carte_27.msh. A name without a dot is kept
                                ' whole.
                                If nomfichier.LastIndexOf(".") >= 0 Then nomfichier = nomfichier.Substring(0, nomfichier.LastIndexOf("."))
                                nomfichier = (nomfichier & "_") & TP1.ProjID.ToString & ".msh"
                                CType(mCC, CartesControl).mCarte.SauverMSH(nomfichier)
                                CType(mCC, CartesControl).mCarte.FichierSourceMSH = nomfichier
                            End If
                            ' The attached table follows the zones (saved with them): saving a .mic takes the paths from it.
                            If CType(mCC, CartesControl).mCarte.TableSELRAZO IsNot Nothing Then CType(mCC, CartesControl).mCarte.TableSELRAZO.Fichier = IO.Path.ChangeExtension(nomfichier, ".selrazo")
                        End If
                    Else
                        ' When ProjectSansRedraw returns False, the source MSH file is reopened
                        ' through OuvreChoixMSH with the False flag.
                        If TypeOf mCC Is CartesControl Then CType(mCC, CartesControl).OuvreChoixMSH(CType(mCC, CartesControl).mCarte.FichierSourceMSH, False)
                    End If
                Else
                    ' Two opposite corners are transformed and the rectangle is rebuilt from their
                    ' minimum and absolute differences, so flipped axes still give a positive
                    ' size: corners mapped to (10,50) and (30,20) give X 10, Y 20, width 20,
                    ' height 30.
                    Dim TP3, TP4 As MyTriPoint
                    TP3 = New MyTriPoint(mCC.Carte.OrigineBounds.X, mCC.Carte.OrigineBounds.Y)
                    TP4 = New MyTriPoint(mCC.Carte.OrigineBounds.Right, mCC.Carte.OrigineBounds.Bottom)
                    TP3 = r.Transform(TP3)
                    TP4 = r.Transform(TP4)
                    mCC.Carte.OrigineBounds = New MyRectangleF(Math.Min(TP3.X, TP4.X),
                                                               Math.Min(TP3.Y, TP4.Y),
                                                               Math.Abs(TP3.X - TP4.X),
                                                               Math.Abs(TP3.Y - TP4.Y))
                End If
                ' The zoom is reset and the frame, layer bounds and drawing are recomputed in this
                ' order before the picture is invalidated.
                mCC.Carte.ZoomFactor = 1.0#
                mCC.Carte.AjusteCarteTailleCadre()
                mCC.Carte.RecalculBoundsCouches()
                mCC.Carte.ReDraw()
                mCC.Picture.Invalidate()
                Init()
                mCC.onProjectionChanged()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets the destination projection with the chosen units and coordinate type without
    ''' transforming any data, whatever the source shows.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim P3 As IProjection
        If IsValideAngle() Then
            If Projections.CleExiste(ProjectionDestination.Text) Then
                P3 = CType(Projections.Item(ProjectionDestination.Text).Clone, IProjection)
                P3.AngleUnite = Me.A
                P3.Unite = Me.U
                P3.TypeCoord = DC
                mCC.Carte.Projection = P3
                Init()
                If TypeOf mCC Is CartesControl Then CType(mCC, CartesControl).GenereSyntaxeSETPROJECTION(P3.ProjID, P3.Unite, P3.AngleUnite, P3.TypeCoord, False)
                mCC.onProjectionChanged()
            End If
        End If
    End Sub
    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub
    Private Sub Projection_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProjectionDestination.SelectedIndexChanged
        Dim P As IProjection
        ' Selecting an item whose name is not found leaves every field below unchanged.
        P = Projections.Item(ProjectionDestination.Text)
        If P Is Nothing Then Exit Sub
        ' Any exception while filling the datum or ellipsoid fields is caught and ignored, so the
        ' type and parameter fields are still filled.
        Try
            SetDatumParams(CType(P.Datum, MyDatum))
            SetEllipsoideParams(P.Datum.Ellipsoide)
        Catch ex As Exception

        End Try

        Type.Text = P.Libelle
        ' Eight parameter slots, indexes 0 to 7: P1 to P8 get the formatted values and L1 to L8
        ' their texts.
        P1.Text = P.GetFormattedValueParam(0)
        P2.Text = P.GetFormattedValueParam(1)
        P3.Text = P.GetFormattedValueParam(2)
        P4.Text = P.GetFormattedValueParam(3)
        P5.Text = P.GetFormattedValueParam(4)
        P6.Text = P.GetFormattedValueParam(5)
        P7.Text = P.GetFormattedValueParam(6)
        P8.Text = P.GetFormattedValueParam(7)

        L1.Text = P.GetTexteParam(0)
        L2.Text = P.GetTexteParam(1)
        L3.Text = P.GetTexteParam(2)
        L4.Text = P.GetTexteParam(3)
        L5.Text = P.GetTexteParam(4)
        L6.Text = P.GetTexteParam(5)
        L7.Text = P.GetTexteParam(6)
        L8.Text = P.GetTexteParam(7)
    End Sub
    Public Sub SetEllipsoideParams(ByVal E As MyEllipsoide)
        ENom.Text = E.Nom
        ELib.Text = E.Libelle
        Ea.Text = CStr(E.a)
        Eb.Text = CStr(E.b)
        Eappla.Text = CStr(E.InvF)
    End Sub
    Public Sub SetDatumParams(ByVal D As MyDatum)
        DNOM.Text = D.Nom
        DLIB.Text = D.Libelle
        DX.Text = CStr(D.dx)
        DY.Text = CStr(D.dy)
        DZ.Text = CStr(D.dz)
        ' The rotations are held in radians and are shown as degrees in degrees-minutes-seconds
        ' text.
        RX.Text = MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(D.rx))
        RY.Text = MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(D.ry))
        RZ.Text = MyANGLE.GetStringDMSFromDegres(MyANGLE.RadiansToDegres(D.rz))
        SCALEFACT.Text = CStr(D.scale)
        SHIFTGREEN.Text = CStr(D.shiftGreenwitch)
    End Sub
    Private Sub Angle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Angle.SelectedIndexChanged
        Try
            ' If the text is not a member name, Enum.Parse throws and A falls back to the member
            ' with value 0, the same default Init sets.
            A = CType(CInt(System.Enum.Parse(GetType(IProjection.UniteAngle), Angle.Text)), IProjection.UniteAngle)
        Catch ex As Exception
            A = CType(0, IProjection.UniteAngle)
        End Try
    End Sub

    Private Sub Unite_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Unite.SelectedIndexChanged
        Try
            U = CType(CInt(System.Enum.Parse(GetType(IProjection.UniteLongueur), Unite.Text)), IProjection.UniteLongueur)
        Catch ex As Exception
            U = CType(0, IProjection.UniteLongueur)
        End Try
    End Sub
    Private Sub DC_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CoordDestination.SelectedIndexChanged
        Try
            ' The fallback value 2 matches the default set in Init.
            DC = CType(CInt(System.Enum.Parse(GetType(IProjection.TypeCoordonnees), CoordDestination.Text)), IProjection.TypeCoordonnees)
        Catch ex As Exception
            DC = CType(2, IProjection.TypeCoordonnees)
        End Try
    End Sub

    Private Sub Pays_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pays.SelectedIndexChanged
        ' This local A hides the field A, so the chosen angle unit is not touched here.
        Dim A As Int16
        ' The index found for the country name becomes the filter for the destination list.
        A = Declarations.Pays.GetIndexPays(Me.Pays.Text)
        ActivePays = A
        ReInitListeProjections()
    End Sub

    Private Sub Transfo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Transfo.SelectedIndexChanged
        ActiveTransfo = ListeTypeProjections.GetProjID(Transfo.Text)
        ReInitListeProjections()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' The editor is modal; only after it closes are the custom countries, ellipsoids, datums
        ' and projections saved and the destination list rebuilt, while the country and type
        ' combos keep their old items.
        Using P As New Geo.Projection
            P.ShowDialog()
        End Using
        Declarations.SaveCustomPays()
        Declarations.SaveCustomEllipses()
        Declarations.SaveCustomDatums()
        Declarations.SaveCustomProjections()
        ReInitListeProjections()
    End Sub
End Class
End Namespace

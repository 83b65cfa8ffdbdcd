' Holds the tools of a processing diagram keyed by string, with the links between them and the
' parameters, grid, icon size, font and zoom used to draw them. Tools enter through Add, which
' ties each one to the collection and gives it the shared font and icon size. AddLien records a
' link only when both tools accept it, and it updates their Fils and Peres lists. GetSyntaxe
' builds the script: the parameters first, then the end tool whose chain reaches a base map, then
' every other end tool. Drawing, hit tests and zoom walk the dictionary in its enumeration order,
' and RecreerLiens repoints links and lists at the instances held here.
Imports System.Reflection
Imports System.Runtime.Serialization
Imports Selrazo.Projet.Interfaces
Imports Selrazo.Projet.Dico
Imports Selrazo.Projet.Divers
Imports Selrazo.Projet.Outils
Imports Selrazo.Carte.Base
Imports Selrazo.Windows.Forms
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Config.Déclarations

Namespace Outils
<Serializable()> Partial Public Class MyOutils
    Inherits DictionaryBase
    Implements ISerializable, ICloneable

    ''' <summary>
    ''' Every link of the diagram; within this class only AddLien adds to it and only RemoveLien
    ''' takes from it.
    ''' </summary>
    Public mLiens As MyLiens
    Public mParametres As MyParametres

    <NonSerialized()> _
    <Config.Serialisation.NonSerialisable()> _
    Friend Appliform As System.Windows.Forms.Form

    ''' <summary>
    ''' Icon size and font at 100 % zoom; tools receive them scaled by mZoom / 100.
    ''' </summary>
    Public mTailleIcon As Integer
    Public mF As System.Drawing.Font
    Public mGrille As MyGrille
    ''' <summary>
    ''' Zoom in percent and cumulative: each Zoom call multiplies it by its step.
    ''' </summary>
    Public mZoom As Single
    ''' <summary>
    ''' Drawing area; GetBounds recomputes it at each Draw.
    ''' </summary>
    Public mBounds As RectangleF

    ''' <summary>
    ''' An empty project: no link, no parameter, the default grid, 32 pixel icons, the default font,
    ''' zoom 100 %.
    ''' </summary>
    Public Sub New()
        mLiens = New MyLiens
        mParametres = New MyParametres
        mGrille = New MyGrille
        mTailleIcon = 32
        mF = Control.DefaultFont
        mZoom = 100
        ' With no tools yet, this gives the 600 × 400 minimum.
        mBounds = GetBounds()
    End Sub

    ''' <summary>
    ''' An empty or unknown key gives Nothing rather than an exception. The setter stores or
    ''' replaces the entry without the wiring Add does (Parent, font, icon size, Cle).
    ''' </summary>
    Default Public Property Item(ByVal Cle As String) As IOutil
        Get
            If Cle = "" Then Return Nothing
            If MyBase.Dictionary.Contains(Cle) Then
                Return CType(MyBase.Dictionary(Cle), IOutil)
            End If
            Return Nothing
        End Get
        Set(ByVal value As IOutil)
            MyBase.Dictionary(Cle) = value
        End Set
    End Property

    ''' <summary>
    ''' If the key is already taken, Dictionary.Add throws after V has been wired to this collection
    ''' and redrawn, and V.Cle keeps its old value.
    ''' </summary>
    Public Function Add(ByVal Cle As String, ByVal V As IOutil) As IOutil
        V.Parent = Me
        V.DicoFond.Parent = Me
        ' Unlike Zoom and SetTailleIcon, the Add overloads give the unscaled font and icon size,
        ' whatever mZoom is.
        V.Police = mF
        V.TailleIcon = mTailleIcon
        V.Redraw()
        MyBase.Dictionary.Add(Cle, V)
        V.Cle = Cle
        Return V
    End Function

    Public Function Add(ByVal V As IOutil) As IOutil
        Dim key As String
        key = GetFreeKey()
        V.Parent = Me
        V.DicoFond.Parent = Me
        V.Police = mF
        V.TailleIcon = mTailleIcon
        V.Redraw()
        MyBase.Dictionary.Add(key, V)
        V.Cle = key
        Return V
    End Function

    ''' <summary>
    ''' Builds the tool from its type. GetOutil returns Nothing for a type it does not list, so T
    ''' must be one it lists. Unlike the other two overloads, this one does not call Redraw.
    ''' </summary>
    Public Function Add(ByVal T As TypeOutil) As IOutil
        Dim key As String, V As IOutil
        key = GetFreeKey()
        V = GetOutil(T)
        V.Parent = Me
        V.DicoFond.Parent = Me
        V.Police = mF
        V.TailleIcon = mTailleIcon
        MyBase.Dictionary.Add(key, V)
        V.Cle = key
        Return V
    End Function

    ''' <summary>
    ''' A missing key is ignored; the tool is disposed before its entry is removed.
    ''' </summary>
    Public Sub Remove(ByVal Cle As String)
        If Not MyBase.Dictionary.Contains(Cle) Then Exit Sub
        Item(Cle).Dispose()
        MyBase.Dictionary.Remove(Cle)
    End Sub

    Public Function CleExiste(ByVal Cle As String) As Boolean
        If Cle = "" Then Return False
        Return MyBase.Dictionary.Contains(Cle)
    End Function

    ''' <summary>
    ''' A new Guid each time, so keys do not clash in practice, even with the key of a removed tool.
    ''' </summary>
    Public Function GetFreeKey() As String
        Return Guid.NewGuid.ToString
    End Function

    ''' <summary>
    ''' Stores the unscaled size, then gives every tool that size times mZoom / 100 and redraws it:
    ''' 32 at zoom 150 gives 48.
    ''' </summary>
    Public Property SetTailleIcon() As Integer
        Get
            Return mTailleIcon
        End Get
        Set(ByVal value As Integer)
            mTailleIcon = value
            Dim E As DictionaryEntry, T As IOutil
            For Each E In Me
                T = CType(E.Value, IOutil)
                T.TailleIcon = mTailleIcon * (mZoom / 100)
                T.Redraw()
            Next
        End Set
    End Property

    ''' <summary>
    ''' Stores the unscaled font and gives every tool a new Font scaled the same way: size 10 at
    ''' zoom 120 gives 12. Tools are not redrawn here.
    ''' </summary>
    Public Property SetPolice() As Font
        Get
            Return mF
        End Get
        Set(ByVal value As Font)
            mF = value
            Dim E As DictionaryEntry, T As IOutil
            For Each E In Me
                T = CType(E.Value, IOutil)
                T.Police = New Font(mF.FontFamily, mF.Size * (mZoom / 100), mF.Style, mF.Unit)
            Next
        End Set
    End Property

    '------------------------------------------------------------------------------------------
    ' Methodes de gestion des liens
    '------------------------------------------------------------------------------------------
    Friend Sub ReinitialiseAvantExecution()
        ' Clears IsCodeAlreadySent on every tool, so the next syntax pass starts with no tool
        ' marked as already written.
        Dim D As DictionaryEntry, I As IOutil
        For Each D In Me
            I = CType(D.Value, IOutil)
            I.IsCodeAlreadySent = False
        Next
    End Sub

    ''' <summary>
    ''' The end tools: no child, and syntax to give. And, unlike AndAlso, evaluates both calls for
    ''' every tool.
    ''' </summary>
    Friend Function GetArrayIOutilsSansFils() As ArrayList
        Dim D As DictionaryEntry, I As IOutil
        Dim A As New ArrayList
        For Each D In Me
            I = CType(D.Value, IOutil)
            If Not I.HasChild And I.HasSyntaxe Then A.Add(I)
        Next
        Return A
    End Function

    ''' <summary>
    ''' Maps each listed tool type to a new default tool; any other value falls through to Nothing.
    ''' </summary>
    Friend Shared Function GetOutil(ByVal TOutil As TypeOutil) As IOutil
        Select Case TOutil
            Case TypeOutil.ACP : Return New MyOutilACP
            Case TypeOutil.AFC : Return New MyOutilAFC
            Case TypeOutil.AFD : Return New MyOutilAFD
            Case TypeOutil.Aggregation : Return New MyOutilAggregation
            Case TypeOutil.Code : Return New MyOutilCode
            Case TypeOutil.Copie : Return New MyOutilCopie
            Case TypeOutil.CoucheMSH : Return New MyOutilCoucheMSH
            Case TypeOutil.Discretisation : Return New MyOutilDiscretisation
            Case TypeOutil.Etiquettes : Return New MyOutilEtiquettes
            Case TypeOutil.FichierDonnees : Return New MyOutilDonnees()
            Case TypeOutil.FondDeCarte : Return New MyOutilFondDeCarte()
            Case TypeOutil.Fusion : Return New MyOutilFusion()
            Case TypeOutil.Geocodage : Return New MyOutilGeocodage
            Case TypeOutil.ImportXLS : Return New MyOutilImportXLS()
            Case TypeOutil.Jointure : Return New MyOutilJointure()
            Case TypeOutil.MiseEnPage : Return New MyOutilMiseEnPage
            Case TypeOutil.RemplissageCouleurs : Return New MyOutilRemplissageCouleurs()
            Case TypeOutil.Export : Return New MyOutilExport()
            Case TypeOutil.Texte : Return New MyOutilTexte()
            Case TypeOutil.Annotations : Return New MyOutilAnnotation()
            Case TypeOutil.Positions : Return New MyOutilPosition()
            Case TypeOutil.ImportPoints : Return New MyOutilImportPoints()
            Case TypeOutil.Oursins : Return New MyOutilOursin()
            Case TypeOutil.Selection : Return New MyOutilSelection()
            Case TypeOutil.Attributs : Return New MyOutilAttributs()
            Case TypeOutil.Disques : Return New MyOutilDiagrammesDisques()
            Case TypeOutil.Secteurs : Return New MyOutilDiagrammesSecteurs()
            Case TypeOutil.Batons : Return New MyOutilDiagrammesBatons()
            Case TypeOutil.SecteursAffrontes : Return New MyOutilDiagrammesSecteursAffrontes()
            Case TypeOutil.LegendeDiagramme : Return New MyOutilLegendeDiagramme()
            Case TypeOutil.Legende : Return New MyOutilLegende()
            Case TypeOutil.RapportStatistique : Return New MyOutilRapportStat()
            Case TypeOutil.GraphExterne : Return New MyOutilGraphExterne()
            Case TypeOutil.Image : Return New MyOutilImage()
            Case TypeOutil.AttributsCarte : Return New MyOutilAttributsCarte()
            Case TypeOutil.AffecteValeur : Return New MyOutilAffecteValeur()
            Case TypeOutil.AjouteVariable : Return New MyOutilAjouteVar()
            Case TypeOutil.LegendeCouche : Return New MyOutilLegendeCouche()
            Case TypeOutil.Points : Return New MyOutilPoints()
            Case TypeOutil.Zoom : Return New MyOutilZoom
            Case TypeOutil.LabelCouche : Return New MyOutilLabelCouche
            Case TypeOutil.Symboles : Return New MyOutilDiagrammesSymboles()
            Case TypeOutil.PlageZoomCouche : Return New MyOutilPlageZoomCouche()
            Case TypeOutil.SetID : Return New MyOutilSetID()
            Case TypeOutil.Regression : Return New MyOutilRegression()
            Case TypeOutil.Filtre : Return New MyOutilFiltreDonnees()
            Case TypeOutil.RayonCercles : Return New MyOutilRayonCercles()
            Case TypeOutil.ArrierePlan : Return New MyOutilArrierePlan()
            Case TypeOutil.Boucle : Return New MyOutilBoucle()
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Replaces each link's origin and destination with the tool stored under the same key, so
    ''' links and dictionary share instances. An end whose key is not here is left as it was.
    ''' </summary>
    Friend Sub RecreerLiens()
        Dim i As Integer, L As MyLien
        For i = 0 To mLiens.Count - 1
            L = mLiens(i)
            If MyBase.Dictionary.Contains(L.Origine.Cle) Then
                L.Origine = Me.Item(L.Origine.Cle)
            End If
            If MyBase.Dictionary.Contains(L.Destination.Cle) Then
                L.Destination = Me.Item(L.Destination.Cle)
            End If
        Next
        ' The tools' own lists of linked tools are repointed the same way, so that a project saved
        ' again holds only its own tools.
        For Each D As DictionaryEntry In Me
            For Each A As ArrayList In {CType(D.Value, IOutil).Fils, CType(D.Value, IOutil).Peres}
                For i = 0 To A.Count - 1
                    If CleExiste(CType(A(i), IOutil).Cle) Then A(i) = Me.Item(CType(A(i), IOutil).Cle)
                Next
            Next
        Next
    End Sub

    ''' <summary>
    ''' IOin is the origin and IOout the destination; a tool linked to itself is refused.
    ''' </summary>
    Friend Sub AddLien(ByVal IOin As IOutil, ByVal IOout As IOutil)
        If IOout Is IOin Then Exit Sub
        ' Each side first gets a trial call with False. And, not AndAlso, makes both checks run,
        ' and nothing is recorded unless both accept. The same calls with True then commit the
        ' link on each tool.
        If Not (IOout.SetLienIN(IOin, False) And IOin.SetLienOUT(IOout, False)) Then Exit Sub

        Dim L As New MyLien
        L.Origine = IOin
        L.Destination = IOout
        mLiens.Add(L)
        IOout.SetLienIN(IOin, True)
        IOin.SetLienOUT(IOout, True)
        IOin.Fils.Add(IOout)
        IOout.Peres.Add(IOin)
        ' Both tools refresh their link text only once Fils and Peres hold the new link.
        IOout.SetTexteLiens()
        IOin.SetTexteLiens()
    End Sub

    Friend Sub RemoveLien(ByVal L As MyLien)
        mLiens.Remove(L)
    End Sub

    ''' <summary>
    ''' True when every tool is valid or has syntax; an empty collection gives True.
    ''' </summary>
    Public Function HasSyntaxe() As Boolean
        Dim Message As String = ""
        Dim E As DictionaryEntry, I As IOutil
        For Each E In Me
            I = CType(E.Value, IOutil)
            If Not (I.IsValide Or I.HasSyntaxe) Then Return False
        Next
        Return True
    End Function

    Public Function GetSyntaxe() As String

        Dim O As IOutil, i As Integer
        ' The flags are reset before the end tools are collected and again after, so the syntax
        ' pass starts with every flag cleared, whatever the collection step left.
        ReinitialiseAvantExecution()
        Dim S As String = mParametres.GetSyntaxe
        Dim A As ArrayList = GetArrayIOutilsSansFils()
        ReinitialiseAvantExecution()
        ' The end tool whose chain reaches a base map is written right after the parameters and
        ' skipped in the loop below.
        Dim C As IOutil = GetChaineFondDeCarte(A)
        If Not C Is Nothing Then
            S &= C.GetSyntaxe
        End If
        For i = 0 To A.Count - 1
            O = A(i)
            ' Loop tools write nothing here. Each other end tool is written between its
            ' isLoopDebutOutil and isLoopFinOutil calls.
            If Not O Is C And Not TypeOf (O) Is MyOutilBoucle Then
                O.isLoopDebutOutil()
                S &= O.GetSyntaxe
                O.isLoopFinOutil()
            End If
        Next

        Return S

    End Function

    ''' <summary>
    ''' Calls CatchException on each tool in enumeration order; the first tool that throws ends the
    ''' walk, and its exception reaches the caller.
    ''' </summary>
    Public Sub CatchException()

        Dim E As DictionaryEntry, I As IOutil

        Try
            For Each E In Me
                I = CType(E.Value, IOutil)
                I.CatchException()
            Next
        Catch exT As MyTransformerException
            Throw exT
        Catch exL As MyLienException
            Throw exL
        Catch ex As Exception
            Throw ex
        End Try

    End Sub

    ''' <summary>
    ''' Returns the first end tool, in A's order, with a non-empty DicoFond entry whose key names a
    ''' MyOutilFondDeCarte here, or Nothing. A follows the dictionary's enumeration, so with several
    ''' such tools that order decides which one is returned.
    ''' </summary>
    Private Function GetChaineFondDeCarte(ByVal A As ArrayList) As IOutil
        Dim O As IOutil, S As String, J As Integer, IDiscret As IDiscretisable
        For i As Integer = 0 To A.Count - 1
            O = A(i)
            For J = 0 To O.DicoFond.Count - 1
                S = O.DicoFond(J)
                If S <> "" Then
                    IDiscret = Me(O.DicoFond(J))
                    If TypeOf (IDiscret) Is MyOutilFondDeCarte Then
                        Return A(i)
                    End If
                End If
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Message of the first link, in mLiens order, that carries one; empty when no link has a
    ''' message.
    ''' </summary>
    Public Function GetMessage() As String
        Dim L As MyLien, i As Integer
        For i = 0 To mLiens.Count - 1
            L = Me.mLiens(i)
            If L.MessageInvalide <> "" Then Return L.MessageInvalide
        Next
        Return ""
    End Function

    Public Function GetLienInvalide() As MyLien
        Dim L As MyLien, i As Integer
        For i = 0 To mLiens.Count - 1
            L = Me.mLiens(i)
            If L.MessageInvalide <> "" Then Return L
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Sets the state of the link that mLiens.GetLien finds for the pair; when it finds none,
    ''' nothing happens.
    ''' </summary>
    Public Sub SetMessage(ByVal IOin As IOutil, ByVal IOout As IOutil, ByVal Valid As Boolean, ByVal Message As String)
        Dim L As MyLien = mLiens.GetLien(IOin, IOout)
        If Not L Is Nothing Then
            L.SetValide(Valid, Message)
        End If
    End Sub

    '------------------------------------------------------------------------------------------
    ' Methodes de dessin
    '------------------------------------------------------------------------------------------
    Public Function GetBitmap() As Bitmap
        ' 24-bit RGB has no alpha, so the image is cleared to white before drawing. Its size is
        ' mBounds as it stands before Draw recomputes it.
        Dim B As New Bitmap(mBounds.Width, mBounds.Height, Imaging.PixelFormat.Format24bppRgb)
        ' The same configured resolution is used for x and y.
        B.SetResolution(Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution, Global.SELRAZO.Config.Déclarations.CONFIG.CARTE.ImageResolution)
        Dim g As Graphics
        g = Graphics.FromImage(B)
        g.Clear(Color.White)
        Me.Draw(g)
        g.Dispose()
        Return B
    End Function

    ''' <summary>
    ''' Drawing order is the grid, then the tools, then the links on top. Parent is set again on
    ''' each tool before it draws.
    ''' </summary>
    Public Sub Draw(ByVal g As Graphics)
        Dim D As DictionaryEntry, I As IOutil
        mBounds = Me.GetBounds
        mGrille.Draw(g, Rectangle.Round(mBounds))
        For Each D In Me
            I = CType(D.Value, IOutil)
            I.Parent = Me
            I.Draw(g)
        Next
        mLiens.Draw(g)
    End Sub

    ''' <summary>
    ''' True as soon as one tool's area holds the point.
    ''' </summary>
    Public Function IsOnOutil(ByVal x As Integer, ByVal y As Integer) As Boolean
        Dim D As DictionaryEntry, I As IOutil
        For Each D In Me
            I = CType(D.Value, IOutil)
            If I.IsOnOutil(x, y) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Returns the first tool, in enumeration order, whose area holds the point; where tools
    ''' overlap, that order decides.
    ''' </summary>
    Public Function GetOutil(ByVal x As Integer, ByVal y As Integer) As IOutil
        Dim D As DictionaryEntry, I As IOutil
        For Each D In Me
            I = CType(D.Value, IOutil)
            If I.IsOnOutil(x, y) Then Return I
        Next
        Return Nothing
    End Function

    Public Function IsOnLien(ByVal x As Integer, ByVal y As Integer) As Boolean
        Return mLiens.IsOnLien(x, y)
    End Function

    Public Function GetLien(ByVal x As Integer, ByVal y As Integer) As MyLien
        Return mLiens.GetLien(x, y)
    End Function

    ''' <summary>
    ''' Union of the tool rectangles, extended by 100 to the right and below from origin 0,0, with a
    ''' minimum of 600 × 400. Tools reaching x 450 and y 350 give 550 × 450, widened to 600 × 450;
    ''' no tool gives 600 × 400.
    ''' </summary>
    Public Function GetBounds() As RectangleF
        Dim p As New Drawing2D.GraphicsPath, BoolContinue As Boolean = True, BoolOK As Boolean = False
        Dim D As DictionaryEntry, I As IOutil, r As RectangleF
        For Each D In Me
            I = CType(D.Value, IOutil)
            p.AddRectangle(I.Bounds)
            BoolOK = True
        Next
        If BoolOK Then
            r = p.GetBounds
            r = New RectangleF(0, 0, r.Right + 100, r.Bottom + 100)
            If r.Width < 600 And r.Height < 400 Then r = New RectangleF(0, 0, 600, 400) : Return r
            If r.Width < 600 Then r = New RectangleF(0, 0, 600, r.Height) : Return r
            If r.Height < 400 Then r = New RectangleF(0, 0, r.Width, 400) : Return r
            Return r
        Else
            r = New RectangleF(0, 0, 600, 400) : Return r
        End If
    End Function

    ''' <summary>
    ''' Only tools whose whole rectangle lies inside R are selected; a tool cut by R's edge is left
    ''' out.
    ''' </summary>
    Friend Function GetSelectionFromRectangle(ByVal R As Rectangle) As ArrayList
        Dim D As DictionaryEntry, I As IOutil
        Dim A As New ArrayList
        For Each D In Me
            I = CType(D.Value, IOutil)
            If R.Contains(I.Bounds) Then A.Add(I)
        Next
        Return A
    End Function

    ''' <summary>
    ''' Steps of 2 %. One step up then one step down gives 100 × 1.02 × 0.98 = 99.96, not 100.
    ''' </summary>
    Friend Sub ZoomPlus()
        Zoom(1.02)
    End Sub

    Friend Sub ZoomMoins()
        Zoom(0.98)
    End Sub

    ''' <summary>
    ''' Icon size and font come from the unscaled values times the new cumulative zoom, while
    ''' positions are multiplied by the step R. A tool at (100, 50) under Zoom(1.02) moves to (102,
    ''' 51).
    ''' </summary>
    Public Sub Zoom(ByVal R As Single)
        mZoom *= R
        mGrille.mZoom = mZoom
        Dim D As DictionaryEntry, I As IOutil
        For Each D In Me
            I = CType(D.Value, IOutil)
            I.TailleIcon = mTailleIcon * (mZoom / 100)
            I.Police = New Font(mF.FontFamily, mF.Size * (mZoom / 100), mF.Style, mF.Unit)
            I.Position = New PointF(I.Position.X * R, I.Position.Y * R)
            I.Redraw()
        Next
    End Sub

#Region " SERIALISATION "


    ''' <summary>
    ''' Gère la synchronisation entre l'objet distant et le client suite à la désérialisation
    ''' </summary>
    ''' <param name="info">Attributs de sérialisation de l'objet distant</param>
    ''' <param name="context">Contexte de sérialisation</param>
    ''' <remarks>Appelé à la demande de syncrhonisation automatique et à la désérialisation</remarks>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        ' Me.New() sets the defaults first, so anything SetValues does not restore keeps them.
        Me.New()
        MySerialiseur.SetValues(Me, info, GetType(MyOutilFactory), False, True)
    End Sub

    ''' <summary>
    ''' Ecrit les attributs de l'objet local dans le <paramref name="info"/> de sérialisation de l'objet distant
    ''' </summary>
    ''' <param name="info">Attributs de sérialisation de l'objet distant</param>
    ''' <param name="context">Contexte de sérialisation</param>
    ''' <remarks>Appelé à la demande de syncrhonisation automatique et à la sérialisation</remarks>
    Public Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        MySerialiseur.GetValues(Me, info, GetType(MyOutilFactory), False, True)
    End Sub

    ''' <summary>
    ''' Serializes this collection with BinaryFormatter into a memory stream, rewinds it and returns
    ''' all its bytes; ByteDeSerialization reverses the process.
    ''' </summary>
    Friend Function ByteSerialization() As Byte()
        ' Claculs nécessaires
        Dim binfo As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim ms As New System.IO.MemoryStream
        binfo.Serialize(ms, Me)
        ms.Seek(0, IO.SeekOrigin.Begin)
        Dim bra As System.IO.BinaryReader
        bra = New System.IO.BinaryReader(ms)
        bra.BaseStream.Seek(0, IO.SeekOrigin.Begin)
        Dim b(CInt(bra.BaseStream.Length)) As Byte
        Return bra.ReadBytes(CInt(bra.BaseStream.Length))
    End Function


    ''' <summary>
    ''' Writes the bytes into a fresh stream, rewinds it and has BinaryFormatter rebuild a new
    ''' MyOutils; this instance is left unchanged.
    ''' </summary>
    Friend Function ByteDeSerialization(ByVal Value() As Byte) As MyOutils
        ' Claculs nécessaires
        Dim binfo As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        Dim ms As New System.IO.MemoryStream
        Dim bra As New System.IO.BinaryWriter(ms)
        bra.Write(Value)
        bra.Flush()
        ms.Seek(0, IO.SeekOrigin.Begin)
        Return binfo.Deserialize(ms)
    End Function

#End Region

#Region " CLONE "
    Public Function Clone() As Object Implements System.ICloneable.Clone

        ' Settings are copied field by field; Appliform is the same form reference, not a copy.
        Dim OC As New MyOutils
        OC.mLiens = CType(mLiens.Clone(), MyLiens)
        OC.mParametres = CType(Me.mParametres.Clone, MyParametres)
        OC.Appliform = Me.Appliform
        OC.mTailleIcon = mTailleIcon
        OC.mF = CType(mF.Clone, System.Drawing.Font)
        OC.mGrille = CType(mGrille.Clone, MyGrille)
        OC.mZoom = mZoom
        OC.mBounds = mBounds

        ' Each copy belongs to the new collection, as MyOutils.Add makes it, so the tools it reaches
        ' through Parent are the copies.
        For Each d As DictionaryEntry In Me.Dictionary
            ' Each tool is cloned under its own key, so the keys stay the same in the copy.
            Dim O As IOutil = CType(CType(d.Value, IOutil).Clone, IOutil)
            O.Parent = OC
            O.DicoFond.Parent = OC
            OC.Dictionary.Add(d.Key, O)
        Next
        Return OC

    End Function
#End Region

End Class

''' <summary>
''' Tool of type AFC in the Jointurable group. It writes no syntax, yet HasSyntaxe and IsValide both
''' return True, so without a child it counts as an end tool and adds an empty string to the script.
''' </summary>
<Serializable()> Public Class MyOutilAFC
    Inherits MyOutilFactory
    Public Sub New()
        Outil = TypeOutil.AFC
        Label = "AFC"
        FichierIcon = "AFC.bmp"
        Groupe = GroupeOutil.Jointurable
    End Sub
    Public Overrides Sub SetProprietes()
    End Sub
    Public Overrides Function GetSyntaxe() As String
        Return ""
    End Function
    Public Overrides Function HasSyntaxe() As Boolean
        Return True
    End Function
    Public Overrides Function IsValide() As Boolean
        Return True
    End Function
    Public Overrides Sub CatchException()
    End Sub

#Region "SERIALISATION"

    ''' <summary>
    ''' Gère la synchronisation entre l'objet distant et le client suite à la désérialisation
    ''' </summary>
    ''' <param name="info">Attributs de sérialisation de l'objet distant</param>
    ''' <param name="context">Contexte de sérialisation</param>
    ''' <remarks>Appelé à la demande de syncrhonisation automatique et à la désérialisation</remarks>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)

        Dim ma As ArrayList, Mb As FieldInfo
        Dim Ty As Type = Me.GetType

        ' The fields MySerialiseur lists for this type are read back one by one. A field that is
        ' missing or fails to convert is skipped and keeps its value from the base constructor.
        ma = MySerialiseur.GetMembres(Ty)

        For Each Mb In ma
            Try
                Mb.SetValue(Me, info.GetValue(Mb.Name, Mb.FieldType))
            Catch ex As Exception
            End Try
        Next

    End Sub

    ''' <summary>
    ''' Ecrit les attributs de l'objet local dans le <paramref name="info"/> de sérialisation de l'objet distant
    ''' </summary>
    ''' <param name="info">Attributs de sérialisation de l'objet distant</param>
    ''' <param name="context">Contexte de sérialisation</param>
    ''' <remarks>Appelé à la demande de syncrhonisation automatique et à la sérialisation</remarks>
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

        MyBase.GetObjectData(info, context)

        Dim ma As ArrayList, Mb As FieldInfo
        Dim Ty As Type = Me.GetType

        ' Writes, under each field's name, the same field list that the constructor above reads.
        ma = MySerialiseur.GetMembres(Ty)

        For Each Mb In ma
            info.AddValue(Mb.Name, Mb.GetValue(Me))
        Next

    End Sub

#End Region

#Region " CLONE "
    Public Overrides Function Clone() As Object

        Dim NouvelOutil As New MyOutilAFC
        NouvelOutil.Oc = Me.Parent
        NouvelOutil.Cle = Me.Cle
        ' ArrayList.Clone is shallow, so the new Fils and Peres lists hold the same tool
        ' references; RecreerLiens can repoint them by key.
        NouvelOutil.Fils = CType(Me.Fils.Clone(), System.Collections.ArrayList)
        NouvelOutil.Peres = CType(Me.Peres.Clone(), System.Collections.ArrayList)
        NouvelOutil.Label = Me.Label
        NouvelOutil.DicoFond = CType(Me.DicoFond.Clone(), MyDicoFonds)
        NouvelOutil.Position = Me.Position
        NouvelOutil.TailleIcon = Me.TailleIcon
        NouvelOutil.Opacite = Me.Opacite
        NouvelOutil.Police = Me.Police
        NouvelOutil.Groupe = Me.Groupe
        NouvelOutil.IsCodeAlreadySent = Me.IsCodeAlreadySent

        Return NouvelOutil

    End Function
#End Region

End Class
End Namespace

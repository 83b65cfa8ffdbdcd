' Turns one map-background layer into script text for the program's script generator. The layer is
' either a .msh file, which may be reached through a named library, or, in parameter mode, a file
' name, a layer name and a variable structure typed into the dialog. SetProprietes fills the
' fields from the dialog. GetSyntaxe then calls GenereSyntaxe, which writes these blocks in order:
' an optional loop header, an optional temporary LIB, a COUCHEMSH block, a CARTE projection block,
' and the syntax of the linked map items. Links are kept in two lists and one key: incoming map
' items, outgoing selectable tools and one legend.
#Region "Imports"
Imports SELRAZO.Config.Serialisation
Imports System
Imports System.Windows.Forms
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Collections
Imports Selrazo.Projet.Interfaces
Imports Selrazo.Config
Imports Selrazo.Carte
Imports Selrazo.Parseur
Imports Selrazo.Data
Imports Selrazo.Data.Formes
Imports Selrazo.Editeur
#End Region

Namespace Outils

<Serializable()> Public Class MyOutilFondDeCarte
    Inherits MyOutilFactory
    Implements IDiscretisable

#Region "Déclarations"

    ''' <summary>
    ''' When mLibr is set, mFic holds only the file name and FichierMSH rebuilds the path through
    ''' the library. Otherwise mFic holds the full path, or the parameterised file text in parameter
    ''' mode.
    ''' </summary>
    Friend mFic As String, mLibr As String, mID As String

    ''' <summary>
    ''' Selects the branch taken in SetProprietes, GenereSyntaxe, HasSyntaxe, CatchException and
    ''' IsValide.
    ''' </summary>
    Friend IsParametre As Boolean = False

    ''' <summary>
    ''' In parameter mode the structure must hold at least one variable, or HasSyntaxe and IsValide
    ''' return False and CatchException throws.
    ''' </summary>
    Friend mVars As New Parseur.MyVariables
    ''' <summary>
    ''' In file mode SetTypeFond sets this from the .msh header; in parameter mode it is parsed from
    ''' the dialog. It decides whether the Select line names a layer.
    ''' </summary>
    Friend mTP As Carte.Fonctions.TypeDeParent = Carte.Fonctions.TypeDeParent.Aucun
    Friend mNomCouche As String

    ''' <summary>
    ''' Nothing means GenereSyntaxeSETPROJECTION writes no CARTE block.
    ''' </summary>
    Private mPr As GeoProjections.IProjection

    ''' <summary>
    ''' Holds the incoming map-item tool objects themselves; their syntax is appended after the
    ''' layer and projection blocks.
    ''' </summary>
    Private mArrayCarteItems As New ArrayList
    ''' <summary>
    ''' Holds keys (strings), not objects, of the outgoing selectable tools; each key is resolved
    ''' through Parent when the script is generated.
    ''' </summary>
    Private mArraySelectionnable As New ArrayList

    ''' <summary>
    ''' Key of the single linked legend; an empty or stale key counts as no legend, as tested by
    ''' Parent.CleExiste.
    ''' </summary>
    Private IOLegende As String = ""

    Public Overrides Property Cle() As String
        Get
            Return MyBase.Cle
        End Get
        Set(ByVal Value As String)
            MyBase.Cle = Value
        End Set
    End Property

    Public Property TableauCarteItems() As ArrayList Implements Interfaces.IDiscretisable.TableauCarteItems
        Get
            Return mArrayCarteItems
        End Get
        Set(ByVal Value As ArrayList)
            mArrayCarteItems = Value
        End Set
    End Property

#End Region

#Region "Méthodes supplémentaire"

    ''' <summary>
    ''' These helpers resolve a stored key through Parent.Item and return the result as the
    ''' requested interface.
    ''' </summary>
    Private Function GetIOout(ByVal Cle As String) As ISelectionnable
        Return Me.Parent.Item(Cle)
    End Function

    Private Function GetIOLegende() As ILegende
        Return Me.Parent.Item(IOLegende)
    End Function
    Private Function GetIOCarteItem(ByVal Cle As String) As ICarteItem
        Return Me.Parent.Item(Cle)
    End Function
#End Region

#Region "Constructeur"

    Public Sub New()
        Outil = TypeOutil.FondDeCarte
        Label = "Fond de carte"
        FichierIcon = "CarteVierge.mis"
        Groupe = GroupeOutil.Discretisable
    End Sub

    ''' <summary>
    ''' The background dialog: a .msh file (its kind read from its header, kept as library and name
    ''' when its folder is a library) or, in parameter mode, a file name, a layer kind and name and a
    ''' variable structure; then the identifier and the projection. Kept on OK.
    ''' </summary>
    Public Overrides Sub SetProprietes()
        Dim F As New Formes.FondDeCarte
        F.mTp = mTP
        F.mVars = CType(mVars.Clone, Parseur.MyVariables)
        F.Fond.Text = If(IsParametre, mFic, FichierMSH)
        F.Identifiant.Text = mID
        F.IsParam.Checked = IsParametre
        F.NomCouche.Text = mNomCouche
        F.Projection = mPr
        If F.ShowDialog = DialogResult.OK Then
            IsParametre = F.IsParam.Checked
            mID = F.Identifiant.Text
            mVars = F.mVars
            mPr = If(F.IsProj, F.Projection, Nothing)
            ' The library is cleared first so that an old library name cannot prefix a newly
            ' chosen path.
            mLibr = ""
            mFic = F.Fond.Text
            If IsParametre Then
                ' The layer-kind text must name a TypeDeParent member; otherwise Enum.Parse
                ' throws.
                mTP = CType([Enum].Parse(GetType(Carte.Fonctions.TypeDeParent), F.TP.Text), Carte.Fonctions.TypeDeParent)
                mNomCouche = F.NomCouche.Text
                Label = mNomCouche
            Else
                ' If the header cannot be read, SetTypeFond empties mFic, so the next line leaves
                ' the label as "Fond de Carte".
                SetTypeFond()
                If mFic = "" Then Exit Sub
                Dim FI As New System.IO.FileInfo(mFic)
                Label = FI.Name
                ' A file in a registered library folder is stored as library plus name. For
                ' example, a folder registered as BASE with routes.msh gives mLibr "BASE", mFic
                ' "routes.msh" and the label "BASE.routes.msh".
                If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(FI.Directory.FullName) Then
                    mLibr = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(FI.Directory.FullName)
                    mFic = FI.Name
                    Label = mLibr & "." & mFic
                End If
            End If
        End If
        F.Close()
    End Sub
#End Region

#Region "Méthodes privées"

    ''' <summary>
    ''' Reads the .msh header with MyMSHInfo.Lance and maps its shape to a layer kind: Point and
    ''' MultiPoint give Point, PolyLine gives Reseau, Flux gives Flux, Polygon gives Polygone, and
    ''' other shapes leave mTP unchanged. A read error becomes a warning and clears the file.
    ''' </summary>
    Private Sub SetTypeFond()
        Dim lTmp As New Carte.Formats.MSH.MyMSHInfo

        Try
            lTmp.Lance(mFic)
        Catch ex As Exception
            LANGMESSAGES.GetAvertissement(ex.Message)
            mFic = ""
            Label = "Fond de Carte"
            lTmp.Dispose()
            Exit Sub
        End Try
        Select Case lTmp.Shape
            Case Carte.Formats.MSH.MyMSHInfo.ShapesEnum.Point
                mTP = Carte.Fonctions.TypeDeParent.Point
            Case Carte.Formats.MSH.MyMSHInfo.ShapesEnum.PolyLine
                mTP = Carte.Fonctions.TypeDeParent.Reseau
            Case Carte.Formats.MSH.MyMSHInfo.ShapesEnum.MultiPoint
                mTP = Carte.Fonctions.TypeDeParent.Point
            Case Carte.Formats.MSH.MyMSHInfo.ShapesEnum.Flux
                mTP = Carte.Fonctions.TypeDeParent.Flux
            Case Carte.Formats.MSH.MyMSHInfo.ShapesEnum.Polygon
                mTP = Carte.Fonctions.TypeDeParent.Polygone

        End Select
        lTmp.Dispose()

    End Sub

    ''' <summary>
    ''' The data file is the .msh path with its last three characters replaced. For example,
    ''' "C:\x\routes.msh" becomes "C:\x\routes.selrazo". Paths without a three-letter extension give
    ''' a wrong name, so the Exists check fails.
    ''' </summary>
    Public Sub VisualiserDonnees()

        If System.IO.File.Exists(Me.FichierMSH) Then
            Dim FicTemp As String = Me.FichierMSH.Substring(0, Me.FichierMSH.Length - 3)
            FicTemp &= "selrazo"

            If System.IO.File.Exists(FicTemp) Then
                Dim pTable As New MyTable
                pTable.Fichier = RenvoiFichier(FicTemp, ".selrazo", False)
                Dim TmpForm As New Selrazo.Data.Formes.Donnees(pTable, "Etape Données")
                pTable.CloseTable()
                If Me.Parent.Appliform IsNot Nothing Then
                    ' The data dialog is widened to 100 pixels less than the main window, but only
                    ' when that window is wider than 400. For example, a width of 1200 gives 1100.
                    If Parent.Appliform.Width > 400 Then
                        TmpForm.Width = Parent.Appliform.Width - 100
                    End If
                End If
                TmpForm.ShowDialog()
                TmpForm.Dispose()
            End If
        End If

    End Sub


    Private Function GenereSyntaxe() As String
        Dim lStr As String = ""
        Dim lFi As System.IO.FileInfo
        Dim [lib] As String
        Dim IsTempLib As Boolean = False
        Dim iii As Integer

        ' The loop header comes first so the whole block sits inside the loop; it is closed by
        ' %Next at the end when this tool also ends the loop.
        If Me.isLoopDebutOutil Then
            Dim TmpOL As MyOutilBoucle = Me.getOutilBoucle
            lStr &= TmpOL.GetSyntaxe

        End If
        If Not Me.IsParametre Then
            lFi = New System.IO.FileInfo(Me.FichierMSH)

            ' The library is chosen in this order: the stored library, then a registered folder,
            ' then a temporary library _TEMP1 declared here and deleted after the layer and
            ' projection blocks.
            If Me.mLibr <> "" Then
                [lib] = Me.mLibr
            ElseIf Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(lFi.Directory.FullName) Then
                [lib] = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(lFi.Directory.FullName)
            Else
                IsTempLib = True
                [lib] = "_TEMP1"
                lStr &= "Proc LIB ;" & vbCrLf
                lStr &= "  Chem " & lFi.Directory.FullName & " ;" & vbCrLf
                lStr &= "  Nom _TEMP1 ;" & vbCrLf
                lStr &= "Finproc ;" & vbCrLf & vbCrLf
            End If
            lStr &= "Proc COUCHEMSH ;" & vbCrLf
            lStr &= "  NoRedraw ;" & vbCrLf

            ' Point layers are selected without a name. Other kinds select the file name minus its
            ' last four characters, so "routes.msh" gives "routes", which is also stored as
            ' NomCouche.
            Select Case mTP
                Case Carte.Fonctions.TypeDeParent.Point
                    ' In file mode the library-qualified name is escaped with SetEchappement and
                    ' single-quoted; the parameter branch double-quotes mFic and NomCouche as
                    ' typed.
                    lStr &= "  Ouvre Fichier = '" & config.MyCodeFonctions.SetEchappement([lib] & "." & lFi.Name) & "' IsFondCarte ;" & vbCrLf
                    lStr &= "  Select " & mTP.ToString & " ;" & vbCrLf

                Case Else
                    Me.NomCouche = lFi.Name.Substring(0, lFi.Name.Length - 4)
                    lStr &= "  Ouvre Fichier = '" & config.MyCodeFonctions.SetEchappement([lib] & "." & lFi.Name) & "' IsFondCarte ;" & vbCrLf
                    lStr &= "  Select " & mTP.ToString & " = " & lFi.Name.Substring(0, lFi.Name.Length - 4) & " ;" & vbCrLf

            End Select
        Else
            lStr &= "Proc COUCHEMSH ;" & vbCrLf
            lStr &= "  NoRedraw ;" & vbCrLf
            Select Case Me.mTP
                Case Carte.Fonctions.TypeDeParent.Point
                    lStr &= "  Ouvre Fichier = """ & Me.mFic & """ IsFondCarte ;" & vbCrLf
                    lStr &= "  Select " & mTP.ToString & " ;" & vbCrLf
                Case Else
                    lStr &= "  Ouvre Fichier = """ & Me.mFic & """ NomCouche = """ & Me.NomCouche & """ IsFondCarte ;" & vbCrLf
                    lStr &= "  Select " & mTP.ToString & " = """ & Me.NomCouche & """ ;" & vbCrLf
            End Select
        End If
        ' The SetID line is written only when an identifier was entered.
        If Me.mID <> "" Then lStr &= "  SetID VAR = " & mID & " ;" & vbCrLf

        ' Output keys that no longer exist in Parent are skipped. Syntax from the selectable tools
        ' and the legend is written inside COUCHEMSH, before its Finproc.
        For iii = 0 To Me.mArraySelectionnable.Count - 1
            If Me.Parent.CleExiste(mArraySelectionnable.Item(iii)) Then
                lStr &= Me.GetIOout(mArraySelectionnable.Item(iii)).GenereSyntaxe()
            End If
        Next

        If Me.Parent.CleExiste(Me.IOLegende) Then
            lStr &= Me.GetIOLegende.GetSyntaxe
        End If

        lStr &= "Finproc ;" & vbCrLf & vbCrLf
        ' The projection block follows the closed layer block so that it applies to the layer just
        ' opened.
        lStr &= Me.GenereSyntaxeSETPROJECTION()

        If IsTempLib = True Then
            lStr &= "Proc LIB ;" & vbCrLf
            lStr &= "  Nom _TEMP1 ;" & vbCrLf
            lStr &= "  Efface ;" & vbCrLf
            lStr &= "Finproc ;" & vbCrLf & vbCrLf
        End If
        Dim ItemCarte As ICarteItem
        ' Each map item is resolved by its key through Parent and appended after the layer,
        ' projection and library clean-up blocks; the key is not checked with CleExiste here.
        For iii = 0 To Me.mArrayCarteItems.Count - 1
            ItemCarte = Me.GetIOCarteItem(CType(Me.mArrayCarteItems.Item(iii), IOutil).Cle)
            lStr &= ItemCarte.GetSyntaxe()
        Next
        If Me.isLoopFinOutil Then
            lStr &= "%Next;" & vbCrLf
        End If
        Return lStr
    End Function

#End Region

#Region "Méthodes publiques"
    ''' <summary>
    ''' Indique si l'outil a une syntaxe possible
    ''' </summary>
    ''' <returns>Boolean</returns>
    ''' <remarks></remarks>

    Public Overrides Function HasSyntaxe() As Boolean
        ' File mode needs the .msh file to exist on disk. Parameter mode needs variables, a file
        ' and a layer name, all non-empty.
        If Not Me.IsParametre Then
            If System.IO.File.Exists(Me.FichierMSH) = True Then Return True
        Else
            If Me.mVars.Count > 0 And Me.mFic <> "" And Me.NomCouche <> "" Then Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Test de validité des paramètres
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub CatchException()
        ' Parameter mode checks the file and the variables here, but not the layer name.
        If Not Me.IsParametre Then
            If Not System.IO.File.Exists(Me.FichierMSH) Then
                Throw New MyTransformerException("Le fichier .msh n'est pas défini ou n'existe pas.", Me)
            End If
        Else
            If Me.mFic = "" Then
                Throw New MyTransformerException("Aucun fichier paramétré n'est défini.", Me)
            End If
            If Me.mVars.Count = 0 Then
                Throw New MyTransformerException("Aucune structure de données n'est définie.", Me)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Writes one CARTE block from the projection's identifier, unit, angle unit and coordinate
    ''' type; NoTransform is always appended.
    ''' </summary>
    Private Function GenereSyntaxeSETPROJECTION() As String
        Dim lStr As String = ""
        If Not Me.mPr Is Nothing Then
            lStr &= "Proc CARTE ;" & vbCrLf
            lStr &= "  NoRedraw ;" & vbCrLf
            lStr &= "  SetProjection Id = " & Me.mPr.ProjID.ToString _
                        & " Unite = " & Me.mPr.Unite.ToString _
                        & " Angle = " & Me.mPr.AngleUnite.ToString _
                        & " Coordonnees = " & Me.mPr.TypeCoord.ToString _
                        & " NoTransform ;" & vbCrLf

            lStr &= "Finproc ;" & vbCrLf & vbCrLf
        End If
        Return lStr


    End Function

    Public Overrides Function IsValide() As Boolean
        Dim iii As Integer
        ' A background that is the destination of any link in Parent.mLiens is invalid, so this
        ' tool can only be a source. After that, the same checks as HasSyntaxe apply.
        For iii = 0 To Me.Parent.mLiens.Count - 1
            If Me.Parent.mLiens(iii).Destination Is Me Then
                Return False
            End If
        Next

        If Me.IsParametre = False Then
            If System.IO.File.Exists(Me.FichierMSH) = True Then Return True
        Else
            If Me.mVars.Count > 0 And Me.mFic <> "" And Me.NomCouche <> "" Then Return True
        End If
        Return False
    End Function

    Friend Overrides Function HasChild() As Boolean
        If Me.Fils.Count > 0 Then Return True
        Return False
    End Function

    ''' <summary>
    ''' When Affecte is False, only acceptance is reported and nothing is recorded. A map item is
    ''' accepted once per object. A legend is accepted only while the current legend key does not
    ''' resolve, so a stale key is replaced. Other groups are refused.
    ''' </summary>
    Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
        If IO.Groupe = GroupeOutil.CarteItem Then
            If Not Me.mArrayCarteItems.Contains(IO) Then
                If Affecte = True Then
                    Me.mArrayCarteItems.Add(IO)
                    MyBase.SetLienIN(IO, True)
                End If
                Return True
            End If
        End If
        If IO.Groupe = GroupeOutil.LegendeCouche Then
            If Me.Parent.CleExiste(IOLegende) = False Then
                If Affecte = True Then
                    Me.IOLegende = IO.Cle

                End If
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' Selectable tools are recorded by key and refused if already present. Discretisable and Code
    ''' tools are always accepted and passed to the base class with Affecte, without any local
    ''' bookkeeping.
    ''' </summary>
    Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
        If IO.Groupe = GroupeOutil.Selectionnable Then
            If Not Me.mArraySelectionnable.Contains(IO.Cle) Then
                If Affecte = True Then
                    Me.mArraySelectionnable.Add(IO.Cle)
                    MyBase.SetLienOUT(IO, True)
                End If
                Return True
            End If

        End If
        If IO.Groupe = GroupeOutil.Discretisable Then
            MyBase.SetLienOUT(IO, Affecte)
            Return True
        End If
        If IO.Groupe = GroupeOutil.Code Then
            MyBase.SetLienOUT(IO, Affecte)
            Return True
        End If

        Return False
    End Function
    ''' <summary>
    ''' The base removal runs first for every group, then the list or key for the removed group is
    ''' cleared; removing a legend resets IOLegende to "".
    ''' </summary>
    Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)
        MyBase.RemoveLienIn(IO)

        If IO.Groupe = GroupeOutil.CarteItem Then
            If Me.mArrayCarteItems.Contains(IO) Then
                MyBase.RemoveLienIn(IO)
                Me.mArrayCarteItems.Remove(IO)
            End If
        End If
        If IO.Groupe = GroupeOutil.Selectionnable Then
            If Me.mArraySelectionnable.Contains(IO.Cle) Then
                MyBase.RemoveLienIn(IO)
                Me.mArraySelectionnable.Remove(IO.Cle)
            End If
        End If
        If IO.Groupe = GroupeOutil.LegendeCouche Then
            If Me.Parent.CleExiste(Me.IOLegende) Then
                MyBase.RemoveLienIn(IO)
                Me.IOLegende = ""
            End If
        End If

    End Sub
    ''' <summary>
    ''' Mirrors RemoveLienIn for outgoing links, with the same per-group clean-up.
    ''' </summary>
    Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)
        MyBase.RemoveLienOut(IO)

        If IO.Groupe = GroupeOutil.CarteItem Then
            If Me.mArrayCarteItems.Contains(IO) Then
                MyBase.RemoveLienOut(IO)
                Me.mArrayCarteItems.Remove(IO)
            End If
        End If
        If IO.Groupe = GroupeOutil.Selectionnable Then
            If Me.mArraySelectionnable.Contains(IO.Cle) Then
                MyBase.RemoveLienOut(IO)
                Me.mArraySelectionnable.Remove(IO.Cle)

            End If
        End If
        If IO.Groupe = GroupeOutil.LegendeCouche Then
            If Me.Parent.CleExiste(Me.IOLegende) Then
                MyBase.RemoveLienOut(IO)
                Me.IOLegende = ""
            End If
        End If
    End Sub

#Region "GetSyntaxe"
    Public Overrides Property DicoFond() As Dico.MyDicoFonds
        Get
            Return MyBase.DicoFond
        End Get
        Set(ByVal Value As Dico.MyDicoFonds)
            MyBase.DicoFond = Value
        End Set
    End Property
    Public Overrides Function GetSyntaxe() As String Implements Interfaces.IDiscretisable.GetSyntaxe
        ' The flag lets the code be emitted only once while it stays set, so a background read by
        ' several tools, such as a Fusion, is not written twice.
        If Not Me.IsCodeAlreadySent Then
            IsCodeAlreadySent = True
            Return GenereSyntaxe()
        End If
        Return ""
    End Function

#End Region

    Public Property FichierMSH() As String Implements Interfaces.IDiscretisable.FichierMSH
        Get
            ' A library-qualified name is resolved through RenvoiFichier with the .msh extension.
            ' The setter writes mFic only, so any stored library still applies.
            If mLibr <> "" Then
                Return RenvoiFichier(mLibr & "." & mFic, ".msh", False)
            Else
                Return mFic
            End If

        End Get
        Set(ByVal Value As String)
            mFic = Value
        End Set
    End Property
    Public Property NomCouche() As String Implements Interfaces.IDiscretisable.NomCouche
        Get
            Return mNomCouche
        End Get
        Set(ByVal Value As String)
            mNomCouche = Value
        End Set
    End Property
    Public Property TP() As Carte.Fonctions.TypeDeParent Implements Interfaces.IDiscretisable.TP
        Get
            Return mTP
        End Get
        Set(ByVal Value As Carte.Fonctions.TypeDeParent)
            mTP = Value
        End Set
    End Property
    Public Property Variables() As Parseur.MyVariables Implements Interfaces.IDiscretisable.Variables
        Get
            Return mVars
        End Get
        Set(ByVal Value As Parseur.MyVariables)
            mVars = Value
        End Set
    End Property
    Public Property Identifiant() As String Implements Interfaces.IDiscretisable.Identifiant
        Get
            Return mID
        End Get
        Set(ByVal Value As String)
            mID = Value
        End Set
    End Property



#End Region

#Region "Serialisation"

    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)

        ' The base state is read first. Then each field listed by MySerialiseur.GetMembres is read
        ' by name; a field that is absent or will not convert keeps its initial value, because the
        ' exception is swallowed.
        Dim ListField As ArrayList = MySerialiseur.GetMembres(Me.GetType)

        For Each lField As System.Reflection.FieldInfo In ListField
            Try
                lField.SetValue(Me, info.GetValue(lField.Name, lField.FieldType))
            Catch ex As Exception
            End Try
        Next

    End Sub
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)

        ' Writes the same field list under field names, matching what the serialization
        ' constructor reads.
        Dim ListField As ArrayList = MySerialiseur.GetMembres(Me.GetType)
        For Each lField As System.Reflection.FieldInfo In ListField
            info.AddValue(lField.Name, lField.GetValue(Me))
        Next

    End Sub

#End Region


    ''' <summary>
    ''' The clone shares the parent and the key; its lists, links and background dictionary are
    ''' copies.
    ''' </summary>
    Public Overrides Function Clone() As Object
        Dim n As New MyOutilFondDeCarte
        n.mFic = mFic
        n.mLibr = mLibr
        n.mID = mID
        n.IsParametre = IsParametre
        If mVars IsNot Nothing Then n.mVars = CType(mVars.Clone, MyVariables)
        n.mTP = mTP
        n.mNomCouche = mNomCouche
        ' The projection object is shared, and ArrayList.Clone is shallow, so the new lists hold
        ' the same tool objects and keys.
        n.mPr = mPr
        n.mArrayCarteItems = CType(mArrayCarteItems.Clone, ArrayList)
        n.mArraySelectionnable = CType(mArraySelectionnable.Clone, ArrayList)
        n.IOLegende = IOLegende
        Return CopieVers(n)
    End Function

End Class
End Namespace

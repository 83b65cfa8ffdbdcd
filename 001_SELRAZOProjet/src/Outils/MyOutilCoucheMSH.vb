' Represents a .msh layer file as a map background and generates the script that opens it for the
' tools linked after it. SetProprietes picks the file, SetTypeFond reads its shape to set TP, and
' a .selrazo table next to the file supplies the variables. GenereSyntaxe resolves a library for
' the file, opens the file, and adds the scripts of the selectable outputs and the legend, an
' optional projection block and then the map items. GetSyntaxe emits this text once, and IsValide
' accepts the layer only when its file exists and no link leads into it.
Option Explicit On
Imports Selrazo.Projet.Interfaces
Imports System.IO

Namespace Outils
    <Serializable()> _
    Public Class MyOutilCoucheMSH
        Inherits MyOutilFactory
        Implements IDiscretisable

        ''' <summary>
        ''' Holds the full path when mLibr is "", and otherwise the file name with its extension,
        ''' such as "Rues.msh".
        ''' </summary>
        Dim mFic As String
        Friend mLibr As String
        ''' <summary>
        ''' When not empty, GenereSyntaxe adds a SetID VAR line with this value.
        ''' </summary>
        Dim mID As String
        Dim mVars As Parseur.MyVariables
        ''' <summary>
        ''' Stays Aucun until SetTypeFond recognises the shape of the file.
        ''' </summary>
        Dim mTP As Carte.Fonctions.TypeDeParent = Carte.Fonctions.TypeDeParent.Aucun
        Dim mNomCouche As String
        ''' <summary>
        ''' Projection written by GenereSyntaxeSETPROJECTION; no projection block is written while
        ''' it is Nothing.
        ''' </summary>
        Dim mPr As Parseur.GeoProjections.IProjection

        ''' <summary>
        ''' Map items are kept as IOutil objects, and the selectable outputs in the next list as
        ''' keys.
        ''' </summary>
        Dim mArrayCarteItems As New ArrayList
        Dim mArraySelectionnable As New ArrayList

        Dim IOout As String = ""
        Dim IOLegende As String = ""

        Public Sub New()
            Outil = TypeOutil.CoucheMSH
            Label = "CoucheMSH"
            FichierIcon = "CarteVierge.mis"
            Groupe = GroupeOutil.Discretisable
        End Sub

        ''' <summary>
        ''' Asks for the .msh layer: its kind is read from its header, its variables from the .selrazo
        ''' table beside it; a file in a library folder is kept as library and name.
        ''' </summary>
        Public Overrides Sub SetProprietes()
            Dim F As New Selrazo.Windows.Forms.Librairies.OpenFile
            F.Filter = "Fond de carte Cynorel (*.msh)|*.msh"
            If F.ShowDialog = DialogResult.OK Then
                Dim FI As New FileInfo(F.FileName)
                ' mFic is set to the full path first, because SetTypeFond reads the file through
                ' mFic before the library form is decided.
                mLibr = ""
                mFic = FI.FullName
                SetTypeFond()
                ' SetTypeFond clears mFic when the header cannot be read, so the method stops
                ' before the variables and the label are set.
                If mFic = "" Then Exit Sub
                Dim Table As String = Path.ChangeExtension(FI.FullName, ".selrazo")
                ' A fresh MyVariables replaces the old one even when no .selrazo table exists; in
                ' that case nothing is opened into it.
                mVars = New Parseur.MyVariables
                If File.Exists(Table) Then mVars.OpenStructure(Table)
                Label = FI.Name
                ' For example, Rues.msh in the folder of a library named BASE gives mLibr "BASE",
                ' mFic "Rues.msh" and the label "BASE.Rues.msh"; the extension is kept here.
                If Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(FI.Directory.FullName) Then
                    mLibr = Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(FI.Directory.FullName)
                    mFic = FI.Name
                    Label = mLibr & "." & mFic
                End If
            End If
        End Sub

        Public Overrides Property Cle() As String
            Get
                Return MyBase.Cle
            End Get
            Set(ByVal value As String)
                MyBase.Cle = value
            End Set
        End Property
        Public Property TableauCarteItems() As ArrayList Implements IDiscretisable.TableauCarteItems
            Get
                Return mArrayCarteItems
            End Get
            Set(ByVal Value As ArrayList)
                mArrayCarteItems = Value
            End Set
        End Property

        Private Function GetIOout(ByVal Cle As String) As ISelectionnable
            Return Parent.Item(Cle)
        End Function
        Private Function GetIOLegende() As ILegende
            Return Parent.Item(IOLegende)
        End Function
        Private Function GetIOCarteItem(ByVal Cle As String) As ICarteItem
            Return Parent.Item(Cle)
        End Function

        ''' <summary>
        ''' If the header cannot be read, mFic is cleared, so FichierMSH no longer exists and
        ''' IsValide fails. A shape not listed below leaves mTP unchanged, with Aucun as the initial
        ''' value.
        ''' </summary>
        Private Sub SetTypeFond()
            Dim gns As New Carte.Formats.MSH.MyMSHInfo
            Try
                gns.Lance(mFic)
            Catch ex As Exception
                Config.Déclarations.LANGMESSAGES.GetAvertissement(ex.Message)
                mFic = ""
                Label = "Couche msh"
                Exit Sub
            End Try
            ' MultiPoint maps to Point and Cercle maps to Polygone, so these shapes share their TP
            ' with the simpler ones.
            Select Case gns.Shape
                Case Carte.Formats.MSH.MyMSHInfo.ShapesEnum.PolyLine
                    mTP = Carte.Fonctions.TypeDeParent.Reseau
                Case Carte.Formats.MSH.MyMSHInfo.ShapesEnum.Point
                    mTP = Carte.Fonctions.TypeDeParent.Point
                Case Carte.Formats.MSH.MyMSHInfo.ShapesEnum.Polygon, Carte.Formats.MSH.MyMSHInfo.ShapesEnum.Cercle
                    mTP = Carte.Fonctions.TypeDeParent.Polygone
                Case Carte.Formats.MSH.MyMSHInfo.ShapesEnum.Flux
                    mTP = Carte.Fonctions.TypeDeParent.Flux
                Case Carte.Formats.MSH.MyMSHInfo.ShapesEnum.MultiPoint
                    mTP = Carte.Fonctions.TypeDeParent.Point
            End Select
        End Sub
        ''' <summary>
        ''' Shows the .selrazo data table of the layer in a modal form and does nothing when either
        ''' file is missing.
        ''' </summary>
        Public Sub VisualiserDonnees()
            If File.Exists(FichierMSH) Then
                ' Only the last three characters are replaced, so the dot is kept:
                ' "C:\Cartes\Rues.msh" becomes "C:\Cartes\Rues.selrazo". This assumes a
                ' three-letter extension.
                Dim TMP As String = FichierMSH.Substring(0, FichierMSH.Length - 3) & "selrazo"
                Dim f As Data.Formes.Donnees
                If File.Exists(TMP) Then
                    Dim tablemig As New Data.MyTable
                    ' The table is closed once the form has been built, before the form is shown.
                    tablemig.Fichier = Config.Fonctions.RenvoiFichier(TMP, ".selrazo", False)
                    f = New Data.Formes.Donnees(tablemig, "Etape Données")
                    tablemig.CloseTable()
                    ' When the application window is wider than 400 pixels, the form is made 100
                    ' pixels narrower than it: a width of 1200 gives 1100.
                    If Parent.Appliform IsNot Nothing AndAlso Parent.Appliform.Width > 400 Then
                        f.Width = Parent.Appliform.Width - 100
                    End If
                    CType(f, Form).ShowDialog()
                    f.Dispose()
                End If
            End If
        End Sub
        ''' <summary>
        ''' The library name comes from one of three sources: mLibr when it is set, the configured
        ''' library of the file's folder, or a temporary library _TEMP1 declared on that folder and
        ''' erased after use.
        ''' </summary>
        Private Function GenereSyntaxe() As String
            Dim TMP As String = ""

            ' FichierMSH resolves the library form to a path, so the folder and the name are taken
            ' from the resolved file.
            Dim [lib] As New FileInfo(FichierMSH)
            Dim vIsTemp As Boolean = False
            Dim vLibTemp As String
            If mLibr <> "" Then
                vLibTemp = mLibr
            ElseIf Not Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist([lib].Directory.FullName) Then
                vIsTemp = True
                vLibTemp = "_TEMP1" 'Etape 1 : créer une librairie temporaire
                TMP &= "Proc LIB ;" & vbCrLf
                TMP &= "  Chem " & [lib].Directory.FullName & " ;" & vbCrLf
                TMP &= "  Nom " & vLibTemp & " ;" & vbCrLf
                TMP &= "Finproc ;" & vbCrLf & vbCrLf 'Finproc
            Else
                vLibTemp = Config.Déclarations.CONFIG.GENERAL.mLibs.Nom([lib].Directory.FullName)
            End If
            TMP &= "Proc COUCHEMSH ;" & vbCrLf 'Début du proc
            TMP &= "  NoRedraw ;" & vbCrLf 'Pas de redraw
            ' Sets NomCouche to the file name without its last four characters, so "Rues.msh"
            ' gives "Rues". Tools that read NomCouche after generation see this value.
            NomCouche = [lib].Name.Substring(0, [lib].Name.Length - 4)
            ' The name "library.file" goes through SetEchappement and is quoted in single quotes;
            ' for example, "BASE" and "Rues.msh" give BASE.Rues.msh before escaping.
            TMP &= "  Ouvre Fichier = '" & config.MyCodeFonctions.SetEchappement(vLibTemp & "." & [lib].Name) & "' ;" & vbCrLf 'Ouverture du msh de sortie
            If mID <> "" Then
                TMP &= "  SetID VAR = " & mID & " ;" & vbCrLf
            End If
            Dim i As Integer
            For i = 0 To mArraySelectionnable.Count - 1
                If Parent.CleExiste(CType(mArraySelectionnable(i), String)) Then
                    TMP &= GetIOout(CType(mArraySelectionnable(i), String)).GenereSyntaxe()
                End If
            Next
            If Parent.CleExiste(IOLegende) Then
                TMP &= GetIOLegende().GetSyntaxe()
            End If
            TMP &= "Finproc ;" & vbCrLf & vbCrLf
            ' The projection block comes after the layer block and before the temporary library is
            ' erased.
            TMP &= GenereSyntaxeSETPROJECTION() 'Projections

            If vIsTemp Then
                TMP &= "Proc LIB ;" & vbCrLf
                TMP &= "  Nom " & vLibTemp & " ;" & vbCrLf
                TMP &= "  Efface ;" & vbCrLf
                TMP &= "Finproc ;" & vbCrLf & vbCrLf
            End If

            For i = 0 To mArrayCarteItems.Count - 1
                Dim tmpO As ICarteItem = GetIOCarteItem(CType(mArrayCarteItems(i), IOutil).Cle)
                TMP &= tmpO.GetSyntaxe()
            Next
            Return TMP
        End Function

        ''' <summary>
        ''' Unlike IsValide, only the existence of the file is tested here.
        ''' </summary>
        Public Overrides Function HasSyntaxe() As Boolean
            If File.Exists(FichierMSH) Then
                Return True
            End If
            Return False
        End Function

        Private Function GenereSyntaxeSETPROJECTION() As String
            Dim SYNTAX As String = ""
            If mPr IsNot Nothing Then
                SYNTAX &= "Proc CARTE ;" & vbCrLf
                SYNTAX &= "  NoRedraw ;" & vbCrLf
                ' Each projection setting is written with ToString of the matching mPr property,
                ' followed by NoTransform.
                SYNTAX &= "  SetProjection Id = " & mPr.ProjID.ToString & " Unite = " & mPr.Unite.ToString & " Angle = " & mPr.AngleUnite.ToString & " Coordonnees = " & mPr.TypeCoord.ToString & " NoTransform ;" & vbCrLf
                SYNTAX &= "Finproc ;" & vbCrLf & vbCrLf
            End If
            Return SYNTAX
        End Function

        ''' <summary>
        ''' The layer is valid only as a source: any link in Parent.mLiens whose Destination is this
        ''' tool makes it invalid. When the file does not exist, no Return runs and the function
        ''' yields False, the Boolean default.
        ''' </summary>
        Public Overrides Function IsValide() As Boolean
            If File.Exists(FichierMSH) Then
                Dim i As Integer
                For i = 0 To Parent.mLiens.Count - 1
                    If Parent.mLiens(i).Destination Is Me Then
                        Return False
                    End If
                Next
                Return True
            End If
        End Function

        ''' <summary>
        ''' Raises an error only for a missing or unnamed file.
        ''' </summary>
        Public Overrides Sub CatchException()
            If Not File.Exists(FichierMSH) Then
                Throw New MyTransformerException("Le fichier .msh n'est pas défini ou n'existe pas.", Me)
            End If
        End Sub

        Friend Overrides Function HasChild() As Boolean
            If Fils.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

#Region " SetLien/RemoveLien "
        ''' <summary>
        ''' Only map items and one legend can be linked into this tool; any other group,
        ''' Discretisable included, returns False. With Affecte False the method only reports
        ''' whether the link would be accepted.
        ''' </summary>
        Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
            If IO.Groupe = GroupeOutil.CarteItem Then
                If Not mArrayCarteItems.Contains(IO) Then
                    If Affecte Then
                        mArrayCarteItems.Add(IO)
                        MyBase.SetLienIN(IO, True)
                    End If
                    Return True
                End If
            ElseIf IO.Groupe = GroupeOutil.LegendeCouche Then
                If Not Parent.CleExiste(IOLegende) Then
                    If Affecte Then
                        IOLegende = IO.Cle
                    End If
                    Return True
                End If
            End If
            Return False
        End Function
        ''' <summary>
        ''' A Discretisable target is passed to the base link method with the caller's Affecte and
        ''' then accepted, so this layer can become another tool's background.
        ''' </summary>
        Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
            If IO.Groupe = GroupeOutil.Selectionnable Then
                If Not mArraySelectionnable.Contains(IO.Cle) Then
                    If Affecte Then
                        mArraySelectionnable.Add(IO.Cle)
                        MyBase.SetLienOUT(IO, True)
                    End If
                    Return True
                End If
            ElseIf IO.Groupe = GroupeOutil.Discretisable Then
                MyBase.SetLienOUT(IO, Affecte)
                Return True
            End If
            Return False
        End Function

        Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)
            MyBase.RemoveLienIn(IO)
            If IO.Groupe = GroupeOutil.CarteItem Then
                If mArrayCarteItems.Contains(IO) Then
                    MyBase.RemoveLienIn(IO)
                    mArrayCarteItems.Remove(IO)
                End If
            ElseIf IO.Groupe = GroupeOutil.Selectionnable Then
                If mArraySelectionnable.Contains(IO.Cle) Then
                    MyBase.RemoveLienIn(IO)
                    mArraySelectionnable.Remove(IO.Cle)
                End If
            ElseIf IO.Groupe = GroupeOutil.LegendeCouche Then
                ' The legend key is cleared for any LegendeCouche tool while the current key
                ' exists in Parent.
                If Parent.CleExiste(IOLegende) Then
                    MyBase.RemoveLienIn(IO)
                    IOLegende = ""
                End If
            End If
        End Sub
        Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)
            MyBase.RemoveLienOut(IO)
            If IO.Groupe = GroupeOutil.CarteItem Then
                If mArrayCarteItems.Contains(IO) Then
                    MyBase.RemoveLienOut(IO)
                    mArrayCarteItems.Remove(IO)
                End If
            ElseIf IO.Groupe = GroupeOutil.Selectionnable Then
                If mArraySelectionnable.Contains(IO.Cle) Then
                    MyBase.RemoveLienOut(IO)
                    mArraySelectionnable.Remove(IO.Cle)
                End If
            ElseIf IO.Groupe = GroupeOutil.LegendeCouche Then
                If Parent.CleExiste(IOLegende) Then
                    MyBase.RemoveLienOut(IO)
                    IOLegende = ""
                End If
            End If
        End Sub
#End Region

        Public Overrides Property DicoFond() As Projet.Dico.MyDicoFonds
            Get
                Return MyBase.DicoFond
            End Get
            Set(ByVal Value As Projet.Dico.MyDicoFonds)
                MyBase.DicoFond = Value
            End Set
        End Property

#Region " IDiscretisable "
        ''' <summary>
        ''' The first valid call sets IsCodeAlreadySent and returns the script; later calls return
        ''' "" while the flag stays set.
        ''' </summary>
        Public Overrides Function GetSyntaxe() As String Implements IDiscretisable.GetSyntaxe
            If IsValide AndAlso Not IsCodeAlreadySent Then
                IsCodeAlreadySent = True
                Return GenereSyntaxe()
            End If
            Return ""
        End Function
        ''' <summary>
        ''' The library form is resolved by RenvoiFichier from "library.file"; here mFic keeps its
        ''' extension, for example "BASE.Rues.msh".
        ''' </summary>
        Public Property FichierMSH() As String Implements IDiscretisable.FichierMSH
            Get
                If mLibr <> "" Then
                    Return Config.Fonctions.RenvoiFichier(mLibr & "." & mFic, ".msh", False)
                End If
                Return mFic
            End Get
            Set(ByVal Value As String)
                mFic = Value
            End Set
        End Property

        Public Property NomCouche() As String Implements IDiscretisable.NomCouche
            Get
                Return mNomCouche
            End Get
            Set(ByVal Value As String)
                mNomCouche = Value
            End Set
        End Property

        Public Property TP() As Carte.Fonctions.TypeDeParent Implements IDiscretisable.TP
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

        Public Property Identifiant() As String Implements IDiscretisable.Identifiant
            Get
                Return mID
            End Get
            Set(ByVal Value As String)
                mID = Value
            End Set
        End Property
#End Region

#Region " Sérialisation "
        ''' <summary>
        ''' Restores each listed field. A field that cannot be read keeps its initialiser, so mTP
        ''' stays Aucun and IOout and IOLegende stay "".
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)

            ' Obtenir la liste des champs sérialisables déclarés pour l'objet actuel.
            Dim objs As ArrayList = Config.Serialisation.MySerialiseur.GetMembres(Me.GetType())
            ' Assignation via réflexion des membres sérialisables hérités.
            For Each mi As System.Reflection.FieldInfo In objs
                Try
                    mi.SetValue(Me, info.GetValue(mi.Name, mi.FieldType))
                Catch ex As Exception
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Writes the field list that the constructor above reads back.
        ''' </summary>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)

            ' Obtenir la liste des champs sérialisables déclarés pour l'objet actuel.
            Dim objs As ArrayList = Config.Serialisation.MySerialiseur.GetMembres(Me.GetType())
            ' Sérialisation via réflexion des membres sérialisables hérités.
            For Each mi As System.Reflection.FieldInfo In objs
                info.AddValue(mi.Name, mi.GetValue(Me))
            Next
        End Sub
#End Region

        ''' <summary>
        ''' The clone shares the parent and the key; its lists, links and background dictionary are
        ''' copies.
        ''' </summary>
        Public Overrides Function Clone() As Object
            ' mVars is cloned when present, while mPr is shared with the original; the two lists
            ' are shallow copies.
            Dim n As New MyOutilCoucheMSH
            n.mFic = mFic
            n.mLibr = mLibr
            n.mID = mID
            If mVars IsNot Nothing Then n.mVars = CType(mVars.Clone, Parseur.MyVariables)
            n.mTP = mTP
            n.mNomCouche = mNomCouche
            n.mPr = mPr
            n.mArrayCarteItems = CType(mArrayCarteItems.Clone, ArrayList)
            n.mArraySelectionnable = CType(mArraySelectionnable.Clone, ArrayList)
            n.IOout = IOout
            n.IOLegende = IOLegende
            Return CopieVers(n)
        End Function

    End Class

End Namespace

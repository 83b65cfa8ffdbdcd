' Writes a script that saves the active layer of a linked background tool to a .msh file and then
' reopens that file, with an optional filter, outputs, legend and map items. SetProprietes records
' the destination either as a library plus short name or as a full path. GenereSyntaxe turns that
' choice into script text and wraps the output in a temporary library when the destination is not
' a known library. The SetLien and RemoveLien methods keep the state the generator reads: one
' background key, one legend key, the selectable output keys and the map-item objects. IsValide
' and CatchException run the same checks, the first as a test and the second with a message.
Option Explicit On
Imports Selrazo.Projet.Interfaces

Namespace Outils

    <Serializable()> _
    Public Class MyOutilCopie
        Inherits MyOutilFactory
        Implements IDiscretisable

        ''' <summary>
        ''' Holds the short file name without extension when mLibr names a library, and otherwise
        ''' the full path of the destination; GenereSyntaxe and FichierMSH read it according to
        ''' mLibr.
        ''' </summary>
        Dim mFic As String
        ''' <summary>
        ''' Library name of the destination folder, or "" when SetProprietes found that the folder
        ''' is not a configured library.
        ''' </summary>
        Friend mLibr As String
        ''' <summary>
        ''' Key in Parent of the single Discretisable tool linked as input; every read of the
        ''' background goes through Parent.Item with this key, so a key that has left Parent makes
        ''' IsValide fail.
        ''' </summary>
        Dim IOFond As String
        ''' <summary>
        ''' Key of the linked legend tool; only its presence in Parent is tested, so a legend
        ''' removed from Parent stops being emitted even while the key is kept.
        ''' </summary>
        Dim IOLegende As String = ""
        ''' <summary>
        ''' Map items are kept as the IOutil objects themselves, while the selectable outputs in the
        ''' next list are kept as keys; the Contains and Remove calls in the link methods follow
        ''' that difference.
        ''' </summary>
        Dim mArrayCarteItems As New ArrayList
        Dim mArraySelectionnable As New ArrayList
        ''' <summary>
        ''' When True the copy is opened with IsFondCarte; when False, GenereSyntaxe deletes the
        ''' original layer and selects the copy instead.
        ''' </summary>
        Dim IsFondDeCarte As Boolean = True

        ''' <summary>
        ''' The Discretisable group lets this tool be linked wherever a background is accepted, as
        ''' SetLienIN does when it fills IOFond.
        ''' </summary>
        Public Sub New()
            Outil = TypeOutil.Copie
            Label = "Copie"
            FichierIcon = "Disquette.mis"
            Groupe = GroupeOutil.Discretisable
        End Sub

        ''' <summary>
        ''' Asks for the .msh file the layer is copied to: a file in a library folder is kept as library
        ''' and name, any other as its full path.
        ''' </summary>
        Public Overrides Sub SetProprietes()
            Dim F As New Selrazo.Windows.Forms.Librairies.SaveFile
            F.Filter = "Fond de carte Cynorel (*.msh)|*.msh"
            If F.ShowDialog = DialogResult.OK Then
                Dim FI As New IO.FileInfo(F.FileName)
                If Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(FI.Directory.FullName) Then
                    ' For example, a file Rues.msh in the folder of a library named BASE gives
                    ' mLibr "BASE", mFic "Rues" and the label "BASE.Rues"; outside a library the
                    ' label is just "Rues.msh".
                    mLibr = Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(FI.Directory.FullName)
                    mFic = IO.Path.GetFileNameWithoutExtension(FI.Name)
                    Label = mLibr & "." & mFic
                Else
                    mLibr = ""
                    mFic = FI.FullName
                    Label = FI.Name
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
        ''' <summary>
        ''' Each lookup goes through Parent by key, so callers must first make sure the key exists;
        ''' IsValide checks Parent.CleExiste(IOFond) before anything else.
        ''' </summary>
        Private Function GetIOFond() As IDiscretisable
            Return Parent.Item(IOFond)
        End Function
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
        ''' Returns "" when IsValide fails; otherwise the script is built in this order: the
        ''' background's script, an optional temporary library, the COUCHEMSH block that saves and
        ''' reopens the layer, the removal of the temporary library, then the map items' scripts.
        ''' </summary>
        Public Function GenereSyntaxe() As String
            If IsValide() Then
                Dim TMP As String = ""
                Dim ShortFic As String
                Dim [lib] As String
                Dim vIsTemp As Boolean
                Dim vLibTemp As String

                'Couche msh de base
                TMP &= Parent.Item(IOFond).GetSyntaxe()

                'Definir la librairie de sortie
                vIsTemp = False
                ' When mLibr does not name a known library, the temporary library _TEMP1 is
                ' declared on the destination folder, so that the save and open commands can
                ' address the file as library.name.
                If Not Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(mLibr) Then
                    ' mFic holds a full path. For example "/cartes/Rues.msh" gives the folder
                    ' "/cartes" and the short name "Rues".
                    [lib] = IO.Path.GetDirectoryName(mFic)
                    ShortFic = IO.Path.GetFileNameWithoutExtension(mFic)
                    ' vIsTemp makes the script erase _TEMP1 once the COUCHEMSH block has ended.
                    vIsTemp = True
                    vLibTemp = "_TEMP1"
                    TMP &= "Proc LIB ;" & vbCrLf
                    TMP &= "  Chem " & [lib] & " ;" & vbCrLf
                    TMP &= "  Nom " & vLibTemp & " ;" & vbCrLf
                    TMP &= "Finproc ;" & vbCrLf & vbCrLf
                Else
                    ' Here mFic is already the short name stored by SetProprietes, so it is used
                    ' as it is.
                    vLibTemp = mLibr
                    ShortFic = mFic
                End If

                TMP &= "Proc COUCHEMSH ;" & vbCrLf
                TMP &= "  NoRedraw ;" & vbCrLf

                'Selection de la couche de base
                If GetIOFond.DicoFond.ActiveFond.TP = Carte.Fonctions.TypeDeParent.Carte Then
                    TMP &= "  Select Carte ;" & vbCrLf
                Else
                    ' For example, TP Reseau and the layer "Rues" give the line Select Reseau =
                    ' "Rues" ;
                    TMP &= "  Select " & GetIOFond.DicoFond.ActiveFond.TP.ToString & " = """ & GetIOFond.DicoFond.ActiveFond.NomCouche & """ ;" & vbCrLf
                End If

                'Prendre en compte la condition
                If TypeOf (Parent.Item(IOFond)) Is MyOutilSelection Then
                    If CType(Parent.Item(IOFond), MyOutilSelection).Filtre <> "" Then
                        TMP &= "  Where " & CType(Parent.Item(IOFond), MyOutilSelection).Filtre & " ;" & vbCrLf
                    End If
                End If

                'Enregistrer le msh
                TMP &= "  Sauver Fichier = " & """" & vLibTemp & "." & ShortFic & """ MSH REPLACE ;" & vbCrLf
                TMP &= "  Ouvre Fichier = " & """" & vLibTemp & "." & ShortFic & """ "
                ' IsFondCarte ends the Ouvre line. Otherwise the line is closed bare, the original
                ' layer is selected and deleted, and then the copy is selected.
                If IsFondDeCarte Then
                    TMP &= "IsFondCarte ;" & vbCrLf
                Else
                    TMP &= ";" & vbCrLf
                    If GetIOFond.DicoFond.ActiveFond.TP = Carte.Fonctions.TypeDeParent.Carte Then
                        TMP &= "  Select Carte ;" & vbCrLf
                    Else
                        TMP &= "  Select " & GetIOFond.DicoFond.ActiveFond.TP.ToString & " = """ & GetIOFond.DicoFond.ActiveFond.NomCouche & """ ;" & vbCrLf
                    End If
                    TMP &= "  Supprimer ;" & vbCrLf

                    If GetIOFond.DicoFond.ActiveFond.TP = Carte.Fonctions.TypeDeParent.Carte Then
                        TMP &= "  Select Carte ;" & vbCrLf
                    Else
                        ' The copy is selected by its short name in upper case: "Rues" gives
                        ' "RUES".
                        TMP &= "  Select " & GetIOFond.DicoFond.ActiveFond.TP.ToString & " = """ & ShortFic.ToUpper & """ ;" & vbCrLf
                    End If
                End If
                Dim i As Integer
                ' Output keys whose tool has left Parent are skipped here but stay in the list.
                For i = 0 To mArraySelectionnable.Count - 1
                    If Parent.CleExiste(CType(mArraySelectionnable(i), String)) Then
                        TMP &= GetIOout(CType(mArraySelectionnable(i), String)).GenereSyntaxe()
                    End If
                Next
                If Parent.CleExiste(IOLegende) Then
                    TMP &= GetIOLegende().GetSyntaxe()
                End If
                TMP &= "Finproc ;" & vbCrLf & vbCrLf

                ' The temporary library is erased only after the block that saved and opened the
                ' file through it.
                If vIsTemp Then
                    TMP &= "Proc LIB ;" & vbCrLf
                    TMP &= "  Nom " & vLibTemp & " ;" & vbCrLf
                    TMP &= "  Efface ;" & vbCrLf
                    TMP &= "Finproc ;" & vbCrLf & vbCrLf
                End If

                ' Map items are fetched again from Parent by the key of each stored object, and
                ' their scripts follow the COUCHEMSH block.
                For i = 0 To mArrayCarteItems.Count - 1
                    Dim tmpO As ICarteItem = GetIOCarteItem(CType(mArrayCarteItems(i), IOutil).Cle)
                    TMP &= tmpO.GetSyntaxe()
                Next
                Return TMP
            Else
                Return ""
            End If
        End Function

        Public Overrides Function HasSyntaxe() As Boolean
            If IsValide() Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Checks in this order: the background key exists, the background has an active layer,
        ''' that layer names a .msh file, a destination is set, and a non-empty mLibr is a known
        ''' library. An empty mLibr passes, because mFic then holds a full path.
        ''' </summary>
        Public Overrides Function IsValide() As Boolean
            If Not Parent.CleExiste(IOFond) Then
                Return False
            End If
            If GetIOFond.DicoFond.ActiveFond Is Nothing Then
                Return False
            End If
            If GetIOFond.DicoFond.ActiveFond.FichierMSH = "" Then
                Return False
            End If
            If mFic = "" Then
                Return False
            End If

            If mLibr <> "" AndAlso Not Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(mLibr) Then
                Return False
            Else
                Return True
            End If
        End Function

        ''' <summary>
        ''' Raises the message of the first failing check, in the same order as IsValide; the two
        ''' must be changed together.
        ''' </summary>
        Public Overrides Sub CatchException()
            If Not Parent.CleExiste(IOFond) Then
                Throw New MyTransformerException("Aucun fond de carte n'est relié à l'objet", Me)
            End If
            If GetIOFond.DicoFond.ActiveFond Is Nothing Then
                Throw New MyTransformerException("Aucun fond de carte actif n'est relié à l'objet", Me)
            End If
            If GetIOFond.DicoFond.ActiveFond.FichierMSH = "" Then
                Throw New MyTransformerException("Le fichier msh du fond de carte de la source de données n'est pas défini.", Me)
            End If
            If mFic = "" Then
                Throw New MyTransformerException("Aucun fichier msh de sortie n'est spécifié.", Me)
            End If

            If mLibr <> "" AndAlso Not Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(mLibr) Then
                Throw New MyTransformerException("La librairie " & mLibr & " n'existe pas.", Me)
            End If
        End Sub


        ''' <summary>
        ''' With Affecte False the method only reports whether the link would be accepted; with True
        ''' it also records it. A background is accepted only while IOFond names no existing tool,
        ''' and a map item only if it is not already in the list.
        ''' </summary>
        Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
            If IO.Groupe = GroupeOutil.Discretisable Then
                If Not Parent.CleExiste(IOFond) Then
                    If Affecte Then
                        IOFond = IO.Cle
                        MyBase.SetLienIN(IO, True)
                    End If
                    Return True
                Else
                    Return False
                End If
            ElseIf IO.Groupe = GroupeOutil.CarteItem Then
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
                        ' The legend is recorded by its key only, without a call to the base link
                        ' method.
                        IOLegende = IO.Cle
                    End If
                    Return True
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Selectable tools are recorded by key. A Discretisable target is accepted without being
        ''' recorded here.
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
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' IOFond is cleared only when the removed tool is the one it names, whereas the legend key
        ''' is cleared for any LegendeCouche tool as long as the current key exists.
        ''' </summary>
        Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)
            If IO.Groupe = GroupeOutil.Discretisable Then
                If Parent.CleExiste(IOFond) Then
                    MyBase.RemoveLienIn(IO)
                    If IOFond = IO.Cle Then
                        IOFond = ""
                    End If
                End If
            ElseIf IO.Groupe = GroupeOutil.CarteItem Then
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
                If Parent.CleExiste(IOLegende) Then
                    MyBase.RemoveLienIn(IO)
                    IOLegende = ""
                End If
            End If
        End Sub

        ''' <summary>
        ''' Mirrors RemoveLienIn, so removing a link from either end clears the same state.
        ''' </summary>
        Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)
            If IO.Groupe = GroupeOutil.Discretisable Then
                If Parent.CleExiste(IOFond) Then
                    MyBase.RemoveLienOut(IO)
                    If IOFond = IO.Cle Then
                        IOFond = ""
                    End If
                End If
            ElseIf IO.Groupe = GroupeOutil.CarteItem Then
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
        ''' With a library, the name "library.file" is resolved by Config.Fonctions.RenvoiFichier
        ''' with the .msh extension; otherwise mFic is returned as the path. The setter changes only
        ''' mFic, so mLibr still decides how the value is read.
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
        'L'Id sur la carte est déterminé par le code SELRAZO.
        Public Overrides Function GetSyntaxe() As String Implements IDiscretisable.GetSyntaxe
            ' The first valid call sets IsCodeAlreadySent and returns the script. Later calls
            ' return "" while that flag stays set, so a tool reached through several links is
            ' emitted once.
            If IsValide AndAlso Not IsCodeAlreadySent Then
                IsCodeAlreadySent = True
                Return GenereSyntaxe()
            End If
            Return ""
        End Function

        Public Property Identifiant() As String Implements IDiscretisable.Identifiant
            Get
                If IsValide() Then
                    Return ""
                End If
                Return ""
            End Get
            Set(ByVal Value As String)
            End Set
        End Property
        ''' <summary>
        ''' The layer name is read from the background; while the tool is not valid it is Nothing.
        ''' </summary>
        Public Property NomCouche() As String Implements IDiscretisable.NomCouche
            Get
                If IsValide() Then
                    Return GetIOFond.NomCouche
                End If
                Return Nothing
            End Get
            Set(ByVal Value As String)
            End Set
        End Property
        ''' <summary>
        ''' TP and Variables come from the background when its key exists in Parent; their setters
        ''' ignore the value.
        ''' </summary>
        Public Property TP() As Carte.Fonctions.TypeDeParent Implements IDiscretisable.TP
            Get
                If Parent.CleExiste(IOFond) Then
                    Return GetIOFond.TP
                End If
                Return Nothing
            End Get
            Set(ByVal Value As Carte.Fonctions.TypeDeParent)
            End Set
        End Property
        Public Property Variables() As Parseur.MyVariables Implements Interfaces.IDiscretisable.Variables
            Get
                If Parent.CleExiste(IOFond) Then
                    Return GetIOFond.Variables
                End If
                Return Nothing
            End Get
            Set(ByVal Value As Parseur.MyVariables)
            End Set
        End Property
#End Region

#Region " Sérialisation "
        ''' <summary>
        ''' Restores each field listed by MySerialiseur.GetMembres. A field whose value cannot be
        ''' read is skipped and keeps its initialiser, for example IsFondDeCarte = True.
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
        ''' Writes the same field list under the field names, which the constructor above reads
        ''' back.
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
            ' ArrayList.Clone is shallow: the copy gets new lists that hold the same tool objects
            ' and keys.
            Dim n As New MyOutilCopie
            n.mFic = mFic
            n.mLibr = mLibr
            n.IOFond = IOFond
            n.IOLegende = IOLegende
            n.mArrayCarteItems = CType(mArrayCarteItems.Clone, ArrayList)
            n.mArraySelectionnable = CType(mArraySelectionnable.Clone, ArrayList)
            n.IsFondDeCarte = IsFondDeCarte
            Return CopieVers(n)
        End Function

    End Class

End Namespace

' Two tools for a processing graph that turn their linked inputs into script text, plus the proxy
' properties that let later tools treat them as a map layer. Both keep their links as keys (or
' tool objects) resolved through Parent, which validation and code generation re-check on each
' call. The join tool chains a map background, a data file and any map items into a library
' declaration, a COUCHEMSH procedure and the item code. The statistical-report tool adds a report
' procedure placed at a linked or stored position, and draws itself as a labelled box. Both
' serialize by reflecting over the fields that MySerialiseur.GetMembres returns.
Imports Selrazo.Carte.Couches
Imports Selrazo.Carte.Couches.Rapports
Imports Selrazo.Parseur
Imports Selrazo.Projet.Interfaces
Imports Selrazo.Utilities.Dessin

Namespace Outils

    ''' <summary>
    ''' Join tool: it stands in for its linked background, so its layer properties read through to
    ''' that background and its Variables are widened with the data source's columns.
    ''' </summary>
    <Serializable()> Public Class MyOutilJointure
        Inherits MyOutilFactory
        Implements IDiscretisable
        'Nom du fond de carte ou viendront s'appliquer les données
        Public IOFond As String = ""
        'Nom des données entrantes
        Public IODonnees As String = ""
        'Variable identifiant commune
        Public VarID As String
        'Noms des cartos à utiliser
        Dim mArrayCarteItems As New ArrayList
        'Nom des différents objets requis dans la sortie
        Dim mArraySelectionnable As New ArrayList

        Sub New()
            MyBase.New()
            Outil = TypeOutil.Jointure
            Label = "Jointure"
            FichierIcon = "SelrazoCarte.mis"
            ' The Discretisable group is what lets another join or report accept this tool as its
            ' background in their SetLienIN.
            Groupe = GroupeOutil.Discretisable
        End Sub

        Public Overrides Property Cle() As String
            Get
                Return MyBase.Cle
            End Get
            Set(value As String)
                MyBase.Cle = value
            End Set
        End Property

        Property TableauCarteItems() As ArrayList Implements IDiscretisable.TableauCarteItems
            Get
                Return mArrayCarteItems
            End Get
            Set(ByVal value As ArrayList)
                mArrayCarteItems = value
            End Set
        End Property

        Private Function GetIOFond() As IDiscretisable
            ' Parent.Item's result is converted to the interface without a check; callers first
            ' confirm the key with CleExiste or IsValide.
            Return Parent.Item(IOFond)
        End Function

        Private Function GetIODonnees() As IJointurable
            Return Parent.Item(IODonnees)
        End Function

        Private Function GetIOout(ByVal Cle As String) As ISelectionnable
            Return Parent.Item(Cle)
        End Function

        Private Function GetIOCarteItem(ByVal Cle As String) As ICarteItem
            Return Parent.Item(Cle)
        End Function

        Public Overrides Sub SetProprietes()
            ' The dialog opens only when a data source is linked and exposes variables; otherwise
            ' nothing happens and VarID is unchanged.
            If Parent.CleExiste(IODonnees) AndAlso GetIODonnees.Variables IsNot Nothing Then
                Dim frmID As New Formes.Variables.ChoixID(GetIODonnees.Variables)
                ' Pre-fills the chooser with the current identifier so cancelling leaves it
                ' intact.
                frmID.TID.Text = VarID
                If frmID.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    VarID = frmID.TID.Text
                Else
                    ' On cancel only this notice is shown; VarID keeps its previous value.
                    MsgBox("Vérifiez le lien de la source de données", MsgBoxStyle.Information, "Choix de l'identifiant")
                End If
                frmID.Dispose()
            End If
        End Sub

        Private Function GenereSyntaxe() As String
            ' Guarded by IsValide, so each GetIO... call below finds its key in Parent.
            If IsValide Then
                Dim TP As Carte.Fonctions.TypeDeParent
                Dim NomCouche As String
                Dim Fichier As String
                Dim MyString As String = ""
                Dim IO As ICarteItem

                TP = GetIOFond.TP
                NomCouche = GetIOFond.NomCouche
                Fichier = GetIODonnees.FichierSELRAZO

                ' Order of output: data source code, background code, the join procedure, then
                ' each map item. Each upstream GetSyntaxe returns "" once it has already emitted,
                ' so shared sources appear only once.
                MyString &= GetIODonnees.GetSyntaxe()      'Syntaxe de la source de données
                MyString &= GetIOFond.GetSyntaxe           'Syntaxe du fond de carte
                MyString &= GenereSyntaxeJOINTUREFICHIER(Fichier, TP, NomCouche)  'Syntaxe de la jointure

                For IOINT As Integer = 0 To mArrayCarteItems.Count - 1   'Syntaxe des différents objets
                    ' Items are resolved again by key through Parent rather than used directly, so
                    ' the code comes from the tool currently registered under that key.
                    IO = GetIOCarteItem(CType(mArrayCarteItems(IOINT), IOutil).Cle)
                    MyString &= IO.GetSyntaxe
                Next

                GenereSyntaxe = MyString
            Else
                GenereSyntaxe = ""
            End If
        End Function

        Public Overrides Function HasSyntaxe() As Boolean
            If IsValide() Then
                Return True
            Else
                Return False
            End If
        End Function

        Public Overrides Function IsValide() As Boolean
            ' Unlike CatchException, this test does not look at the data source's Variables.
            If Not Parent.CleExiste(IOFond) Then Return False
            If Not Parent.CleExiste(IODonnees) Then Return False
            If VarID = "" Then Return False
            If GetIOFond.Variables Is Nothing Then Return False
            Return True
        End Function

        Public Overrides Sub CatchException()
            ' Checks run in this order and the first failure throws, so the message names the
            ' earliest missing link; the existence tests also come before any GetIO... call that
            ' needs the key.
            If Not Parent.CleExiste(IOFond) Then Throw New MyTransformerException("Aucun fond de carte n'est relié à l'objet.", Me)
            If Not Parent.CleExiste(IODonnees) Then Throw New MyTransformerException("Aucune source de données n'est reliée à l'objet.", Me)
            If GetIOFond.Variables Is Nothing Then Throw New MyTransformerException("Les propriétés du fond de carte ne sont pas définies.", Me)
            If GetIODonnees.Variables Is Nothing Then Throw New MyTransformerException("Les propriétés de la source de données ne sont pas définies.", Me)
            If VarID = "" Then Throw New MyTransformerException("Aucune variable identifiant n'est définie.", Me)
        End Sub

        Private Function GenereSyntaxeJOINTUREFICHIER(ByVal FichierIN As String, ByVal TP As Carte.Fonctions.TypeDeParent, ByVal NomCouche As String) As String
            Dim MyString As String = ""
            ' FileInfo only splits the path here: the folder is matched against registered
            ' libraries and the bare file name is written after the library name.
            Dim fich As New IO.FileInfo(FichierIN)
            Dim CreateLIB As Boolean = False
            Dim NomLIB As String
            Dim ObjIN As ISelectionnable

            'Si la LIB existe déjà, on utilise celle ci
            If Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(fich.Directory.FullName) Then
                NomLIB = Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(fich.Directory.FullName)
            Else
                'Sinon on la crée sous le nom de _TEMP1
                CreateLIB = True
                NomLIB = "_TEMP1"
                MyString &= "Proc LIB ;" & vbCrLf
                MyString &= "  Chem " & fich.Directory.FullName & " ;" & vbCrLf
                MyString &= "  Nom _TEMP1 ;" & vbCrLf
                MyString &= "Finproc ;" & vbCrLf & vbCrLf
            End If

            'Genere le code
            MyString &= "Proc COUCHEMSH ;" & vbCrLf
            MyString &= "  NoRedraw ;" & vbCrLf
            ' A Carte parent is selected by type alone; any other parent type also needs the
            ' quoted layer name, for example Select <type> = "Communes" ;.
            Select Case TP
                Case Carte.Fonctions.TypeDeParent.Carte
                    MyString &= "  Select " & TP.ToString & " ;" & vbCrLf
                Case Else
                    MyString &= "  Select " & TP.ToString & " = """ & NomCouche & """ ;" & vbCrLf
            End Select

            ' VarID is written without quotes, while the file reference is quoted.
            MyString &= "  JointureFichier Fichier = """ & NomLIB & "." & fich.Name & """ VarID = " & VarID & " ;" & vbCrLf
            For IOOUT As Integer = 0 To mArraySelectionnable.Count - 1             'Syntaxe des objets sélectionnables
                ' Output keys whose tool has left Parent are skipped silently instead of failing
                ' generation.
                If Parent.CleExiste(CStr(mArraySelectionnable(IOOUT))) Then
                    ObjIN = GetIOout(CType(mArraySelectionnable(IOOUT), String))
                    ' Each selectable's code is placed inside this COUCHEMSH block, after the
                    ' JointureFichier line, so it runs on the joined layer.
                    MyString &= ObjIN.GenereSyntaxe
                End If
            Next
            MyString &= "Finproc ;" & vbCrLf & vbCrLf

            'Termine la jointure
            If CreateLIB Then
                MyString &= "Proc LIB ;" & vbCrLf
                MyString &= "  Nom _TEMP1 ;" & vbCrLf
                MyString &= "  Efface ;" & vbCrLf
                MyString &= "Finproc ;" & vbCrLf & vbCrLf
            End If

            Return MyString
        End Function

        ''' <summary>
        ''' With Affecte False this only asks whether the link would be accepted; with True it also
        ''' records it. Only one background and one data source are allowed, while map items may be
        ''' many but each object only once.
        ''' </summary>
        Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
            If IO.Groupe = GroupeOutil.Discretisable Then
                If Not Parent.CleExiste(IOFond) Then
                    If Affecte Then
                        IOFond = IO.Cle
                        ' Only the background link is also passed to the base class; data source
                        ' and map item links are recorded only in this class's fields.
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
                    End If
                    Return True
                End If
            ElseIf IO.Groupe = GroupeOutil.Jointurable Then
                If Not Parent.CleExiste(IODonnees) Then
                    If Affecte Then
                        IODonnees = IO.Cle
                    End If
                    Return True
                Else
                    Return False
                End If
            End If
            ' Tools of any other group are refused.
            Return False
        End Function

        Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
            ' Selectable outputs are stored by key and deduplicated; a Discretisable downstream
            ' tool is accepted but recorded nowhere here.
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

        Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)
            If IO.Groupe = GroupeOutil.Discretisable Then
                ' The background key is cleared only when it equals the removed tool's key, so
                ' removing some other Discretisable leaves it in place.
                If Parent.CleExiste(IOFond) Then
                    MyBase.RemoveLienIn(IO)
                    If IOFond = IO.Cle Then IOFond = ""
                End If
            End If
            If IO.Groupe = GroupeOutil.Jointurable Then
                ' Here the data source key is cleared whenever one is linked, without comparing it
                ' with IO.Cle.
                If Parent.CleExiste(IODonnees) Then
                    MyBase.RemoveLienIn(IO)
                    IODonnees = ""
                End If
            End If
            If IO.Groupe = GroupeOutil.CarteItem Then
                If mArrayCarteItems.Contains(IO) Then
                    MyBase.RemoveLienIn(IO)
                    mArrayCarteItems.Remove(IO)
                End If
            End If
            If IO.Groupe = GroupeOutil.Selectionnable Then
                If mArraySelectionnable.Contains(IO.Cle) Then
                    MyBase.RemoveLienIn(IO)
                    mArraySelectionnable.Remove(IO.Cle)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Mirrors RemoveLienIn group for group, calling the base RemoveLienOut instead.
        ''' </summary>
        Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)
            If IO.Groupe = GroupeOutil.Discretisable Then
                If Parent.CleExiste(IOFond) Then
                    MyBase.RemoveLienOut(IO)
                    If IOFond = IO.Cle Then IOFond = ""
                End If
            End If
            If IO.Groupe = GroupeOutil.Jointurable Then
                If Parent.CleExiste(IODonnees) Then
                    MyBase.RemoveLienOut(IO)
                    IODonnees = ""
                End If
            End If
            If IO.Groupe = GroupeOutil.CarteItem Then
                If mArrayCarteItems.Contains(IO) Then
                    MyBase.RemoveLienOut(IO)
                    mArrayCarteItems.Remove(IO)
                End If
            End If
            If IO.Groupe = GroupeOutil.Selectionnable Then
                If mArraySelectionnable.Contains(IO.Cle) Then
                    MyBase.RemoveLienOut(IO)
                    mArraySelectionnable.Remove(IO.Cle)
                End If
            End If
        End Sub

        Public Overrides Property DicoFond() As Dico.MyDicoFonds
            Get
                Return MyBase.DicoFond
            End Get
            Set(ByVal value As Dico.MyDicoFonds)
                MyBase.DicoFond = value
            End Set
        End Property

#Region "Properties"

        ''' <summary>
        ''' IsCodeAlreadySent makes only the first valid call emit code; later calls return "" while
        ''' the flag stays set, so a join reached by several downstream tools is written once.
        ''' </summary>
        Public Overrides Function GetSyntaxe() As String Implements IDiscretisable.GetSyntaxe
            If IsValide() AndAlso Not IsCodeAlreadySent Then
                IsCodeAlreadySent = True
                Return GenereSyntaxe()
            Else
                Return ""
            End If
        End Function

        Public Property FichierMSH() As String Implements IDiscretisable.FichierMSH
            Get
                ' Returns Nothing when no background is linked; the setter likewise does nothing
                ' in that case.
                If Parent.CleExiste(IOFond) Then
                    Return GetIOFond.FichierMSH
                End If
                Return Nothing
            End Get
            Set(ByVal value As String)
                If Parent.CleExiste(IOFond) Then
                    GetIOFond.FichierMSH = value
                End If
            End Set
        End Property

        Public Property NomCouche() As String Implements IDiscretisable.NomCouche
            Get
                If Parent.CleExiste(IOFond) Then
                    Return GetIOFond.NomCouche
                End If
                Return Nothing
            End Get
            Set(ByVal value As String)
                If Parent.CleExiste(IOFond) Then
                    GetIOFond.NomCouche() = value
                End If
            End Set
        End Property

        Public Property TP() As Carte.Fonctions.TypeDeParent Implements IDiscretisable.TP
            Get
                ' Without a background the getter ends with no Return and yields the enum's
                ' default value.
                If Parent.CleExiste(IOFond) Then
                    Return GetIOFond.TP
                End If
            End Get
            Set(ByVal value As Carte.Fonctions.TypeDeParent)

            End Set
        End Property

        Public Property Variables() As Parseur.MyVariables Implements Interfaces.IDiscretisable.Variables
            Get
                If Parent.CleExiste(IOFond) AndAlso Parent.CleExiste(IODonnees) Then
                    ' Both lists must exist. The merged list starts as a clone of the background's
                    ' variables, so adding to it leaves the background's own list as it was.
                    If GetIOFond.Variables IsNot Nothing And GetIODonnees.Variables IsNot Nothing Then
                        Dim FondVariables As Parseur.MyVariables = CType(GetIOFond.Variables.Clone, Parseur.MyVariables)
                        For i = 0 To GetIODonnees.Variables.Count - 1
                            ' Background variables win on a name clash. Example: background {ID,
                            ' SURF} and data {ID, POP} give {ID, SURF, POP}.
                            If Not FondVariables.VariableExiste(GetIODonnees.Variables.Item(i).Nom) Then
                                FondVariables.Add(GetIODonnees.Variables.Item(i))
                            End If
                        Next
                        Return FondVariables
                    Else
                        Return Nothing
                    End If
                End If
                Return Nothing
            End Get
            Set(ByVal value As Parseur.MyVariables)

            End Set
        End Property

        Public Property Identifiant() As String Implements IDiscretisable.Identifiant
            Get
                If Parent.CleExiste(IOFond) Then
                    Return GetIOFond.Identifiant
                End If
                Return Nothing
            End Get
            Set(ByVal value As String)

            End Set
        End Property

#End Region

#Region "Serialization"

        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, _
                          ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            ' VB runs the field initializers after MyBase.New, so a field whose value is missing
            ' or cannot be read keeps its initial value, such as an empty ArrayList, because the
            ' exception is swallowed.
            Dim members As ArrayList = Config.Serialisation.MySerialiseur.GetMembres([GetType])
            For Each field As System.Reflection.FieldInfo In members
                Try
                    field.SetValue(Me, info.GetValue(field.Name, field.FieldType))
                Catch ex As Exception

                End Try
            Next
        End Sub

        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, _
                                  ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            ' Writes the same reflected field list under the field names, so the constructor above
            ' reads them back by those names.
            Dim members As ArrayList = Config.Serialisation.MySerialiseur.GetMembres([GetType])
            For Each field As System.Reflection.FieldInfo In members
                info.AddValue(field.Name, field.GetValue(Me))
            Next
        End Sub

#End Region

        ''' <summary>
        ''' The clone shares the parent and the key; its lists, links and background dictionary are
        ''' copies.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim n As New MyOutilJointure
            n.IOFond = IOFond
            n.IODonnees = IODonnees
            n.VarID = VarID
            ' ArrayList.Clone is shallow: a new list holding the same element objects.
            n.mArrayCarteItems = CType(mArrayCarteItems.Clone, ArrayList)
            n.mArraySelectionnable = CType(mArraySelectionnable.Clone, ArrayList)
            ' The new instance gets its own fields first and is then passed to CopieVers; its
            ' result is what is returned.
            Return CopieVers(n)
        End Function

    End Class

    ''' <summary>
    ''' Statistical-report tool: it exposes its background's layer properties as its own and appends
    ''' a report procedure whose position comes from a Positionnable tool or from PosCarte.
    ''' </summary>
    <Serializable()> Public Class MyOutilRapportStat
        Inherits MyOutilFactory
        Implements IDiscretisable

        ''' <summary>
        ''' A new rapport statistique tool of the Discretisable group.
        ''' </summary>
        Public Sub New()
            Outil = Declarations.TypeOutil.RapportStatistique
            Label = "Rapport statistique"
            FichierIcon = ""
            Groupe = Declarations.GroupeOutil.Discretisable
            ' Created up front, so SetProprietes can write Rapp.Var before any dialog has run.
            Rapp = New MyRapportStatistique
        End Sub


        ''' <summary>
        ''' Report settings edited by the Rapport form; IsValide requires it to exist with a
        ''' non-empty Var.
        ''' </summary>
        Friend Rapp As MyRapportStatistique

        Private IOFond As String = ""
        ''' <summary>
        ''' Key of an optional Positionnable tool; "" means the stored PosCarte is used.
        ''' </summary>
        Private IOPosition As String = ""

        'Noms des cartos à utiliser
        Dim mArrayCarteItems As New ArrayList
        ''' <summary>
        ''' Last known placement. It is refreshed from the positioning tool each time code is
        ''' generated and otherwise keeps its earlier value, Point's default if never set.
        ''' </summary>
        Friend PosCarte As Point
        ''' <summary>
        ''' Fill and border used by Draw, copied from the report's background whenever the dialog is
        ''' confirmed.
        ''' </summary>
        Friend mBack As New MyBackground

        ''' <summary>
        ''' Kept beside Rapp.Var and copied into it before the dialog opens and back after OK.
        ''' </summary>
        Private Var As String

        Public Overrides Property Cle() As String
            Get
                Return MyBase.Cle
            End Get
            Set(value As String)
                MyBase.Cle = value
            End Set
        End Property

        Public Overrides Property DicoFond() As Dico.MyDicoFonds
            Get
                Return MyBase.DicoFond
            End Get
            Set(ByVal value As Dico.MyDicoFonds)
                MyBase.DicoFond = value
            End Set
        End Property

        Property TableauCarteItems() As ArrayList Implements IDiscretisable.TableauCarteItems
            Get
                Return mArrayCarteItems
            End Get
            Set(ByVal value As ArrayList)
                mArrayCarteItems = value
            End Set
        End Property

        Private Overloads Function GetIOFond() As IDiscretisable
            Return Parent.Item(IOFond)
        End Function

        Private Overloads Function GetIOPosition() As IPositionnable
            Return Parent.Item(IOPosition)
        End Function

        Private Overloads Function GetIOout(ByVal Cle As String) As ISelectionnable
            Return Parent.Item(Cle)
        End Function

        Private Function GetIOCarteItem(ByVal Cle As String) As ICarteItem
            Return Parent.Item(Cle)
        End Function

        Public Overrides Sub SetProprietes()
            If Parent.CleExiste(IOFond) Then
                ' With a background but no variables, nothing happens and no message is shown; the
                ' message below covers only a missing background.
                If GetIOFond.Variables IsNot Nothing Then
                    Rapp.Var = Var
                    Dim FrmVRapp As New Formes.Rapport(GetIOFond.Variables, Rapp)
                    If FrmVRapp.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                        ' The form's report is cloned before being kept, so later use of the form
                        ' object does not reach the stored settings.
                        Rapp = FrmVRapp.mRapp.Clone
                        Var = Rapp.Var
                        mBack.GetProprietesFromBackground(Rapp.mBackground)
                    End If
                    FrmVRapp.Close()
                    FrmVRapp.Dispose()
                End If
            Else
                MsgBox("Vérifiez le lien de la source de données", MsgBoxStyle.Information, "Choix de l'identifiant")
            End If

        End Sub

        Public Function GenereSyntaxe() As String
            If IsValide Then
                Dim MyString As String = ""
                Dim IO As ICarteItem

                ' Background code comes first, then the report procedure, then each linked map
                ' item, which is resolved by key through Parent.
                MyString &= GetIOFond.GetSyntaxe           'Syntaxe du fond de carte
                MyString &= GenereSyntaxeRAPPORT()  'Syntaxe du rapport statistique

                For IOINT As Integer = 0 To mArrayCarteItems.Count - 1  'Syntaxe de la carte
                    IO = GetIOCarteItem(CType(mArrayCarteItems(IOINT), IOutil).Cle)
                    MyString &= IO.GetSyntaxe
                Next
                Return MyString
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

        Public Overrides Function IsValide() As Boolean
            ' When any condition fails the function ends without Return and yields False, the
            ' Boolean default. AndAlso stops at the first failure, so GetIOFond is reached only
            ' once the key exists.
            If Parent.CleExiste(IOFond) AndAlso GetIOFond.Variables IsNot Nothing AndAlso Rapp IsNot Nothing AndAlso Rapp.Var <> "" Then Return True
        End Function

        Public Overrides Sub CatchException()
            If Not Parent.CleExiste(IOFond) Then Throw New MyTransformerException("Aucun fond de carte n'est relié à l'objet.", Me)
            ' The existence check above runs first, so GetIOFond here always resolves to a linked
            ' tool.
            If GetIOFond.Variables Is Nothing Then Throw New MyTransformerException("Les propriétés de la source de données ne sont pas définies.", Me)
            If Rapp Is Nothing Then Throw New MyTransformerException("Les propriétés de l'objet ne sont pas définies.", Me)
            If Rapp.Var = "" Then Throw New MyTransformerException("Aucune variable n'est spécifiée pour le rapport statistique.", Me)
        End Sub

        Private Function GenereSyntaxeRAPPORT() As String
            Dim MyString As String = ""

            If Parent.CleExiste(IOPosition) Then
                ' Overwrites the stored position, so the last linked position remains in PosCarte
                ' even after the positioning tool is unlinked.
                PosCarte = GetIOPosition.PositionObjet
            End If

            ' TP and NomCouche are this class's proxy properties, read through the background.
            MyString &= Rapp.GetSyntaxeProcRAPPORTSTAT(TP, NomCouche, PosCarte)

            Return MyString
        End Function

        ''' <summary>
        ''' Background and position each take one link; map items are deduplicated by object. Any
        ''' other group is refused because the function ends without Return, giving False.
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
                    If Affecte Then mArrayCarteItems.Add(IO)
                    Return True
                End If
            ElseIf IO.Groupe = GroupeOutil.Positionnable Then
                If Not Parent.CleExiste(IOPosition) Then
                    If Affecte Then
                        IOPosition = IO.Cle
                    End If
                    Return True
                Else
                    Return False
                End If
            End If
        End Function

        Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
            ' Only Discretisable tools may follow the report, and that link is not recorded here.
            If IO.Groupe = GroupeOutil.Discretisable Then
                Return True
            End If
            Return False
        End Function

        Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)
            If IO.Groupe = GroupeOutil.Discretisable Then
                If Parent.CleExiste(IOFond) Then
                    MyBase.RemoveLienIn(IO)
                    ' Cleared only when the removed tool is the linked background.
                    If IOFond = IO.Cle Then IOFond = ""
                End If
            End If
            If IO.Groupe = GroupeOutil.CarteItem Then
                If mArrayCarteItems.Contains(IO) Then
                    MyBase.RemoveLienIn(IO)
                    mArrayCarteItems.Remove(IO)
                End If
            End If
            If IO.Groupe = GroupeOutil.Positionnable Then
                ' The position key is cleared whenever one is linked, whatever tool is being
                ' removed.
                If Parent.CleExiste(IOPosition) Then
                    MyBase.RemoveLienIn(IO)
                    IOPosition = ""
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same group-by-group handling as RemoveLienIn, calling the base RemoveLienOut.
        ''' </summary>
        Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)
            If IO.Groupe = GroupeOutil.Discretisable Then
                If Parent.CleExiste(IOFond) Then
                    MyBase.RemoveLienOut(IO)
                    If IOFond = IO.Cle Then IOFond = ""
                End If
            End If

            If IO.Groupe = GroupeOutil.CarteItem Then
                If mArrayCarteItems.Contains(IO) Then
                    MyBase.RemoveLienOut(IO)
                    mArrayCarteItems.Remove(IO)
                End If
            End If
            If IO.Groupe = GroupeOutil.Positionnable Then
                If Parent.CleExiste(IOPosition) Then
                    MyBase.RemoveLienOut(IO)
                    IOPosition = ""
                End If
            End If
        End Sub

        Public Overrides Sub Draw(ByVal g As System.Drawing.Graphics)
            Dim s As SizeF = g.MeasureString(Label, Police)
            ' The box is the label size plus 20 px across and 10 px down, centred on Position.
            ' Example: a 100×14 label at (300, 200) gives Bounds X 240, Y 188, width 120, height
            ' 24.
            Bounds = New Rectangle(CInt(Position.X - (s.Width + 20) / 2), CInt(Position.Y - (s.Height + 10) / 2), CInt(s.Width + 20), CInt(s.Height + 10))
            Dim myGS As System.Drawing.Drawing2D.GraphicsState = g.Save
            ' Drawing then happens around the origin; Save and Restore keep this translation from
            ' reaching later drawing on the same Graphics.
            g.TranslateTransform(Position.X, Position.Y)
            Dim r As RectangleF = New RectangleF((0 - Bounds.Width) / 2, (0 - Bounds.Height) / 2, Bounds.Width, Bounds.Height)
            ' Order matters: fill first, then the centred label, then the border last so it sits
            ' on top of both.
            mBack.Interieur.DrawRectangle(g, Rectangle.Round(r)) 'Interieur
            Dim sb As New SolidBrush(Color.Black)
            Dim FormatTexte As New StringFormat()
            FormatTexte.Alignment = StringAlignment.Center
            FormatTexte.LineAlignment = StringAlignment.Center
            g.DrawString(Label, Police, sb, 0, 0, FormatTexte)
            sb.Dispose()
            mBack.Bord.DrawRectangle(g, Rectangle.Round(r)) 'Bord
            g.Restore(myGS)
        End Sub

#Region "Properties"

        Public Overrides Function GetSyntaxe() As String Implements IDiscretisable.GetSyntaxe
            ' As in the join tool, the flag limits output to the first valid call.
            If IsValide() AndAlso Not IsCodeAlreadySent Then
                IsCodeAlreadySent = True
                Return GenereSyntaxe()
            Else
                Return ""
            End If
        End Function

        Public Property FichierMSH() As String Implements IDiscretisable.FichierMSH
            Get
                If Parent.CleExiste(IOFond) Then
                    Return GetIOFond.FichierMSH
                End If
                Return Nothing
            End Get
            Set(ByVal value As String)

            End Set
        End Property

        Public Property NomCouche() As String Implements IDiscretisable.NomCouche
            Get
                If Parent.CleExiste(IOFond) Then
                    Return GetIOFond.NomCouche
                End If
                Return Nothing
            End Get
            Set(ByVal value As String)

            End Set
        End Property

        Public Property TP() As Carte.Fonctions.TypeDeParent Implements IDiscretisable.TP
            Get
                ' Without a background the getter yields the enum's default value.
                If Parent.CleExiste(IOFond) Then
                    Return GetIOFond.TP
                End If
            End Get
            Set(ByVal value As Carte.Fonctions.TypeDeParent)

            End Set
        End Property

        Public Property Variables() As Parseur.MyVariables Implements Interfaces.IDiscretisable.Variables
            Get
                If Parent.CleExiste(IOFond) Then
                    ' Returns the background's own list unchanged; no columns are added as in the
                    ' join tool.
                    Return GetIOFond.Variables
                End If
                Return Nothing
            End Get
            Set(ByVal value As Parseur.MyVariables)

            End Set
        End Property

        Public Property Identifiant() As String Implements IDiscretisable.Identifiant
            Get
                If Parent.CleExiste(IOFond) Then
                    Return GetIOFond.Identifiant
                End If
                Return Nothing
            End Get
            Set(ByVal value As String)

            End Set
        End Property

#End Region

#Region "Serialization"

        Protected Sub New(ByVal info As Runtime.Serialization.SerializationInfo, _
                          ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            ' Fields that fail to deserialize are skipped and keep their initializer values, such
            ' as the new MyBackground.
            Dim members As ArrayList = Config.Serialisation.MySerialiseur.GetMembres([GetType])
            For Each field As System.Reflection.FieldInfo In members
                Try
                    field.SetValue(Me, info.GetValue(field.Name, field.FieldType))
                Catch ex As Exception

                End Try
            Next
        End Sub

        Public Overrides Sub GetObjectData(ByVal info As Runtime.Serialization.SerializationInfo, _
                                  ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            Dim members As ArrayList = Config.Serialisation.MySerialiseur.GetMembres([GetType])
            For Each field As System.Reflection.FieldInfo In members
                info.AddValue(field.Name, field.GetValue(Me))
            Next
        End Sub

#End Region

        ''' <summary>
        ''' The clone shares the parent and the key; its lists, links and background dictionary are
        ''' copies.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim n As New MyOutilRapportStat
            n.Rapp = Rapp
            n.IOFond = IOFond
            n.IOPosition = IOPosition
            n.mArrayCarteItems = CType(mArrayCarteItems.Clone, ArrayList)
            n.PosCarte = PosCarte
            ' mBack is cloned only when set; otherwise the clone keeps the MyBackground created by
            ' its own initializer.
            If mBack IsNot Nothing Then n.mBack = CType(mBack.Clone, MyBackground)
            n.Var = Var
            Return CopieVers(n)
        End Function

    End Class


End Namespace

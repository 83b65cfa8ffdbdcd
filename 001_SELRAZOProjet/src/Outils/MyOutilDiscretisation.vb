' Builds the script section that classifies one map layer by an analysis variable and colours it
' with a named scheme, and enforces the wiring rules of this node in the tool graph. SetLienIN and
' SetLienOUT record one background and one legend as keys, map items as objects and selectable
' outputs as keys; RemoveLienIn and RemoveLienOut undo them. GetSyntaxe emits once per flag: the
' background's syntax, an optional loop header, a COUCHEMSH proc with the analysis settings,
' outputs and legend, then the map items and an optional loop close. Layer facts such as NomCouche
' and TP are read through from the linked background on each access.
Imports Selrazo.Projet.Formes.Discretisation
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Carte.Base.Discretisation.MyIntervals
Imports Selrazo.Projet.Formes.Variables
Namespace Outils
    ''' <summary>
    ''' Discretisation node that is itself an IDiscretisable, so a downstream tool can take it as
    ''' its background and read the layer properties through it.
    ''' </summary>
    <Serializable()> _
    Public Class MyOutilDiscretisation : Inherits MyOutilFactory : Implements Interfaces.IDiscretisable

        ''' <summary>
        ''' Analysis variable chosen in the first dialog of SetProprietes, written unquoted after
        ''' SetVarAnalyse Var =.
        ''' </summary>
        Friend VarAna As String
        ''' <summary>
        ''' Valeurs and Pct only travel to and from the class dialog; the generated syntax does not
        ''' use them.
        ''' </summary>
        Friend Valeurs As String
        Friend Pct As String
        ''' <summary>
        ''' Both hold "Defaut" until the class dialog returns OK; SchemaCouleurs is emitted in
        ''' double quotes and Bornes in single quotes as the analysis name.
        ''' </summary>
        Friend SchemaCouleurs As String = "Defaut"
        Friend Bornes As String = "Defaut"


        ''' <summary>
        ''' These are keys into Parent, not object references; an empty or stale key makes
        ''' Parent.CleExiste false, which every accessor treats as no link.
        ''' </summary>
        Private IOFond As String = ""
        Private IOLegende As String = ""
        ''' <summary>
        ''' Map items are held as tool objects but re-fetched from Parent by key at generation time,
        ''' while selectable outputs are held as keys only.
        ''' </summary>
        Private mArrayCarteItems As New ArrayList
        Private mArraySelectionnable As New ArrayList
        Friend PosCarte As System.Drawing.Point


        ''' <summary>
        ''' The Discretisable group is what lets an export tool or another discretisation tool
        ''' accept this one as its background.
        ''' </summary>
        Public Sub New()
            Outil = TypeOutil.Discretisation
            Label = "Discretisation"
            FichierIcon = "Discretisation.mis"
            Groupe = GroupeOutil.Discretisable
        End Sub

        Public Overrides Property Cle() As String
            Get
                Return MyBase.Cle
            End Get
            Set(ByVal Value As String)
                MyBase.Cle = Value
            End Set
        End Property

        Public Overrides Property DicoFond() As Dico.MyDicoFonds
            Get
                Return MyBase.DicoFond
            End Get
            Set(ByVal Value As Dico.MyDicoFonds)
                MyBase.DicoFond = Value
            End Set
        End Property

        Property TableauCarteItems() As ArrayList Implements Interfaces.IDiscretisable.TableauCarteItems
            Get
                Return mArrayCarteItems
            End Get
            Set(ByVal Value As ArrayList)
                mArrayCarteItems = Value
            End Set
        End Property

        ''' <summary>
        ''' These lookups convert Parent's item to the requested interface; an item lacking it
        ''' throws InvalidCastException, which is why callers test CleExiste first.
        ''' </summary>
        Private Function GetIOFond() As Interfaces.IDiscretisable
            Return Parent.Item(IOFond)
        End Function

        Private Function GetIOLegende() As Interfaces.ILegende
            Return Parent.Item(IOLegende)
        End Function

        Private Function GetIOout(ByVal Cle As String) As Interfaces.ISelectionnable
            Return Parent.Item(Cle)
        End Function

        Private Function GetIOCarteItem(ByVal Cle As String) As Interfaces.ICarteItem
            Return Parent.Item(Cle)
        End Function


        ''' <summary>
        ''' Two dialogs in sequence: the variable chooser, then, only after OK, the class dialog
        ''' seeded with the current values. Cancelling either keeps the previous settings, and a
        ''' background without Variables makes the call do nothing.
        ''' </summary>
        Public Overrides Sub SetProprietes()
            If Parent.CleExiste(IOFond) Then
                If GetIOFond.Variables IsNot Nothing Then
                    Dim fvar As New ChoixAnaVar
                    fvar.Variables = GetIOFond.Variables
                    fvar.TID.Text = VarAna
                    If fvar.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                        VarAna = fvar.TID.Text
                        Dim f As New NbClasses(Bornes, Valeurs, Pct, SchemaCouleurs)
                        If f.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                            Valeurs = f.Valeurs.Text
                            Pct = f.Pct.Text
                            SchemaCouleurs = f.SchCoul.Text
                            Bornes = f.TI.Text
                        End If
                        f.Dispose()
                    End If
                    fvar.Close()
                    fvar.Dispose()
                End If
            Else
                MsgBox("Vérifiez le lien de la source de données", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "Choix de l'identifiant")
            End If
        End Sub

        ''' <summary>
        ''' Order matters to the script: background syntax first, then the loop header when this
        ''' tool opens a loop, the COUCHEMSH proc, each map item in link order, and "%Next;" when
        ''' this tool closes the loop. An invalid tool yields an empty string.
        ''' </summary>
        Function GenereSyntaxe() As String
            If IsValide() Then
                Dim S As String = ""
                S &= GetIOFond.GetSyntaxe
                If isLoopDebutOutil() Then
                    Dim Boucle As MyOutilBoucle = getOutilBoucle()
                    S &= Boucle.GetSyntaxe()
                End If
                S &= GenereSyntaxeDISCRETISATION()
                Dim I As Integer
                Dim o As Interfaces.ICarteItem
                For I = 0 To mArrayCarteItems.Count - 1
                    ' The stored object only supplies its key; the item used is the one Parent
                    ' currently holds under that key.
                    o = GetIOCarteItem(CType(mArrayCarteItems.Item(I), Interfaces.IOutil).Cle)
                    S &= o.GetSyntaxe
                Next
                If isLoopFinOutil() Then S &= "%Next;" & vbCrLf
                Return S
            End If
            Return ""
        End Function

        Public Overrides Function HasSyntaxe() As Boolean
            If IsValide() Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Valid means a linked background that exposes Variables; otherwise the function ends
        ''' without Return and yields the Boolean default, False.
        ''' </summary>
        Public Overrides Function IsValide() As Boolean
            If Parent.cleExiste(IOFond) AndAlso Me.GetIOFond.Variables IsNot Nothing Then Return True
        End Function

        ''' <summary>
        ''' Raises the first failing condition of IsValide, in the same order, so a caller can show
        ''' why the tool produces no syntax.
        ''' </summary>
        Public Overrides Sub CatchException()
            If Not Parent.cleExiste(IOFond) Then
                Throw New MyTransformerException("Aucun fond de carte n'est relié à l'objet.", Me)
            ElseIf Me.GetIOFond.Variables Is Nothing Then
                Throw New MyTransformerException("Les propriétés de la source de données ne sont pas définies correctement.", Me)
            End If
        End Sub

        Private Function GenereSyntaxeDISCRETISATION() As String
            Dim S As String = ""
            S &= "Proc COUCHEMSH ;" & vbCrLf
            S &= "  NoRedraw ;" & vbCrLf
            ' When TP is 0 the Select line names only the parent type; any other value also names
            ' the layer, giving Select <type> = "<layer>" ;.
            Select Case TP
                Case 0
                    S &= "  Select " & TP.ToString & " ;" & vbCrLf
                Case Else
                    S &= "  Select " & TP.ToString & " = " & Chr(34) & NomCouche & Chr(34) & " ;" & vbCrLf
            End Select
            S &= "  SetVarAnalyse Var = " & VarAna & " ;" & vbCrLf
            S &= "  Analyse Nom = '" & Bornes & "' ;" & vbCrLf
            S &= "  SchemaCouleurs Schema = " & Chr(34) & SchemaCouleurs & Chr(34) & " ;" & vbCrLf
            ' Selectable outputs whose key no longer exists in Parent are skipped; the rest add
            ' their syntax inside the proc, before the legend.
            For i As Integer = 0 To mArraySelectionnable.Count - 1
                If Parent.CleExiste(CType(mArraySelectionnable.Item(i), String)) Then
                    S &= GetIOout(CType(mArraySelectionnable.Item(i), String)).GenereSyntaxe
                End If
            Next
            If Parent.CleExiste(IOLegende) Then S &= GetIOLegende.GetSyntaxe()
            S &= "Finproc ;" & vbCrLf & vbCrLf
            Return S
        End Function

        ''' <summary>
        ''' With Affecte False this only answers whether the link would be accepted; with True it
        ''' also records it. A second background or legend is refused while the first key still
        ''' resolves in Parent, and a map item already in the list is refused.
        ''' </summary>
        Friend Overrides Function SetLienIN(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
            If IO.Groupe = GroupeOutil.Discretisable Then
                If Not Parent.CleExiste(IOFond) Then
                    If Affecte Then
                        IOFond = IO.Cle
                        MyBase.SetLienIN(IO, True)
                    End If
                    Return True
                End If
                Return False
            End If
            If IO.Groupe = GroupeOutil.CarteItem Then
                ' Contains compares with Equals, so duplicates are detected by object identity
                ' unless the item type redefines Equals.
                If Not mArrayCarteItems.Contains(IO) Then
                    If Affecte Then
                        mArrayCarteItems.Add(IO)
                        MyBase.SetLienIN(IO, True)
                    End If
                    Return True
                End If
            End If
            If IO.Groupe = GroupeOutil.Legende Then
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
        ''' Selectable targets are recorded by key; Discretisable targets are always accepted with
        ''' nothing recorded; Code targets go to the base with the caller's Affecte flag.
        ''' </summary>
        Friend Overrides Function SetLienOUT(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
            If IO.Groupe = GroupeOutil.Selectionnable Then
                If Not mArraySelectionnable.Contains(IO.Cle) Then
                    If Affecte Then
                        mArraySelectionnable.Add(IO.Cle)
                        MyBase.SetLienOUT(IO, True)
                    End If
                    Return True
                End If
            End If
            If IO.Groupe = GroupeOutil.Discretisable Then
                Return True
            End If
            If IO.Groupe = GroupeOutil.Code Then
                MyBase.SetLienOUT(IO, Affecte)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Each group is checked independently; the background key is cleared only when it matches
        ''' the removed tool, so removing another tool leaves that link intact.
        ''' </summary>
        Friend Overrides Sub RemoveLienIn(ByVal IO As Interfaces.IOutil)
            If IO.Groupe = GroupeOutil.Discretisable Then
                If Parent.CleExiste(IOFond) Then
                    MyBase.RemoveLienIn(IO)
                    If IOFond = IO.Cle Then IOFond = ""
                End If
            End If
            If IO.Groupe = GroupeOutil.CarteItem Then
                If mArrayCarteItems.Contains(IO) Then
                    MyBase.RemoveLienIn(IO)
                    mArrayCarteItems.Remove(IO)
                End If
            End If
            If IO.Groupe = GroupeOutil.Legende Then
                If Parent.CleExiste(IOLegende) Then
                    MyBase.RemoveLienIn(IO)
                    IOLegende = ""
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
        ''' Mirrors RemoveLienIn group by group, using the base's outbound removal.
        ''' </summary>
        Friend Overrides Sub RemoveLienOut(ByVal IO As Interfaces.IOutil)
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
            If IO.Groupe = GroupeOutil.Legende Then
                If Parent.CleExiste(IOLegende) Then
                    MyBase.RemoveLienOut(IO)
                    IOLegende = ""
                End If
            End If
            If IO.Groupe = GroupeOutil.Selectionnable Then
                If mArraySelectionnable.Contains(IO.Cle) Then
                    MyBase.RemoveLienOut(IO)
                    mArraySelectionnable.Remove(IO.Cle)
                End If
            End If
        End Sub

        ''' <summary>
        ''' IsCodeAlreadySent makes the syntax appear at most once while the flag stays set; later
        ''' calls return an empty string, so several tools can share this one as background.
        ''' </summary>
        Public Overrides Function GetSyntaxe() As String Implements Interfaces.IDiscretisable.GetSyntaxe
            If IsValide() AndAlso Not IsCodeAlreadySent Then
                IsCodeAlreadySent = True
                Return GenereSyntaxe()
            End If
            Return ""
        End Function

        '#########################################################################
        '###################### PROPRIETES IDiscretisable
        '#########################################################################

        Public Property FichierMSH() As String Implements Interfaces.IDiscretisable.FichierMSH
            Get
                If Parent.cleExiste(IOFond) Then
                    Return GetIOFond.FichierMSH
                End If
                Return Nothing
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        Public Property NomCouche() As String Implements Interfaces.IDiscretisable.NomCouche
            Get
                If Parent.cleExiste(IOFond) Then
                    Return GetIOFond.NomCouche
                End If
                Return Nothing
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        ''' <summary>
        ''' With no background linked the getter ends without Return and yields the enum's default
        ''' value.
        ''' </summary>
        Public Property TP() As Selrazo.Carte.Fonctions.TypeDeParent Implements Interfaces.IDiscretisable.TP
            Get
                If Parent.cleExiste(IOFond) Then
                    Return GetIOFond.TP
                End If
            End Get
            Set(ByVal Value As Selrazo.Carte.Fonctions.TypeDeParent)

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

        Public Property Identifiant() As String Implements Interfaces.IDiscretisable.Identifiant
            Get
                If Parent.CleExiste(IOFond) Then
                    Return GetIOFond.Identifiant
                End If
                Return Nothing
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

#Region "Serialisation"

        ''' <summary>
        ''' Restores each field listed by MySerialiseur under its name; a field that is absent or
        ''' cannot be converted is skipped and keeps its initializer value, e.g. Bornes stays
        ''' "Defaut".
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Dim l As ArrayList = MySerialiseur.GetMembres([GetType]())
            For Each ch As Reflection.FieldInfo In l
                Try
                    ch.SetValue(Me, info.GetValue(ch.Name, ch.FieldType))
                Catch ex As Exception
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Writes the same field list keyed by field name, so renaming a field makes older saved
        ''' data load with the initializer value.
        ''' </summary>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            Dim l As ArrayList = MySerialiseur.GetMembres([GetType]())
            For Each ch As Reflection.FieldInfo In l
                info.AddValue(ch.Name, ch.GetValue(Me))
            Next
        End Sub

#End Region

        ''' <summary>
        ''' The clone shares the parent and the key; its lists, links and background dictionary are
        ''' copies.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim n As New MyOutilDiscretisation
            n.VarAna = VarAna
            n.Valeurs = Valeurs
            n.Pct = Pct
            n.SchemaCouleurs = SchemaCouleurs
            n.Bornes = Bornes
            n.IOFond = IOFond
            n.IOLegende = IOLegende
            ' ArrayList.Clone is shallow: the clone gets its own list, but the map item objects in
            ' it are the same instances.
            n.mArrayCarteItems = CType(mArrayCarteItems.Clone, ArrayList)
            n.mArraySelectionnable = CType(mArraySelectionnable.Clone, ArrayList)
            n.PosCarte = PosCarte
            Return CopieVers(n)
        End Function

    End Class
End Namespace

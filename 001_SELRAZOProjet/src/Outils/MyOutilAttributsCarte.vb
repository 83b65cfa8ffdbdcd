' Wraps a linked map-background source so the user can edit its attributes and pass the result on
' as a new source. SetProprietes opens the AssistMMT2 dialog on the source's variables and keeps
' the returned script in Syntaxe and the edited variables in mVars. IsValide needs a linked source
' with an active background and a non-empty Syntaxe. The tool is itself IDiscretisable and in the
' Discretisable group, so downstream tools can link to it and read its Variables. Through
' GetSyntaxe they also get the source's code, then the attribute script, then a COUCHEMSH block,
' emitted once while IsCodeAlreadySent stays set.
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Projet.Interfaces
Namespace Outils
    <Serializable()> _
                Public Class MyOutilAttributsCarte : Inherits MyOutilFactory : Implements IDiscretisable

        ''' <summary>
        ''' Attribute-editing script returned by the dialog; it stays empty until the dialog is
        ''' accepted, and IsValide and CatchException treat an empty script as nothing to generate.
        ''' </summary>
        Dim Syntaxe As String = ""
        'On doit pouvoir garder les variables modifiées pour avoir la possibilité de les utiliser dans le diagramme
        'Néanmoins, si celui sauvegarde son selrazo, il n'y aura que le fichier selrazo pour reconstituer les variables
        'Du moins, il faut utiliser la méthode GetNewVariables de l'objet AssistMMT2
        'On stocke donc la nouvelle liste de variables
        Dim mVars As Parseur.MyVariables
        ''' <summary>
        ''' Key of the linked source tool in Parent; each access first checks it with
        ''' Parent.CleExiste, so an empty or stale key simply means no source is linked.
        ''' </summary>
        Dim IOFond As String

        Public Sub New()
            Outil = Declarations.TypeOutil.AttributsCarte
            Label = "Attributs"
            FichierIcon = "Selrazo.mis"
            ' The Discretisable group set here is what lets the diagram tools' SetLienIN accept
            ' this tool as their background source.
            Groupe = Declarations.GroupeOutil.Discretisable
        End Sub

        Public Overrides Property Cle() As String
            Get
                Return MyBase.Cle
            End Get
            Set(ByVal value As String)
                MyBase.Cle = value
            End Set
        End Property
        ''' <summary>
        ''' Always returns Nothing and drops assigned values; this tool keeps no per-item table.
        ''' </summary>
        Public Property TableauCarteItems() As ArrayList Implements IDiscretisable.TableauCarteItems
            Get
                Return Nothing
            End Get
            Set(ByVal value As ArrayList)
            End Set
        End Property

        ''' <summary>
        ''' Looks the source tool up by its stored key; callers check Parent.CleExiste(IOFond)
        ''' before using it.
        ''' </summary>
        Private Function GetIOFond() As Interfaces.IDiscretisable
            Return Parent.Item(IOFond)
        End Function


        ''' <summary>
        ''' Opens the attribute dialog only when a source is linked, has variables and has an MSH
        ''' path with a backslash past its first character; any failing check leaves Syntaxe and
        ''' mVars as they were.
        ''' </summary>
        Public Overrides Sub SetProprietes()
            If Not Parent.CleExiste(IOFond) Then
                Exit Sub
            End If
            If GetIOFond().Variables Is Nothing Then
                Exit Sub
            End If
            Dim FichSelrazoASauver As String = GetIOFond.FichierMSH
            ' IndexOf gives -1 when there is no backslash and 0 when the path starts with one, and
            ' both cases stop here.
            If FichSelrazoASauver.IndexOf("\") <= 0 Then
                Exit Sub
            End If
            If Not FichSelrazoASauver <> "" Then
                Exit Sub
            End If
            ' Only the extension after the last dot is replaced, e.g. "C:\data\france.msh" gives
            ' "C:\data\france.selrazo".
            FichSelrazoASauver = FichSelrazoASauver.Substring(0, FichSelrazoASauver.LastIndexOf(".")) + ".selrazo"
            ' The dialog works on the .selrazo file built above, next to the source's MSH file,
            ' and on the source's variables.
            Dim AssistMMT As New Data.AssistMMT2(FichSelrazoASauver, GetIOFond().Variables, Data.AssistMMT2.ModeAttributs.AucuneTableSansSortie)
            ' Only OK updates the script and the variables; cancelling keeps the values from any
            ' earlier run.
            If AssistMMT.ShowDialog() = DialogResult.OK Then
                Syntaxe = AssistMMT.GetSyntaxe()
                ' The edited set is derived from the source's variables, and downstream tools
                ' reading Variables see this set.
                mVars = AssistMMT.GetNewVariables(GetIOFond.Variables)
            End If
            ' The form is closed and disposed whatever the result, since a new one is created on
            ' each call.
            AssistMMT.Close()
            AssistMMT.Dispose()
        End Sub


#Region "Propriétés héritées de l'interface IDiscretisable"


        ''' <summary>
        ''' Exposes the edited variables rather than the source's; it is Nothing until the dialog
        ''' has been accepted or a value is restored by deserialisation or assigned here.
        ''' </summary>
        Public Property Variables() As Parseur.MyVariables Implements Interfaces.IDiscretisable.Variables
            Get
                Return mVars
            End Get
            Set(ByVal Value As Parseur.MyVariables)
                mVars = Value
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

        ''' <summary>
        ''' Forwards to the source only when IsValide holds, so it stays Nothing until an attribute
        ''' script exists, whereas FichierMSH and NomCouche need only a linked source.
        ''' </summary>
        Public Property Identifiant() As String Implements IDiscretisable.Identifiant
            Get
                If IsValide() Then
                    Return GetIOFond.Identifiant
                End If
                Return Nothing
            End Get
            Set(ByVal value As String)
            End Set
        End Property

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

        ''' <summary>
        ''' With no linked source the getter ends without Return and yields the default TypeDeParent
        ''' value.
        ''' </summary>
        Public Property TP() As Carte.Fonctions.TypeDeParent Implements IDiscretisable.TP
            Get
                If Parent.CleExiste(IOFond) Then
                    Return GetIOFond.TP
                End If
            End Get
            Set(ByVal value As Carte.Fonctions.TypeDeParent)
            End Set
        End Property

#End Region

#Region "Méthodes dédiées à la création du code VBS"

        ''' <summary>
        ''' Builds the code in order: the source's own code, then this tool's script, then a
        ''' COUCHEMSH procedure that turns redraw off and selects the layer of the source's active
        ''' background. A Nothing from the source's GetSyntaxe concatenates as an empty string.
        ''' </summary>
        Public Function GenereSyntaxe() As String
            If IsValide() Then
                Dim DefinitSyntaxe As String = ""
                DefinitSyntaxe += Parent.Item(IOFond).GetSyntaxe()
                DefinitSyntaxe += Syntaxe
                DefinitSyntaxe += "Proc COUCHEMSH ;" + vbCrLf
                DefinitSyntaxe += "  NoRedraw ;" + vbCrLf
                Dim mTP As Carte.Fonctions.TypeDeParent = GetIOFond.DicoFond.ActiveFond.TP
                ' A CARTE background gives "  Select Carte ;". Otherwise the line uses the enum
                ' member's name and the layer name, so a layer "Dep" gives "  Select <name> =
                ' "Dep" ;".
                Select Case mTP
                    Case Carte.Fonctions.TypeDeParent.CARTE
                        DefinitSyntaxe += "  Select Carte ;" + vbCrLf
                    Case Else
                        DefinitSyntaxe += "  Select " + CType(GetIOFond.DicoFond.ActiveFond.TP, Carte.Fonctions.TypeDeParent).ToString + " = """ + GetIOFond.DicoFond.ActiveFond.NomCouche + """ ;" + vbCrLf

                End Select
                DefinitSyntaxe += "Finproc ;" + vbCrLf
                Return DefinitSyntaxe
            End If
            Return ""
        End Function
        Public Overrides Function HasSyntaxe() As Boolean
            If Not IsValide() Then
                Return False
            End If
            Return True
        End Function
        ''' <summary>
        ''' Checks, in this order, for a linked source, an active background, its MSH file name and
        ''' a non-empty script; CatchException repeats the same checks in the same order to report
        ''' which one failed.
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
            If Syntaxe = "" Then
                Return False
            End If
            Return True
        End Function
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
            If Syntaxe = "" Then
                Throw New MyTransformerException("Aucun attribut n'a été modifié.", Me)
            End If
        End Sub
#End Region

#Region "IO"
        ''' <summary>
        ''' Accepts only a Discretisable input, and only while no source is linked. With Affecte
        ''' False it just answers whether the link is possible; with True it also stores the key and
        ''' lets the base record the link. Any other case ends without Return and gives False.
        ''' </summary>
        Friend Overrides Function SetLienIN(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
            If IO.Groupe = Declarations.GroupeOutil.Discretisable Then
                If Not Parent.CleExiste(IOFond) Then
                    If Affecte Then
                        IOFond = IO.Cle
                        MyBase.SetLienIN(IO, True)
                    End If
                    Return True
                End If
            End If
        End Function
        ''' <summary>
        ''' Any tool may be linked downstream, and nothing is recorded here.
        ''' </summary>
        Friend Overrides Function SetLienOUT(ByVal IO As Interfaces.IOutil, ByVal Affecte As Boolean) As Boolean
            Return True
        End Function

        Friend Overrides Function HasChild() As Boolean
            If Fils.Count > 0 Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Does nothing unless the linked source still exists; IOFond is cleared only when the
        ''' removed tool is that source.
        ''' </summary>
        Friend Overrides Sub RemoveLienIn(ByVal IO As Interfaces.IOutil)
            If IO.Groupe = Declarations.GroupeOutil.Discretisable Then
                If Not Parent.CleExiste(IOFond) Then
                    Exit Sub
                End If
                MyBase.RemoveLienIn(IO)
                If IOFond = IO.Cle Then
                    IOFond = ""
                End If
            End If
        End Sub
        ''' <summary>
        ''' Unlike RemoveLienIn, the base removal runs for every tool before the source check.
        ''' </summary>
        Friend Overrides Sub RemoveLienOut(ByVal IO As Interfaces.IOutil)
            MyBase.RemoveLienOut(IO)
            'Si on a le fond
            If IO.Groupe = Declarations.GroupeOutil.Discretisable Then
                If Not Parent.CleExiste(IOFond) Then
                    Exit Sub
                End If
                If IOFond = IO.Cle Then
                    IOFond = ""
                End If
            End If
        End Sub


#End Region

        ''' <summary>
        ''' Emits the full code once: the flag is set before generating, so later calls return
        ''' Nothing while it stays True. A downstream tool calling this also gets the source's code,
        ''' because GenereSyntaxe includes it.
        ''' </summary>
        Public Overrides Function GetSyntaxe() As System.String Implements IDiscretisable.GetSyntaxe
            If IsValide() Then
                If Not IsCodeAlreadySent Then
                    IsCodeAlreadySent = True
                    Return GenereSyntaxe()
                End If
            End If
            Return Nothing
        End Function

#Region "Serialisation"
        ''' <summary>
        ''' Restores each field that MySerialiseur.GetMembres returns for the runtime type; a
        ''' missing or unreadable entry is skipped, and that field keeps its initial value.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)

            Dim TypeDeOutil As Type = Me.GetType
            Dim ListeDesMembres As ArrayList = Config.Serialisation.MySerialiseur.GetMembres(TypeDeOutil)
            Dim mField As System.Reflection.FieldInfo
            For Each mField In ListeDesMembres
                Try
                    mField.SetValue(Me, info.GetValue(mField.Name, mField.FieldType))
                Catch ex As Exception
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Writes the same field list by name, so the constructor above can read it back.
        ''' </summary>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)

            Dim TypeDeOutil As Type = Me.GetType
            Dim ListeDesMembres As ArrayList = Config.Serialisation.MySerialiseur.GetMembres(TypeDeOutil)
            Dim mField As System.Reflection.FieldInfo
            For Each mField In ListeDesMembres
                info.AddValue(mField.Name, mField.GetValue(Me))
            Next
        End Sub
#End Region
        ''' <summary>
        ''' The clone shares the parent and the key; its lists, links and background dictionary are
        ''' copies.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim n As New MyOutilAttributsCarte
            n.Syntaxe = Syntaxe
            ' The variables are cloned so that edits on the copy stay separate; IOFond keeps
            ' pointing at the same source key.
            If mVars IsNot Nothing Then n.mVars = CType(mVars.Clone, Parseur.MyVariables)
            n.IOFond = IOFond
            Return CopieVers(n)
        End Function

    End Class

End Namespace

Imports Selrazo.Utilitaires.Fichiers
Imports Selrazo.Utilities
Imports Selrazo.Projet.Interfaces
Imports Selrazo.Parseur
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Config
Imports Selrazo.Config.Fonctions
Imports Selrazo.Projet.Formes

Namespace Outils

    ''' <summary>
    ''' Outil de filtrage d'une table de données
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> Public Class MyOutilFiltreDonnees
        Inherits MyOutilFactory
        Implements IJointurable


        ''' <summary>
        ''' Le filtre de la commande WHERE
        ''' </summary>
        ''' <remarks></remarks>
        Private mFiltre As String = ""

        ''' <summary>
        ''' Chemin du fichier de sortie de l'objet
        ''' </summary>
        ''' <remarks></remarks>
        Private mFichierOUT As String


        ''' <summary>
        ''' Cle de l'objet servant à récupérer le fichier de données
        ''' </summary>
        ''' <remarks></remarks>
        Private IODonnees As String


#Region "Property"


        ''' <summary>
        ''' Filtre a appliqué aux donnees
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Filtre() As String
            Get
                Return mFiltre
            End Get
            Set(ByVal value As String)
                mFiltre = value
            End Set
        End Property

        ''' <summary>
        ''' Looks up the linked source by its key in Parent. Callers check
        ''' Parent.CleExiste(IODonnees) first, because an empty or stale key has no entry.
        ''' </summary>
        Private Function GetIODonnees() As IJointurable
            Return CType(Parent(IODonnees), IJointurable)
        End Function

#End Region

        ''' <summary>
        ''' Initialisation de l'objet avec les proprietes necessaires aux traitements suivants 
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            Outil = TypeOutil.Filtre
            Label = "Filtre"
            FichierIcon = "Filtre.mis"
            Groupe = GroupeOutil.Jointurable

        End Sub

#Region "Genere le flux de commandes"

        ''' <summary>
        ''' Affiche une fenetre de saisie du filtre
        ''' </summary>
        ''' <remarks></remarks>
        Public Overloads Overrides Sub SetProprietes()
            ' The dialog opens only when a source is linked and exposes a variable dictionary,
            ' since the filter editor lists those variables.
            If Parent.CleExiste(IODonnees) Then
                If Not GetIODonnees.Variables Is Nothing Then
                    Dim Fm As New Formes.Filtre(GetIODonnees.Variables)
                    Fm.Syntaxe.Text = mFiltre

                    If Fm.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                        mFiltre = Fm.Syntaxe.Text
                        ' The output path comes from the name typed in the dialog, with the ".selrazo"
                        ' extension.
                        mFichierOUT = RenvoiFichier(Fm.TOut.Nom.Text, ".selrazo", False)
                        Label = Fm.TOut.Nom.Text

                        ' The label shows the output name with the filter on a second line. An
                        ' empty filter resets it to "Filtre", and IsValide then rejects the step.
                        If mFiltre <> "" Then
                            Label &= vbCrLf & mFiltre
                        Else
                            Label = "Filtre"
                        End If
                    End If
                    Fm.Close()
                    Fm.Dispose()
                End If
            End If

        End Sub
#End Region

#Region "Genere le flux de commandes"

        ''' <summary>
        ''' Returns the part after the last directory separator, for example "/d/t.selrazo" gives
        ''' "t.selrazo". With no separator, or one only at index 0, the whole string is returned.
        ''' </summary>
        Private Function GetFic(ByVal Fichier As String) As String
            Dim STemp As String = Fichier
            Dim I As Integer = STemp.LastIndexOf(IO.Path.DirectorySeparatorChar)
            Dim S As String
            If I > 0 Then
                S = STemp.Substring(0, I)
                STemp = STemp.Substring(I + 1)
            Else
                S = ""
            End If

            Return STemp
        End Function
        ''' <summary>
        ''' Gives the library name used in the script. A registered folder uses its configured name,
        ''' any other folder uses "_TEMP" and NumLib (NumLib 2 gives "_TEMP2"), and a path with no
        ''' folder part gives "WORK".
        ''' </summary>
        Private Function GetLibr(ByVal Fichier As String, ByVal NumLib As Integer) As String
            Dim STemp As String = Fichier
            Dim I As Integer = STemp.LastIndexOf(IO.Path.DirectorySeparatorChar)
            Dim S As String
            If I > 0 Then
                S = STemp.Substring(0, I)
                If IsLib(Fichier) Then
                    Return Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.Nom(S)
                Else
                    Return "_TEMP" & NumLib.ToString
                End If
            Else
                Return "WORK"
            End If

        End Function
        ''' <summary>
        ''' True when the path has no folder part or its folder is a registered library. In those
        ''' cases no temporary library has to be declared.
        ''' </summary>
        Private Function IsLib(ByVal Fichier As String) As Boolean
            Dim STemp As String = Fichier
            Dim I As Integer = STemp.LastIndexOf(IO.Path.DirectorySeparatorChar)
            Dim S As String
            If I > 0 Then
                S = STemp.Substring(0, I)
                STemp = STemp.Substring(I + 1)
                If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.PathExist(S) Then
                    Return False
                Else
                    Return True
                End If
            Else
                Return True
            End If
        End Function
        ''' <summary>
        ''' Builds a Proc LIB block naming the folder of Fichier as _TEMP and
        ''' NumLib. It returns "" when that folder is already a registered library or the path has
        ''' no directory separator past index 0.
        ''' </summary>
        Private Function GetStrLibIn(ByVal Fichier As String, ByVal NumLib As Integer) As String
            Dim STemp As String = Fichier
            Dim I As Integer = STemp.LastIndexOf(IO.Path.DirectorySeparatorChar)
            Dim Chemin As String
            Dim NomLib As String
            Dim Res As String = ""
            Dim Init As String = ""
            NomLib = ""
            Dim IsFind As Boolean = False

            If I > 0 Then
                Chemin = STemp.Substring(0, I)
                STemp = STemp.Substring(I + 1)
                If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.PathExist(Chemin) Then
                    NomLib = "_TEMP" & NumLib.ToString
                    Res = "Proc LIB ;" & vbCrLf
                    Res &= "  Chem " & Chemin & " ;" & vbCrLf
                    Res &= "  Nom _TEMP" & NumLib.ToString & " ;" & vbCrLf
                    Res &= "Finproc ;" & vbCrLf & vbCrLf
                    Return Res
                End If

            End If
            Return ""
        End Function
        ''' <summary>
        ''' Builds the matching Proc LIB ... Efface block that drops the temporary library. It is
        ''' empty under the same conditions as GetStrLibIn.
        ''' </summary>
        Private Function GetStrLibOut(ByVal Fichier As String, ByVal NumLib As Integer) As String
            Dim STemp As String = Fichier
            Dim I As Integer = STemp.LastIndexOf(IO.Path.DirectorySeparatorChar)
            Dim Chemin As String
            Dim NomLib As String
            Dim Res As String = ""
            Dim Init As String = ""
            NomLib = ""
            Dim IsFind As Boolean = False

            If I > 0 Then
                Chemin = STemp.Substring(0, I)
                STemp = STemp.Substring(I + 1)
                If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.PathExist(Chemin) Then
                    Init = "Proc LIB ;" & vbCrLf
                    Init &= "  Nom _TEMP" & NumLib.ToString & " ;" & vbCrLf
                    Init &= "  Efface ;" & vbCrLf
                    Init &= "Finproc ;" & vbCrLf & vbCrLf
                    Return Init
                End If

            End If
            Return ""
        End Function
        ''' <summary>
        ''' Emits, in order: the source's own commands, temporary library declarations, the Tab
        ''' block, then the library drops. The drops must follow Fintab so the libraries exist while
        ''' the table is read and written. Returns "" when the step is not valid.
        ''' </summary>
        Public Function GenereSyntaxe() As String

            If IsValide() Then
                Dim StrRes As String = ""

                ' The source's commands come first so its table is produced before this Tab block
                ' opens it.
                StrRes &= GetIODonnees.GetSyntaxe()
                If Not IsLib(GetIODonnees.FichierSELRAZO) Then
                    StrRes &= GetStrLibIn(GetIODonnees.FichierSELRAZO, 1)
                End If
                If Not IsLib(mFichierOUT) Then
                    StrRes &= GetStrLibIn(mFichierOUT, 2)
                End If

                StrRes &= "Tab " & GetLibr(mFichierOUT, 2) & "." & GetFic(mFichierOUT) & " ;" & vbCrLf
                StrRes &= "  Ouvre " & GetLibr(GetIODonnees.FichierSELRAZO, 1) & "." & GetFic(GetIODonnees.FichierSELRAZO) & " ;" & vbCrLf
                ' The filter text is inserted exactly as typed. It is not checked here, so it must
                ' already be valid engine syntax.
                StrRes &= "  Where " & mFiltre & " ;" & vbCrLf

                StrRes &= "Fintab ;" & vbCrLf

                ' The temporary libraries are removed only after Fintab, once the output table has
                ' been written.
                If Not IsLib(GetIODonnees.FichierSELRAZO) Then
                    StrRes &= GetStrLibOut(GetIODonnees.FichierSELRAZO, 1)
                End If
                If Not IsLib(mFichierOUT) Then
                    StrRes &= GetStrLibOut(mFichierOUT, 2)
                End If

                Return StrRes
            End If

            Return ""
        End Function

        ''' <summary>
        ''' Retourne la syntaxe de l'objet
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Overrides Function GetSyntaxe() As String Implements IJointurable.GetSyntaxe
            ' The flag makes this step emit its code once per generation pass even if several
            ' downstream steps pull it. It is not reset here.
            If IsValide() AndAlso Not Me.IsCodeAlreadySent Then
                Me.IsCodeAlreadySent = True
                Return GenereSyntaxe()
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Indique si l'objet possede un code
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Overrides Function HasSyntaxe() As Boolean
            ' Same rule as IsValide: a linked source and a non-empty filter.
            If Me.Parent.CleExiste(IODonnees) AndAlso mFiltre.Length > 0 Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Indique si l'objet est valide
        ''' </summary>
        ''' <returns></returns>
        Public Overloads Overrides Function IsValide() As Boolean

            If Me.Parent.CleExiste(IODonnees) AndAlso mFiltre.Length > 0 Then
                Return True
            End If

            Return False

        End Function

        ''' <summary>
        ''' Throws for the first unmet condition, checked in the same order as IsValide.
        ''' </summary>
        Public Overloads Overrides Sub CatchException()

            If Not Me.Parent.CleExiste(IODonnees) Then _
            Throw New MyTransformerException("Aucun tableau de données n'est relié à l'objet.", Me)

            If mFiltre.Length = 0 Then Throw New MyTransformerException("Les propriétés de l'objet ne sont pas définies.", Me)

        End Sub

#End Region

#Region "Propagations des liens"


        ''' <summary>
        ''' Accepte un lien uniquement de type Donnees
        ''' </summary>
        ''' <param name="IO"></param>
        ''' <param name="Affecte"></param>
        ''' <returns>Retourne vrai si le lien est autorisé</returns>
        ''' <remarks></remarks>
        Friend Overloads Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
            ' Only one Jointurable input is allowed. With Affecte False the call only tests
            ' whether the link would be accepted. The key is stored before the base class records
            ' the link.
            If IO.Groupe = GroupeOutil.Jointurable AndAlso (Not Me.Parent.CleExiste(IODonnees)) Then
                If Affecte Then
                    IODonnees = IO.Cle
                    MyBase.SetLienIN(IO, True)
                End If
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Accepte tout lien en sortie
        ''' </summary>
        ''' <param name="IO"></param>
        ''' <returns>Retourne vrai si le lien est autorisé</returns>
        ''' <remarks></remarks>
        Friend Overloads Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Indique si l'objet possede des enfants
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Friend Overloads Overrides Function HasChild() As Boolean
            If Fils.Count > 0 Then Return True

            Return False
        End Function

        ''' <summary>
        ''' Supprime les préferences de l'objet
        ''' </summary>
        ''' <remarks></remarks>
        Friend Overloads Overrides Sub RemoveLienIn(ByVal IO As IOutil)
            ' The source key is cleared only when the removed link is the current source, so
            ' removing another input leaves it intact.
            If IO.Groupe = GroupeOutil.Jointurable AndAlso Me.Parent.CleExiste(IODonnees) Then
                MyBase.RemoveLienIn(IO)
                If IODonnees = IO.Cle Then
                    IODonnees = ""
                End If
            End If
        End Sub

        ''' <summary>
        ''' Supprime les préferences de l'objet
        ''' </summary>
        ''' <remarks></remarks>
        Friend Overloads Overrides Sub RemoveLienOut(ByVal IO As IOutil)
            MyBase.RemoveLienOut(IO)
        End Sub

#End Region

#Region "INOUT"

        ''' <summary>
        ''' Indique le chemin du fichier de sortie contenant la dictionnaire de donnees de la sortie
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Property FichierSELRAZO() As String Implements Interfaces.IJointurable.FichierSELRAZO
            Get
                ' Stays empty until the dialog has been confirmed at least once.
                Return mFichierOUT
            End Get
            Set(ByVal Value As String)
                mFichierOUT = Value
            End Set
        End Property

        ''' <summary>
        ''' Renvoie le dico de sortie
        ''' Il ne peut être définit 
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Property Variables() As MyVariables Implements Interfaces.IJointurable.Variables
            Get
                ' A row filter leaves the columns unchanged, so the source dictionary is returned
                ' as is. Nothing is returned while no source is linked. The setter ignores its
                ' value.
                If Me.Parent.CleExiste(IODonnees) Then
                    Dim Var As MyVariables = GetIODonnees.Variables
                    If Not Var Is Nothing Then Return Var
                End If

                Return Nothing
            End Get
            Set(ByVal Value As MyVariables)

            End Set
        End Property

#End Region

#Region "Serialisation"

        ''' <summary>
        ''' Restores each field listed by MySerialiseur.GetMembres by name. Entries missing from
        ''' older saves are skipped, so those fields keep their initial values (mFiltre stays "").
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

            MyBase.New(info, context)

            Dim Membres As ArrayList
            Dim U As Type = Me.GetType()
            Membres = MySerialiseur.GetMembres(U)

            For Each Inf As System.Reflection.FieldInfo In Membres
                Try
                    Inf.SetValue(Me, info.GetValue(Inf.Name, Inf.FieldType))
                Catch ex As Exception
                    'Ne fait rien si l'enregistrement n'existe pas
                    'Pour la compatibilité ascendante
                End Try
            Next

        End Sub

        ''' <summary>
        ''' Writes the same field names the constructor reads back. Renaming a field makes older
        ''' saves lose that value silently.
        ''' </summary>
        Public Overloads Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)

            Dim Membres As ArrayList
            Dim U As Type = Me.GetType()
            Membres = MySerialiseur.GetMembres(U)

            For Each Inf As System.Reflection.FieldInfo In Membres
                info.AddValue(Inf.Name, Inf.GetValue(Me))
            Next
        End Sub

        ''' <summary>
        ''' Clone l'objet
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Overrides Function Clone() As Object
            ' Fils, Peres and DicoFond are cloned, while the parent is shared. IsCodeAlreadySent
            ' is copied so a clone made during generation does not emit the code again.
            Dim Sauv As New MyOutilFiltreDonnees

            Sauv.mFiltre = mFiltre
            Sauv.mFichierOUT = mFichierOUT
            Sauv.IODonnees = IODonnees

            'Propriete propre a Clonable
            Sauv.Oc = Parent
            Sauv.Cle = Cle
            Sauv.Fils = Fils.Clone
            Sauv.Peres = Peres.Clone
            Sauv.Label = Label
            Sauv.DicoFond = DicoFond.Clone

            'Propriété propre a un Outil
            Sauv.Position = Position
            Sauv.TailleIcon = TailleIcon
            Sauv.Opacite = Opacite
            Sauv.Police = Police
            Sauv.Groupe = Groupe
            Sauv.IsCodeAlreadySent = IsCodeAlreadySent

            Return Sauv
        End Function

#End Region

    End Class

End Namespace

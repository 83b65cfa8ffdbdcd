' Adds a geocoding step to a tool graph. It takes one linked data source, found by the key
' IODonnees through Parent each time it is used, and a dialog sets the commune matching mode, two
' variable names and an output name. GenereSyntaxe emits the upstream source's script first. It
' may then declare a temporary library _TEMP1 for a source folder that is not registered, writes a
' GEOCODAGE procedure into mLibOut.mFicOut, and erases _TEMP1 afterwards. GetSyntaxe emits that
' text only once while IsCodeAlreadySent stays set. Variables gives downstream tools the source
' columns plus LONGITUDE and LATITUDE.
Imports Selrazo.Carte

Imports Selrazo.Projet.Formes
Imports Selrazo.Config
Imports Selrazo.Projet.Interfaces
Imports Selrazo.Parseur.MyVariable
Imports Selrazo.Parseur
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Geocodage.MyGeocode
Imports System.Reflection
Imports Selrazo.Utilitaires.Fichiers
Imports Selrazo.Config.Fonctions

Namespace Outils

#Region "Table de donnees en sortie d'un calcul"


    ''' <summary>
    ''' Geocoding tool in the Jointurable group, so it can feed other tools that accept a
    ''' Jointurable source.
    ''' </summary>
    <Serializable()> Public Class MyOutilGeocodage
        Inherits MyOutilFactory
        Implements IJointurable

        'Cle de la source de donnees
        Private IODonnees As String = ""

        'Libraire de sortie
        Private mLibOut As String = "WORK"
        ''' <summary>
        ''' Default output table name. With mLibOut it forms the TabOut target, "WORK._GEOCODE"
        ''' unless the dialog changes it, and the path returned by FichierSELRAZO.
        ''' </summary>
        Private mFicOut As String = "_GEOCODE"

        ''' <summary>
        ''' Chosen matching mode, CommuneCP by default. It decides which dialog option starts
        ''' selected and which lines GenereSyntaxe writes.
        ''' </summary>
        Private mJoint As TypeJoin = TypeJoin.CommuneCP

        ''' <summary>
        ''' Names of source variables. V1 is the commune or commune code; V2 is the postal code or
        ''' department. IsValide requires both to exist in the source, even for modes that only
        ''' write V1.
        ''' </summary>
        Private V1 As String
        Private V2 As String

        ''' <summary>
        ''' Written as the Pays line of every generated procedure. The dialog shows it but does not
        ''' write it back.
        ''' </summary>
        Private Pays As String = "FRANCE"


        ''' <summary>
        ''' Only the tool kind, label, icon file and group are set here; the source key stays empty
        ''' until SetLienIN links one.
        ''' </summary>
        Public Sub New()
            Outil = TypeOutil.Geocodage
            Label = "Geocodage"
            FichierIcon = "NuagePoints.mis"
            Groupe = GroupeOutil.Jointurable
        End Sub

        ''' <summary>
        ''' The key may be "" or stale, so callers check Parent.CleExiste(IODonnees) before calling
        ''' this.
        ''' </summary>
        Private Function GetIODonnees() As IJointurable
            Return CType(Parent(IODonnees), IJointurable)
        End Function

        ''' <summary>
        ''' Affiche une fenetre de saisie des proprietes
        ''' </summary>
        ''' <remarks></remarks>
        Public Overloads Overrides Sub SetProprietes()
            ' Returns without a dialog when no source is linked or the source has no variable
            ' list, because the dialog is built from that list.
            If Not Parent.CleExiste(IODonnees) Then Exit Sub

            If GetIODonnees.Variables Is Nothing Then Exit Sub
            Dim Fm As New Formes.MMTChoixCOMMCP(GetIODonnees.Variables)

            ' Turns on the one dialog flag that matches the current mode, so the dialog opens on
            ' the saved choice.
            Select Case mJoint
                Case TypeJoin.CommuneDept
                    Fm.IsCOMMDEPT = True
                Case TypeJoin.CodeCommune
                    Fm.IsCODECOMM = True
                Case TypeJoin.Commune
                    Fm.IsCOMM = True
                Case TypeJoin.CommuneCP
                    Fm.IsCOMMCP = True
            End Select




            Fm.LPays.Text = Pays
            Fm.TOut.Nom.Text = mFicOut

            Fm.MmtSelectCOMMCP.TCommune.Text = V1
            Fm.MmtSelectCOMMCP.TCP.Text = V2

            If Fm.ShowDialog() Then

                ' The flags are read in a fixed order: CommuneDept, CommuneCP, Commune, then
                ' CodeCommune. The first one set wins, and if none is set mJoint keeps its old
                ' value.
                If Fm.IsCOMMDEPT Then
                    mJoint = TypeJoin.CommuneDept
                ElseIf Fm.IsCOMMCP Then
                    mJoint = TypeJoin.CommuneCP
                ElseIf Fm.IsCOMM Then
                    mJoint = TypeJoin.Commune
                ElseIf Fm.IsCODECOMM Then
                    mJoint = TypeJoin.CodeCommune
                End If

                ' The chosen variable names and output name are saved, and the label shows the
                ' output name.
                V1 = Fm.MmtSelectCOMMCP.TCommune.Text
                V2 = Fm.MmtSelectCOMMCP.TCP.Text
                mFicOut = Fm.TOut.Nom.Text
                Label = mFicOut
            End If

            ' Runs whatever the dialog result was.
            Fm.Close()
            Fm.Dispose()
        End Sub

        ''' <summary>
        ''' Returns "" while IsValide is false. Otherwise the output order is: upstream code,
        ''' optional _TEMP1 declaration, the GEOCODAGE block, optional _TEMP1 erase.
        ''' </summary>
        Public Function GenereSyntaxe() As String
            Dim Res As String = ""

            If Me.IsValide Then

                Dim Jointeur As IJointurable
                Dim Libr As String
                Dim [Lib] As String
                Dim Fic As String

                Jointeur = GetIODonnees()
                ' Upstream tools with an IsCodeAlreadySent guard, like this one, return "" once
                ' already emitted, so shared upstream code is not repeated.
                Res = Jointeur.GetSyntaxe

                ' The blank-line separator is added only when the upstream tool emitted something.
                If Not Res = "" Then
                    Res &= vbCrLf & vbCrLf
                End If

                Dim CodeInit As String
                Dim CodeEnd As String
                Dim CodeTable As String
                Dim CodeTabOut As String
                Dim CodePays As String
                Dim Commune As String
                Dim CP As String
                Dim CodePostal As String
                Dim CodeCom As String
                Dim Dept As String

                'IO Donnees
                Dim IsFind As Boolean
                IsFind = False

                ' Every piece starts empty, so the checks below can leave out lines that the
                ' chosen mode does not use.
                [Lib] = ""
                CodeInit = ""
                CodeEnd = ""
                CodeCom = ""
                Commune = ""
                CP = ""
                CodePostal = ""
                CodeTable = ""
                CodeTabOut = ""
                CodePays = ""
                Dept = ""

                ''Donnee en entree
                If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(Jointeur.FichierSELRAZO.Substring(0, Jointeur.FichierSELRAZO.LastIndexOf("\"))) Then
                    ' The source folder is not a registered library, so it is declared as _TEMP1.
                    ' For "C:\d\ventes.selrazo" the Chem line is "C:\d".
                    CodeInit = "Proc LIB ;" & vbCrLf
                    CodeInit &= "  Nom _TEMP1 ;" & vbCrLf
                    CodeInit &= "  Chem " & GetIODonnees.FichierSELRAZO.Substring(0, Jointeur.FichierSELRAZO.LastIndexOf("\")) & " ;" & vbCrLf
                    CodeInit &= "Finproc ;" & vbCrLf & vbCrLf
                    ' The table reference then uses _TEMP1 as its library.
                    [Lib] = "_TEMP1"

                    'Le code de fin pour la table
                    CodeEnd = "Proc LIB ;" & vbCrLf
                    ' Erases the temporary library after the procedure. It ends without the blank
                    ' lines the other blocks add.
                    CodeEnd &= "  Nom _TEMP1 ;" & vbCrLf
                    CodeEnd &= "  Efface ;" & vbCrLf
                    CodeEnd &= "Finproc ;"
                Else
                    ' The folder is a registered library, so its configured name is used and no
                    ' declaration or erase is emitted.
                    [Lib] = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(Jointeur.FichierSELRAZO.Substring(0, Jointeur.FichierSELRAZO.LastIndexOf("\")))
                End If

                ' Strips the folder and extension: "C:\d\ventes.selrazo" gives "ventes". The path
                ' needs a backslash and the name a dot, otherwise Substring receives -1 and
                ' throws.
                Fic = Jointeur.FichierSELRAZO.Substring(Jointeur.FichierSELRAZO.LastIndexOf("\") + 1)
                Fic = Fic.Substring(0, Fic.LastIndexOf("."))
                ' Example: "  Table '_TEMP1.ventes' ;".
                CodeTable = "  Table '" & [Lib] & "." & Fic & "' ;"

                ''Sorties

                Select Case mJoint

                    ' The matching mode picks the Type line and the variable lines. CodeCommune
                    ' puts its line in the Commune slot, while Commune and CommuneCP use the CP
                    ' slot for "Commune V1". CommuneDept emits no Type line at all. With
                    ' CommuneCP, V1 = VILLE and V2 = CP, the block gets "Type
                    ' Commune_et_CodePostal", "Pays FRANCE", "Commune VILLE", "CodePostal CP".
                    Case TypeJoin.CodeCommune
                        CodeCom = "  Type CodeCommune ; "
                        Commune = "  CodeCommune " & V1 & " ;"

                    Case TypeJoin.Commune
                        CodeCom = "  Type Commune ; "
                        CP = "  Commune " & V1 & " ;"

                    Case TypeJoin.CommuneCP
                        CodeCom = "  Type Commune_et_CodePostal ; "
                        CP = "  Commune " & V1 & " ;"
                        CodePostal = "  CodePostal " & V2 & " ;"

                    Case TypeJoin.CommuneDept
                        CP = "  Commune " & V1 & " ;"
                        Dept = "  Departement " & V2 & " ;"

                End Select

                ' Output target. With the defaults it is "  TabOut WORK._GEOCODE ;".
                CodeTabOut = "  TabOut " & mLibOut & "." & mFicOut & " ;"


                CodePays = "  Pays " & Pays & " ;"


                Res &= CodeInit

                ' Inside the block the lines go in a fixed order: table, type, country, commune
                ' fields, postal or department field, then output.
                Res &= "Proc GEOCODAGE ;" & vbCrLf
                If CodeTable <> "" Then Res &= CodeTable & vbCrLf
                If CodeCom <> "" Then Res &= CodeCom & vbCrLf
                Res &= CodePays & vbCrLf
                If Commune <> "" Then Res &= Commune & vbCrLf
                If CP <> "" Then Res &= CP & vbCrLf
                If CodePostal <> "" Then Res &= CodePostal & vbCrLf
                If Dept <> "" Then Res &= Dept & vbCrLf
                If CodeTabOut <> "" Then Res &= CodeTabOut & vbCrLf
                ' A blank line follows Finproc, then the optional erase of _TEMP1.
                Res &= "Finproc ;" & vbCrLf & vbCrLf

                Res &= CodeEnd
            End If

            Return Res
        End Function

        ''' <summary>
        ''' Indique si l'objet possede une syntaxe valide
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Overrides Function HasSyntaxe() As Boolean
            ' Gives the same result as IsValide: there is code to emit exactly when the step is
            ' valid.
            If Me.IsValide Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Verifie la validite des proprietes
        ''' La validite se base uniquement sur la variable commune1 et commune 2 
        ''' et sur la source de donnees
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Overrides Function IsValide() As Boolean
            ' Valid only when all of these hold: the source key resolves, the source has
            ' variables, V1 and V2 both exist in it, mFicOut is non-empty, and mLibOut is a
            ' registered library name.
            If Me.Parent.CleExiste(IODonnees) Then
                If Not GetIODonnees.Variables Is Nothing Then 'Verification sur la variable Variables
                    If GetIODonnees.Variables.VariableExiste(V1) AndAlso _
                       GetIODonnees.Variables.VariableExiste(V2) AndAlso _
                       mFicOut <> "" AndAlso _
                       Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(mLibOut) Then

                        Return True
                    End If
                End If
            End If
            Return False
        End Function

        ''' <summary>
        ''' Checks the same conditions in the same order as IsValide and throws on the first one
        ''' that fails, naming the missing variable or library.
        ''' </summary>
        Public Overloads Overrides Sub CatchException()
            If Not Me.Parent.CleExiste(IODonnees) Then _
            Throw New MyTransformerException("Aucune source de données n'est reliée à l'objet.", Me)

            If GetIODonnees.Variables Is Nothing Then _
            Throw New MyTransformerException("Les propriétés de la source de données ne sont pas définies.", Me)

            If Not GetIODonnees.Variables.VariableExiste(V1) Then _
            Throw New MyTransformerException("La variable " & V1 & " n'appartient pas à la source de données.", Me)

            If Not GetIODonnees.Variables.VariableExiste(V2) Then _
            Throw New MyTransformerException("La variable " & V2 & " n'appartient pas à la source de données.", Me)

            If mFicOut = "" Then _
            Throw New MyTransformerException("Aucun fichier de sortie n'est spécifié.", Me)

            If Not Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(mLibOut) Then _
            Throw New MyTransformerException("La librairie " & mLibOut & " n'existe pas.", Me)
        End Sub

#Region "Propagation de liens"

        ''' <summary>
        ''' Accepte un lien uniquement de tpe Donnees
        ''' </summary>
        ''' <param name="IO"></param>
        ''' <param name="Affecte"></param>
        ''' <returns>Retourne vrai si le lien est autorise</returns>
        ''' <remarks></remarks>
        Friend Overloads Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
            ' Accepts only one Jointurable input. When Affecte is False it only reports whether
            ' the link would be allowed, without storing the key.
            If IO.Groupe = GroupeOutil.Jointurable Then
                If Not Me.Parent.CleExiste(IODonnees) Then
                    If Affecte Then
                        IODonnees = IO.Cle
                    End If
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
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
        ''' Supprime les préferences de l'objet
        ''' </summary>
        ''' <remarks></remarks>
        Friend Overloads Overrides Sub RemoveLienIn(ByVal IO As IOutil)

            ' Acts only when the removed input is Jointurable and a source is linked. The key is
            ' cleared only if it is the removed tool's key.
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

            ' The stored source key is also cleared when that same tool is removed as an output
            ' link.
            MyBase.RemoveLienOut(IO)
            If IO.Groupe = GroupeOutil.Jointurable AndAlso Me.Parent.CleExiste(IODonnees) Then
                If IODonnees = IO.Cle Then
                    IODonnees = ""
                End If
            End If

        End Sub


#End Region

        ''' <summary>
        ''' Serialisation des variables
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)

            ' MySerialiseur.GetMembres gives the fields to restore, each read under its own name.
            ' A missing entry throws and is skipped, so the field keeps its initializer value (for
            ' example mLibOut "WORK"), because VB runs field initializers after MyBase.New.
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
        ''' Stores each field under its field name, the same keys the deserializing constructor
        ''' reads.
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
        ''' SELRAZO de sortie de l'outil
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Property FichierSELRAZO() As String Implements Interfaces.IJointurable.FichierSELRAZO
            Get
                ' Empty while the step is invalid. Otherwise "WORK._GEOCODE" with ".selrazo" is
                ' resolved by RenvoiFichier.
                Dim Res As String = ""
                If Me.IsValide Then
                    Res = RenvoiFichier(mLibOut & "." & mFicOut, ".selrazo", False)
                End If

                Return Res
            End Get
            Set(ByVal Value As String)

            End Set
        End Property

        ''' <summary>
        ''' Renvoie la syntaxe 
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overloads Overrides Function GetSyntaxe() As String Implements IJointurable.GetSyntaxe
            ' The first valid call sets IsCodeAlreadySent before generating. Later calls return ""
            ' while the flag stays set, so a source feeding several tools emits its code once.
            If IsValide AndAlso Not Me.IsCodeAlreadySent Then
                Me.IsCodeAlreadySent = True
                Return GenereSyntaxe()
            End If
            Return ""
        End Function


        ''' <summary>
        ''' The setter ignores its value; the list is always derived from the linked source.
        ''' </summary>
        Public Overloads Property Variables() As MyVariables Implements IJointurable.Variables
            Get
                If Me.Parent.CleExiste(IODonnees) Then

                    If Not GetIODonnees.Variables Is Nothing Then
                        ' LONGITUDE and LATITUDE are added as DOUBLE with format "0.00" only when
                        ' missing. They go into the object the source returned, not into a new
                        ' list built here.
                        Dim Result As MyVariables = GetIODonnees.Variables
                        If Not Result.VariableExiste("LONGITUDE") Then _
                        Result.Add("LONGITUDE", TypeDeVariable.DOUBLE, "0.00", "")
                        If Not Result.VariableExiste("LATITUDE") Then _
                        Result.Add("LATITUDE", TypeDeVariable.DOUBLE, "0.00", "")
                        Return Result
                    End If
                End If
                Return Nothing
            End Get
            Set(ByVal Value As MyVariables)

            End Set
        End Property

        ''' <summary>
        ''' Copies the tool's own settings and its base state. Fils, Peres and DicoFond are cloned,
        ''' while Oc is set to the same Parent, so the copy lives in the same graph under the same
        ''' Cle.
        ''' </summary>
        Public Overloads Overrides Function Clone() As Object
            Dim Sauv As New MyOutilGeocodage

            Sauv.IODonnees = IODonnees

            Sauv.mLibOut = mLibOut
            Sauv.mFicOut = mFicOut
            Sauv.mJoint = mJoint
            Sauv.V1 = V1
            Sauv.V2 = V2
            Sauv.Pays = Pays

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

    End Class
#End Region

End Namespace

' Defines two tools for a graph of linked tools held by Parent and addressed by key (Cle).
' MyOutilImportXLS takes an Excel file through two dialogs, stores the script text the import form
' builds, and exposes the output table's path and variables to downstream tools. MyOutilRegression
' links to one such upstream tool and builds a script in this order: the upstream code, an
' optional temporary library, a REG procedure that writes residuals, a step keeping only the
' identifier and RESIDUS, then a left join of those residuals back onto the source table. Both
' classes share the base IsCodeAlreadySent flag: the regression returns its code only while that
' flag is unset. Both save and restore through the field list from MySerialiseur.GetMembres.
Imports Selrazo.Projet.Interfaces
Imports SELRAZO.Config.Serialisation
Imports Selrazo.Parseur
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Fonctions
Imports Selrazo.Carte.CarFonctions
Imports System.Reflection
Imports Selrazo.Carte.Symboles
Imports System.Drawing
Imports Selrazo.Projet.Formes.Stats
Imports Selrazo.Projet.Outils
Imports Selrazo.Data
Imports Selrazo.Data.Formes.Variables
Imports Selrazo.Windows.Forms.Librairies
Imports Selrazo.Projet.Formes
Imports System.IO


Namespace Outils
    ''' <summary>
    ''' Import tool: its whole state comes from the dialogs in SetProprietes, and it is valid only
    ''' when script text exists and the output library is registered.
    ''' </summary>
    <Serializable()> Public Class MyOutilImportXLS
        Inherits MyOutilFactory
        Implements IJointurable

        ''' <summary>
        ''' Script text returned by the import form; an empty value means the tool is not
        ''' configured, and IsValide, CatchException and FichierSELRAZO all test its length.
        ''' </summary>
        Dim Syntaxe As String = ""
        ''' <summary>
        ''' Table part of the output name "LIB.TABLE"; the FichierSELRAZO setter overwrites only
        ''' this part.
        ''' </summary>
        Dim mFichierOUT As String
        ''' <summary>
        ''' Library part of the output name; FichierSELRAZO returns "" when no library of this name
        ''' is registered.
        ''' </summary>
        Dim mLibrOUT As String
        ''' <summary>
        ''' Variables read from the output table when the tool is configured; the Variables property
        ''' returns this field as it is.
        ''' </summary>
        Dim mVars As MyVariables

        Sub New()
            Outil = TypeOutil.ImportXLS
            Label = "Import XLS"
            FichierIcon = "ImportXLS.bmp"
            Groupe = Declarations.GroupeOutil.Jointurable
        End Sub

        ''' <summary>
        ''' Shows a file picker and then the import form; fields change only if both dialogs return
        ''' OK and the form reports IsValide, otherwise the previous settings stay.
        ''' </summary>
        Public Overrides Sub SetProprietes()
            Dim mImport As New OpenFile()
            mImport.Filter = LANGMESSAGES.GetStringByNumber("Filtre.7")
            If mImport.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Dim FrmImportXLS As New DonneesImportExcel(mImport.FileName)
                If FrmImportXLS.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                    If FrmImportXLS.IsValide = True Then

                        Syntaxe = FrmImportXLS.GetSyntaxe

                        ' The output name is split on dots, keeping the first and last pieces,
                        ' e.g. "WORK.CLIENTS" gives library "WORK" and table "CLIENTS"; a name
                        ' with no dot puts the whole string in both fields.
                        Dim mSortie() As String = FrmImportXLS.FichierSELRAZOSortie.Split("."c)
                        mLibrOUT = mSortie(0)
                        mFichierOUT = mSortie(mSortie.Length - 1)
                        Dim mTable As New MyTable
                        ' The variable list is read from the table file at the moment of
                        ' configuration, so later changes to that file are not reflected until the
                        ' dialog is run again.
                        mTable.Fichier = RenvoiFichier(FrmImportXLS.FichierSELRAZOSortie, ".selrazo", False)
                        mVars = mTable.VariablesAttributs

                        ' The node label comes from the path of the picked Excel file, not from
                        ' the output table name.
                        Me.Label = Get_Librairie_Dot_Nom_FromFile(mImport.FileName)
                    End If
                End If
                ' Reached whenever the file picker returned OK, whatever the import form returned.
                FrmImportXLS.Close()
            End If
        End Sub

        ''' <summary>
        ''' Returns the stored text on every call, even after the flag is set, and marks the code as
        ''' sent for the shared flag.
        ''' </summary>
        Public Overrides Function GetSyntaxe() As String Implements IJointurable.GetSyntaxe
            IsCodeAlreadySent = True
            Return Syntaxe
        End Function


        ''' <summary>
        ''' Same result as IsValide.
        ''' </summary>
        Public Overrides Function HasSyntaxe() As Boolean
            If IsValide() = True Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' The second test also checks that the output library is registered, because
        ''' FichierSELRAZO returns "" when it is not.
        ''' </summary>
        Public Overrides Function IsValide() As Boolean
            If Syntaxe.Length > 0 AndAlso FichierSELRAZO <> "" Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Checks the same conditions as IsValide in the same order and raises a message for the
        ''' first one that fails.
        ''' </summary>
        Public Overrides Sub CatchException()
            If Syntaxe.Length = 0 Then
                Throw New MyTransformerException("Les propriétés de l'objet ne sont pas définies.", Me)
            End If

            If FichierSELRAZO = "" Then
                Throw New MyTransformerException("Vérifiez que la librairie " & mLibrOUT & " existe.", Me)
            End If
        End Sub

        Friend Overrides Function HasChild() As Boolean
            If Fils.Count > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' The getter rebuilds the path from library and table on each read, so registering or
        ''' removing the library changes the result without touching this object.
        ''' </summary>
        Public Property FichierSELRAZO As String Implements IJointurable.FichierSELRAZO
            Get
                If Syntaxe.Length > 0 AndAlso Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(mLibrOUT) Then
                    Return RenvoiFichier(mLibrOUT & "." & mFichierOUT, ".selrazo", False)
                Else
                    Return ""
                End If
            End Get
            Set(ByVal value As String)
                mFichierOUT = value
            End Set
        End Property

        Public Property Variables() As MyVariables Implements Interfaces.IJointurable.Variables
            Get
                Return mVars
            End Get
            Set(ByVal Value As MyVariables)
                mVars = Value
            End Set
        End Property

        ''' <summary>
        ''' Restores each field returned by GetMembres by name; a field whose stored value is
        ''' missing or of the wrong type is skipped silently and keeps its initial value.
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Dim mType As Type = Me.GetType
            Dim mMembres As ArrayList = MySerialiseur.GetMembres(mType)
            For Each mInfo As FieldInfo In mMembres
                Try
                    mInfo.SetValue(Me, info.GetValue(mInfo.Name, mInfo.FieldType))
                Catch ex As Exception

                End Try
            Next
        End Sub

        ''' <summary>
        ''' Writes the same member list under the same names that the deserialization constructor
        ''' reads back.
        ''' </summary>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            Dim mType As Type = Me.GetType
            Dim mMembres As ArrayList = MySerialiseur.GetMembres(mType)
            For Each mInfo As FieldInfo In mMembres
                info.AddValue(mInfo.Name, mInfo.GetValue(Me))
            Next
        End Sub

        ''' <summary>
        ''' Builds a copy that stays in the same Parent, with the same key and the same sent flag;
        ''' mVars is copied only when it is set.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim mOutil As New MyOutilImportXLS

            If mVars IsNot Nothing Then
                mOutil.mVars = mVars.Clone
            End If

            mOutil.Syntaxe = Syntaxe
            mOutil.mFichierOUT = mFichierOUT
            mOutil.mLibrOUT = mLibrOUT
            mOutil.Oc = Parent
            mOutil.Cle = Cle
            mOutil.Fils = Fils.Clone
            mOutil.Peres = Peres.Clone
            mOutil.Label = Label
            mOutil.DicoFond = DicoFond.Clone
            mOutil.Position = Position
            mOutil.TailleIcon = TailleIcon
            mOutil.Opacite = Opacite
            mOutil.Police = Police
            mOutil.Groupe = Groupe
            mOutil.IsCodeAlreadySent = IsCodeAlreadySent
            Return mOutil
        End Function
    End Class

    ''' <summary>
    ''' Regression tool: the input is one upstream tool whose key is in IODonnees, and the output is
    ''' the source table extended with a RESIDUS column.
    ''' </summary>
    <Serializable()> Public Class MyOutilRegression
        Inherits MyOutilFactory
        Implements IJointurable

        ''' <summary>
        ''' Key of the upstream tool in Parent; "" means no input is linked.
        ''' </summary>
        Dim IODonnees As String = "" '"Nom de l'outil en entrée
        ''' <summary>
        ''' Output library; neither the form nor any other member of this class changes it, so only
        ''' Clone and deserialization copy it.
        ''' </summary>
        Dim mLibOut As String = "WORK"
        ''' <summary>
        ''' Output table name, edited through the form; when it is empty, GenereSyntaxe falls back
        ''' to WORK._RESIDUS.
        ''' </summary>
        Dim mFicOut As String = "_RESIDUS"
        ''' <summary>
        ''' Names placed after "X" in the REG procedure; IsValide needs this list or LMOD to be
        ''' non-empty.
        ''' </summary>
        Dim LX As New ArrayList
        ''' <summary>
        ''' Names placed after "Mod" in the REG procedure.
        ''' </summary>
        Dim LMOD As New ArrayList
        Dim LIndi As String          'Stocke le nom de l'identificateur
        Dim LY As String             'Stocke le nom de la variable à estimer
        ''' <summary>
        ''' When False, GenereSyntaxe adds a "NoInt" statement to the REG procedure.
        ''' </summary>
        Dim IsConstante As Boolean = True

        Sub New()
            Outil = TypeOutil.Regression
            Label = "Régression"
            FichierIcon = "Residus.mis"
            Groupe = Declarations.GroupeOutil.Jointurable
        End Sub

#Region "CONNECTION"
        ''' <summary>
        ''' Callers check Parent.CleExiste(IODonnees) first; the cast fails for a tool that does not
        ''' implement IJointurable, and SetLienIN accepts only Jointurable-group tools.
        ''' </summary>
        Private Function GetIODonnees() As IJointurable
            Return DirectCast(Parent(IODonnees), IJointurable)
        End Function
#End Region

#Region "PROPRIETES"

        ''' <summary>
        ''' Opens the form only when the input is linked and has an output file; the form is filled
        ''' from the current fields so reopening it edits the existing settings.
        ''' </summary>
        Public Overrides Sub SetProprietes()
            If Parent.CleExiste(IODonnees) Then
                If GetIODonnees.FichierSELRAZO <> "" Then
                    Dim mForm As New REG

                    mForm.Variables = GetIODonnees.Variables
                    mForm.StatREG1.TOut.Nom.Text = mFicOut

                    'Mise à jour des variables
                    Dim I As Integer
                    For I = 0 To LX.Count - 1
                        mForm.StatREG1.LVar.Items.Add(LX.Item(I))
                    Next

                    For I = 0 To LMOD.Count - 1
                        mForm.StatREG1.LMod.Items.Add(LMOD.Item(I))
                    Next

                    mForm.StatREG1.Ind.Text = LIndi
                    mForm.StatREG1.VReg.Text = LY
                    mForm.StatREG1.IsConst.Checked = IsConstante

                    If mForm.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                        mFicOut = mForm.StatREG1.TOut.Nom.Text
                        Me.Label = mFicOut

                        'Mise à jour des variables
                        LX.Clear()
                        For I = 0 To mForm.StatREG1.LVar.Items.Count - 1
                            LX.Add(mForm.StatREG1.LVar.Items.Item(I).Text)
                        Next

                        LMOD.Clear()
                        For I = 0 To mForm.StatREG1.LMod.Items.Count - 1
                            LMOD.Add(mForm.StatREG1.LMod.Items.Item(I).Text)
                        Next

                        LIndi = mForm.StatREG1.Ind.Text
                        LY = mForm.StatREG1.VReg.Text
                        IsConstante = mForm.StatREG1.IsConst.Checked
                    End If

                    mForm.Close()
                End If
            Else

                ' Shown when no input tool is linked; nothing changes.
                MsgBox("Vérifiez le lien de la source de données", vbInformation, "Statistiques descriptives")

            End If
        End Sub

        ''' <summary>
        ''' Returns "" unless IsValide passes; otherwise it puts the upstream code first so the
        ''' upstream table exists before REG reads it.
        ''' </summary>
        Public Function GenereSyntaxe() As String
            Dim FS As String = ""

            If IsValide() = True Then
                ' For an upstream regression this is "" once its code has been sent, so the
                ' upstream steps appear only once in a run.
                FS &= GetIODonnees.GetSyntaxe

                'Récupère les infos sur le fichier à traiter
                Dim Fi As New FileInfo(GetIODonnees.FichierSELRAZO)
                Dim Lib1 As Boolean = False
                Dim NomLib1 As String
                ' A directory already registered as a library is used by its name; otherwise the
                ' script declares it as _TEMP1 and removes it at the end.
                If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.PathExist(Fi.Directory.FullName) Then
                    NomLib1 = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Nom(Fi.Directory.FullName)
                Else
                    Lib1 = True
                    NomLib1 = "_TEMP1"
                    FS &= "Proc LIB ;" & vbCrLf
                    FS &= "  Chem " & Fi.Directory.FullName & " ;" & vbCrLf
                    FS &= "  Nom _TEMP1 ;" & vbCrLf
                    FS &= "Finproc ;" & vbCrLf & vbCrLf
                End If

                AddCode(FS, "Proc REG ;")

                ' Short counters overflow if a list holds more than 32767 names.
                Dim I, J As Short
                AddCode(FS, "  Table " & NomLib1 & "." & Fi.Name & " ;")
                AddCode(FS, "  Ind " & LIndi & " ;")
                AddCode(FS, "  Y " & LY & " ;")
                ' X and Mod share one statement closed by the single ";" below, e.g. X = {a,b} and
                ' Mod = {c} give "  X a b   Mod c ;".
                If LX.Count > 0 Then
                    FS &= "  X "
                    For I = 0 To LX.Count - 1
                        FS += LX.Item(I) + " "
                    Next
                End If
                If LMOD.Count > 0 Then
                    FS &= "  Mod "
                    For J = 0 To LMOD.Count - 1
                        FS += LMOD.Item(J) + " "
                    Next
                End If

                FS &= ";" & vbCrLf
                If Not IsConstante Then
                    AddCode(FS, "  NoInt ;")
                End If

                ' An empty table name sends the residuals to WORK._RESIDUS instead of mLibOut.
                If mFicOut <> "" Then
                    AddCode(FS, "  Sorties Residus = '" & mLibOut & "." & mFicOut & "' ;")
                Else
                    AddCode(FS, "  Sorties Residus = 'WORK._RESIDUS' ;")
                End If
                AddCode(FS, "FinProc ;")
                ' The residual table is cut to the identifier and RESIDUS, then the source table
                ' is left-joined with it on the identifier and the result replaces the residual
                ' table, so every source row is kept with its residual.
                If mFicOut <> "" Then
                    AddCode(FS, "Tab " & mLibOut & "." & mFicOut & " ;")
                    AddCode(FS, "  Ouvre " & mLibOut & "." & mFicOut & " ;")
                    AddCode(FS, "  Keep " & LIndi & " RESIDUS ;")
                    AddCode(FS, "Fintab ;")
                    AddCode(FS, "Proc JOINTURE ;")
                    AddCode(FS, "  Table1 " & NomLib1 & "." & Fi.Name & " ;")
                    AddCode(FS, "  Table2 " & mLibOut & "." & mFicOut & " ;")
                    AddCode(FS, "  TabOut " & mLibOut & "." & mFicOut & " ;")
                    AddCode(FS, "  Type LEFTJOIN ;")
                    AddCode(FS, "  By " & LIndi & " ;")
                    AddCode(FS, "Finproc ;")
                    AddCode(FS, "")

                Else
                    AddCode(FS, "Tab WORK._RESIDUS ;")
                    AddCode(FS, "  Ouvre WORK._RESIDUS ;")
                    AddCode(FS, "  Keep " & LIndi & " RESIDUS ;")
                    AddCode(FS, "Fintab ;")
                    AddCode(FS, "Proc JOINTURE ;")
                    AddCode(FS, "  Table1 " & NomLib1 & "." & Fi.Name & " ;")
                    AddCode(FS, "  Table2 WORK._RESIDUS ;")
                    AddCode(FS, "  TabOut WORK._RESIDUS ;")
                    AddCode(FS, "  Type LEFTJOIN ;")
                    AddCode(FS, "  By " & LIndi & " ;")
                    AddCode(FS, "Finproc ;")
                    AddCode(FS, "")
                End If

                ' The temporary library is removed only after the join, its last use.
                If Lib1 Then
                    FS &= "Proc LIB ;" & vbCrLf
                    FS &= "  Nom _TEMP1 ;" & vbCrLf
                    FS &= "  Efface ;" & vbCrLf
                    FS &= "Finproc ;" & vbCrLf & vbCrLf
                End If

            End If
            Return FS
        End Function

        ''' <summary>
        ''' Builds the full script, including the upstream GetSyntaxe call and any state that call
        ''' changes; when the script is empty the function ends without a Return and gives the
        ''' default False.
        ''' </summary>
        Public Overrides Function HasSyntaxe() As Boolean
            If GenereSyntaxe() <> "" Then
                Return True
            End If
        End Function

        ''' <summary>
        ''' True only when the input is linked, the name lists and the identifier and Y are set,
        ''' every name exists among the input's variables, and the output library is registered.
        ''' </summary>
        Public Overrides Function IsValide() As Boolean

            'Si une des sources de données n'est pas renseignée
            If Parent.CleExiste(IODonnees) = False Then
                Return False
            End If

            ' An unset LIndi or LY (Nothing) compares equal to "" in Visual Basic, so a tool that
            ' was never configured fails here.
            If ((LX.Count + LMOD.Count) = 0 Or LIndi = "" Or LY = "") Then
                Return False
            End If

            ' Each chosen name must exist among the variables the upstream tool exposes now, so
            ' renaming a column upstream makes this tool invalid.
            Dim mVariables As MyVariables = GetIODonnees.Variables

            Dim I As Integer

            For I = 0 To LX.Count - 1
                If mVariables.VariableExiste(LX.Item(I)) = False Then
                    Return False
                End If
            Next

            For I = 0 To LMOD.Count - 1
                If mVariables.VariableExiste(LMOD.Item(I)) = False Then
                    Return False
                End If
            Next

            If mVariables.VariableExiste(LIndi) = False Then
                Return False
            End If
            If mVariables.VariableExiste(LY) = False Then
                Return False
            End If

            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(mLibOut) = False Then
                Return False
            End If

            Return True
        End Function

        ''' <summary>
        ''' Checks the same conditions as IsValide in the same order, and raises a message that
        ''' names the first failing variable or library.
        ''' </summary>
        Public Overrides Sub CatchException()
            'Si une des sources de données n'est pas renseignée
            If Parent.CleExiste(IODonnees) = False Then
                Throw New MyTransformerException("Aucune source de données n'est relié à l'objet.", Me)
            End If

            If ((LX.Count + LMOD.Count) = 0 Or LIndi = "" Or LY = "") Then
                Throw New MyTransformerException("Les propriétés de l'objet ne sont pas définies.", Me)
            End If

            Dim mVariables As MyVariables = GetIODonnees.Variables

            Dim I As Integer

            For I = 0 To LX.Count - 1
                If mVariables.VariableExiste(LX.Item(I)) = False Then
                    Throw New MyTransformerException("La variable " & CStr(LX.Item(I)) & " n'existe pas.", Me)
                End If
            Next

            For I = 0 To LMOD.Count - 1
                If mVariables.VariableExiste(LMOD.Item(I)) = False Then
                    Throw New MyTransformerException("La variable " & CStr(LMOD.Item(I)) & " n'existe pas.", Me)
                End If
            Next

            If mVariables.VariableExiste(LIndi) = False Then
                Throw New MyTransformerException("La variable " & LIndi & " n'existe pas.", Me)
            End If
            If mVariables.VariableExiste(LY) = False Then
                Throw New MyTransformerException("La variable " & LY & " n'existe pas.", Me)
            End If

            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.Libs.NomExist(mLibOut) = False Then
                Throw New MyTransformerException("La librairie " & mLibOut & " n'existe pas.", Me)
            End If
        End Sub

        ''' <summary>
        ''' Accepts only Jointurable-group tools, and only while IODonnees names no existing key;
        ''' with Affecte False the link is only tested and IODonnees is not changed. Any other case
        ''' returns the default False.
        ''' </summary>
        Friend Overrides Function SetLienIN(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
            If IO.Groupe = Declarations.GroupeOutil.Jointurable Then
                If Parent.CleExiste(IODonnees) = False Then
                    If Affecte = True Then
                        IODonnees = IO.Cle
                    End If
                    Return True
                End If
            End If
        End Function

        ''' <summary>
        ''' Any tool may take this one as input.
        ''' </summary>
        Friend Overrides Function SetLienOUT(ByVal IO As IOutil, ByVal Affecte As Boolean) As Boolean
            Return True
        End Function

        ''' <summary>
        ''' Calls the base removal only when the current input still exists, and clears IODonnees
        ''' only if the removed tool is that input.
        ''' </summary>
        Friend Overrides Sub RemoveLienIn(ByVal IO As IOutil)
            If IO.Groupe = Declarations.GroupeOutil.Jointurable Then
                If Parent.CleExiste(IODonnees) Then
                    MyBase.RemoveLienIn(IO)
                    If IODonnees = IO.Cle Then
                        IODonnees = ""
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Follows the same rule as RemoveLienIn for outgoing links.
        ''' </summary>
        Friend Overrides Sub RemoveLienOut(ByVal IO As IOutil)
            If IO.Groupe = Declarations.GroupeOutil.Jointurable Then
                If Parent.CleExiste(IODonnees) Then
                    MyBase.RemoveLienOut(IO)
                    If IODonnees = IO.Cle Then
                        IODonnees = ""
                    End If
                End If
            End If
        End Sub


        ''' <summary>
        ''' Path of the output table, or "" while the tool is invalid; the setter does nothing
        ''' because the path comes from mLibOut and mFicOut.
        ''' </summary>
        Public Property FichierSELRAZO() As String Implements IJointurable.FichierSELRAZO
            Get
                Dim FS As String = ""
                If IsValide() = True Then
                    FS = RenvoiFichier(mLibOut & "." & mFicOut, ".selrazo", False)
                End If
                Return FS
            End Get
            Set(ByVal value As String)

            End Set
        End Property

        ''' <summary>
        ''' Code is produced once until the shared flag is reset; later calls return "", so a table
        ''' read by several downstream tools is built only once.
        ''' </summary>
        Public Overrides Function GetSyntaxe() As String Implements IJointurable.GetSyntaxe
            If IsValide() AndAlso Not IsCodeAlreadySent Then
                IsCodeAlreadySent = True
                Return GenereSyntaxe()
            End If
            Return ""
        End Function


        ''' <summary>
        ''' The input's variables plus a Double RESIDUS column that takes the display format of Y;
        ''' an invalid tool returns an empty collection, and the setter does nothing.
        ''' </summary>
        Public Property Variables() As MyVariables Implements Interfaces.IJointurable.Variables
            Get
                Dim VS As New MyVariables
                If IsValide() Then
                    VS = GetIODonnees.Variables.Clone
                    ' The column is added to the clone, so the upstream tool's variable list is
                    ' not changed.
                    VS.Add("RESIDUS", MyVariable.TypeDeVariable.[Double], VS.Variable(LY).mFormat, "")
                End If
                Return VS
            End Get
            Set(ByVal Value As MyVariables)

            End Set
        End Property

        ''' <summary>
        ''' Restores fields by name as in the import tool; a missing value leaves the field at its
        ''' initializer, e.g. mLibOut stays "WORK".
        ''' </summary>
        Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Dim mType As Type = Me.GetType
            Dim mMembres As ArrayList = MySerialiseur.GetMembres(mType)
            For Each mInfo As FieldInfo In mMembres
                Try
                    mInfo.SetValue(Me, info.GetValue(mInfo.Name, mInfo.FieldType))
                Catch ex As Exception

                End Try
            Next
        End Sub

        ''' <summary>
        ''' Writes the GetMembres field list under the names the constructor above reads back.
        ''' </summary>
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.GetObjectData(info, context)
            Dim mType As Type = Me.GetType
            Dim mMembres As ArrayList = MySerialiseur.GetMembres(mType)
            For Each mInfo As FieldInfo In mMembres
                info.AddValue(mInfo.Name, mInfo.GetValue(Me))
            Next
        End Sub

        ''' <summary>
        ''' The copy keeps IODonnees, so it points to the same upstream key in the same Parent; the
        ''' name lists are cloned so later edits to one tool do not change the other.
        ''' </summary>
        Public Overrides Function Clone() As Object
            Dim mOutil As New MyOutilRegression

            mOutil.IODonnees = IODonnees '"Nom de l'outil
            mOutil.mLibOut = mLibOut
            mOutil.mFicOut = mFicOut
            mOutil.LX = LX.Clone
            mOutil.LMOD = LMOD.Clone
            mOutil.LIndi = LIndi          'Stocke le nom de l'identificateur
            mOutil.LY = LY             'Stocke le nom de la variable à estimer
            mOutil.IsConstante = IsConstante
            mOutil.Oc = Parent
            mOutil.Cle = Cle
            mOutil.Fils = Fils.Clone
            mOutil.Peres = Peres.Clone
            mOutil.Label = Label
            mOutil.DicoFond = DicoFond.Clone
            mOutil.Position = Position
            mOutil.TailleIcon = TailleIcon
            mOutil.Opacite = Opacite
            mOutil.Police = Police
            mOutil.Groupe = Groupe
            mOutil.IsCodeAlreadySent = IsCodeAlreadySent
            Return mOutil
        End Function
#End Region
    End Class
End Namespace

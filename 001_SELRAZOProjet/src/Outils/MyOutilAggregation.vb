' Defines a workflow tool that computes one descriptive statistic over chosen analysis variables,
' optionally grouped by class variables, from a single linked upstream data source. SetProprietes
' loads the current settings into a dialog and writes the user's choices back into the private
' fields. GenereSyntaxe turns those fields into a STAT procedure script; when the source folder is
' not a configured library, it wraps that procedure in a temporary library declaration and a
' matching deletion. GetSyntaxe hands the script out and then sets IsCodeAlreadySent.
' FichierSELRAZO and Variables describe the result table to downstream tools.
Imports Selrazo.Projet.Formes
Imports Selrazo.Projet.Interfaces
Imports Selrazo.Parseur
Imports Selrazo.Config
Imports System.Windows.Forms
Imports System.Runtime.Serialization
Imports Selrazo.Projet.Formes.Stats
Imports SELRAZO.Config.Serialisation

Namespace Outils
<Serializable()> _
Public Class MyOutilAggregation
    Inherits MyOutilFactory
    Implements IJointurable
    ''' <summary>
    ''' Key of the linked upstream tool within Parent, or empty when no source is linked; every
    ''' CleExiste check tests this key.
    ''' </summary>
    Private IODonnees As String = ""
    ''' <summary>
    ''' Only one statistic is kept at a time, and it defaults to SUM.
    ''' </summary>
    Private mStat As TypeStat = TypeStat.SUM
    ''' <summary>
    ''' Output library and table; after the dialog is confirmed, Label becomes their concatenation,
    ''' e.g. WORK._STATRES.
    ''' </summary>
    Private mLibOut As String = "WORK"
    Private mFicOut As String = "_STATRES"
    ''' <summary>
    ''' Analysis variable names, stored in the order the dialog list held them; this order drives
    ''' both the Var line and Variables.
    ''' </summary>
    Private LVar As New ArrayList
    ''' <summary>
    ''' Class (grouping) variable names, kept in dialog order.
    ''' </summary>
    Private LCla As New ArrayList
    ''' <summary>
    ''' Comma-separated quantiles, e.g. "25,50,75" produces the line "Quantile 25 50 75 ;".
    ''' </summary>
    Private LQ As String
    ''' <summary>
    ''' In the script, ET is written as STD, V as VAR, SKEW as SKEWNESS and KURT as KURTOSIS.
    ''' </summary>
    Private Enum TypeStat
        N
        SUM
        MEAN
        MIN
        MAX
        ET
        V
        SKEW
        KURT
        Q
    End Enum
    Public Sub New()
        Outil = Declarations.TypeOutil.Aggregation
        Label = "Aggregation"
        FichierIcon = "Aggregation.bmp"
        Groupe = Declarations.GroupeOutil.Jointurable
    End Sub

    Private Function GetIODonnees() As IJointurable
        Return CType(Parent(IODonnees), IJointurable)
    End Function
    ''' <summary>
    ''' Shows no message when the source is linked but reports an empty FichierSELRAZO; the message
    ''' appears only when no source is linked.
    ''' </summary>
    Public Overrides Sub SetProprietes()
        If Parent.CleExiste(IODonnees) Then
            If GetIODonnees.FichierSELRAZO <> "" Then
                Dim fDESC As New Descriptives
                fDESC.Variables = GetIODonnees.Variables
                fDESC.StatDESC1.TOut.Nom.Text = mFicOut
                Dim i As Integer
                For i = 0 To LVar.Count - 1
                    fDESC.StatDESC1.LVar.Items.Add(LVar(i))
                Next
                For i = 0 To LCla.Count - 1
                    fDESC.StatDESC1.LCla.Items.Add(LCla(i))
                Next
                ' Preselects the option that matches the stored statistic, and restores the
                ' quantile text for Q.
                Select Case mStat
                    Case TypeStat.N : fDESC.StatDESC1.N.Checked = True
                    Case TypeStat.ET : fDESC.StatDESC1.ET.Checked = True
                    Case TypeStat.KURT : fDESC.StatDESC1.KURT.Checked = True
                    Case TypeStat.MAX : fDESC.StatDESC1.MAX.Checked = True
                    Case TypeStat.MEAN : fDESC.StatDESC1.MEAN.Checked = True
                    Case TypeStat.MIN : fDESC.StatDESC1.MIN.Checked = True
                    Case TypeStat.Q : fDESC.StatDESC1.Q.Checked = True : fDESC.StatDESC1.LQ.Text = LQ
                    Case TypeStat.SKEW : fDESC.StatDESC1.SKEW.Checked = True
                    Case TypeStat.SUM : fDESC.StatDESC1.SUM.Checked = True
                    Case TypeStat.V : fDESC.StatDESC1.V.Checked = True
                End Select

                ' On cancel, no field changes; the dialog is closed and disposed in either case.
                If fDESC.ShowDialog = DialogResult.OK Then
                    mFicOut = fDESC.StatDESC1.TOut.Nom.Text
                    Label = mLibOut & "." & mFicOut

                    ' The tests run in sequence, so if several options were checked, the later
                    ' test wins, e.g. MEAN and MAX together give MAX.
                    If fDESC.StatDESC1.N.Checked = True Then mStat = TypeStat.N
                    If fDESC.StatDESC1.SUM.Checked = True Then mStat = TypeStat.SUM
                    If fDESC.StatDESC1.MEAN.Checked = True Then mStat = TypeStat.MEAN
                    If fDESC.StatDESC1.ET.Checked = True Then mStat = TypeStat.ET
                    If fDESC.StatDESC1.KURT.Checked = True Then mStat = TypeStat.KURT
                    If fDESC.StatDESC1.MAX.Checked = True Then mStat = TypeStat.MAX
                    If fDESC.StatDESC1.MIN.Checked = True Then mStat = TypeStat.MIN
                    If fDESC.StatDESC1.V.Checked = True Then mStat = TypeStat.V
                    ' On a single-line If, every colon-separated statement belongs to the If, so
                    ' LQ is read only for Q; a blank entry becomes "50".
                    If fDESC.StatDESC1.Q.Checked = True Then mStat = TypeStat.Q : LQ = fDESC.StatDESC1.LQ.Text : If LQ = "" Then LQ = "50"
                    ' Both lists are rebuilt wholesale from the dialog items' text.
                    LVar.Clear()
                    For i = 0 To fDESC.StatDESC1.LVar.Items.Count - 1
                        LVar.Add(fDESC.StatDESC1.LVar.Items(i).Text)
                    Next
                    LCla.Clear()
                    For i = 0 To fDESC.StatDESC1.LCla.Items.Count - 1
                        LCla.Add(fDESC.StatDESC1.LCla.Items(i).Text)
                    Next
                End If
                fDESC.Close()
                fDESC.Dispose()
            End If
        Else
            MsgBox("Vérifiez le lien de la source de données", MsgBoxStyle.Information, "Statistiques descriptives")
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string when IsValide fails. Otherwise it starts with the upstream script,
    ''' so that the steps producing the source come before this STAT procedure.
    ''' </summary>
    Public Function GenereSyntaxe() As String
        Dim Syntaxe As String = ""
        If IsValide() = True Then
            Syntaxe = GetIODonnees.GetSyntaxe
            If Syntaxe <> "" Then Syntaxe &= vbCrLf
            Dim FichSELRAZO As New System.IO.FileInfo(GetIODonnees.FichierSELRAZO)
            Dim TEMP1 As Boolean = False
            Dim LibIN As String
            ' A registered folder is referenced by its library name; any other folder is
            ' temporarily declared as _TEMP1.
            If Déclarations.CONFIG.GENERAL.mLibs.PathExist(FichSELRAZO.Directory.FullName) Then
                LibIN = Déclarations.CONFIG.GENERAL.mLibs.Nom(FichSELRAZO.Directory.FullName)
            Else
                TEMP1 = True
                LibIN = "_TEMP1"
                Syntaxe &= "Proc LIB ;" & vbCrLf
                Syntaxe &= "  Chem " & FichSELRAZO.Directory.FullName & " ;" & vbCrLf
                Syntaxe &= "  Nom _TEMP1 ;" & vbCrLf
                Syntaxe &= "Finproc ;" & vbCrLf & vbCrLf
            End If
            Declarations.AddCode(Syntaxe, "Proc STAT ;")
            ' FileInfo.Name keeps the file extension, so the table reference is the library name
            ' plus the full file name.
            Declarations.AddCode(Syntaxe, "  Table " & LibIN & "." & FichSELRAZO.Name & " ;")
            Dim i As Short
            ' The Class line is omitted when there are no class variables. The Var line is still
            ' written when LVar is empty, because IsValide accepts class variables alone.
            If LCla.Count > 0 Then
                Syntaxe &= "  Class "
                For i = 0 To LCla.Count - 1
                    Syntaxe += LCla(i) + " "
                Next
                Syntaxe &= ";" & vbCrLf
            End If
            Syntaxe &= "  Var "
            For i = 0 To LVar.Count - 1
                Syntaxe += LVar(i) + " "
            Next
            Syntaxe &= ";" & vbCrLf
            Select Case mStat
                Case TypeStat.N : Syntaxe &= "  Fonctions N ;" & vbCrLf
                Case TypeStat.ET : Syntaxe &= "  Fonctions STD ;" & vbCrLf
                Case TypeStat.KURT : Syntaxe &= "  Fonctions KURTOSIS ;" & vbCrLf
                Case TypeStat.MAX : Syntaxe &= "  Fonctions MAX ;" & vbCrLf
                Case TypeStat.MEAN : Syntaxe &= "  Fonctions MEAN ;" & vbCrLf
                Case TypeStat.MIN : Syntaxe &= "  Fonctions MIN ;" & vbCrLf
                Case TypeStat.Q
                    Dim L As String() = LQ.Split(","c)
                    Syntaxe &= "  Quantile "
                    Dim j As Short
                    For j = 0 To L.Length - 1
                        Syntaxe &= L(j) & " "
                    Next
                    Syntaxe &= ";" & vbCrLf
                Case TypeStat.SKEW : Syntaxe &= "  Fonctions SKEWNESS ;" & vbCrLf
                Case TypeStat.SUM : Syntaxe &= "  Fonctions SUM ;" & vbCrLf
                Case TypeStat.V : Syntaxe &= "  Fonctions VAR ;" & vbCrLf
            End Select
            ' An empty output table falls back to TEMP._STATRES, the same fallback the
            ' FichierSELRAZO getter uses.
            If mFicOut <> "" Then
                Declarations.AddCode(Syntaxe, "  TabOut " & mLibOut & "." & mFicOut & ";")
            Else
                Declarations.AddCode(Syntaxe, "  TabOut TEMP._STATRES;")
            End If

            Declarations.AddCode(Syntaxe, "FinProc ;")
            ' Deletes the temporary _TEMP1 library once the procedure has run, only when one was
            ' declared above.
            If TEMP1 = True Then
                Syntaxe &= "Proc LIB ;" & vbCrLf
                Syntaxe &= "  Nom _TEMP1 ;" & vbCrLf
                Syntaxe &= "  Efface ;" & vbCrLf
                Syntaxe &= "Finproc ;" & vbCrLf & vbCrLf
            End If
        End If
        Return Syntaxe
    End Function

    ''' <summary>
    ''' Builds the full script just to test whether it is non-empty; otherwise the function returns
    ''' the default False.
    ''' </summary>
    Public Overrides Function HasSyntaxe() As Boolean
        If GenereSyntaxe() <> "" Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' The same three conditions as CatchException: a linked source, at least one variable, and an
    ''' existing output library.
    ''' </summary>
    Public Overrides Function IsValide() As Boolean
        If Parent.CleExiste(IODonnees) = False Then Return False
        If LVar.Count + LCla.Count = 0 Then Return False
        If Déclarations.CONFIG.GENERAL.Libs.NomExist(mLibOut) = False Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Throws on the first failing condition, in the same order as IsValide, with a message naming
    ''' the problem.
    ''' </summary>
    Public Overrides Sub CatchException()
        If Parent.CleExiste(IODonnees) = False Then Throw New MyTransformerException("Aucune source de données n'est relié à l'objet.", Me)
        If LVar.Count + LCla.Count = 0 Then Throw New MyTransformerException("Les propriétés de l'objet ne sont pas définies.", Me)
        If Déclarations.CONFIG.GENERAL.Libs.NomExist(mLibOut) = False Then Throw New MyTransformerException("La librairie " & mLibOut & " n'existe pas.", Me)
    End Sub

    ''' <summary>
    ''' Accepts only a Jointurable tool, and only while no source is linked. With Affecte False, it
    ''' only reports whether the link would be allowed.
    ''' </summary>
    Friend Overrides Function SetLienIN(IO As IOutil, Affecte As Boolean) As Boolean
        If IO.Groupe = Declarations.GroupeOutil.Jointurable Then
            If Parent.CleExiste(IODonnees) = False Then
                If Affecte = True Then IODonnees = IO.Cle
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Any outgoing link is accepted.
    ''' </summary>
    Friend Overrides Function SetLienOUT(IO As IOutil, Affecte As Boolean) As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Clears the stored key only when the tool being removed is the current source.
    ''' </summary>
    Friend Overrides Sub RemoveLienIn(IO As IOutil)
        If IO.Groupe = Declarations.GroupeOutil.Jointurable Then
            If Parent.CleExiste(IODonnees) Then
                MyBase.RemoveLienIn(IO)
                If IODonnees = IO.Cle Then IODonnees = ""
            End If
        End If
    End Sub

    Friend Overrides Sub RemoveLienOut(IO As IOutil)
        MyBase.RemoveLienOut(IO)
    End Sub

    Public Property FichierSELRAZO() As String Implements IJointurable.FichierSELRAZO
        Get
            Dim FichSELRAZO As String = ""
            ' Empty while invalid, so downstream tools see no file until this tool is fully
            ' configured.
            If IsValide() Then
                ' Path of the result file, derived from library and table, e.g. WORK._STATRES with
                ' extension .selrazo.
                If mFicOut <> "" Then
                    FichSELRAZO = Fonctions.RenvoiFichier(mLibOut & "." & mFicOut, ".selrazo", False)
                Else
                    FichSELRAZO = Fonctions.RenvoiFichier("TEMP._STATRES", ".selrazo", False)
                End If
            End If
            Return FichSELRAZO
        End Get
        Set(ByVal value As String)
        End Set
    End Property

    Overrides Function GetSyntaxe() As String Implements IJointurable.GetSyntaxe
        ' The flag is set before generating, so later calls return empty until something else
        ' clears IsCodeAlreadySent.
        If IsValide() = True AndAlso IsCodeAlreadySent = False Then
            IsCodeAlreadySent = True
            Return GenereSyntaxe()
        Else
            Return ""
        End If
    End Function

    Public Property Variables As Parseur.MyVariables Implements Interfaces.IJointurable.Variables
        Get
            ' Lists class variables first, then analysis variables, each looked up by name in the
            ' upstream tool's Variables. Assignments are ignored.
            Dim Vars As New MyVariables
            If IsValide() Then
                Dim i As Integer
                For i = 0 To LCla.Count - 1
                    Vars.Add(GetIODonnees.Variables.Variable(LCla(i)))
                Next
                For i = 0 To LVar.Count - 1
                    Vars.Add(GetIODonnees.Variables.Variable(LVar(i)))
                Next
            End If
            Return Vars
        End Get
        Set(value As Parseur.MyVariables)
        End Set
    End Property


#Region "Serialization"
    ' The special constructor is used to deserialize values.
    Protected Sub New(info As SerializationInfo, _
         context As StreamingContext)
        ' Restores each field listed by MySerialiseur.GetMembres by name. A field that fails to
        ' load is skipped and keeps its initializer value, because VB runs field initializers in
        ' this constructor too.
        MyBase.New(info, context)
        Dim Membres As ArrayList = MySerialiseur.GetMembres(Me.GetType)
        For Each Membre As Reflection.FieldInfo In Membres
            Try
                Membre.SetValue(Me, info.GetValue(Membre.Name, Membre.FieldType))
            Catch ex As Exception
            End Try
        Next

    End Sub
    Overrides Sub GetObjectData( _
        info As SerializationInfo, _
        context As StreamingContext)
        ' Writes the same member set, by name, that the deserialization constructor reads back.
        MyBase.GetObjectData(info, context)
        Dim Membres As ArrayList = MySerialiseur.GetMembres(Me.GetType)
        For Each Membre As Reflection.FieldInfo In Membres
            info.AddValue(Membre.Name, Membre.GetValue(Me))
        Next
    End Sub
#End Region

    Public Overrides Function Clone() As Object
        ' The ArrayList copies let the clone change its variable lists without touching the
        ' original's lists. Parent is shared through Oc, and the already-sent flag is carried
        ' over.
        Dim objOutil As New MyOutilAggregation
        objOutil.IODonnees = IODonnees
        objOutil.mStat = mStat
        objOutil.mLibOut = mLibOut
        objOutil.mFicOut = mFicOut
        objOutil.LVar = LVar.Clone
        objOutil.LCla = LCla.Clone
        objOutil.LQ = LQ

        objOutil.Oc = Parent
        objOutil.Cle = Cle
        objOutil.Fils = Fils.Clone
        objOutil.Peres = Peres.Clone
        objOutil.Label = Label
        objOutil.DicoFond = DicoFond.Clone
        objOutil.Position = Position
        objOutil.TailleIcon = TailleIcon
        objOutil.Opacite = Opacite
        objOutil.Police = Police
        objOutil.Groupe = Groupe
        objOutil.IsCodeAlreadySent = IsCodeAlreadySent

        Return objOutil
    End Function


End Class
End Namespace

' Checks and records the options of a JOINTURE procedure that joins two .selrazo tables, then
' builds and hands off the script that performs the join. SetProcOptions fills the instance
' fields, checks that both table files exist and that the BY variables are in each, and only then
' calls GenereCode. GenereCode reads an embedded template and replaces its ##...## placeholders
' with those fields, so it must run after they are set. The finished script leaves through the
' Compile event, and every message goes out through Infolog.
Imports System.Reflection
Imports Selrazo.Config

Namespace Procedures
Public Class ClassePROCJointure
    ''' <summary>
    ''' Join type written into ##TYPEJOIN## by its enum name; it stays FULLMERGE unless a TYPE
    ''' option parses.
    ''' </summary>
    Dim mType As ClasseJOIN.TypeDeJointure = ClasseJOIN.TypeDeJointure.FULLMERGE
    Dim KeepOrder As Boolean = False
    Dim DejaTriees As Boolean = False
    Dim TabOut As String
    Dim VarBy As String
    Dim Tab1, Tab2 As String

    Public Event Infolog(ByVal Info As String)

    ''' <summary>
    ''' Sends the generated script to the handler; GenereCode raises it with Silent False and Forced
    ''' True.
    ''' </summary>
    Public Event Compile(ByVal Code As String, ByVal Silent As Boolean, ByVal Forced As Boolean)
    Public Event CopieFicSansDecomp(ByVal TabIn As String, ByVal TabOut As String, ByVal KeepVars As String)

    ''' <summary>
    '''Procedure de Jointure de deux tables
    ''' </summary>
    ''' <param name="P"></param>
    ''' <remarks>
    ''' Proc JOINTURE; Table1 = ; Table2 = ; [By ]; [TabOut = ]; [KeepOrder];[TYPE][DejaTriees]; FinProc;
    ''' </remarks>
    Public Sub SetProcOptions(ByVal P As MyProc)
        Dim t1 As Date = Now()
        onInfoLog("")

        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Début de la Proc JOINTURE, " & t1.ToLongDateString & " " & t1.ToLongTimeString)
        onInfoLog("")

        Dim Fic_Selrazo As String

        'Vérification Contrôle Table Ok 

        If P.Item("TABLE1").IsInit And P.Item("TABLE2").IsInit Then

            Tab1 = P.Item("TABLE1").Texte
            Tab2 = P.Item("TABLE2").Texte

            Fic_Selrazo = Config.Fonctions.RenvoiFichier(P.Item("TABLE1").Texte, _
                                ".selrazo", False)
            If System.IO.File.Exists(Fic_Selrazo) = False Then
                Throw New Exception("La table " & Fic_Selrazo & " n'existe pas")
            End If

            Fic_Selrazo = Config.Fonctions.RenvoiFichier(P.Item("TABLE2").Texte, _
                                ".selrazo", False)
            If System.IO.File.Exists(Fic_Selrazo) = False Then
                Throw New Exception("La table " & Fic_Selrazo & " n'existe pas")
            End If

            If Not P.Item("BY").IsInit Then
                Throw New Exception("Aucune variable de jointure n'est spécifiée par une close By")
            End If
            VarBy = P.Item("BY").Texte
            KeepOrder = P.Item("KEEPORDER").IsInit
            ' When FondCarteExist is true for the first table, the template gets 1 for
            ' ##KEEPORDER## whatever the KEEPORDER option says.
            If Config.Fonctions.FondCarteExist(P.Item("TABLE1").Texte) = True Then
                KeepOrder = True
            End If
            DejaTriees = P.Item("DEJATRIEES").IsInit

            ' Without TABOUT the output takes the first table's name, so the result is written
            ' under TABLE1.
            If Not P.Item("TABOUT").IsInit Then
                TabOut = P.Item("TABLE1").Texte
            Else
                TabOut = P.Item("TABOUT").Texte

            End If

            If P.Item("TYPE").IsInit Then
                Try
                    ' The parse ignores case. An unknown name falls back to FULLMERGE with a
                    ' warning, and numeric text parses to that number even if no member has it.
                    mType = CType([Enum].Parse(GetType(ClasseJOIN.TypeDeJointure), P.Item("TYPE").Texte, True), ClasseJOIN.TypeDeJointure)

                Catch ex As Exception
                    mType = ClasseJOIN.TypeDeJointure.FULLMERGE
                    onInfoLog("ATTENTION:" & vbTab & "Le type de jointure " & P.Item("TYPE").Texte & " est inconnu, c'est le FULLMERGE qui sera appliqué.")

                End Try

            Else
                onInfoLog("ATTENTION:" & vbTab & "Aucun type de jointure n'ayant été spécifié, c'est le FULLMERGE qui sera appliqué.")

            End If

            ' The BY check runs after every option is read and before GenereCode, so a missing
            ' variable stops the procedure before any script is compiled.
            Try
                TestExistenceVariablesBy(P.Item("TABLE1").Texte, P.Item("TABLE2").Texte)
            Catch ex As Exception
                Throw New Exception(ex.Message)
            End Try

            GenereCode()

        Else
            ' A missing table option is only logged, not thrown, so the timing lines below still
            ' run.
            onInfoLog("ERREUR:" & vbTab & "Vérifiez la synthaxe de la Proc JOINTURE, 2 tables sont requises pour effectuer une jointure.")

        End If

        Dim Interval As TimeSpan = Date.Now.Subtract(t1)
        onInfoLog("")
        onInfoLog("NOTE:" & vbTab & "Fin de la Proc JOINTURE, le traitement a pris : " & FormatIntervalTemps(Interval))
        onInfoLog("")

    End Sub

    ''' <summary>
    ''' Opens each table in turn and reads VarRes after IsVarInTab; a non-empty VarRes aborts with
    ''' the names it holds and the file concerned. Each table is closed before the test, so no table
    ''' is left open when the exception leaves.
    ''' </summary>
    Private Sub TestExistenceVariablesBy(ByVal T1 As String, ByVal T2 As String)
        Dim VarRes As String
        Dim Ta As New MyTable
        Ta.Fichier = Config.Fonctions.RenvoiFichier(T1, ".selrazo", False)
        Ta.IsVarInTab(VarBy, VarRes)
        Ta.CloseTable()

        If VarRes <> "" Then Throw New Exception("Les variables " & VarRes & " ne sont pas dans la table " & Ta.Fichier)

        Dim Tb As New MyTable
        Tb.Fichier = Config.Fonctions.RenvoiFichier(T2, ".selrazo", False)
        Tb.IsVarInTab(VarBy, VarRes)
        Tb.CloseTable()

        If VarRes <> "" Then Throw New Exception("Les variables " & VarRes & " ne sont pas dans la table " & Tb.Fichier)


    End Sub

#Region "Code de Jointure"

    Private Sub GenereCode()
        Dim str As String = "" 'Déclaration des variables & Code de recodage des variables mat
        str = "$ Code généré le " & Now().ToLongDateString & " à " & Now.ToShortTimeString & " ;" & vbNewLine & vbNewLine
        str += vbNewLine

        ' The template is the embedded resource JOINTUREKeepOrder.mat; the header line with the
        ' generation time is placed before it.
        Dim a As Reflection.Assembly = Assembly.GetExecutingAssembly
        Dim AssemblyStream As IO.Stream = a.GetManifestResourceStream("Selrazo.Data.PGM.JOINTUREKeepOrder.mat")
        Dim sr As New IO.StreamReader(AssemblyStream)
        str += sr.ReadToEnd
        sr.Close()

        ' Flags go into the script as text, e.g. KeepOrder True and DejaTriees False give
        ' ##KEEPORDER## → "1" and ##DEJATRIEES## → "0".
        Dim skeep, sDejaTriees As String
        skeep = "0"
        sDejaTriees = "0"
        If KeepOrder Then skeep = "1"
        If DejaTriees Then sDejaTriees = "1"
        str = str.Replace("##KEEPORDER##", skeep)
        str = str.Replace("##DEJATRIEES##", sDejaTriees)

        str = str.Replace("##BYVARS##", VarBy)
        ' Table names are resolved to their files and then rewritten in library.name form by
        ' Get_Librairie_Dot_Nom_FromFile; the output uses the variant without extension.
        str = str.Replace("##TABLE1##", Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Config.Fonctions.RenvoiFichier(Tab1, ".selrazo", False)))
        str = str.Replace("##TABLE2##", Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(Config.Fonctions.RenvoiFichier(Tab2, ".selrazo", False)))
        str = str.Replace("##OUTPUT##", Config.Fonctions.Get_Librairie_Dot_Nom_FromFileWithOutExtension(Config.Fonctions.RenvoiFichier(TabOut, ".selrazo", False)))
        str = str.Replace("##BYVARS##", VarBy)

        str = str.Replace("##TYPEJOIN##", mType.ToString)
        RaiseEvent Compile(str, False, True)


    End Sub

#End Region


    Protected Sub onInfoLog(ByVal Info As String)
        RaiseEvent Infolog(Info)
    End Sub

End Class

End Namespace

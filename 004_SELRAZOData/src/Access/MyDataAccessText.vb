Imports System.IO
Imports Selrazo.Parseur
Imports Selrazo.Config

Namespace Access
    ''' <summary>
    ''' Accès aux fichiers texte délimités (.csv, .txt, .dat...) : chaque fichier du dossier est une
    ''' table. Une table MyTable s'exporte en fichier texte.
    ''' </summary>
    Public Class MyDataAccessText
        Inherits MyDataAccessDBase

        Public Separateur As String = ";"

        Public Overrides Function Connexion() As Boolean
            If Not File.Exists(Base) And Not Directory.Exists(Base) Then
                onInfolog("ERREUR:" & vbTab & "Probleme de connexion à la base: " & Base)
                Return False
            End If
            Connected = True
            Return True
        End Function

        ''' <summary>
        ''' Lit le fichier nommé entre crochets dans le dossier de Base, ou Base lui-même. Les
        ''' valeurs qui se lisent comme des nombres rendent la colonne numérique.
        ''' </summary>
        Public Overrides Sub RequeteSql(ByVal StrSQL As String)
            Dim Fic As String = Base
            Dim i As Integer = StrSQL.IndexOf("[")
            If i >= 0 And StrSQL.LastIndexOf("]") > i Then Fic = Path.Combine(Path.GetDirectoryName(Base), StrSQL.Substring(i + 1, StrSQL.LastIndexOf("]") - i - 1))
            Try
                Dim Lignes As New List(Of Object())
                For Each L As String In File.ReadAllLines(Fic, Text.Encoding.Default)
                    If L = "" Then Continue For
                    Dim Vals() As Object = Split(L, Separateur).Cast(Of Object).ToArray
                    For c As Integer = 0 To Vals.Length - 1
                        Dim d As Double
                        If (Lignes.Count > 0 Or Not HeaderForExcel) AndAlso Double.TryParse(CStr(Vals(c)), d) Then Vals(c) = d
                    Next
                    Lignes.Add(Vals)
                Next
                dt = MyDataAccessExcel.CreeTable(Path.GetFileNameWithoutExtension(Fic), Lignes, HeaderForExcel)
            Catch ex As Exception
                onInfolog("ERREUR:" & vbTab & ex.Message)
                dt = Nothing
            End Try
            IsRSActivated = dt IsNot Nothing
        End Sub

        Public Overrides Sub ListeDesTables()
            LTables = New List(Of String)
            For Each F As String In Directory.GetFiles(If(Directory.Exists(Base), Base, Path.GetDirectoryName(Base)))
                Select Case Path.GetExtension(F).ToUpper
                    Case ".CSV", ".TXT", ".DAT", ".ASC", ".TAB"
                        LTables.Add(Path.GetFileName(F))
                End Select
            Next
            IsRSActivated = False
        End Sub

        Public Overrides Property Provider() As Declarations.ProviderEnum
            Get
                Return Declarations.ProviderEnum.TEXT
            End Get
            Set(ByVal value As Declarations.ProviderEnum)
            End Set
        End Property

        Public Overrides Function GetProvider() As String
            Return "TEXT"
        End Function

        Public Overrides Function GetConnectionString() As String
            Return Base
        End Function

        ''' <summary>
        ''' Export trié : le fichier de sortie est LIBRAIRIE.NOM avec l'extension donnée ; la table
        ''' a déjà été triée sur By.
        ''' </summary>
        Public Sub CreateTextFileFromMMTTable(ByVal FichierTable As String, ByVal LibDotNom As String, ByVal Extension As String, ByVal By As String, ByVal KeepVars As String, ByVal Sep As String, ByVal AvecEntete As Boolean)
            CreateTextFileFromMMTTable(FichierTable, Config.Fonctions.RenvoiFichier(LibDotNom, Extension.ToLower, False), KeepVars, Sep, AvecEntete)
        End Sub

        ''' <summary>
        ''' Une ligne par observation, valeurs séparées par Sep ; KEEP (noms séparés par des
        ''' espaces) limite et ordonne les variables, l'en-tête donne leurs noms. Une valeur qui contient
        ''' Sep (513,3 avec une virgule) s'écrit entre guillemets.
        ''' </summary>
        Public Sub CreateTextFileFromMMTTable(ByVal FichierTable As String, ByVal FichierTexte As String, ByVal KeepVars As String, ByVal Sep As String, ByVal AvecEntete As Boolean)
            Dim Ta As New MyTable
            Ta.Fichier = FichierTable
            Dim Vars As MyVariables = Ta.VariablesAttributs
            Dim Cols As New List(Of Integer)
            If KeepVars.Trim = "" Then
                For c As Integer = 0 To Vars.Count - 1
                    Cols.Add(c)
                Next
            Else
                For Each Nom As String In KeepVars.Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
                    For c As Integer = 0 To Vars.Count - 1
                        If Vars(c).Nom.ToUpper = Nom.ToUpper Then Cols.Add(c)
                    Next
                Next
            End If
            Using W As New StreamWriter(FichierTexte, False, Text.Encoding.Default)
                If AvecEntete Then W.WriteLine(String.Join(Sep, Cols.Select(Function(c) Vars(c).Nom)))
                For r As Integer = 1 To Ta.N
                    Dim L() As String = Ta.RecupLigneTexte(r)
                    W.WriteLine(String.Join(Sep, Cols.Select(Function(c) If(L(c).Contains(Sep), """" & L(c) & """", L(c)))))
                Next
            End Using
            Ta.CloseTable()
            onInfolog("NOTE:" & vbTab & Ta.N.ToString & " observations écrites dans " & FichierTexte)
        End Sub
    End Class
End Namespace

' Tests for the two formula parsers and the variable structures. Each parser follows the same call
' order: PasseVariables, then Phrase, then Calcule, then Resultat is read. Calcule sets this up
' for ClasseParseur with a single numeric AGE column and one row of values. Matrices sets it up
' for ClasseParseurMatrix, filling slots from 1 upward. The structure tests save a label to XML
' and read it back, and call the structure dialog's private methods through reflection.
Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports Selrazo.Matrice
Imports Selrazo.Parseur
Imports Xunit

''' <summary>
''' Formulas of the data procedures (ClasseParseur) and of the MATRIX step (ClasseParseurMatrix), and
''' the variable structures saved and edited by the table window. The function table is global
''' configuration, loaded once.
''' </summary>
<Collection("Config")>
Public Class ParseurFormulesEtStructuresTests
    Private Shared Verrou As New Object

    Public Sub New()
        ' The culture belongs to the thread, so every test's constructor sets it before any
        ' parsing happens.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        SyncLock Verrou
            ' Count is checked inside the lock, so only the first constructor loads the shared
            ' table and every later one skips loading.
            If Selrazo.Config.Déclarations.TabFonctions.Count = 0 Then Selrazo.Config.Configuration.MyCONFIG.LoadFonctions()
        End SyncLock
    End Sub

    Private Shared Function Calcule(ByVal Phrase As String, ByVal Age As String) As Object
        Dim Vs As New MyVariables
        Vs.Add("AGE", "Numeric", "", "")
        Dim P As New ClasseParseur
        P.PasseVariables(Vs, Text.Encoding.UTF8)
        P.Phrase = Phrase
        ' The parser gets one string per declared variable, so "35" is the value of AGE.
        P.PasseValues({Age})
        P.Calcule()
        Return P.Resultat
    End Function

    <Fact>
    Public Sub LogarithmAndStudentProbabilityOfARow()
        Assert.Equal(Math.Log(35), CDbl(Calcule("Log(AGE)", "35")), 9)
        ' Student's t with 5 degrees of freedom at 1: 0.5 + (θ + sinθ(cosθ + 2/3 cos³θ))/π, θ = atan(1/√5).
        Assert.Equal(0.818391266, CDbl(Calcule("ProbT(1,5)", "35")), 6)
    End Sub

    ''' <summary>
    ''' The MATRIX step's parser, given its matrices in slots 1 and up as the step does.
    ''' </summary>
    Private Shared Function Matrices(ByVal ParamArray NomsValeurs() As Object) As TabMatrix()
        ' In VB the array size is an upper bound, so four arguments give slots 0 to 2; slot 0
        ' stays at its default value. With i = 1, the name comes from argument 0 and the rows from
        ' argument 1; with i = 2, from arguments 2 and 3.
        Dim TM(NomsValeurs.Length \ 2) As TabMatrix
        For i As Integer = 1 To TM.Length - 1
            Dim Lignes()() As Double = CType(NomsValeurs(2 * i - 1), Double()())
            Dim M As New ClasseMatrice
            M.N = Lignes.Length
            M.P = Lignes(0).Length
            ' ClasseMatrice is indexed from 1, so row l and column c read element (l-1, c-1) of
            ' the jagged array.
            For l As Integer = 1 To M.N
                For c As Integer = 1 To M.P
                    M.T(l, c) = Lignes(l - 1)(c - 1)
                Next
            Next
            TM(i).Nom = CStr(NomsValeurs(2 * i - 2))
            TM(i).Mat = M
        Next
        Return TM
    End Function

    <Fact>
    Public Sub MatrixNamesOfDifferentLengthsReadTheirOwnMatrix()
        Dim P As New ClasseParseurMatrix
        P.PasseVariables(Matrices("A", {New Double() {2, 5}, New Double() {7, 9}}, "BB", {New Double() {10}}))
        ' Lower-case names in the phrase reach matrices that were registered in upper case. BB
        ' holds 10, so the result is the 1×1 matrix 11.
        P.Phrase = "bb+1"
        P.Calcule()
        Assert.Equal(11.0, P.Resultat.T(1, 1))
        ' a(1,2) reads row 1, column 2 of [[2,5],[7,9]], which is 5.
        P.Phrase = "a(1,2)"
        P.Calcule()
        Assert.Equal(5.0, P.Resultat.T(1, 1))
    End Sub

    <Fact>
    Public Sub AndBindsBeforeOrThenAPlainFormulaKeepsItsSign()
        Dim P As New ClasseParseurMatrix
        P.PasseVariables(Matrices("A", {New Double() {2}}, "BB", {New Double() {10}}))
        ' (false and true) or true.
        P.Phrase = "a>5 and bb>0 or a=2"
        P.Calcule()
        ' A true condition comes back as 1.
        Assert.Equal(1.0, P.Resultat.T(1, 1))
        ' With a = 2, (2-5)*2 gives -6.
        P.Phrase = "(a-5)*2"
        P.Calcule()
        Assert.Equal(-6.0, P.Resultat.T(1, 1))
    End Sub

    <Fact>
    Public Sub EigenvectorsOfARepeatedEigenvalue()
        Dim P As New ClasseParseurMatrix
        ' 2I has the eigenvalue 2 twice, so any basis would do. The assertions below accept only
        ' the unit vectors, with either sign.
        P.PasseVariables(Matrices("A", {New Double() {2, 0}, New Double() {0, 2}}))
        P.Phrase = "vectp(a)"
        P.Calcule()
        Assert.Equal(1.0, Math.Abs(P.Resultat.T(1, 1)), 6)
        Assert.Equal(0.0, P.Resultat.T(2, 1), 6)
        Assert.Equal(1.0, Math.Abs(P.Resultat.T(2, 2)), 6)
    End Sub

    <Fact>
    Public Sub StructureWithAnAmpersandInALabelIsLoadedBack()
        Dim Vs As New MyVariables
        ' The label holds & and <, which the XML file has to escape and then read back unchanged.
        Vs.Add("POIDS", "Numeric", "", "Poids & taille <kg>")
        Dim Fichier As String = Path.Combine(Path.GetTempPath(), "structure-" & Guid.NewGuid.ToString("N") & ".xml")
        ' The file is removed in Finally, so it is deleted even when an assertion fails.
        Try
            Vs.SaveStructureXML(Fichier)
            Dim Lu As MyVariables = MyVariables.LoadStructureXML(Fichier)
            Assert.NotNull(Lu)
            Assert.Equal("Poids & taille <kg>", Lu.Item(0).Label)
        Finally
            File.Delete(Fichier)
        End Try
    End Sub

    ''' <summary>
    ''' The structure dialog: the first row is moved down, then the row now second (the first variable)
    ''' is deleted.
    ''' </summary>
    <Fact>
    Public Sub DeletingAMovedRowRemovesTheVariableItShows()
        Dim Vs As New MyVariables
        Vs.Add("AGE", "Numeric", "", "")
        Vs.Add("TAILLE", "Numeric", "", "")
        Vs.Add("NOM", "C", "", "", 20)
        Using F As New Selrazo.Parseur.Formes.Variables.StructureVars(Vs)
            Dim Prive As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
            Dim T As Type = F.GetType
            ' Initialise builds the dialog's rows in Panel1; the row controls below only exist
            ' after this call.
            T.GetMethod("Initialise", Prive).Invoke(F, Nothing)
            Dim Lignes As System.Windows.Forms.Control.ControlCollection = CType(T.GetProperty("Panel1", Prive).GetValue(F), System.Windows.Forms.Panel).Controls
            T.GetMethod("DownVariable", Prive).Invoke(F, {Lignes(0)})
            ' After the move, Lignes(1) shows AGE, so AGE is the variable that must disappear.
            T.GetMethod("SuppressionVariable", Prive).Invoke(F, {Lignes(1)})
            Dim Reste As MyVariables = CType(T.GetField("Vars", Prive).GetValue(F), MyVariables)
            Assert.Equal({"TAILLE", "NOM"}, Enumerable.Range(0, Reste.Count).Select(Function(i) Reste.Item(i).Nom).ToArray)
        End Using
    End Sub
End Class

' Combines two sorted .selrazo tables into one new output table, either by key variables or row by
' row. Table1, Table2, VarsBy, TableDeSortie and TypeJoint are set first. Execute then lists the
' non-key columns, groups each input's consecutive rows that share a key, defines the output
' schema and runs the chosen merge or join routine. That routine walks the merged key list and
' writes each row through RempliTabOut. Per-input state sits in the two GereClasses slots, and
' output rows hold the keys, then table-1 columns, then table-2 columns, then the presence flags
' _IN1 and _IN2.
Option Strict Off
Option Explicit On
Imports Selrazo.Data.Donnees
Imports Selrazo.Parseur
Imports Selrazo.Config.Fonctions

Namespace Procedures
Public Class ClasseJOIN

#Region "Déclaration variable"

  ''' <summary>
  ''' Per-input state for table 1 and table 2, addressed as Gcl(1) and Gcl(2); Gcl(0) is never
  ''' created, so every loop over inputs runs 1 To 2.
  ''' </summary>
  Private Gcl(2) As GereClasses
  ''' <summary>
  ''' Output table, created by InitTableAvecBy or InitTableSansBy, fed by RempliTabOut and finished
  ''' by RempliFinOut.
  ''' </summary>
  Private TableSortie As MyTable

  ''' <summary>
  ''' Output schema with one entry per output column, in the same order as LigneV; it is rebuilt by
  ''' Execute and reused for every written row.
  ''' </summary>
  Private Vars As New MyVariables
  Private FS As IO.FileStream
  Private FRead As IO.BinaryReader
  Private FWrite As IO.BinaryWriter

  ''' <summary>
  ''' Resolved output path; Execute substitutes a temporary name when it is empty and clears it
  ''' after a successful run.
  ''' </summary>
  Private FicOut As String

  ''' <summary>
  ''' Sorted union of the key values of both tables, filled by MergeClasses; each item is one
  ''' group's raw key, compared with groups through InferieurStrict and Equal.
  ''' </summary>
  Private TabCl As New ArrayList

  ''' <summary>
  ''' Upper-cased key variable names from VarsBy; Nothing makes Execute take the row-by-row path.
  ''' </summary>
  Private ListeVariablesCLASSE() As String

  ''' <summary>
  ''' Output column types parallel to Vars, starting at index 1, because the Init methods begin with
  ''' ReDim Cls_Typ(0) and append after it.
  ''' </summary>
  Private Cls_Typ() As MyVariable.TypeDeVariable

  ''' <summary>
  ''' Number of rows written since the output file was set; TableDeSortie resets it and RempliTabOut
  ''' increments it.
  ''' </summary>
  Private Nbrempli As Integer
  Private NbObsPages As Integer

#End Region

#Region "Constructeur"
  ''' <summary>
  ''' Only the two used slots of Gcl are created.
  ''' </summary>
  Public Sub New()
    Gcl(1) = New GereClasses
    Gcl(2) = New GereClasses
  End Sub
#End Region

  ''' <summary>
  ''' The getter always returns an empty string, so only the setter matters.
  ''' </summary>
  Public Property Table1() As String
    Get
      Return ""
    End Get
    Set(ByVal Value As String)
      ' Assigning Fichier opens the table; the name is resolved with the .selrazo extension.
      Gcl(1).Ta = New MyTable

      Gcl(1).Ta.Fichier = RenvoiFichier(Value, ".selrazo", False)
      ' Table2 writes the same field, so the value from whichever table was set last remains.
      NbObsPages = Gcl(1).Ta.NbObsPage

      ' The metadata arrays are sized P so that indices 1..P match variable positions, while
      ' MesVars is 0-based, hence Item(i - 1) below.
      ReDim Gcl(1).Cls_Typ(Gcl(1).Ta.P)
      ReDim Gcl(1).Cls_Form(Gcl(1).Ta.P)
      ReDim Gcl(1).Cls_Label(Gcl(1).Ta.P)
      ReDim Gcl(1).Cls_Long(Gcl(1).Ta.P)

      Dim i As Int16
      Dim MesVars As Parseur.MyVariables = Gcl(1).Ta.mVariables
      Dim MaVar As Parseur.MyVariable
      For i = 1 To Gcl(1).Ta.P
        MaVar = MesVars.Item(i - 1)
        Gcl(1).Cls_Typ(i) = MaVar.mType
        ' A missing format or label becomes "" so that the later Vars.Add calls receive a string
        ' rather than Nothing.
        If MaVar.mFormat = vbNullString Then
          Gcl(1).Cls_Form(i) = ""
        Else
          Gcl(1).Cls_Form(i) = MaVar.mFormat
        End If
        If MaVar.Label = vbNullString Then
          Gcl(1).Cls_Label(i) = ""
        Else
          Gcl(1).Cls_Label(i) = MaVar.Label
        End If
        Gcl(1).Cls_Long(i) = MaVar.Longueur
      Next
    End Set
  End Property

  Public Property Table2() As String
    Get
      Return ""
    End Get
    Set(ByVal Value As String)
      ' Same loading as Table1, storing the metadata in slot 2.
      Gcl(2).Ta = New MyTable

      Gcl(2).Ta.Fichier = RenvoiFichier(Value, ".selrazo", False)
      NbObsPages = Gcl(2).Ta.NbObsPage

      ReDim Gcl(2).Cls_Typ(Gcl(2).Ta.P)
      ReDim Gcl(2).Cls_Form(Gcl(2).Ta.P)
      ReDim Gcl(2).Cls_Label(Gcl(2).Ta.P)
      ReDim Gcl(2).Cls_Long(Gcl(2).Ta.P)

      Dim i As Int16
      Dim MesVars As Parseur.MyVariables = Gcl(2).Ta.mVariables
      Dim MaVar As Parseur.MyVariable
      For i = 1 To Gcl(2).Ta.P
        MaVar = MesVars.Item(i - 1)
        Gcl(2).Cls_Typ(i) = MaVar.mType
        If MaVar.mFormat = vbNullString Then
          Gcl(2).Cls_Form(i) = ""
        Else
          Gcl(2).Cls_Form(i) = MaVar.mFormat
        End If
        If MaVar.Label = vbNullString Then
          Gcl(2).Cls_Label(i) = ""
        Else
          Gcl(2).Cls_Label(i) = MaVar.Label
        End If
        Gcl(2).Cls_Long(i) = MaVar.Longueur
      Next
    End Set
  End Property

  ''' <summary>
  ''' Setting the output path also resets the written-row counter.
  ''' </summary>
  Public WriteOnly Property TableDeSortie() As String
    Set(ByVal Value As String)
      FicOut = RenvoiFichier(Value, ".selrazo", False)
      Nbrempli = 0
    End Set
  End Property

  Public Property VarsBy() As String
    Get
      Return ""
    End Get
    Set(ByVal Value As String)
      ' Names are trimmed, upper-cased and split on each single space; an empty Value gives a
      ' one-element array holding "", which InitTableAvecBy tests before adding key columns.
      ListeVariablesCLASSE = Split(Trim(UCase(Value)), " ")
    End Set
  End Property

#Region "Fonction Merge ou Join"
  ''' <summary>
  ''' Table1 and Table2 must be set first, because the Finally block closes both. On the key path,
  ''' CreeLVar and CreationDesClasses must run before InitTableAvecBy, which reads the LVar, TIndVa
  ''' and TIndCL arrays they fill. Nbvar and Deb2 are filled by reference in the Init method and
  ''' then handed to the routine.
  ''' </summary>
  Public Sub Execute()
    Dim Nbvar As Integer, Deb2 As Integer
    If FicOut = "" Then
      ' Without TableDeSortie the result goes to a temporary file resolved the same way as the
      ' inputs.
      FicOut = RenvoiFichier("TEMP._TempJoin", ".selrazo", False)
    End If
    ' A fresh schema is needed because the Init methods only append to Vars.
    Vars = New MyVariables
    TableSortie = Nothing
    Try
    If Not ListeVariablesCLASSE Is Nothing Then
      CreeLVar()
      CreationDesClasses()
      InitTableAvecBy(Nbvar, Deb2)
      ' MERGE variants pair rows of a shared key by position, while JOIN variants write every
      ' pairing of the two groups.
      Select Case Me.TypeJoint
        Case TypeDeJointure.FULLMERGE : Me.FullMerge(Nbvar, Deb2)
        Case TypeDeJointure.LEFTMERGE : Me.LeftMerge(Nbvar, Deb2)
        Case TypeDeJointure.RIGHTMERGE : Me.RightMerge(Nbvar, Deb2)
        Case TypeDeJointure.INNERMERGE : Me.InnerMerge(Nbvar, Deb2)

        Case TypeDeJointure.FULLJOIN : Me.FullJoin(Nbvar, Deb2)
        Case TypeDeJointure.LEFTJOIN : Me.LeftJoin(Nbvar, Deb2)
        Case TypeDeJointure.RIGHTJOIN : Me.RightJoin(Nbvar, Deb2)
        Case TypeDeJointure.INNERJOIN : Me.InnerJoin(Nbvar, Deb2)
      End Select
    Else
      CreeLVar()
      InitTableSansBy(Nbvar, Deb2)
      JointureSansBy(Nbvar, Deb2)
    End If

    ' Finalises the output only after every row has been written.
    RempliFinOut()
    Catch
      ' On failure the partly written output is closed and the same exception is rethrown.
      If Not TableSortie Is Nothing Then TableSortie.CloseTable()
      Throw
    Finally
      ' Both inputs are closed whether the run succeeds or fails.
      Gcl(1).Ta.CloseTable()
      Gcl(2).Ta.CloseTable()
    End Try
    ' Reached only on success. Clearing the key list and output path means a later run needs
    ' VarsBy and TableDeSortie again, or else it uses the temporary file and the row-by-row path.
    TabCl.Clear()
    Me.ListeVariablesCLASSE = Nothing
    Me.FicOut = ""
  End Sub


  ''' <summary>
  ''' Builds the output schema in LigneV order: key columns with table-1 metadata, table-1 non-key
  ''' columns, table-2 non-key columns, then the two flags. NbV returns the column count and Deb2
  ''' the index of the last table-1 column, and the output file is recreated at FicOut.
  ''' </summary>
  Public Sub InitTableAvecBy(ByRef NbV As Integer, ByRef Deb2 As Integer)
    Dim i As Integer, j As Integer
    NbV = 0
    ReDim Cls_Typ(0)
    If ListeVariablesCLASSE(0) <> "" Then
      For j = 0 To ListeVariablesCLASSE.Length - 1
        ' TIndCL(j) is a 0-based column index, so +1 reaches the 1-based metadata arrays filled by
        ' Table1.
        Vars.Add(ListeVariablesCLASSE(j).ToUpper, Gcl(1).Cls_Typ(Gcl(1).TIndCL(j) + 1),
                    Gcl(1).Cls_Form(Gcl(1).TIndCL(j) + 1), Gcl(1).Cls_Label(Gcl(1).TIndCL(j) + 1),
                    Gcl(1).Cls_Long(Gcl(1).TIndCL(j) + 1))
        ReDim Preserve Cls_Typ(UBound(Cls_Typ) + 1)
        Cls_Typ(UBound(Cls_Typ)) = Gcl(1).Cls_Typ(Gcl(1).TIndCL(j) + 1)
      Next
      NbV = ListeVariablesCLASSE.Length
    End If

    If Math.Max(UBound(Gcl(1).LVar), UBound(Gcl(2).LVar)) > 0 Then
      i = 1
      ' The loop stops at the first empty name; CreeLVar leaves a trailing slot holding Nothing,
      ' which VB string comparison treats as equal to "".
      Do While Gcl(1).LVar(i) <> ""
        Vars.Add(Gcl(1).LVar(i).ToUpper, Gcl(1).Cls_Typ(Gcl(1).TIndVa(i) + 1),
                    Gcl(1).Cls_Form(Gcl(1).TIndVa(i) + 1), Gcl(1).Cls_Label(Gcl(1).TIndVa(i) + 1),
                    Gcl(1).Cls_Long(Gcl(1).TIndVa(i) + 1))
        ReDim Preserve Cls_Typ(UBound(Cls_Typ) + 1)
        Cls_Typ(UBound(Cls_Typ)) = Gcl(1).Cls_Typ(Gcl(1).TIndVa(i) + 1)
        i = i + 1
      Loop
      NbV = NbV + i - 1
      ' Table-2 column j lands at Deb2 + j. With 2 keys, 3 table-1 columns and 2 table-2 columns,
      ' NbV is 5 here and Deb2 is 4, table-2 columns sit at 5 and 6, the flags sit at 7 and 8, and
      ' NbV ends at 9.
      Deb2 = NbV - 1

      i = 1
      Do While Gcl(2).LVar(i) <> ""
        Vars.Add(Gcl(2).LVar(i).ToUpper, Gcl(2).Cls_Typ(Gcl(2).TIndVa(i) + 1),
                    Gcl(2).Cls_Form(Gcl(2).TIndVa(i) + 1), Gcl(2).Cls_Label(Gcl(2).TIndVa(i) + 1),
                    Gcl(2).Cls_Long(Gcl(2).TIndVa(i) + 1))

        ReDim Preserve Cls_Typ(UBound(Cls_Typ) + 1)
        Cls_Typ(UBound(Cls_Typ)) = Gcl(2).Cls_Typ(Gcl(2).TIndVa(i) + 1)
        i = i + 1
      Loop
      NbV = NbV + i - 1
    End If

    ' The presence flags are always the last two columns; GetLigne and JointureSansBy write them
    ' at UBound - 1 and UBound.
    Vars.Add("_IN1", MyVariable.TypeDeVariable.Numeric, "0", "Present dans la table 1")
    Vars.Add("_IN2", MyVariable.TypeDeVariable.Numeric, "0", "Present dans la table 2")

    ReDim Preserve Cls_Typ(UBound(Cls_Typ) + 2)
    Cls_Typ(UBound(Cls_Typ) - 1) = MyVariable.TypeDeVariable.Numeric
    Cls_Typ(UBound(Cls_Typ)) = MyVariable.TypeDeVariable.Numeric
    NbV = NbV + 2

    ' Any existing file at the output path is removed before the new table is created there.
    IO.File.Delete(FicOut)
    TableSortie = New MyTable()
    TableSortie.NouveauFichier = FicOut
  End Sub 'InitTableAvecBy

  ''' <summary>
  ''' Same schema as InitTableAvecBy without key columns, so table-1 columns start at index 0 and
  ''' Deb2 ends as the table-1 column count minus one.
  ''' </summary>
  Public Sub InitTableSansBy(ByRef NbV As Integer, ByRef Deb2 As Integer)
    Dim i As Integer
    NbV = 0
    ReDim Cls_Typ(0)
    If Math.Max(UBound(Gcl(1).LVar), UBound(Gcl(2).LVar)) > 0 Then
      i = 1
      Do While Gcl(1).LVar(i) <> ""
        Vars.Add(Gcl(1).LVar(i).ToUpper, Gcl(1).Cls_Typ(Gcl(1).TIndVa(i) + 1),
                    Gcl(1).Cls_Form(Gcl(1).TIndVa(i) + 1), Gcl(1).Cls_Label(Gcl(1).TIndVa(i) + 1),
                    Gcl(1).Cls_Long(Gcl(1).TIndVa(i) + 1))
        ReDim Preserve Cls_Typ(UBound(Cls_Typ) + 1)
        Cls_Typ(UBound(Cls_Typ)) = Gcl(1).Cls_Typ(Gcl(1).TIndVa(i) + 1)
        i = i + 1
      Loop
      NbV = NbV + i - 1
      Deb2 = NbV - 1

      i = 1
      Do While Gcl(2).LVar(i) <> ""
        Vars.Add(Gcl(2).LVar(i).ToUpper, Gcl(2).Cls_Typ(Gcl(2).TIndVa(i) + 1),
                    Gcl(2).Cls_Form(Gcl(2).TIndVa(i) + 1), Gcl(2).Cls_Label(Gcl(2).TIndVa(i) + 1),
                    Gcl(2).Cls_Long(Gcl(2).TIndVa(i) + 1))
        ReDim Preserve Cls_Typ(UBound(Cls_Typ) + 1)
        Cls_Typ(UBound(Cls_Typ)) = Gcl(2).Cls_Typ(Gcl(2).TIndVa(i) + 1)
        i = i + 1
      Loop
      NbV = NbV + i - 1
    End If
    Vars.Add("_IN1", MyVariable.TypeDeVariable.Numeric, "0", "Present dans la table 1")
    Vars.Add("_IN2", MyVariable.TypeDeVariable.Numeric, "0", "Present dans la table 2")

    ReDim Preserve Cls_Typ(UBound(Cls_Typ) + 2)
    Cls_Typ(UBound(Cls_Typ) - 1) = MyVariable.TypeDeVariable.Numeric
    Cls_Typ(UBound(Cls_Typ)) = MyVariable.TypeDeVariable.Numeric
    NbV = NbV + 2
    IO.File.Delete(FicOut)
    TableSortie = New MyTable()
    TableSortie.NouveauFichier = FicOut
  End Sub 'InitTableSansBy

#Region "Fonction de jointure avec BY"
  ''' <summary>
  ''' For each key in TabCl, the cursors Ic1 and Ic2 only move forward, which works because TabCl
  ''' and both group lists are ascending. A key present in both tables pairs rows by position, and
  ''' the shorter group's last row is repeated for the rest of the longer group. A key present in
  ''' only one table gets that table's rows with the other side blank.
  ''' </summary>
  Public Sub FullMerge(ByVal NbV As Integer, ByVal Deb2 As Integer)
    Dim F1 As MyFS, F2 As MyFS
    Dim Ic1 As Integer = 0, Ic2 As Integer = 0
    Dim Ligne1 As Integer, Ligne2 As Integer
    Dim Temp1() As String, Temp2() As String

    Dim T1 As Integer, T2 As Integer
    Dim LigneV(NbV - 1) As String
    ' Every routine rebuilds TabCl from the group lists made by CreationDesClasses.
    TabCl = MergeClasses()

    Dim i As Integer, j As Integer
    Dim TempCl() As String

    For i = 0 To TabCl.Count - 1
      TempCl = Me.TabCl(i)
      ' Key values are copied once per key; GetLigne overwrites only the non-key and flag columns,
      ' so they stay for all rows of that key.
      For j = 0 To ListeVariablesCLASSE.Length - 1
        LigneV(j) = TempCl(j)
      Next
      If Ic1 < Gcl(1).Fcl.Count Then
        ' Skips groups whose key is below the current one; each group key appears in TabCl, so the
        ' cursor stops on a group equal to or above it.
        Do While Ic1 < Gcl(1).Fcl.Count
          If Not Gcl(1).Fcl(Ic1).InferieurStrict(Me.TabCl.Item(i)) Then Exit Do
          Ic1 = Ic1 + 1 : If Ic1 >= Gcl(1).Fcl.Count Then Exit Do
        Loop
      End If
      If Ic2 < Gcl(2).Fcl.Count Then
        Do While Ic2 < Gcl(2).Fcl.Count
          If Not Gcl(2).Fcl(Ic2).InferieurStrict(Me.TabCl.Item(i)) Then Exit Do
          Ic2 = Ic2 + 1 : If Ic2 >= Gcl(2).Fcl.Count Then Exit Do
        Loop
      End If

      ' With both cursors in range, each group is compared with the current key to learn which
      ' tables hold it.
      If Ic1 < Gcl(1).Fcl.Count And Ic2 < Gcl(2).Fcl.Count Then
        If Gcl(1).Fcl(Ic1).Equal(Me.TabCl.Item(i)) And Gcl(2).Fcl(Ic2).Equal(Me.TabCl.Item(i)) Then
          ' Les 2 categorie existent
          F1 = Gcl(1).Fcl(Ic1)
          F2 = Gcl(2).Fcl(Ic2)
          ' First pass pairs the rows at the same position up to the shorter group's length; on
          ' exit T1 equals that length.
          For T1 = 0 To Math.Min(F1.Lignes.Count - 1, F2.Lignes.Count - 1)
            Ligne1 = F1.Lignes.Item(T1)
            Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
            Ligne2 = F2.Lignes.Item(T1)
            Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
            Me.GetLigne(LigneV, Temp1, Temp2, NbV, Deb2, Ligne1, Ligne2)
            Me.RempliTabOut(LigneV)
          Next T1

          ' Remaining positions of the longer group are paired with the shorter group's last row,
          ' T1 - 1. With 3 rows in table 1 and 1 in table 2, pass one writes (1st,1st), then T2 =
          ' 1 and 2 write (2nd,1st) and (3rd,1st), three rows in all.
          For T2 = T1 To Math.Max(F1.Lignes.Count - 1, F2.Lignes.Count - 1)
            If T2 > F1.Lignes.Count - 1 Then
              Ligne1 = F1.Lignes.Item(T1 - 1)
              Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
              Ligne2 = F2.Lignes.Item(T2)
              Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
            ElseIf T2 > F2.Lignes.Count - 1 Then
              Ligne1 = F1.Lignes.Item(T2)
              Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
              Ligne2 = F2.Lignes.Item(T1 - 1)
              Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
            End If
            Me.GetLigne(LigneV, Temp1, Temp2, NbV, Deb2, Ligne1, Ligne2)
            Me.RempliTabOut(LigneV)
          Next T2
        ElseIf Gcl(1).Fcl(Ic1).Equal(Me.TabCl.Item(i)) Then
          ' Seul la clé 1 existe
          F1 = Gcl(1).Fcl(Ic1)
          For T1 = 0 To F1.Lignes.Count - 1
            Ligne1 = F1.Lignes.Item(T1)
            Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
            ' Row number -1 makes GetLigne blank the table-2 columns and set _IN2 to 0.
            Me.GetLigne(LigneV, Temp1, Nothing, NbV, Deb2, Ligne1, -1)
            Me.RempliTabOut(LigneV)
          Next T1
        ElseIf Gcl(2).Fcl(Ic2).Equal(Me.TabCl.Item(i)) Then
          ' Seul la clé 2 existe
          F2 = Gcl(2).Fcl(Ic2)
          For T2 = 0 To F2.Lignes.Count - 1
            Ligne2 = F2.Lignes.Item(T2)
            Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
            Me.GetLigne(LigneV, Nothing, Temp2, NbV, Deb2, -1, Ligne2)
            Me.RempliTabOut(LigneV)
          Next T2
        End If
      ElseIf Ic1 >= Gcl(1).Fcl.Count Then
        ' Seul la clé 2 existe
        F2 = Gcl(2).Fcl(Ic2)
        For T2 = 0 To F2.Lignes.Count - 1
          Ligne2 = F2.Lignes.Item(T2)
          Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
          Me.GetLigne(LigneV, Nothing, Temp2, NbV, Deb2, -1, Ligne2)
          Me.RempliTabOut(LigneV)
        Next T2
      ElseIf Ic2 >= Gcl(2).Fcl.Count Then
        ' Seul la clé 1 existe
        F1 = Gcl(1).Fcl(Ic1)
        For T1 = 0 To F1.Lignes.Count - 1
          Ligne1 = F1.Lignes.Item(T1)
          Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
          Me.GetLigne(LigneV, Temp1, Nothing, NbV, Deb2, Ligne1, -1)
          Me.RempliTabOut(LigneV)
        Next T1
      End If
    Next i ' pour toutes les clés
  End Sub 'FullMerge

  ''' <summary>
  ''' Same position pairing as FullMerge, but a key found only in table 2 writes no rows.
  ''' </summary>
  Public Sub LeftMerge(ByVal NbV As Integer, ByVal Deb2 As Integer)
    Dim F1 As MyFS, F2 As MyFS
    Dim Ic1 As Integer = 0, Ic2 As Integer = 0
    Dim Ligne1 As Integer, Ligne2 As Integer
    Dim Temp1() As String, Temp2() As String

    Dim T1 As Integer, T2 As Integer
    Dim LigneV(NbV - 1) As String
    TabCl = MergeClasses()
    Dim i As Integer, j As Integer
    Dim TempCl() As String
    For i = 0 To TabCl.Count - 1
      TempCl = Me.TabCl(i)
      For j = 0 To ListeVariablesCLASSE.Length - 1
        LigneV(j) = TempCl(j)
      Next
      If Ic1 < Gcl(1).Fcl.Count Then
        Do While Ic1 < Gcl(1).Fcl.Count
          If Not Gcl(1).Fcl(Ic1).InferieurStrict(Me.TabCl.Item(i)) Then Exit Do
          Ic1 = Ic1 + 1 : If Ic1 >= Gcl(1).Fcl.Count Then Exit Do
        Loop
      End If
      If Ic2 < Gcl(2).Fcl.Count Then
        Do While Ic2 < Gcl(2).Fcl.Count
          If Not Gcl(2).Fcl(Ic2).InferieurStrict(Me.TabCl.Item(i)) Then Exit Do
          Ic2 = Ic2 + 1 : If Ic2 >= Gcl(2).Fcl.Count Then Exit Do
        Loop
      End If

      If Ic1 < Gcl(1).Fcl.Count And Ic2 < Gcl(2).Fcl.Count Then
        If Gcl(1).Fcl(Ic1).Equal(Me.TabCl.Item(i)) And Gcl(2).Fcl(Ic2).Equal(Me.TabCl.Item(i)) Then
          ' Les 2 categorie existent
          F1 = Gcl(1).Fcl(Ic1)
          F2 = Gcl(2).Fcl(Ic2)
          For T1 = 0 To Math.Min(F1.Lignes.Count - 1, F2.Lignes.Count - 1)
            Ligne1 = F1.Lignes.Item(T1)
            Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
            Ligne2 = F2.Lignes.Item(T1)
            Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
            Me.GetLigne(LigneV, Temp1, Temp2, NbV, Deb2, Ligne1, Ligne2)
            Me.RempliTabOut(LigneV)
          Next T1

          For T2 = T1 To Math.Max(F1.Lignes.Count - 1, F2.Lignes.Count - 1)
            If T2 > F1.Lignes.Count - 1 Then
              Ligne1 = F1.Lignes.Item(T1 - 1)
              Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
              Ligne2 = F2.Lignes.Item(T2)
              Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
            ElseIf T2 > F2.Lignes.Count - 1 Then
              Ligne1 = F1.Lignes.Item(T2)
              Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
              Ligne2 = F2.Lignes.Item(T1 - 1)
              Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
            End If
            Me.GetLigne(LigneV, Temp1, Temp2, NbV, Deb2, Ligne1, Ligne2)
            Me.RempliTabOut(LigneV)
          Next T2
        ElseIf Gcl(1).Fcl(Ic1).Equal(Me.TabCl.Item(i)) Then
          ' Seul la clé 1 existe
          F1 = Gcl(1).Fcl(Ic1)
          For T1 = 0 To F1.Lignes.Count - 1
            Ligne1 = F1.Lignes.Item(T1)
            Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
            Me.GetLigne(LigneV, Temp1, Nothing, NbV, Deb2, Ligne1, -1)
            Me.RempliTabOut(LigneV)
          Next T1
        ElseIf Gcl(2).Fcl(Ic2).Equal(Me.TabCl.Item(i)) Then
          ' Seul la clé 2 existe
        End If
      Else
        ' Once table-1 groups are used up, every remaining key in TabCl comes only from table 2,
        ' so the loop ends.
        If Ic1 >= Gcl(1).Fcl.Count Then Exit For
        ' Table 2 used up while table 1 still has groups: write the table-1 rows with blank
        ' table-2 columns.
        If Ic2 >= Gcl(2).Fcl.Count Then
          F1 = Gcl(1).Fcl(Ic1)
          For T1 = 0 To F1.Lignes.Count - 1
            Ligne1 = F1.Lignes.Item(T1)
            Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
            Me.GetLigne(LigneV, Temp1, Nothing, NbV, Deb2, Ligne1, -1)
            Me.RempliTabOut(LigneV)
          Next T1
        End If
      End If
    Next i ' pour toutes les clés
  End Sub 'LeftMerge

  ''' <summary>
  ''' Mirror of LeftMerge: a key found only in table 1 writes no rows.
  ''' </summary>
  Public Sub RightMerge(ByVal NbV As Integer, ByVal Deb2 As Integer)
    Dim F1 As MyFS, F2 As MyFS
    Dim Ic1 As Integer = 0, Ic2 As Integer = 0
    Dim Ligne1 As Integer, Ligne2 As Integer
    Dim Temp1() As String, Temp2() As String

    Dim T1 As Integer, T2 As Integer
    Dim LigneV(NbV - 1) As String
    TabCl = MergeClasses()
    Dim i As Integer, j As Integer
    Dim TempCl() As String
    For i = 0 To TabCl.Count - 1
      TempCl = Me.TabCl(i)
      For j = 0 To ListeVariablesCLASSE.Length - 1
        LigneV(j) = TempCl(j)
      Next
      If Ic1 < Gcl(1).Fcl.Count Then
        Do While Ic1 < Gcl(1).Fcl.Count
          If Not Gcl(1).Fcl(Ic1).InferieurStrict(Me.TabCl.Item(i)) Then Exit Do
          Ic1 = Ic1 + 1 : If Ic1 >= Gcl(1).Fcl.Count Then Exit Do
        Loop
      End If
      If Ic2 < Gcl(2).Fcl.Count Then
        Do While Ic2 < Gcl(2).Fcl.Count
          If Not Gcl(2).Fcl(Ic2).InferieurStrict(Me.TabCl.Item(i)) Then Exit Do
          Ic2 = Ic2 + 1 : If Ic2 >= Gcl(2).Fcl.Count Then Exit Do
        Loop
      End If

      If Ic1 < Gcl(1).Fcl.Count And Ic2 < Gcl(2).Fcl.Count Then
        If Gcl(1).Fcl(Ic1).Equal(Me.TabCl.Item(i)) And Gcl(2).Fcl(Ic2).Equal(Me.TabCl.Item(i)) Then
          ' Les 2 categorie existent
          F1 = Gcl(1).Fcl(Ic1)
          F2 = Gcl(2).Fcl(Ic2)
          For T1 = 0 To Math.Min(F1.Lignes.Count - 1, F2.Lignes.Count - 1)
            Ligne1 = F1.Lignes.Item(T1)
            Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
            Ligne2 = F2.Lignes.Item(T1)
            Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
            Me.GetLigne(LigneV, Temp1, Temp2, NbV, Deb2, Ligne1, Ligne2)
            Me.RempliTabOut(LigneV)
          Next T1

          For T2 = T1 To Math.Max(F1.Lignes.Count - 1, F2.Lignes.Count - 1)
            If T2 > F1.Lignes.Count - 1 Then
              Ligne1 = F1.Lignes.Item(T1 - 1)
              Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
              Ligne2 = F2.Lignes.Item(T2)
              Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
            ElseIf T2 > F2.Lignes.Count - 1 Then
              Ligne1 = F1.Lignes.Item(T2)
              Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
              Ligne2 = F2.Lignes.Item(T1 - 1)
              Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
            End If
            Me.GetLigne(LigneV, Temp1, Temp2, NbV, Deb2, Ligne1, Ligne2)
            Me.RempliTabOut(LigneV)
          Next T2
        ElseIf Gcl(1).Fcl(Ic1).Equal(Me.TabCl.Item(i)) Then
          ' Seul la clé 1 existe
        ElseIf Gcl(2).Fcl(Ic2).Equal(Me.TabCl.Item(i)) Then
          ' Seul la clé 2 existe
          F2 = Gcl(2).Fcl(Ic2)
          For T2 = 0 To F2.Lignes.Count - 1
            Ligne2 = F2.Lignes.Item(T2)
            Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
            Me.GetLigne(LigneV, Nothing, Temp2, NbV, Deb2, -1, Ligne2)
            Me.RempliTabOut(LigneV)
          Next T2
        End If
      Else
        ' Table-1 groups used up: the remaining keys come from table 2 and are all kept.
        If Ic1 >= Gcl(1).Fcl.Count Then
          ' Seul la clé 2 existe
          F2 = Gcl(2).Fcl(Ic2)
          For T2 = 0 To F2.Lignes.Count - 1
            Ligne2 = F2.Lignes.Item(T2)
            Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
            Me.GetLigne(LigneV, Nothing, Temp2, NbV, Deb2, -1, Ligne2)
            Me.RempliTabOut(LigneV)
          Next T2
        ElseIf Ic2 >= Gcl(2).Fcl.Count Then
          ' Table-2 groups used up: the remaining keys come only from table 1, so the loop ends.
          Exit For
        End If
      End If
    Next i ' pour toutes les clés
  End Sub 'RightMerge

  ''' <summary>
  ''' Writes rows only for keys present in both tables, paired by position as in FullMerge.
  ''' </summary>
  Public Sub InnerMerge(ByVal NbV As Integer, ByVal Deb2 As Integer)
    Dim F1 As MyFS, F2 As MyFS
    Dim Ic1 As Integer = 0, Ic2 As Integer = 0
    Dim Ligne1 As Integer, Ligne2 As Integer
    Dim Temp1() As String, Temp2() As String

    Dim T1 As Integer, T2 As Integer
    Dim LigneV(NbV - 1) As String
    TabCl = MergeClasses()
    Dim i As Integer, j As Integer
    Dim TempCl() As String
    For i = 0 To TabCl.Count - 1
      TempCl = Me.TabCl(i)
      For j = 0 To ListeVariablesCLASSE.Length - 1
        LigneV(j) = TempCl(j)
      Next
      If Ic1 < Gcl(1).Fcl.Count Then
        Do While Ic1 < Gcl(1).Fcl.Count
          If Not Gcl(1).Fcl(Ic1).InferieurStrict(Me.TabCl.Item(i)) Then Exit Do
          Ic1 = Ic1 + 1 : If Ic1 >= Gcl(1).Fcl.Count Then Exit Do
        Loop
      End If
      If Ic2 < Gcl(2).Fcl.Count Then
        Do While Ic2 < Gcl(2).Fcl.Count
          If Not Gcl(2).Fcl(Ic2).InferieurStrict(Me.TabCl.Item(i)) Then Exit Do
          Ic2 = Ic2 + 1 : If Ic2 >= Gcl(2).Fcl.Count Then Exit Do
        Loop
      End If
      If Ic1 < Gcl(1).Fcl.Count And Ic2 < Gcl(2).Fcl.Count Then
        If Gcl(1).Fcl(Ic1).Equal(Me.TabCl.Item(i)) And Gcl(2).Fcl(Ic2).Equal(Me.TabCl.Item(i)) Then
          ' Les 2 categorie existent
          F1 = Gcl(1).Fcl(Ic1)
          F2 = Gcl(2).Fcl(Ic2)
          For T1 = 0 To Math.Min(F1.Lignes.Count - 1, F2.Lignes.Count - 1)
            Ligne1 = F1.Lignes.Item(T1)
            Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
            Ligne2 = F2.Lignes.Item(T1)
            Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
            Me.GetLigne(LigneV, Temp1, Temp2, NbV, Deb2, Ligne1, Ligne2)
            Me.RempliTabOut(LigneV)
          Next T1

          For T2 = T1 To Math.Max(F1.Lignes.Count - 1, F2.Lignes.Count - 1)
            If T2 > F1.Lignes.Count - 1 Then
              Ligne1 = F1.Lignes.Item(T1 - 1)
              Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
              Ligne2 = F2.Lignes.Item(T2)
              Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
            ElseIf T2 > F2.Lignes.Count - 1 Then
              Ligne1 = F1.Lignes.Item(T2)
              Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
              Ligne2 = F2.Lignes.Item(T1 - 1)
              Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
            End If
            Me.GetLigne(LigneV, Temp1, Temp2, NbV, Deb2, Ligne1, Ligne2)
            Me.RempliTabOut(LigneV)
          Next T2
        ElseIf Gcl(1).Fcl(Ic1).Equal(Me.TabCl.Item(i)) Then
          ' Seul la clé 1 existe
        ElseIf Gcl(2).Fcl(Ic2).Equal(Me.TabCl.Item(i)) Then
          ' Seul la clé 2 existe
        End If
      Else
        ' When either cursor is used up, no later key can be in both tables.
        If Ic1 >= Gcl(1).Fcl.Count Then Exit For
        If Ic2 >= Gcl(2).Fcl.Count Then Exit For
      End If
    Next i ' pour toutes les clés
  End Sub 'InnerMerge

  ''' <summary>
  ''' For a key in both tables, every table-1 row is combined with every table-2 row; groups of 3
  ''' and 2 rows give 6 output rows, with the table-1 row in the outer loop. A key in only one table
  ''' is handled as in FullMerge.
  ''' </summary>
  Public Sub FullJoin(ByVal NbV As Integer, ByVal Deb2 As Integer)
    Dim F1 As MyFS, F2 As MyFS
    Dim Temp1() As String, Temp2() As String

    Dim Ic1 As Integer = 0, Ic2 As Integer = 0

    Dim Ligne1 As Integer, Ligne2 As Integer
    Dim T1 As Integer, T2 As Integer
    Dim LigneV(NbV - 1) As String
    TabCl = MergeClasses()
    Dim i As Integer, j As Integer
    Dim TempCl() As String
    For i = 0 To TabCl.Count - 1
      TempCl = Me.TabCl(i)
      For j = 0 To ListeVariablesCLASSE.Length - 1
        LigneV(j) = TempCl(j)
      Next
      If Ic1 < Gcl(1).Fcl.Count Then
        Do While Ic1 < Gcl(1).Fcl.Count
          If Not Gcl(1).Fcl(Ic1).InferieurStrict(Me.TabCl.Item(i)) Then Exit Do
          Ic1 = Ic1 + 1 : If Ic1 >= Gcl(1).Fcl.Count Then Exit Do
        Loop
      End If
      If Ic2 < Gcl(2).Fcl.Count Then
        Do While Ic2 < Gcl(2).Fcl.Count
          If Not Gcl(2).Fcl(Ic2).InferieurStrict(Me.TabCl.Item(i)) Then Exit Do
          Ic2 = Ic2 + 1 : If Ic2 >= Gcl(2).Fcl.Count Then Exit Do
        Loop
      End If

      If Ic1 < Gcl(1).Fcl.Count And Ic2 < Gcl(2).Fcl.Count Then
        If Gcl(1).Fcl(Ic1).Equal(Me.TabCl.Item(i)) And Gcl(2).Fcl(Ic2).Equal(Me.TabCl.Item(i)) Then
          F1 = Gcl(1).Fcl(Ic1)
          F2 = Gcl(2).Fcl(Ic2)
          ' The table-2 row is reread for every table-1 row because RecupLigneTexte is called
          ' inside the inner loop.
          For T1 = 0 To F1.Lignes.Count - 1
            Ligne1 = F1.Lignes.Item(T1)
            Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
            For T2 = 0 To F2.Lignes.Count - 1
              Ligne2 = F2.Lignes.Item(T2)
              Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
              Me.GetLigne(LigneV, Temp1, Temp2, NbV, Deb2, Ligne1, Ligne2)
              Me.RempliTabOut(LigneV)
            Next T2
          Next T1
        ElseIf Gcl(1).Fcl(Ic1).Equal(Me.TabCl.Item(i)) Then
          ' Seul la clé 1 existe
          F1 = Gcl(1).Fcl(Ic1)
          For T1 = 0 To F1.Lignes.Count - 1
            Ligne1 = F1.Lignes.Item(T1)
            Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
            Me.GetLigne(LigneV, Temp1, Nothing, NbV, Deb2, Ligne1, -1)
            Me.RempliTabOut(LigneV)
          Next T1
        ElseIf Gcl(2).Fcl(Ic2).Equal(Me.TabCl.Item(i)) Then
          ' Seul la clé 2 existe
          F2 = Gcl(2).Fcl(Ic2)
          For T2 = 0 To F2.Lignes.Count - 1
            Ligne2 = F2.Lignes.Item(T2)
            Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
            Me.GetLigne(LigneV, Nothing, Temp2, NbV, Deb2, -1, Ligne2)
            Me.RempliTabOut(LigneV)
          Next T2
        End If
      Else
        If Ic1 >= Gcl(1).Fcl.Count Then
          ' Seul la clé 2 existe
          F2 = Gcl(2).Fcl(Ic2)
          For T2 = 0 To F2.Lignes.Count - 1
            Ligne2 = F2.Lignes.Item(T2)
            Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
            Me.GetLigne(LigneV, Nothing, Temp2, NbV, Deb2, -1, Ligne2)
            Me.RempliTabOut(LigneV)
          Next T2
        ElseIf Ic2 >= Gcl(2).Fcl.Count Then
          ' Seul la clé 1 existe
          F1 = Gcl(1).Fcl(Ic1)
          For T1 = 0 To F1.Lignes.Count - 1
            Ligne1 = F1.Lignes.Item(T1)
            Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
            Me.GetLigne(LigneV, Temp1, Nothing, NbV, Deb2, Ligne1, -1)
            Me.RempliTabOut(LigneV)
          Next T1
        End If
      End If
    Next i ' Pour toutes les clés
  End Sub 'FullJoin

  ''' <summary>
  ''' Cross product for shared keys plus table-1-only keys; keys found only in table 2 write
  ''' nothing.
  ''' </summary>
  Public Sub LeftJoin(ByVal NbV As Integer, ByVal Deb2 As Integer)
    Dim F1 As MyFS, F2 As MyFS
    Dim Temp1() As String, Temp2() As String

    Dim Ic1 As Integer = 0, Ic2 As Integer = 0

    Dim Ligne1 As Integer, Ligne2 As Integer
    Dim T1 As Integer, T2 As Integer
    Dim LigneV(NbV - 1) As String
    TabCl = MergeClasses()

    Dim i As Integer, j As Integer
    Dim TempCl() As String
    For i = 0 To TabCl.Count - 1
      TempCl = Me.TabCl(i)
      For j = 0 To ListeVariablesCLASSE.Length - 1
        LigneV(j) = TempCl(j)
      Next
      If Ic1 < Gcl(1).Fcl.Count Then
        Do While Ic1 < Gcl(1).Fcl.Count
          If Not Gcl(1).Fcl(Ic1).InferieurStrict(Me.TabCl.Item(i)) Then Exit Do
          Ic1 = Ic1 + 1 : If Ic1 >= Gcl(1).Fcl.Count Then Exit Do
        Loop
      End If
      If Ic2 < Gcl(2).Fcl.Count Then
        Do While Ic2 < Gcl(2).Fcl.Count
          If Not Gcl(2).Fcl(Ic2).InferieurStrict(Me.TabCl.Item(i)) Then Exit Do
          Ic2 = Ic2 + 1 : If Ic2 >= Gcl(2).Fcl.Count Then Exit Do
        Loop
      End If

      If Ic1 < Gcl(1).Fcl.Count And Ic2 < Gcl(2).Fcl.Count Then
        If Gcl(1).Fcl(Ic1).Equal(Me.TabCl.Item(i)) And Gcl(2).Fcl(Ic2).Equal(Me.TabCl.Item(i)) Then
          F1 = Gcl(1).Fcl(Ic1)
          F2 = Gcl(2).Fcl(Ic2)
          For T1 = 0 To F1.Lignes.Count - 1
            Ligne1 = F1.Lignes.Item(T1)
            Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
            For T2 = 0 To F2.Lignes.Count - 1
              Ligne2 = F2.Lignes.Item(T2)
              Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
              Me.GetLigne(LigneV, Temp1, Temp2, NbV, Deb2, Ligne1, Ligne2)
              Me.RempliTabOut(LigneV)
            Next T2
          Next T1
        ElseIf Gcl(1).Fcl(Ic1).Equal(Me.TabCl.Item(i)) Then
          ' Seul la clé 1 existe
          F1 = Gcl(1).Fcl(Ic1)
          For T1 = 0 To F1.Lignes.Count - 1
            Ligne1 = F1.Lignes.Item(T1)
            Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
            Me.GetLigne(LigneV, Temp1, Nothing, NbV, Deb2, Ligne1, -1)
            Me.RempliTabOut(LigneV)
          Next T1
        ElseIf Gcl(2).Fcl(Ic2).Equal(Me.TabCl.Item(i)) Then
          ' Seul la clé 2 existe
        End If
      Else
        ' With table 1 used up, no remaining key can produce a row.
        If Ic1 >= Gcl(1).Fcl.Count Then
          Exit For
        Else
          If Ic2 >= Gcl(2).Fcl.Count Then
            ' Seul la clé 1 existe
            F1 = Gcl(1).Fcl(Ic1)
            For T1 = 0 To F1.Lignes.Count - 1
              Ligne1 = F1.Lignes.Item(T1)
              Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
              Me.GetLigne(LigneV, Temp1, Nothing, NbV, Deb2, Ligne1, -1)
              Me.RempliTabOut(LigneV)
            Next T1
          End If
        End If
      End If
    Next i
  End Sub 'LeftJoin

  ''' <summary>
  ''' Cross product for shared keys plus table-2-only keys; keys found only in table 1 write
  ''' nothing.
  ''' </summary>
  Public Sub RightJoin(ByVal NbV As Integer, ByVal Deb2 As Integer)
    Dim F1 As MyFS, F2 As MyFS
    Dim Temp1() As String, Temp2() As String

    Dim Ic1 As Integer = 0, Ic2 As Integer = 0

    Dim Ligne1 As Integer, Ligne2 As Integer
    Dim T1 As Integer, T2 As Integer
    Dim LigneV(NbV - 1) As String
    TabCl = MergeClasses()

    Dim i As Integer, j As Integer
    Dim TempCl() As String
    For i = 0 To TabCl.Count - 1
      TempCl = Me.TabCl(i)
      For j = 0 To ListeVariablesCLASSE.Length - 1
        LigneV(j) = TempCl(j)
      Next
      If Ic1 < Gcl(1).Fcl.Count Then
        Do While Ic1 < Gcl(1).Fcl.Count
          If Not Gcl(1).Fcl(Ic1).InferieurStrict(Me.TabCl.Item(i)) Then Exit Do
          Ic1 = Ic1 + 1 : If Ic1 >= Gcl(1).Fcl.Count Then Exit Do
        Loop
      End If
      If Ic2 < Gcl(2).Fcl.Count Then
        Do While Ic2 < Gcl(2).Fcl.Count
          If Not Gcl(2).Fcl(Ic2).InferieurStrict(Me.TabCl.Item(i)) Then Exit Do
          Ic2 = Ic2 + 1 : If Ic2 >= Gcl(2).Fcl.Count Then Exit Do
        Loop
      End If


      If Ic1 < Gcl(1).Fcl.Count And Ic2 < Gcl(2).Fcl.Count Then
        If Gcl(1).Fcl(Ic1).Equal(Me.TabCl.Item(i)) And Gcl(2).Fcl(Ic2).Equal(Me.TabCl.Item(i)) Then
          F1 = Gcl(1).Fcl(Ic1)
          F2 = Gcl(2).Fcl(Ic2)
          For T1 = 0 To F1.Lignes.Count - 1
            Ligne1 = F1.Lignes.Item(T1)
            Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
            For T2 = 0 To F2.Lignes.Count - 1
              Ligne2 = F2.Lignes.Item(T2)
              Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
              Me.GetLigne(LigneV, Temp1, Temp2, NbV, Deb2, Ligne1, Ligne2)
              Me.RempliTabOut(LigneV)
            Next T2
          Next T1
        ElseIf Gcl(1).Fcl(Ic1).Equal(Me.TabCl.Item(i)) Then
          ' Seul la clé 1 existe
        ElseIf Gcl(2).Fcl(Ic2).Equal(Me.TabCl.Item(i)) Then
          ' Seul la clé 2 existe
          F2 = Gcl(2).Fcl(Ic2)
          For T2 = 0 To F2.Lignes.Count - 1
            Ligne2 = F2.Lignes.Item(T2)
            Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
            Me.GetLigne(LigneV, Nothing, Temp2, NbV, Deb2, -1, Ligne2)
            Me.RempliTabOut(LigneV)
          Next T2
        End If
      Else
        If Ic1 >= Gcl(1).Fcl.Count Then
          ' Seul la clé 2 existe
          F2 = Gcl(2).Fcl(Ic2)
          For T2 = 0 To F2.Lignes.Count - 1
            Ligne2 = F2.Lignes.Item(T2)
            Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
            Me.GetLigne(LigneV, Nothing, Temp2, NbV, Deb2, -1, Ligne2)
            Me.RempliTabOut(LigneV)
          Next T2
        ElseIf Ic2 >= Gcl(2).Fcl.Count Then
          ' With table 2 used up, no remaining key can produce a row.
          Exit For
        End If
      End If
    Next i
  End Sub 'RightJoin

  ''' <summary>
  ''' Only keys present in both tables produce rows, as the cross product of their two groups.
  ''' </summary>
  Public Sub InnerJoin(ByVal NbV As Integer, ByVal Deb2 As Integer)
    Dim F1 As MyFS, F2 As MyFS
    Dim Temp1() As String, Temp2() As String
    Dim Ic1 As Integer = 0, Ic2 As Integer = 0
    Dim Ligne1 As Integer, Ligne2 As Integer
    Dim T1 As Integer, T2 As Integer
    Dim LigneV(NbV - 1) As String
    TabCl = MergeClasses()

    Dim i As Integer, j As Integer
    Dim TempCl() As String
    For i = 0 To TabCl.Count - 1
      TempCl = Me.TabCl(i)
      For j = 0 To ListeVariablesCLASSE.Length - 1
        LigneV(j) = TempCl(j)
      Next
      If Ic1 < Gcl(1).Fcl.Count Then
        Do While Ic1 < Gcl(1).Fcl.Count
          If Not Gcl(1).Fcl(Ic1).InferieurStrict(Me.TabCl.Item(i)) Then Exit Do
          Ic1 = Ic1 + 1 : If Ic1 >= Gcl(1).Fcl.Count Then Exit Do
        Loop
      End If
      If Ic2 < Gcl(2).Fcl.Count Then
        Do While Ic2 < Gcl(2).Fcl.Count
          If Not Gcl(2).Fcl(Ic2).InferieurStrict(Me.TabCl.Item(i)) Then Exit Do
          Ic2 = Ic2 + 1 : If Ic2 >= Gcl(2).Fcl.Count Then Exit Do
        Loop
      End If

      If Ic1 < Gcl(1).Fcl.Count And Ic2 < Gcl(2).Fcl.Count Then
        If Gcl(1).Fcl(Ic1).Equal(Me.TabCl.Item(i)) And Gcl(2).Fcl(Ic2).Equal(Me.TabCl.Item(i)) Then
          F1 = Gcl(1).Fcl(Ic1)
          F2 = Gcl(2).Fcl(Ic2)
          For T1 = 0 To F1.Lignes.Count - 1
            Ligne1 = F1.Lignes.Item(T1)
            Temp1 = Gcl(1).Ta.RecupLigneTexte(Ligne1)
            For T2 = 0 To F2.Lignes.Count - 1
              Ligne2 = F2.Lignes.Item(T2)
              Temp2 = Gcl(2).Ta.RecupLigneTexte(Ligne2)
              Me.GetLigne(LigneV, Temp1, Temp2, NbV, Deb2, Ligne1, Ligne2)
              Me.RempliTabOut(LigneV)
            Next T2
          Next T1
        ElseIf Gcl(1).Fcl(Ic1).Equal(Me.TabCl.Item(i)) Then
          ' Seul la clé 1 existe
        ElseIf Gcl(2).Fcl(Ic2).Equal(Me.TabCl.Item(i)) Then
          ' Seul la clé 2 existe
        End If
      Else
        ' When either cursor is used up, no later key can be in both tables.
        If Ic1 >= Gcl(1).Fcl.Count Then Exit For
        If Ic2 >= Gcl(2).Fcl.Count Then Exit For
      End If
    Next i
  End Sub 'InnerJoin
#End Region

#Region "Fonction de jointure sans BY"
  ''' <summary>
  ''' Pairs row i of table 1 with row i of table 2 for i from 1 to the larger row count, blanking
  ''' the side that has run out and setting its flag to 0. With N1 = 3 and N2 = 5, rows 4 and 5 have
  ''' empty table-1 columns and _IN1 = 0.
  ''' </summary>
  Public Sub JointureSansBy(ByVal NbV As Integer, ByVal Deb2 As Integer)
    Dim i As Integer, j As Integer
    Dim LigneV(NbV - 1) As String
    Dim T1 As Integer = Gcl(1).Ta.N
    If T1 < Gcl(2).Ta.N Then
      T1 = Gcl(2).Ta.N
    End If
    ' The Deb2 parameter is replaced by table 1's variable count minus one; with no keys, every
    ' table-1 variable is a non-key column, matching InitTableSansBy.
    Deb2 = Gcl(1).Ta.P - 1
    Dim Temp1() As String, Temp2() As String

    For i = 1 To T1
      If i <= Gcl(1).Ta.N Then
        Temp1 = Gcl(1).Ta.RecupLigneTexte(i)
      End If
      If i <= Gcl(2).Ta.N Then
        Temp2 = Gcl(2).Ta.RecupLigneTexte(i)
      End If
      ' Flags are reset to 1 on every row because LigneV is reused, and only the missing side is
      ' set back to 0.
      LigneV(UBound(LigneV) - 1) = "1"
      LigneV(UBound(LigneV)) = "1"
      If i <= Gcl(1).Ta.N Then
        ' The bound is TIndVa's upper bound, but the empty-name check stops the loop at the LVar
        ' terminator.
        For j = 1 To UBound(Gcl(1).TIndVa)
          If Gcl(1).LVar(j) = "" Then Exit For
          LigneV(j - 1) = Temp1(Gcl(1).TIndVa(j))
        Next j
      Else
        For j = 0 To Deb2
          LigneV(j) = ""
        Next
        LigneV(UBound(LigneV) - 1) = "0"
      End If
      If i <= Gcl(2).Ta.N Then
        For j = 1 To UBound(Gcl(2).TIndVa)
          If Gcl(2).LVar(j) = "" Then Exit For
          LigneV(Deb2 + j) = Temp2(Gcl(2).TIndVa(j))
        Next j
      Else
        ' Blanking stops two short of the end so the flag columns are left alone.
        For j = Deb2 + 1 To UBound(LigneV) - 2
          LigneV(j) = ""
        Next j
        LigneV(UBound(LigneV)) = "0"
      End If
      RempliTabOut(LigneV)
    Next i
  End Sub 'JointureSansBy
#End Region
#End Region

#Region "Creation des classes"
  ''' <summary>
  ''' Resolves every key variable to a column in both tables, then groups each table's consecutive
  ''' rows with the same key into Fcl. It closes the input, formats the groups and checks that the
  ''' groups are in ascending order, throwing on a missing key or an unsorted table.
  ''' </summary>
  Public Sub CreationDesClasses()
    Dim i As Integer, j As Integer
    Dim TempLigne() As String
    Dim CleT As String
    Dim NumClas As Integer
    Dim Ligne As Integer
    Dim CleLigne As String
    Dim LaClasse As Integer
    Dim TempVarCL(ListeVariablesCLASSE.Length - 1) As String

    For i = 1 To 2
      ReDim Gcl(i).TIndCL(ListeVariablesCLASSE.Length - 1)   'le tableau d'indices n'a pas encore été créé
      For j = 0 To ListeVariablesCLASSE.Length - 1
        ' IndiceVar gives 1-based positions; a result of 0 becomes -1 here and is treated as
        ' missing.
        Gcl(i).TIndCL(j) = Gcl(i).Ta.IndiceVar(ListeVariablesCLASSE(j)) - 1
        If Gcl(i).TIndCL(j) = -1 Then 'la variable n'est pas dans la table : erreur
          Throw New InvalidCastException("ERREUR:" & vbTab & "La variable " & ListeVariablesCLASSE(j) &
                                " n'est pas dans la table " & Gcl(i).Ta.Fichier &
                                vbNewLine & "ERREUR:" & vbTab & "Le traitement est interrompu.")
        End If
      Next j
    Next i

    For i = 1 To 2
      CleT = Nothing
      Gcl(i).Fcl = New MyFSs
      Gcl(i).MyCl = New MyClasses
      ' Rows are read from 1 to N, so groups follow file order.
      For Ligne = 1 To Gcl(i).Ta.N
        TempLigne = Gcl(i).Ta.RecupLigneTexte(Ligne)

        CleLigne = ""
        For j = 0 To ListeVariablesCLASSE.Length - 1
          ' The key string joins the key values with "§", so values "A" and "12" give "A§12§"
          ' before the trailing separator is removed.
          CleLigne = CleLigne & TempLigne(Gcl(i).TIndCL(j)) & "§"
        Next
        CleLigne = CleLigne.Remove(CleLigne.Length - 1, 1)

        ' Only the previous row's key is compared, so a key that reappears after a different one
        ' opens a second group. An empty key string always opens a new group, and the first row
        ' always does because CleT starts as Nothing.
        If CleLigne <> CleT Or CleLigne = Nothing Then
          NumClas = Gcl(i).MyCl.Count
          ' Add returns the index of the new class, which also numbers the matching group in Fcl.
          LaClasse = Gcl(i).MyCl.Add(CleLigne)

          Gcl(i).Fcl.Add(LaClasse, CleLigne)

          NumClas = LaClasse
          CleT = CleLigne
        Else
          LaClasse = NumClas
        End If
        ' The 1-based row number is stored and later read back with RecupLigneTexte by the merge
        ' and join routines.
        Gcl(i).Fcl(LaClasse).AddLigne(Ligne)
      Next
      Gcl(i).Ta.CloseTable()

      ' Called with the key column indices and the table once all groups of this input exist.
      Gcl(i).Fcl.FormatClasses(Gcl(i).TIndCL, Gcl(i).Ta)

      ' The forward-only cursors in the routines depend on ascending groups; equal neighbours pass
      ' this check.
      If Not Gcl(i).IsTableTriee() Then
        Throw New InvalidCastException("ERREUR:" & vbTab & "La table " & Gcl(i).Ta.Fichier &
                      " n'est pas triée." & vbNewLine & "ERREUR:" & vbTab & "Le traitement est interrompu.")
      End If
    Next i
  End Sub 'CreationDesClasses

#Region "GetLigne"
  ''' <summary>
  ''' Fills the non-key columns and the flags of Ligne in place for one output row. A row number
  ''' above 0 marks a side as present and -1 as absent. Key columns set by the caller are left
  ''' untouched, and if both numbers are 0 or below nothing changes.
  ''' </summary>
  Private Sub GetLigne(ByRef Ligne() As String, ByVal Temp1() As String, _
                       ByVal Temp2() As String, ByVal NbV As Integer, _
                       ByVal Deb2 As Integer, ByVal Ligne1 As Integer, _
                       ByVal Ligne2 As Integer)
    Dim i As Integer
    Dim j As Integer
    Dim k As Integer
    Dim z As Integer
    Dim v As Integer
    Dim w As Integer

    If Ligne1 > 0 And Ligne2 > 0 Then
      For i = 1 To UBound(Gcl(1).TIndVa)
        If Gcl(1).LVar(i) = "" Then Exit For
        ' Table-1 columns come right after the keys; with 2 keys, i = 1 lands at index 2.
        Ligne(ListeVariablesCLASSE.Length - 1 + i) = Temp1(Gcl(1).TIndVa(i))
      Next i
      For j = 1 To UBound(Gcl(2).TIndVa)
        If Gcl(2).LVar(j) = "" Then Exit For
        ' Table-2 column j sits at Deb2 + j, just after the last table-1 column.
        Ligne(Deb2 + j) = Temp2(Gcl(2).TIndVa(j))
      Next j
      Ligne(UBound(Ligne) - 1) = "1"
      Ligne(UBound(Ligne)) = "1"
    ElseIf Ligne1 > 0 Then
      For k = 1 To UBound(Gcl(1).TIndVa)
        If Gcl(1).LVar(k) = "" Then Exit For
        Ligne(ListeVariablesCLASSE.Length - 1 + k) = Temp1(Gcl(1).TIndVa(k))
      Next k
      For z = 1 To UBound(Gcl(2).TIndVa)
        If Gcl(2).LVar(z) = "" Then Exit For
        ' The absent side is blanked so values from the previously written row do not leak into
        ' this one.
        Ligne(Deb2 + z) = ""
      Next z
      Ligne(UBound(Ligne) - 1) = "1"
      Ligne(UBound(Ligne)) = "0"
    ElseIf Ligne2 > 0 Then
      For v = 1 To UBound(Gcl(1).TIndVa)
        If Gcl(1).LVar(v) = "" Then Exit For
        Ligne(ListeVariablesCLASSE.Length - 1 + v) = ""
      Next v
      For w = 1 To UBound(Gcl(2).TIndVa)
        If Gcl(2).LVar(w) = "" Then Exit For
        Ligne(Deb2 + w) = Temp2(Gcl(2).TIndVa(w))
      Next w
      Ligne(UBound(Ligne) - 1) = "0"
      Ligne(UBound(Ligne)) = "1"
    End If
  End Sub 'GetLigne
#End Region
#End Region

  ''' <summary>
  ''' Merge step over the two ascending group lists, returning each distinct raw key once in
  ''' ascending order. With table-1 keys A, C and table-2 keys B, C, the steps add A (i = 1), B (j =
  ''' 1), then C once with both cursors moving, giving A, B, C.
  ''' </summary>
  Public Function MergeClasses() As ArrayList
    Dim i As Integer, j As Integer
    Dim FS1 As MyFS, FS2 As MyFS

    MergeClasses = New ArrayList

    i = 0 : j = 0
    FS1 = Gcl(1).Fcl(i)
    FS2 = Gcl(2).Fcl(j)
    MergeClasses.Clear()

    ' The test uses FS1 and FS2 from the previous pass, so one last pass sets both to Nothing,
    ' adds nothing and ends the loop.
    Do While Not ((FS1 Is Nothing) And (FS2 Is Nothing))
      If i < Gcl(1).Fcl.Count Then
        FS1 = Gcl(1).Fcl(i)
      Else
        FS1 = Nothing
      End If
      If j < Gcl(2).Fcl.Count Then
        FS2 = Gcl(2).Fcl(j)
      Else
        FS2 = Nothing
      End If

      If Not (FS1 Is Nothing) And Not (FS2 Is Nothing) Then
        If FS1.InferieurStrict(FS2) Then
          MergeClasses.Add(FS1.ClasseBrute)
          i += 1
        ElseIf FS2.InferieurStrict(FS1) Then
          MergeClasses.Add(FS2.ClasseBrute)
          j += 1
        ElseIf FS1.Equal(FS2.ClasseBrute) Then
          MergeClasses.Add(FS1.ClasseBrute)
          i += 1 : j += 1
        End If
      ElseIf (FS2 Is Nothing) And Not (FS1 Is Nothing) Then
        MergeClasses.Add(FS1.ClasseBrute)
        i += 1
      ElseIf (FS1 Is Nothing) And Not (FS2 Is Nothing) Then
        MergeClasses.Add(FS2.ClasseBrute)
        j += 1
      End If
    Loop
  End Function 'MergeClasses

  ''' <summary>
  ''' Builds the 1-based lists of non-key variable names (LVar) and their 0-based columns (TIndVa)
  ''' for both tables. Slot 0 is unused and each list ends with an empty slot; the key filter is
  ''' skipped when no key list is set.
  ''' </summary>
  Private Sub CreeLVar()
    Dim i As Integer
    Dim j As Integer
    Dim Var As String
    Dim OK As Boolean

    'Liste des variables hors Cle
    ReDim Gcl(1).LVar(0), Gcl(2).LVar(0)
    'tableau des indices de variables hors Cle
    ReDim Gcl(1).TIndVa(0), Gcl(2).TIndVa(0)

    ' Every table-1 variable that is not a key becomes a table-1 output column.
    For i = 1 To Gcl(1).Ta.P
      Var = UCase(Gcl(1).Ta.NomVar(i))
      OK = True
      If Not IsNothing(ListeVariablesCLASSE) Then
        For j = 0 To ListeVariablesCLASSE.Length - 1
          If UCase(ListeVariablesCLASSE(j)) = Var Then
            OK = False : Exit For
          End If
        Next j
      End If
      If OK Then
        ' Both tables' LVar arrays grow together and keep the same upper bound; table 2's matching
        ' slot stays empty until its own pass.
        ReDim Preserve Gcl(1).LVar(UBound(Gcl(1).LVar) + 1), Gcl(2).LVar(UBound(Gcl(2).LVar) + 1)
        ReDim Preserve Gcl(1).TIndVa(UBound(Gcl(1).LVar) + 1), Gcl(2).TIndVa(UBound(Gcl(2).LVar) + 1)
        Gcl(1).LVar(UBound(Gcl(1).LVar)) = Var
        ' IndiceVar is 1-based, so -1 gives the index into the row array returned by
        ' RecupLigneTexte.
        Gcl(1).TIndVa(UBound(Gcl(1).LVar)) = Gcl(1).Ta.IndiceVar(Var) - 1
      End If
    Next i
    'Pour Table2
    Dim L As Integer = 1
    For i = 1 To Gcl(2).Ta.P
      Var = UCase(Gcl(2).Ta.NomVar(i))
      OK = True
      If Not IsNothing(ListeVariablesCLASSE) Then
        For j = 0 To ListeVariablesCLASSE.Length - 1
          If UCase(ListeVariablesCLASSE(j)) = Var Then
            OK = False : Exit For
          End If
        Next j
      End If
      ' A table-2 variable whose name also exists in table 1 is left out, so a shared non-key
      ' column appears once and carries table-1 values.
      For j = 1 To Gcl(1).Ta.P
        If UCase(Gcl(1).Ta.NomVar(j)) = Var Then
          OK = False : Exit For
        End If
      Next j
      If OK Then
        ' Table-2 names fill slots from 1 using L; both arrays grow only when table 2 has more
        ' non-key columns than table 1 already made room for.
        If L > UBound(Gcl(2).LVar) Then
          ReDim Preserve Gcl(1).LVar(L), Gcl(2).LVar(L)
          ReDim Preserve Gcl(1).TIndVa(L), Gcl(2).TIndVa(L)
        End If
        Gcl(2).LVar(L) = Var
        Gcl(2).TIndVa(L) = Gcl(2).Ta.IndiceVar(Var) - 1
        L = L + 1
      End If
    Next i
    ' The final extra slot stays Nothing and ends every loop that stops on an empty name.
    ReDim Preserve Gcl(1).LVar(UBound(Gcl(1).LVar) + 1), Gcl(2).LVar(UBound(Gcl(2).LVar) + 1)
    ReDim Preserve Gcl(1).TIndVa(UBound(Gcl(1).LVar) + 1), Gcl(2).TIndVa(UBound(Gcl(2).LVar) + 1)
  End Sub 'CreeLVar

  ''' <summary>
  ''' Loads the row values into the shared schema in column order and appends them to the output
  ''' table.
  ''' </summary>
  Private Sub RempliTabOut(ByVal Temp() As String)
    Vars.SetValues(Temp)
    TableSortie.RempliTab(Vars, True)
    Nbrempli = Nbrempli + 1
  End Sub

  ''' <summary>
  ''' Must run once after the last row; Execute calls it after the selected routine.
  ''' </summary>
  Public Sub RempliFinOut()
    TableSortie.RempliFin()
  End Sub

  ''' <summary>
  ''' State for one input table: its open table, its per-variable metadata, its key and non-key
  ''' column lists and its key groups.
  ''' </summary>
  Public Class GereClasses
    ''' <summary>
    ''' Key groups in row order, each holding its 1-based row numbers; filled by CreationDesClasses.
    ''' </summary>
    Public Fcl As MyFSs
    Public MyCl As MyClasses
    ''' <summary>
    ''' 0-based column in this table of each key variable, in VarsBy order.
    ''' </summary>
    Public TIndCL() As Integer
    ''' <summary>
    ''' 0-based column of each non-key variable, indexed like LVar from 1.
    ''' </summary>
    Public TIndVa() As Integer
    Public LVar() As String
    ''' <summary>
    ''' Metadata arrays indexed 1..P by variable position, filled by Table1 or Table2.
    ''' </summary>
    Public Cls_Typ() As MyVariable.TypeDeVariable
    Public Cls_Form() As String
    Public Cls_Label() As String
    Public Cls_Long() As Integer

    Public Ta As MyTable
    Public Sub New()
      Fcl = New MyFSs
      MyCl = New MyClasses
    End Sub
    ''' <summary>
    ''' Returns False at the first group whose key is strictly below its predecessor's; equal
    ''' neighbours are accepted, and zero or one group gives True.
    ''' </summary>
    Public Function IsTableTriee() As Boolean
      Dim i As Integer
      For i = 1 To Fcl.Count - 1
        If Fcl(i).InferieurStrict(Fcl(i - 1)) Then
          Return False
        End If
      Next i
      Return True
    End Function
  End Class

  ''' <summary>
  ''' Routine Execute uses on the key path; it has no effect on the row-by-row path.
  ''' </summary>
  Public TypeJoint As TypeDeJointure = TypeDeJointure.FULLMERGE

  ''' <summary>
  ''' MERGE values pair rows of a shared key by position, and JOIN values combine every row pair;
  ''' FULL, LEFT, RIGHT and INNER choose which single-table keys are kept.
  ''' </summary>
  Public Enum TypeDeJointure
    FULLMERGE = 0
    LEFTMERGE = 1
    RIGHTMERGE = 2
    INNERMERGE = 3
    FULLJOIN = 4
    LEFTJOIN = 5
    RIGHTJOIN = 6
    INNERJOIN = 7
  End Enum
  Public Event AffichePanel(NumPanel As Int16, Texte As String)
End Class
End Namespace

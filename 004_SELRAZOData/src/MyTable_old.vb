Option Explicit On

Imports System.IO
Imports System.Text
Imports Selrazo.Parseur
Imports Selrazo.Config

''' <summary>
''' Table file layout: an Int32 header length, then the header, then fixed-width rows of
''' LongueurLigne bytes each, so row i starts at LongueurHeader + (i - 1) * LongueurLigne. Rows are
''' read a page of mNbObsPage rows at a time into mLignesLues.
''' </summary>
<Serializable()>
Public Class MyTable_old

    '***************************************************************************************************************
    '*                                          CLASSE TABLE OBSOLETE
    '*                  ON N'UTILISERA SOUS AUCUN PRETEXTE CETTE CLASSE POUR DES DEVS
    '*                      SEULS NOUS SERVIRONT LES FICHIERS DE CONFIGURATION
    '***************************************************************************************************************

#Region "Déclaration des Variables"
    '*************************************************************************************
    '*                     Déclaration des Variables
    '*************************************************************************************
    Dim Fs As FileStream
    Dim FRead As BinaryReader
    Dim FWrite As BinaryWriter
    Dim mFic As String
    Dim mNbLignes As Int32
    Dim mTableau() As Int32
    ''' <summary>
    ''' mLMin..mLMax is the 1-based row range held in mLignesLues. 0..0 means no page loaded.
    ''' </summary>
    Dim mLMin As Int32
    Dim mLMax As Int32
    Public NbPages As Int32
    Dim mPage As Int32
    Dim mLPos As Int32
    Dim mLDecrypt() As String
    ''' <summary>
    ''' Last row returned, so the parameterless RecupLigne can continue after it.
    ''' </summary>
    Dim mNbRecup As Int32 = 0
    ''' <summary>
    ''' Rows appended since InitTab. RempliFin copies it to N.
    ''' </summary>
    Dim mNbRempli As Int32
    Dim mDateFic As Double
    Dim mUser As String
    ''' <summary>
    ''' Rows per page. Each read fetches 2000 * LongueurLigne bytes, for example 40000 for 20-byte
    ''' rows.
    ''' </summary>
    Dim mNbObsPage As Int32 = 2000
    Dim mLignesLues() As Byte
    Public LongueurHeader As Integer
    Public LongueurLigne As Integer
    Public mVariables As New MyVariables
    Public Event InfoLog(ByVal Info As String)
    Public Event AffichePanel(ByVal NumPanel As Short, ByVal Texte As String)
#End Region

#Region "Propriétés -> Table"
    '*************************************************************************************
    '*                     Propriétés -> Table
    '*************************************************************************************
    Public WriteOnly Property NouveauFichier() As String
        Set(ByVal Value As String)
            ' Clears the columns so the next RempliTab writes a fresh header.
            mFic = Value
            mVariables.Clear()
            mNbRempli = 0
        End Set
    End Property
    Public Property Fichier() As String
        Get
            Return mFic
        End Get
        Set(ByVal Value As String)
            mFic = Value
            ' An existing file is read for its header and row count. If that fails, the path is
            ' treated as a new empty table.
            If File.Exists(Value) Then
                Try
                    CalculN()
                Catch ex As Exception
                    NouveauFichier = Value
                End Try
            Else
                NouveauFichier = Value
            End If
        End Set
    End Property
    Public WriteOnly Property FichierSansCalcul() As String
        Set(ByVal Value As String)
            mFic = Value
        End Set
    End Property
    Public Property N() As Integer
        '*************************************************************************************
        '*                     Nombre de Lignes de la Table
        '*************************************************************************************
        Get
            Return mNbLignes
        End Get
        Set(ByVal value As Integer)
            mNbLignes = value
        End Set
    End Property
    Public ReadOnly Property NbObsPage() As Integer
        Get
            Return mNbObsPage
        End Get
    End Property
    Public ReadOnly Property P() As Integer
        '*************************************************************************************
        '*                     Nombre de variables de la Table
        '*************************************************************************************
        Get
            Return mVariables.Count
        End Get
    End Property
    Default Public ReadOnly Property NomVar(ByVal j As Integer) As String
        '*************************************************************************************
        '*                     Renvoie le nom de la variable correspondant à la col j
        '*************************************************************************************
        Get
            Dim NewVar As String
            Try
                ' j is 1-based. Out of range returns Nothing.
                NewVar = mVariables(j - 1).Nom
            Catch ex As Exception
            End Try
            Return NewVar
        End Get
    End Property
    Public ReadOnly Property TypeVar(ByVal j As Integer) As String
        '*************************************************************************************
        '*                     Renvoie le type de la var j (Numeric ou Char)
        '*************************************************************************************
        Get
            Dim NewType As String
            Try
                NewType = mVariables(j - 1).mType.ToString
            Catch ex As Exception
            End Try
            Return NewType
        End Get
    End Property
    Public ReadOnly Property FormatVar(ByVal Nom As String) As String
        '*************************************************************************************
        '*                     Renvoie le format d'affichage de la variable
        '*************************************************************************************
        Get
            Dim FormatV As String
            If mVariables.VariableExiste(Nom) Then
                FormatV = mVariables.Variable(Nom).mFormat
            End If
            Return FormatV
        End Get
    End Property
    Public ReadOnly Property LabelVar(ByVal Nom As String) As String
        '*************************************************************************************
        '*                     Renvoie le label de la variable
        '*************************************************************************************
        Get
            Dim MyLabel As String
            If mVariables.VariableExiste(Nom) Then
                MyLabel = mVariables.Variable(Nom).Label
            End If
            Return MyLabel
        End Get
    End Property
    Public ReadOnly Property IndiceVar(ByVal V As String) As Integer
        '*************************************************************************************
        '*                     Renvoie l'indice de la variable
        '*************************************************************************************
        Get
            Try
                Dim i As Integer
                For i = 0 To mVariables.Count - 1
                    ' Names are compared upper-case. Returns a 1-based index, or 0 when absent or
                    ' when V is Nothing.
                    If mVariables(i).Nom = V.ToUpper Then
                        Return (i + 1)
                    End If
                Next i
                Return 0
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property
#End Region

#Region "Renvoi d'information sur les données contenues"
    '*************************************************************************************
    '*                     Renvoi d'information sur les données contenues
    '*************************************************************************************
    Public Function MinVar(ByVal NomCol As String) As String
        '*************************************************************************************
        '*                     Renvoie la valeur MIN de la colonne
        '*************************************************************************************
        Dim Min As String
        Dim i As Integer
        If Not mVariables.VariableExiste(NomCol) Then
            RaiseEvent InfoLog("La variable " & NomCol & " n'existe pas")
            Return Min
        End If
        Dim Col As Integer = mVariables.IndiceVariable(NomCol)
        Dim V As Selrazo.Parseur.MyVariable = mVariables.Variable(NomCol)
        Dim Ligne() As String, Celli As String
        For i = 1 To mNbLignes
            Ligne = RecupLigneTexte(i)
            Celli = Ligne(Col)
            ' Cells equal to "," are skipped.
            If Celli <> "," Then
                If Min Is Nothing Then
                    Min = Celli
                Else
                    If V.mType = MyVariable.TypeDeVariable.C Then
                        If Celli < Min Then Min = Celli
                    Else
                        If CDbl(Celli) < CDbl(Min) Then Min = Celli
                    End If
                End If
            End If
        Next
        Return Min
    End Function
    Public Function MaxVar(ByVal NomCol As String) As String
        '*************************************************************************************
        '*                     Renvoie la valeur MAX de la colonne
        '*************************************************************************************
        Dim Max As String
        Dim i As Integer
        If Not mVariables.VariableExiste(NomCol) Then
            RaiseEvent InfoLog("La variable " & NomCol & " n'existe pas")
            Return Max
        End If
        Dim Col As Integer = mVariables.IndiceVariable(NomCol)
        Dim V As Selrazo.Parseur.MyVariable = mVariables.Variable(NomCol)
        Dim Ligne() As String, Celli As String
        For i = 1 To mNbLignes
            Ligne = RecupLigneTexte(i)
            Celli = Ligne(Col)
            If Celli <> "," Then
                If Max Is Nothing Then
                    Max = Format(Celli)
                Else
                    If V.mType = MyVariable.TypeDeVariable.C Then
                        If Celli > Max Then Max = Celli
                    Else
                        If CDbl(Celli) > CDbl(Max) Then Max = Celli
                    End If
                End If
            End If
        Next
        Return Max
    End Function
#End Region

#Region "Renvoi de cellule"
    '*************************************************************************************
    '*                     Renvoi de cellule
    '*************************************************************************************
    Public Function CellCol(ByVal NomCol As String, ByVal NumLigne As Integer) As String
        ' Rows past N give "". An unknown column gives the text "Erreur".
        If NumLigne > N Then Return ""
        '*************************************************************************************
        '*                     Renvoi la cellule Ligne/Colonne
        '*************************************************************************************
        If Not mVariables.VariableExiste(NomCol) Then
            RaiseEvent InfoLog("La variable " & NomCol & " n'existe pas")
            Return "Erreur"
        End If
        Dim Col As Integer = mVariables.IndiceVariable(NomCol)
        PlaceLigne(NumLigne)
        Dim Datas() As String = RecupLigneTexte(NumLigne)
        Dim V As Selrazo.Parseur.MyVariable = mVariables.Variable(NomCol)
        If V Is Nothing Then Return ""
        Return Datas(mVariables.IndiceVariable(NomCol))
    End Function
    Public Function Cell(ByVal NumLigne As Integer, ByVal NumCol As Integer) As String
        '*************************************************************************************
        '*                     Renvoi la cellule Ligne/Colonne
        '*************************************************************************************
        If NumCol - 1 >= mVariables.Count Then
            RaiseEvent InfoLog("La table ne contient que " & mVariables.Count.ToString & " colonnes")
            Return "Erreur"
        End If
        Dim Ligne() As String = RecupLigneTexte(NumLigne)
        Return Ligne(NumCol - 1)
    End Function
    Public Function CellSansClose(ByVal NumLigne As Integer, ByVal NumCol As Integer) As String
        '*************************************************************************************
        '*                     Renvoi la cellule Ligne/Colonne
        '*************************************************************************************
        If NumCol - 1 >= mVariables.Count Then
            RaiseEvent InfoLog("La table ne contient que " & mVariables.Count.ToString & " colonnes")
            Return "Erreur"
        End If
        Dim Ligne() As String = RecupLigneTexte(NumLigne)
        Return Ligne(NumCol - 1)
    End Function
    ''' <summary>
    ''' Decodes row i into one string per column with trailing spaces trimmed. A Nothing value
    ''' becomes "".
    ''' </summary>
    Public Function RecupLigneTexte(ByVal i As Integer) As String()
        '*************************************************************************************
        '*                     Transforme une ligne d'octets en une ligne de string
        '*************************************************************************************
        Dim Vars As MyVariables = mVariables.Clone
        Vars.SetValues(RecupLigne(i), Encoding.GetEncoding("iso8859-1"))
        Dim Ligne(Vars.Count - 1) As String, V As MyVariable, j As Integer
        For j = 0 To Vars.Count - 1
            V = Vars(j)
            If V.Valeur <> Nothing Then Ligne(j) = V.Valeur.TrimEnd Else Ligne(j) = ""
        Next
        Return Ligne
    End Function
    Public Function RecupLigneTexte() As String()
        '*************************************************************************************
        '*                     Transforme une ligne d'octets en une ligne de string
        '*************************************************************************************
        Dim Vars As MyVariables = mVariables.Clone
        Vars.SetValues(RecupLigne, Encoding.GetEncoding("iso8859-1"))
        Dim Ligne(Vars.Count - 1) As String, V As MyVariable, j As Integer
        For j = 0 To Vars.Count - 1
            V = Vars(j)
            If V.Valeur <> Nothing Then Ligne(j) = V.Valeur.TrimEnd Else Ligne(j) = ""
        Next
        Return Ligne
    End Function
#End Region

#Region "Récupération d'information relatives à une cellule ou une ligne"
    Public Function RecupFormatStr() As String
        '*************************************************************************************
        '*                     Récupère le format des variables sous forme de chaine
        '*************************************************************************************
        Dim i As Integer, tmp As New StringBuilder
        For i = 0 To mVariables.Count - 1
            Dim V As MyVariable = mVariables(i)
            If V.mFormat = "" Then
                tmp.Append(" §")
            Else
                tmp.Append(V.mFormat)
                tmp.Append("§")
            End If
        Next i
        ' Formats are joined by §, and an empty format counts as a space. The last separator and
        ' all apostrophes are removed. At least one column is needed.
        Return tmp.Remove(tmp.Length - 1, 1).ToString.Replace("'", "")
    End Function
    Public Function RecupLigne(ByVal i As Integer, ByVal KeepVars As MyVariables) As Byte()
        '*************************************************************************************
        '*                     Récupère la ligne i (i>0) avec uniquement les variables passées dans un tableau
        '*************************************************************************************
        Return ExtraitTableauByte(RecupLigne(i), KeepVars)
    End Function
    ''' <summary>
    ''' Row i is 1-based. Beyond N, or on any error, it returns Nothing. Example: row 2005 sits in
    ''' the page of rows 2001..4000 at offset 4 * LongueurLigne.
    ''' </summary>
    Public Function RecupLigne(ByVal i As Integer) As Byte()
        '*************************************************************************************
        '*                     Récupère la ligne i (i>0)
        '*************************************************************************************
        Try
            Dim St() As Byte, j As Integer
            ' Records i so the parameterless RecupLigne carries on with row i + 1.
            mNbRecup = i
            If mNbRecup > mNbLignes Then Exit Function
            If mNbRecup < mLMin Or mNbRecup > mLMax Then
                PlaceLigne(mNbRecup)
            End If
            ReDim St(LongueurLigne - 1)
            For j = 0 To St.Length - 1
                St(j) = mLignesLues((mNbRecup - mLMin) * LongueurLigne + j)
            Next j
            Return St
        Catch ex As Exception
        End Try
    End Function
    Public Function RecupLigne() As Byte()
        '*************************************************************************************
        '*                     Récupère la ligne suivante par rapport au curseur de lecture
        '*************************************************************************************
        Try
            mNbRecup = mNbRecup + 1
            Return RecupLigne(mNbRecup)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' T gets one row per table row. Column 0 holds the 1-based row number and columns 1..P hold
    ''' the cells.
    ''' </summary>
    Public Sub RecupTableauDonnees(ByRef T(,) As String, ByVal iDeb As Integer, ByVal Taille As Integer)
        If iDeb < 0 Then Exit Sub
        If iDeb > mNbLignes Then Exit Sub
        If Taille <= 0 Then Exit Sub
        If mVariables.Count = 0 Then Exit Sub
        ' The size is clipped to the rows left. With N = 100, iDeb = 95 and Taille = 10, 6 rows
        ' are returned.
        If mNbLignes - iDeb + 1 < Taille Then Taille = mNbLignes - iDeb + 1
        PositionneCurseurThreadSafe(iDeb)
        ReDim T(Taille - 1, 0 To mVariables.Count)
        Dim i As Integer, Ligne() As String, j As Integer
        For i = 0 To Taille - 1
            T(i, 0) = CStr(iDeb + i)
            Ligne = RecupLigneTexte(iDeb + i)
            For j = 0 To Ligne.Length - 1
                If j < mVariables.Count Then
                    T(i, j + 1) = Ligne(j)
                End If
            Next
        Next
        ' The reader is closed afterwards, so the next read reopens the file.
        CloseTable()
    End Sub
#End Region

#Region "Raffinage -> Modification Variables"
    '*************************************************************************************
    '*                     Récupère les attributs d'une ligne d'En tête
    '*************************************************************************************
    Public Function SetVarAttributs(ByVal Vars As Selrazo.Parseur.MyVariables)
        mVariables = Vars.Clone
    End Function
    Public Function GetVariablesFromHeader() As MyVariables
        '*************************************************************************************
        '*                     Récupère les attributs des variables du fichier
        '*************************************************************************************
        LongueurHeader = BitConverter.ToInt32(FRead.ReadBytes(4), 0)
        Dim B() As Byte = FRead.ReadBytes(LongueurHeader - 3)
        Return GetVariablesFromHeader(B)
    End Function
    ''' <summary>
    ''' Parses the header bytes that follow the Int32 length. The order and sizes must stay in step
    ''' with SetVariablesHeader, or every later offset shifts.
    ''' </summary>
    Public Function GetVariablesFromHeader(ByVal B() As Byte) As MyVariables
        '*************************************************************************************
        '*                     Récupère les attributs des variables du fichier
        '*************************************************************************************
        Dim pos As Integer = 0
        Dim E As Encoding = Encoding.GetEncoding("iso8859-1")
        ' The first 8 bytes are the creation date, written as an OLE Automation date.
        mDateFic = BitConverter.ToDouble(B, 0)
        pos += 8
        Dim NbVariables As Short = BitConverter.ToInt16(B, pos)
        pos += 2
        mVariables.Clear()
        ' The Int32 position entries are read only to count columns. Each column's row offset is
        ' recomputed below.
        Dim tmpPos(NbVariables - 1) As Int32
        For i As Short = 0 To NbVariables - 1
            tmpPos(i) = BitConverter.ToInt32(B, pos)
            pos += 4
        Next
        Dim PosActuelle As Integer = 0
        For i As Integer = 0 To tmpPos.Length - 1
            ' Five length fields per column: name, a fixed 2, format and label lengths as Int16,
            ' then one byte. Only the name, format and label lengths are used.
            Dim Lengths(4) As Int16
            For j As Integer = 0 To Lengths.Length - 2
                Lengths(j) = BitConverter.ToInt16(B, pos)
                pos += 2
            Next
            Lengths(4) = B(pos)
            pos += 1
            Dim V As New MyVariable
            ' Skips the length prefix that BinaryWriter.Write(String) put before the name. One
            ' byte holds only lengths below 128, so names, formats and labels are taken to be
            ' shorter than that.
            pos += 1
            V.Nom = E.GetString(B, pos, Lengths(0))
            pos += Lengths(0)
            V.Longueur = BitConverter.ToInt16(B, pos)
            ' 2 bytes for the Int16 column width, plus the one-byte prefix of the format string.
            pos += 3
            V.mFormat = E.GetString(B, pos, Lengths(2))
            ' Steps over the format text and the label's one-byte prefix.
            pos += Lengths(2) + 1
            V.Label = E.GetString(B, pos, Lengths(3))
            pos += Lengths(3)
            V.mType = CType(B(pos), MyVariable.TypeDeVariable)
            pos += 1
            V.Position = PosActuelle
            mVariables.Add(V)
            ' Each cell takes its width plus a string length prefix or a missing-value flag. A
            ' numeric cell is 1 flag byte + an 8-byte double = 9.
            PosActuelle += V.Longueur + 1
            ' A text width above 127 needs a two-byte length prefix. A width of 200 takes 202
            ' bytes and a width of 10 takes 11.
            If V.Longueur > 127 Then PosActuelle += 1
        Next i
        ' Example: a 10-wide text column and a numeric column give rows of 11 + 9 = 20 bytes.
        LongueurLigne = PosActuelle
        Return mVariables
    End Function
    '*************************************************************************************
    '*                     Renomme une liste de variables
    '*************************************************************************************
    Public Sub RenameVars(ByVal OldVars As ArrayList, ByVal NewVars As ArrayList)
        ' Both lists must have the same length, or nothing is renamed. Unknown old names are
        ' skipped, and new names are stored upper-case.
        If OldVars.Count <> NewVars.Count Then Exit Sub
        Dim i As Integer, j As Integer
        For i = 0 To OldVars.Count - 1
            If mVariables.VariableExiste(CType(OldVars(i), String)) Then
                mVariables.Variable(CType(OldVars(i), String)).Nom = CType(NewVars(i), String).ToUpper
            End If
        Next
        'Creation ou récupération de la table temp
        Dim MMTTemp As New MyTable()
        MMTTemp.Fichier = Config.Fonctions.RenvoiFichier("TEMP._Rename", ".selrazo", False)
        ' Only the header changes on a rename. The row layout stays the same, so rows are copied
        ' raw into the temp table.
        MMTTemp.InitTab(mVariables)
        For i = 1 To N
            MMTTemp.RempliBrut(RecupLigne(i))
        Next i
        MMTTemp.RempliFin()
        CloseTable()
        ' Errors from replacing the file are reported through InfoLog.
        Try
            File.Copy(MMTTemp.Fichier, Fichier, True)
            File.Delete(MMTTemp.Fichier)
        Catch ex As Exception
            onInfolog("ERREUR:" & vbTab & ex.Message)
        End Try
    End Sub
    '*************************************************************************************
    '*                     Eléments sur les attributs des variables
    '*************************************************************************************
    '*************************************************************************************
    '*                     Récupère tous les attributs des variables de la table
    '*************************************************************************************
    Public Function VariablesAttributs() As MyVariables
        Return mVariables.Clone
    End Function
    '*************************************************************************************
    '*                     Récupère uniquement les attributs des variables en entrées
    '*************************************************************************************
    Public Function VariablesAttributs(ByVal ListeNoms As String()) As MyVariables
        Dim NewVars As New MyVariables, i As Integer
        For i = 0 To ListeNoms.Length - 1
            If mVariables.VariableExiste(ListeNoms(i)) Then
                NewVars.Add(mVariables.Variable(ListeNoms(i)).Clone)
            End If
        Next i
        Return NewVars
    End Function
    '*************************************************************************************
    '*                     Extrait dans un tableau de Byte
    '*************************************************************************************
    Private Function ExtraitTableauByte(ByVal St() As Byte, ByVal KeepVars As MyVariables) As Byte()
        ' Copies each kept column's cell bytes, prefix or flag included, from its Position in St.
        ' The bytes are packed in KeepVars order. KeepVars positions must refer to St's layout. An
        ' empty list returns Nothing.
        Dim pos As Integer = 0
        Dim i As Integer
        Dim NewSt() As Byte
        For i = 0 To KeepVars.Count - 1
            Dim St2() As Byte
            Dim V As MyVariable = KeepVars(i)
            ' Cell width as in the header: Longueur + 1 bytes, or Longueur + 2 above 127.
            If V.Longueur > 127 Then
                ReDim St2(V.Longueur + 1)
            Else
                ReDim St2(V.Longueur)
            End If
            ReDim Preserve NewSt(pos + St2.Length - 1)
            Dim j As Integer
            For j = 0 To St2.Length - 1
                St2(j) = St(CInt(V.Position) + j)
                NewSt(pos + j) = St(CInt(V.Position) + j)
            Next
            pos = NewSt.Length
        Next i
        Return NewSt
    End Function
    '*************************************************************************************
    '*                     Vérifie si les variables lvars sont présentes dans la table
    '*************************************************************************************
    Public Sub IsVarInTab(ByVal LVar As String, ByRef NotInVar As String)
        ' LVar is split on spaces. Missing names come back upper-case and space-separated. A table
        ' with no columns reports all of LVar.
        If mVariables.Count = 0 Then
            NotInVar = LVar
            Exit Sub
        End If
        NotInVar = ""
        Dim i As Integer, j As Integer, Tmp() As String = LVar.Trim.Split()
        Dim Founded As Boolean
        For i = 0 To UBound(Tmp)
            Founded = False
            For j = 0 To mVariables.Count - 1
                If mVariables.VariableExiste(Tmp(i)) Then
                    Founded = True
                    Exit For
                End If
            Next
            If Not Founded Then NotInVar &= Tmp(i).ToUpper & " "
        Next
        NotInVar = Trim(NotInVar)
    End Sub
#End Region

#Region "Raffinage -> Ecritures Table"
    '*************************************************************************************
    '*                     Création d'une Table
    '*************************************************************************************
    Public Sub InitTab(ByVal Vars As MyVariables)
        ' Any existing file is deleted first because the stream uses CreateNew. FileShare.None
        ' keeps others out until RempliFin.
        mVariables = Vars.GetKeepVars()
        CloseTable()
        File.Delete(mFic)
        Try
            Fs = New FileStream(mFic, FileMode.CreateNew, FileAccess.Write, FileShare.None)
        Catch ex As Exception
            onInfolog("ERREUR:" & vbTab & ex.Message)
            Exit Sub
        End Try
        FWrite = New BinaryWriter(Fs, Encoding.GetEncoding("iso-8859-1"))
        SetVariablesHeader()
        mNbRempli = 0
    End Sub
    '*************************************************************************************
    '*                     Création d'une Table
    '*************************************************************************************
    Public Sub InitTab(ByVal Header() As Byte)
        Try
            File.Delete(mFic)
        Catch ex As Exception
            onInfolog("ERREUR:" & vbTab & ex.Message)
        End Try
        Fs = New FileStream(mFic, FileMode.CreateNew, FileAccess.Write, FileShare.None)
        FWrite = New BinaryWriter(Fs, Encoding.GetEncoding("iso-8859-1"))
        FWrite.Write(Header)
        mNbRempli = 0
    End Sub
    '*************************************************************************************
    '*                     Ajout d'une ligne de table
    '*************************************************************************************
    Public Sub RempliTab(ByVal Vars As MyVariables)
        ' The first row of a table with no columns creates the file and header from that row's
        ' columns. An empty row then writes nothing.
        If mVariables.Count = 0 And mNbRempli = 0 Then
            If Vars.Count > 0 Then
                InitTab(Vars)
            Else
                Exit Sub
            End If
        End If
        mVariables.SetValues(Vars)
        Dim i As Integer
        For i = 0 To mVariables.Count - 1
            Dim V As MyVariable = mVariables(i)
            ' Only kept, non-dropped columns are written. They must match the columns InitTab put
            ' in the header, or rows lose their fixed width.
            If V.IsKeep And Not V.IsDrop Then
                If V.mType = MyVariable.TypeDeVariable.C Then
                    If V.Valeur = Nothing Then V.Valeur = ""
                    ' Text is cut to the column width or padded with spaces. Every cell then has
                    ' the same length prefix and the same width. RecupLigneTexte trims the padding
                    ' off again.
                    If V.Valeur.Length > V.Longueur Then
                        V.Valeur = V.Valeur.Substring(0, V.Longueur)
                        FWrite.Write(V.Valeur.Substring(0, V.Longueur))
                    Else
                        V.Valeur &= Space(V.Longueur - V.Valeur.Length)
                        FWrite.Write(V.Valeur)
                    End If
                Else
                    ' A numeric cell is a flag byte, 0 for a value and 1 for missing, followed by
                    ' 8 bytes. A missing value is written as 8 zero bytes so the width stays
                    ' fixed.
                    If MyVariable.IsTypeNumeric(V.mType) Then
                        If IsNumeric(V.Valeur) Then
                            FWrite.Write(CByte(0))
                            FWrite.Write(CDbl(V.Valeur))
                        Else
                            If V.Valeur = Nothing Then
                                FWrite.Write(CByte(1))
                                Dim B(7) As Byte
                                FWrite.Write(B)
                            Else
                                ' A value with a dot that failed IsNumeric is retried with a
                                ' comma, so "3.5" is read as 3,5 where the comma is the decimal
                                ' separator.
                                If V.Valeur.IndexOf(".") >= 0 Then
                                    V.Valeur = V.Valeur.Replace(".", ",")
                                    If IsNumeric(V.Valeur) Then
                                        FWrite.Write(CByte(0))
                                        FWrite.Write(CDbl(V.Valeur))
                                    Else
                                        FWrite.Write(CByte(1))
                                        Dim B(7) As Byte
                                        FWrite.Write(B)
                                    End If
                                Else
                                    FWrite.Write(CByte(1))
                                    Dim B(7) As Byte
                                    FWrite.Write(B)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
        mNbRempli = mNbRempli + 1
    End Sub
    '*************************************************************************************
    '*                     Ajout d'une ligne de table
    '*************************************************************************************
    Public Sub RempliTabF(ByVal St() As String)
        Dim Vars As MyVariables = mVariables.Clone
        Vars.ClearValeurs()
        For i As Integer = 0 To St.Length - 1
            Vars(i).Valeur = St(i)
        Next
        RempliTab(Vars)
    End Sub
    ''' <summary>
    ''' Appends bytes as they are, with no checks. The caller must pass exactly one row in this
    ''' table's layout, as copied by RecupLigne from a table with the same header.
    ''' </summary>
    Public Sub RempliBrut(ByVal B() As Byte)
        mNbRempli = mNbRempli + 1
        FWrite.Write(B)
    End Sub
    ''' <summary>
    ''' N becomes the count of rows appended since InitTab. The writer is closed, so further Rempli
    ''' calls need a new InitTab.
    ''' </summary>
    Public Sub RempliFin()
        FWrite.Close()
        mNbLignes = mNbRempli
        mNbRempli = 0
        RaiseEvent AffichePanel(0, "")
    End Sub
    '*************************************************************************************
    '*                     Fermer la Table
    '*************************************************************************************
    Public Sub CloseTable()
        'si la table n'est pas ouverte
        On Error Resume Next
        FRead.Close()
        mNbRecup = 0
        mLMin = 0
        mLMax = 0
    End Sub
    '*************************************************************************************
    '*                     Calcul du nombre de lignes de la table
    '*                     Calcul le nombre de pages de la table
    '*************************************************************************************
    Public Sub CalculN()
        Dim ByteT(0) As Byte
        Fs = New FileStream(mFic, FileMode.Open, FileAccess.Read)
        FRead = New BinaryReader(Fs, Encoding.GetEncoding("iso-8859-1"))
        GetVariablesFromHeader()
        FRead.Close()
        Fs = New FileStream(mFic, FileMode.Open, FileAccess.Read)
        ' The division assumes the body is whole rows. CInt rounds to the nearest integer.
        mNbLignes = CInt((Fs.Length - LongueurHeader) / LongueurLigne)
        NbPages = CInt(Math.Ceiling(mNbLignes / mNbObsPage))
        Fs.Close()
        mLMin = 0
        mLMax = 0
        mNbRecup = 0
    End Sub
    Public Function GetVariablesHeaderLength() As Integer
        Dim Len As Integer
        Dim i As Integer
        ' 14 = Int32 header length + 8-byte date + Int16 column count. Each column adds 4 for its
        ' position entry and 9 for the four Int16 lengths and the byte.
        Len = 14 + mVariables.Count * 4 + mVariables.Count * 9
        For i = 0 To mVariables.Count - 1
            Dim V As MyVariable = mVariables(i)
            ' Position briefly holds a header offset so SetVariablesHeader can write it.
            ' SetVariablesHeader then replaces it with the row offset.
            V.Position = Len
            ' Each string counts a one-byte length prefix, which holds only while it is under 128
            ' characters. Since the writer uses ISO-8859-1, characters and bytes match.
            Len += V.Nom.Length + 1
            Len += 2
            Len += V.mFormat.Length + 1
            Len += V.Label.Length + 1
            Len += 1
        Next
        ' Example: one column named AGE with empty format and label gives 27 + 4 + 2 + 1 + 1 + 1 =
        ' 36 bytes.
        Return Len
    End Function
    ''' <summary>
    ''' Writes the header in the order GetVariablesFromHeader expects. LongueurHeader goes first so
    ''' a reader knows how much to skip before the rows.
    ''' </summary>
    Public Function SetVariablesHeader()
        LongueurHeader = GetVariablesHeaderLength()
        FWrite.Write(LongueurHeader)
        FWrite.Write(Now.ToOADate)
        FWrite.Write(CType(mVariables.Count, Short))
        Dim i As Integer, j As Integer = 0
        For i = 0 To mVariables.Count - 1
            FWrite.Write(mVariables(i).Position)
        Next
        Dim PosActuelle As Integer = 0
        For i = 0 To mVariables.Count - 1
            Dim V As MyVariable = mVariables(i)
            V.Position = PosActuelle
            FWrite.Write(CType(V.Nom.Length, Short))
            ' A constant 2 in the second length field, which the reader ignores.
            FWrite.Write(CType(2, Short))
            FWrite.Write(CType(V.mFormat.Length, Short))
            FWrite.Write(CType(V.Label.Length, Short))
            FWrite.Write(CType(1, Byte))
            FWrite.Write(V.Nom)
            If V.mType = MyVariable.TypeDeVariable.C Then
                ' A text column with no width takes the length of its current value. Later rows
                ' are cut to that width.
                If V.Longueur = 0 Then
                    If V.Valeur <> Nothing Then
                        V.Longueur = V.Valeur.Length
                    Else
                        V.Longueur = 0
                    End If
                End If
                If V.Longueur > 127 Then PosActuelle += 1
            Else
                ' Numeric cells always store a Double, so their width is forced to 8.
                V.Longueur = 8
            End If
            PosActuelle += V.Longueur + 1
            FWrite.Write(CType(V.Longueur, Short))
            FWrite.Write(V.mFormat)
            FWrite.Write(V.Label)
            FWrite.Write(CType(V.mType, Byte))
        Next
        ' LongueurLigne must equal the byte count RempliTab writes per row. CalculN divides the
        ' file size by it.
        LongueurLigne = PosActuelle
    End Function
#End Region

#Region "Spécificités liées à un fichier"
    ''' <summary>
    ''' Reopens the file at its start and returns its first LongueurHeader bytes.
    ''' </summary>
    Public Function GetHeader() As Byte()
        Try
            FRead.Close()
        Catch ex As Exception
        End Try
        Fs = New FileStream(mFic, FileMode.Open)
        FRead = New BinaryReader(Fs, Encoding.GetEncoding("iso-8859-1"))
        Dim B() As Byte = FRead.ReadBytes(LongueurHeader)
        CloseTable()
        Return B
    End Function
    Public Function RecupPremiereLigneBrute() As Byte()
        Try
            FRead.Close()
        Catch ex As Exception
        End Try
        Fs = New FileStream(mFic, FileMode.Open)
        FRead = New BinaryReader(Fs, Encoding.GetEncoding("iso-8859-1"))
        Dim B() As Byte = FRead.ReadBytes(LongueurHeader)
        CloseTable()
        Return B
    End Function
    Public Function RecupDateCreationTab() As Double
        Return mDateFic
    End Function
    Public Sub EffaceFichier()
        File.Delete(mFic)
    End Sub
    Public Sub SupprimerLigne(ByVal Index As ArrayList)
        Dim F As String = Config.Fonctions.GetFreeFile(Déclarations.CONFIG.GENERAL.mLibs.Item("TEMP"), "_SupprimeLigne", "selrazo")
        Dim MMT As New MyTable()
        MMT.NouveauFichier = F
        MMT.InitTab(VariablesAttributs)
        For i As Integer = 1 To N
            ' Index must hold Integer row numbers (1-based). Contains compares boxed values, so
            ' other numeric types never match.
            If Index.Contains(i) = False Then
                MMT.RempliBrut(RecupLigne(i))
            End If
        Next
        CloseTable()
        MMT.RempliFin()
        File.Copy(F, Fichier, True)
        File.Delete(F)
        ' Reassigning the path rereads the header and recounts N after the file has been replaced.
        Fichier = Fichier
    End Sub
    Public Sub SupprimerLigne(ByVal i As Integer)
        Dim F As String = Config.Fonctions.GetFreeFile(Déclarations.CONFIG.GENERAL.mLibs.Item("TEMP"), "_SupprimeLigne", "selrazo")
        Dim MMT As New MyTable()
        MMT.NouveauFichier = F
        MMT.InitTab(VariablesAttributs)
        For j As Integer = 1 To N
            If j <> i Then
                MMT.RempliBrut(RecupLigne(j))
            End If
        Next
        CloseTable()
        MMT.RempliFin()
        File.Copy(F, Fichier, True)
        File.Delete(F)
        Fichier = Fichier
    End Sub
#End Region

#Region "Raffinage -> Positionnement du curseur"
    '*************************************************************************************
    '*                     Placement Curseur
    '*************************************************************************************
    Public Function GetPage(ByVal i As Integer) As Byte()
        Dim IAlreadyRead As Boolean
        mLMin = 0
        mLMax = 0
        IAlreadyRead = False
L10:
        If i <= mPage Then
            If i > 0 AndAlso Not IAlreadyRead Then
                FRead.Close()
                mLMin = 0
                mLMax = 0
                mPage = 0
            Else
                Exit Function
            End If
        Else
            While i > mPage
                On Error GoTo plfin
                If mPage = 0 And Not IAlreadyRead Then
                    GoTo plfin
                End If
                mPage = mPage + 1
                If i > mPage Then
                    FRead.ReadBytes(mNbObsPage * LongueurLigne)
                Else
                    Return FRead.ReadBytes(mNbObsPage * LongueurLigne)
                End If
            End While
            Exit Function
        End If
plfin:
        Fs = New FileStream(mFic, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        FRead = New BinaryReader(Fs, Encoding.GetEncoding("iso-8859-1"))
        FRead.ReadBytes(LongueurHeader)
        IAlreadyRead = True
        GoTo L10
    End Function
    Public Sub PositionneCurseur(ByVal NumLigne As Integer)
        ' Set one below NumLigne so the next parameterless RecupLigne returns row NumLigne.
        mNbRecup = NumLigne - 1
        PlaceLigne(NumLigne)
    End Sub
    ''' <summary>
    ''' Keeps mLignesLues holding the page of row i, covering rows mLMin..mLMax (1-based). mLMax = 0
    ''' means nothing is loaded yet.
    ''' </summary>
    Private Function PlaceLigne(ByVal i As Integer)
        Dim IAlreadyRead As Boolean = False
PLDEB:
        If i > mLMax Then
            While i > mLMax
                ' A read on a closed or missing reader jumps to plfin, which reopens the file and
                ' tries again.
                On Error GoTo plfin
                ' The first call opens the file and skips the header before counting pages.
                If mLMax = 0 And Not IAlreadyRead Then
                    GoTo plfin
                End If
                mLMin = mLMax + 1
                mLMax = mLMin + mNbObsPage - 1
                If i > mLMax Then
                    ' Pages before the one wanted are read and discarded, because the reader only
                    ' moves forward.
                    FRead.ReadBytes(mNbObsPage * LongueurLigne)
                Else
                    mLignesLues = FRead.ReadBytes(mNbObsPage * LongueurLigne)
                    ' The last page can be short. With N = 4500, row 4100 loads rows 4001..4500
                    ' and mLMax becomes 4500, not 6000.
                    mLMax = CInt(mLMin + (CDbl(mLignesLues.Length / LongueurLigne) - 1))
                    If mLMax < mLMin Then Exit While
                End If
            End While
            Exit Function
        End If
        ' An earlier row cannot be reached by reading forward, so the reader is closed and
        ' reopened from the header.
        If i < mLMin Then
            FRead.Close()
            mLMin = 0
            mLMax = 0
        Else
            Exit Function
        End If
plfin:
        Fs = New FileStream(mFic, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        FRead = New BinaryReader(Fs, Encoding.GetEncoding("iso-8859-1"))
        FRead.ReadBytes(LongueurHeader)
        IAlreadyRead = True
        GoTo PLDEB
    End Function
    Public Sub PositionneCurseurThreadSafe(ByVal NumLigne As Integer)
        mNbRecup = NumLigne - 1
        PlaceLigneThreadSafe(NumLigne)
    End Sub
    Private Function PlaceLigneThreadSafe(ByVal i As Integer)
        'Cette fonction permet de placer un curseur pour effectuer une lecture séquentielle plusieurs fois simultanée en dehors de tout cadre Selrazo
        Dim IAlreadyRead As Boolean = False
        ' Zeroing mLMax makes the check below always open a fresh FileStream and read from the
        ' header, whatever page was loaded before.
        mLMax = 0
        If FRead IsNot Nothing Then FRead.Close()
PLDEB:
        If i > mLMax Then
            While i > mLMax
                On Error GoTo plfin
                If mLMax = 0 And Not IAlreadyRead Then
                    GoTo plfin
                End If
                mLMin = mLMax + 1
                mLMax = mLMin + mNbObsPage - 1
                If i > mLMax Then
                    FRead.ReadBytes(mNbObsPage * LongueurLigne)
                Else
                    mLignesLues = FRead.ReadBytes(mNbObsPage * LongueurLigne)
                    mLMax = CInt(mLMin + (CDbl(mLignesLues.Length / LongueurLigne) - 1))
                End If
            End While
            Exit Function
        End If
        If i < mLMin Then
            FRead.Close()
            mLMin = 0
            mLMax = 0
        Else
            Exit Function
        End If
plfin:
        Fs = New FileStream(mFic, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        FRead = New BinaryReader(Fs, Encoding.GetEncoding("iso-8859-1"))
        FRead.ReadBytes(LongueurHeader)
        IAlreadyRead = True
        GoTo PLDEB
    End Function
#End Region

#Region "Cynoreln"
    '*************************************************************************************
    '*                         Migrer les tables MMT en tables Selrazo
    '*************************************************************************************
    Public Sub MigrerTable(ByVal FichierMMT As String)
        '*************************************************************************************
        '*                         Migrer une table MMT en table Selrazo
        '*************************************************************************************
        If FichierMMT.ToUpper.EndsWith(".MMT") = False Then
            ' A path with no .mmt extension gets one. The target is the same path without the
            ' extension, so "T" migrates "T.mmt" into "T".
            FichierMMT &= ".mmt"
        End If
        Dim FichierSELRAZO As String = FichierMMT.Substring(0, FichierMMT.LastIndexOf("."))
        MigrerTable(FichierMMT, FichierSELRAZO)
    End Sub
    Public Sub MigrerTable(ByVal FichierMMT As String, ByVal FichierSELRAZO As String)
        '*************************************************************************************
        '*                         Migrer une table MMT en table Selrazo
        '*************************************************************************************
        If ((FichierMMT.ToUpper.EndsWith(".MMT") Or FichierMMT.ToUpper.EndsWith(".MIGCOULEUR")) = False) Then
            FichierMMT &= ".mmt"
        End If
        FichierMMT = Config.Fonctions.RenvoiFichier(FichierMMT, ".selrazo", False)
        FichierSELRAZO = Config.Fonctions.RenvoiFichier(FichierSELRAZO, ".selrazo", False)
        Dim MMT As New ClasseTable_old
        Try
            MMT.Fichier = FichierMMT
        Catch ex As Exception
            onInfolog(ex.Message)
            Exit Sub
        End Try
        ' An empty source creates no target file.
        If MMT.N > 0 Then
            Dim MMTAttributs As MyVariables_old
            Dim MMTVars As MyVariables
            Try
                MMTAttributs = MMT.RecupAttribut
            Catch ex As Exception
                onInfolog(ex.Message)
                Exit Sub
            End Try
            ' Resets the columns so the first RempliTab below writes the header from MMTVars.
            Me.NouveauFichier = FichierSELRAZO
            MMTVars = MMTAttributs.GetMyVariables
            'Recalcul des longueurs de variables
            Dim i As Integer
            ' First pass: each text column is widened to its longest value across all rows. Rows
            ' are fixed width and RempliTab would cut longer text.
            For i = 1 To MMT.N
                Dim Ligne As String = MMT.CellF(i)
                Dim pos() As String = Ligne.Split("§"c)
                Dim j As Integer
                For j = 0 To pos.Length - 1
                    ' Fields past the last column are ignored.
                    If j < MMTVars.Count Then
                        Dim V As MyVariable = MMTVars(j)
                        If V.mType = MyVariable.TypeDeVariable.C AndAlso V.Longueur < pos(j).Length Then
                            V.Longueur = pos(j).Length
                        End If
                    End If
                Next
            Next
            For i = 1 To MMT.N
                Dim Ligne As String = MMT.CellF(i)
                Dim pos() As String = Ligne.Split("§"c)
                Dim j As Integer
                For j = 0 To pos.Length - 1
                    If j < MMTVars.Count Then
                        Dim V As MyVariable = MMTVars(j)
                        If V IsNot Nothing Then
                            V.Valeur = pos(j)
                        End If
                    End If
                Next
                RempliTab(MMTVars)
            Next
            RempliFin()
            CloseTable()
            onInfolog("NOTE:" & vbTab & "Le fichier ci-dessous a été migré avec succès")
            onInfolog(vbTab & vbTab & "Source:" & vbTab & FichierMMT)
            onInfolog(vbTab & vbTab & "Destination:" & vbTab & FichierSELRAZO)
            onInfolog("")
        End If
    End Sub
    Public Sub MigrerRepertoire(ByVal Rep1 As String, ByVal Rep2 As String)
        '*************************************************************************************
        '*                         Migrer un répertoire MMT en tables Selrazo
        '*************************************************************************************
        If Déclarations.CONFIG.GENERAL.mLibs.NomExist(Rep1) Then Rep1 = Déclarations.CONFIG.GENERAL.mLibs.Item(Rep1)
        If Déclarations.CONFIG.GENERAL.mLibs.NomExist(Rep2) Then Rep2 = Déclarations.CONFIG.GENERAL.mLibs.Item(Rep2)
        If Not Directory.Exists(Rep1) Then
            onInfolog("ERREUR:" & vbTab & "le répertoire " & Rep1 & " n'existe pas.")
            Exit Sub
        End If
        If Not Directory.Exists(Rep2) Then
            onInfolog("ERREUR:" & vbTab & "le répertoire " & Rep2 & " n'existe pas.")
            Exit Sub
        End If
        Dim L() As String = Directory.GetFiles(Rep1, "*.mmt")
        Dim i As Integer
        For i = 0 To L.Length - 1
            Dim fic1 As New FileInfo(L(i))
            ' Each file keeps its base name with .selrazo in Rep2, so CLIENTS.mmt becomes CLIENTS.selrazo.
            ' Only the last dot is cut.
            MigrerTable(L(i), Rep2 & System.IO.Path.DirectorySeparatorChar & fic1.Name.Substring(0, fic1.Name.LastIndexOf(".")) & ".selrazo")
        Next
        L = Directory.GetFiles(Rep1, "*.migcouleur")
        For i = 0 To L.Length - 1
            Dim fic1 As New FileInfo(L(i))
            MigrerTable(L(i), Rep2 & System.IO.Path.DirectorySeparatorChar & fic1.Name.Substring(0, fic1.Name.LastIndexOf(".")) & ".selrazo")
        Next
    End Sub
    Public Sub MigrerRepertoire(ByVal Rep As String)
        '*************************************************************************************
        '*                         Migrer un répertoire MMT en tables Selrazo
        '*************************************************************************************
        MigrerRepertoire(Rep, Rep)
    End Sub
#End Region

    Protected Sub onInfolog(ByVal Info As String)
        RaiseEvent InfoLog(Info)
    End Sub

End Class

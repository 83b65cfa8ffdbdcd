' Treats a single .selrazo file as both connection and recordset. Connexion and RequeteSql load
' the file named by Base into dt, and StockRequeteDansTable copies that file over the file of the
' currently open Table. ListeDesTables scans the file's folder, and GetFirstSheetName reuses the
' result.
Imports System.Data
Imports System
Imports Selrazo.Parseur
Imports System.io

Namespace Access
''' <summary>
''' Connector for the program's own .selrazo table files. Base holds the full path of one file, and
''' its directory is treated as the database.
''' </summary>
Public Class MyDataAccessSELRAZO
    Inherits MyDataAccessFactory
    ''' <summary>
    ''' This holds the last file loaded by Connexion or RequeteSql; StockRequeteDansTable and
    ''' StockDansTable read from it.
    ''' </summary>
    Public dt As MyTable
    Public Overrides Function Connexion() As Boolean
        Try
            dt = New MyTable
            dt.Fichier = mBase
            ' An N of 0 after loading is treated as a file in an unknown format, and Connected
            ' stays False.
            If dt.N = 0 Then
                onInfolog("ERREUR:" & vbTab & "Le format du fichier n'est pas valide")
                Return False
            End If
        Catch ex As Exception
            onInfolog("ERREUR:" & vbTab & "Probleme de connexion à la base: " & Me.Base)
            onInfolog("ERREUR:" & vbTab & ex.Message)
            Return False
        End Try
        Connected = True
        onInfolog("NOTE:" & vbTab & "Connexion établie sur: " & Me.Base)
        Return True
    End Function
    ''' <summary>
    ''' StrSQL is not read here; each call reloads the whole file named by Base into dt. The
    ''' recordset flag is set only if loading did not throw.
    ''' </summary>
    Public Overrides Sub RequeteSql(ByVal StrSQL As String)
        Try
            dt = New MyTable
            dt.Fichier = mBase
        Catch ex As Exception
            IsRSActivated = False
            Exit Sub
        End Try
        IsRSActivated = True
    End Sub
    Public Overrides Sub CloseConnexion()
        If Connected Then
            Connected = False
        End If
    End Sub

    Public Overrides Sub CloseRecordset()
        If IsRSActivated Then
            IsRSActivated = False
        End If
    End Sub
    Public Overrides Sub MoveFirst()
        ' Positions here start at 1.
        If IsRSActivated Then Position = 1
    End Sub
    Public Overrides Sub Move(ByVal n As Integer)
        If IsRSActivated Then Position = n
    End Sub
    Public Overrides Sub MoveLast()
        If IsRSActivated Then
        End If
    End Sub
    Public Overrides Sub MoveNext()
        ' Unlike the base version, this goes through the Position property, which writes to the
        ' same mPos.
        If IsRSActivated Then Position += 1
    End Sub
    Public Overrides Function GetProvider() As String
        Return "SELRAZO"
    End Function

    ''' <summary>
    ''' A non-empty ConnexionStr is returned as cached. Otherwise the folder part of Base must
    ''' exist. For example, "C:\data\t.selrazo" gives "C:\data\". A Base with no separator gives an
    ''' empty folder name, which does not exist, so it throws.
    ''' </summary>
    Public Overrides Function GetConnectionString() As String
        ' Once ConnexionStr is non-empty, Base is no longer checked on later calls.
        If ConnexionStr <> "" Then Return Me.ConnexionStr
        If Me.Base <> Nothing Then
            Dim Rep As String = Me.Base.Substring(0, Me.Base.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)
            If IO.Directory.Exists(Rep) Then
                ConnexionStr = ""
            Else
                Throw New InvalidCastException("Le répertoire " & Rep & " n'existe pas")
            End If
        End If
        Return Me.ConnexionStr
    End Function

    Public Overrides Function GetTypeVar(ByVal DBType As Object) As Selrazo.Parseur.MyVariable.TypeDeVariable

        ' The Object is converted straight to the enum by VB's implicit conversion, so the caller
        ' must pass a value that converts to TypeDeVariable.
        Return DBType
    End Function

    ''' <summary>
    ''' Lists the bare file names, without their path, of every *.selrazo file in Base's folder. A
    ''' missing folder gives an empty list.
    ''' </summary>
    Public Overrides Sub ListeDesTables()
        ' With no separator in Base, LastIndexOf gives -1, and Substring(0, 0) gives an empty
        ' folder name.
        Dim Rep As String = Me.Base.Substring(0, Me.Base.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)
        LTables = New List(Of String)
        If IO.Directory.Exists(Rep) Then
            Dim di As New IO.DirectoryInfo(Rep)
            Dim diar1 As IO.FileInfo() = di.GetFiles("*.selrazo")
            Dim dra As IO.FileInfo
            For Each dra In diar1
                LTables.Add(dra.Name)
            Next
        End If
        ' Clearing the flag here means a later GetFirstSheetName call rescans the folder. After
        ' ListeDesVues sets the flag, GetFirstSheetName uses the list already stored instead.
        IsRSActivated = False
    End Sub
    Public Overrides Sub ListeDesVues()
        IsRSActivated = True
    End Sub

    Public Overrides Function GetFirstSheetName() As String
        If Not IsRSActivated Then ListeDesTables()
        ' Nothing is returned as "" so callers never have to check for a missing list.
        If LTables Is Nothing Then Return ""
        If LTables.Count > 0 Then
            Return LTables(0)
        End If
        Return ""
    End Function
    ''' <summary>
    ''' The provider is fixed, so values given to the setter are dropped.
    ''' </summary>
    Public Overrides Property Provider() As Declarations.ProviderEnum
        Get
            Return Declarations.ProviderEnum.SELRAZO
        End Get
        Set(ByVal Value As Declarations.ProviderEnum)
        End Set
    End Property
#Region "rs => dtb"
    ''' <summary>
    ''' An InvalidCastException, whether for no rows or no data, reaches the caller with the same
    ''' message. Any other exception is only logged, using Err.Description.
    ''' </summary>
    Public Overrides Sub StockRequeteDansTable()
        Try
            If dt IsNot Nothing Then
                If dt.N > 0 Then
                    StockDansTable()
                Else
                    Throw New InvalidCastException("ERREUR:" & vbTab & "Aucune ligne retournée.")
                End If
            Else
                Throw New InvalidCastException("ERREUR:" & vbTab & "Problème de lecture des données.")
            End If
        Catch ex As InvalidCastException
            Throw New InvalidCastException(ex.Message)
        Catch ex As Exception
            onInfolog("ERREUR:" & vbTab & "Problème de lecture des données " & vbCrLf & Err.Description)
        End Try
    End Sub
    ''' <summary>
    ''' The result is the longest text length in column i, skipping DBNull cells, and is never below
    ''' 1. For example, "ab", DBNull and "abcd" give 4, and a column holding only DBNull gives 1.
    ''' </summary>
    Private Function GetMaxLengthVar(ByVal dt As DataTable, ByVal i As Integer) As Integer
        Dim TailleMax As Integer = 1
        Dim dr As DataRow
        Dim Longueur As Integer
        For indf = 0 To dt.Rows.Count - 1
            dr = dt.Rows(indf)
            If TypeOf dr.Item(i) Is DBNull Then GoTo suivant
            Longueur = dr.Item(i).ToString.Length
            If Longueur > TailleMax Then TailleMax = Longueur
suivant:
        Next
        Return TailleMax
    End Function
    ''' <summary>
    ''' The open Table is closed, its file is overwritten with dt's file, and then Fichier is
    ''' assigned again. That is the same setter Connexion relies on to load a file, so Table reads
    ''' the copied contents.
    ''' </summary>
    Public Overrides Sub StockDansTable()

        If Table Is Nothing Then onInfolog("ERREUR:" & vbTab & "Aucune table n'est ouverte") : Exit Sub
        Table.CloseTable()
        File.Copy(dt.Fichier, Table.Fichier, True)
        Table.Fichier = Table.Fichier
    End Sub

#End Region

End Class

End Namespace

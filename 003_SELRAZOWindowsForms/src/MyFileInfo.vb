''' <summary>
''' Classe simplifiée de gestion de fichier
''' </summary>
''' <remarks></remarks>
Public Class MyFileInfo
    Implements ICloneable
    Public Name As String
    Public Extension As String
    Public LastWriteTime As Date
    Public Length As Long
    ''' <summary>
    ''' -1 marks that no icon index is assigned; Rename resets it to this value.
    ''' </summary>
    Public IconeIndex As Integer = -1

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Copie les informations du FileInfo
    ''' </summary>
    ''' <param name="Fi"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Fi As IO.FileInfo)
        ' FileInfo.Length throws when the file does not exist. Extension keeps its leading dot, as
        ' in ".txt".
        Name = Fi.Name
        Extension = Fi.Extension
        LastWriteTime = Fi.LastWriteTime
        Length = Fi.Length
    End Sub
    ''' <summary>
    ''' Retourne une chaîne définissant la taille du fichier
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetChaineLength() As String
        ' Anything under 1 KB, including 0 bytes, shows as "1 Ko". Above that, "/" gives a Double
        ' and N0 rounds with the current culture: 1600 gives "2 Ko", 1,048,575 gives "1,024 Ko"
        ' with the culture's separator, and 5,500,000 gives "5 Mo".
        If Length < 1024 Then Return "1 Ko"
        If Length < 1024 * 1024 Then Return (Length / 1024).ToString("N0") & " Ko"
        Return (Length / (1024 * 1024)).ToString("N0") & " Mo"
    End Function
    ''' <summary>
    ''' Clone l'objet
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        ' Every field is a value type or a string, so the copy does not depend on this object.
        Dim FIC As New MyFileInfo
        FIC.Name = Name
        FIC.Extension = Extension
        FIC.LastWriteTime = LastWriteTime
        FIC.Length = Length
        FIC.IconeIndex = IconeIndex
        Return FIC
    End Function
End Class
''' <summary>
''' Une liste de MyFileInfo
''' </summary>
''' <remarks></remarks>
Public Class MyFileInfoArray
    Inherits ArrayList
    Public Overloads Property Item(ByVal Index As Integer) As MyFileInfo
        Get
            Return CType(MyBase.Item(Index), MyFileInfo)
        End Get
        Set(ByVal Value As MyFileInfo)
            MyBase.Item(Index) = Value
        End Set
    End Property
    ''' <summary>
    ''' Ajoute un myFileInfo à la liste
    ''' </summary>
    ''' <param name="T"></param>
    ''' <remarks></remarks>
    Public Overloads Sub Add(ByVal T As MyFileInfo)
        MyBase.Add(T)
    End Sub
    ''' <summary>
    ''' Enleve le myFileInfo ayant comme nom Name
    ''' </summary>
    ''' <param name="Name">Nom du fichier à enlever</param>
    ''' <remarks></remarks>
    Public Overloads Sub Remove(ByVal Name As String)
        For i As Integer = 0 To Me.Count - 1
            ' The match ignores case, and only the first match is removed; no match leaves the
            ' list unchanged.
            If Item(i).Name.ToUpper = Name.ToUpper Then
                RemoveAt(i)
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Rename un MyFileInfo. Va donner le nouveau icone entre'autre
    ''' </summary>
    ''' <param name="OldName"></param>
    ''' <param name="NewName"></param>
    ''' <remarks></remarks>
    Public Sub Rename(ByVal OldName As String, ByVal NewName As String)
        For i As Integer = 0 To Me.Count - 1
            If Item(i).Name.ToUpper = OldName.ToUpper Then
                Dim MFi As MyFileInfo = Item(i)
                MFi.Name = NewName
                ' The extension is taken from the last dot, dot included, only when a dot appears
                ' after the first character: "a.b.txt" gives ".txt", and ".profile" gives "".
                If NewName.IndexOf(".") > 0 Then
                    MFi.Extension = NewName.Substring(NewName.LastIndexOf("."))
                Else
                    MFi.Extension = ""
                End If
                ' The icon is taken from the first other entry with the same extension, ignoring
                ' case; without one it stays -1.
                MFi.IconeIndex = -1
                For j As Integer = 0 To Me.Count - 1
                    If i <> j AndAlso Item(j).Extension.ToUpper = MFi.Extension.ToUpper Then
                        MFi.IconeIndex = Item(j).IconeIndex
                        Exit Sub
                    End If
                Next
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Insert un MyFileInfo à la liste à la ligne index
    ''' </summary>
    ''' <param name="Index">Index à laquelle on doit mettre l'objet</param>
    ''' <param name="T">Objet à mettre dans la liste</param>
    ''' <remarks></remarks>
    Public Overloads Sub Insert(ByVal Index As Integer, ByVal T As MyFileInfo)
        MyBase.Insert(Index, T)
    End Sub
    ''' <summary>
    ''' Trie Default
    ''' </summary>
    ''' <remarks></remarks>
    Public Overloads Sub Sort(ByVal T As MyFileInfos.SortType, ByVal O As MyFileInfos.SortOrdre)
        Dim M As New MyFileInfoComparer(T, O)
        ' ArrayList.Sort is not stable, so entries with equal keys may change their relative
        ' order.
        MyBase.Sort(M)
    End Sub

End Class

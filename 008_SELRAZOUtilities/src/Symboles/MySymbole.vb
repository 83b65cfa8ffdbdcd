' Holds a vector symbol as an ordered list of shape items, read from and written to .mis data
' through MyMIS, and lets callers edit, group, hit-test, rescale and draw it. Each item carries an
' ID, which Add assigns as "Item n", and an Index, which is its drawing order and is kept apart
' from its place in the list; ItemByPosition looks items up by Index. Drawing walks Index upwards,
' while hit tests walk it downwards so the topmost item wins. Bounds come from GetAllPoints, which
' collects every item's points, and Draw, Inflate and Open with a target rectangle all build on
' it.
Imports Selrazo.Parseur.GeoProjections
Imports Selrazo.Utilities.Serialisation
Imports Selrazo.Utilities.Formats
Imports System.Runtime.Serialization
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Selrazo.Utilities.Formes
Imports Selrazo.Windows.Forms.Librairies
Imports Selrazo.Config

Namespace Symboles
    ''' <summary>
    ''' A symbol is the list itself: every entry is an ISymboleItem, and the shadowed indexers and
    ''' Add keep that typing.
    ''' </summary>
    <Serializable()> _
    Public Class MySymbole
        Inherits ArrayList
        Implements ISerializable, IDisposable

        ''' <summary>
        ''' Library-dot-name form of the .mis path, set by Open and Save; Open from a stream sets it
        ''' to "".
        ''' </summary>
        Public Fichier As String
        ''' <summary>
        ''' Drawing quality handed to every item by Draw(g, R, S) in place of that method's own
        ''' argument.
        ''' </summary>
        Public Smooth As SmoothingMode = SmoothingMode.HighQuality

#Region "Constructeurs"

        ''' <summary>
        ''' Empty symbol; the serialization constructor starts from it.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' Loads through the shared Open and copies clones of its items; Add renumbers them, so IDs
        ''' become "Item 0", "Item 1"… and Index follows list order. A file that fails to load
        ''' leaves an empty symbol with no Fichier.
        ''' </summary>
        Sub New(ByVal Fichier As String)
            Dim s As MySymbole = Open(Fichier)
            If s IsNot Nothing Then
                Me.Fichier = s.Fichier
                For i As Integer = 0 To s.Count - 1
                    Add(CType(s(i).Clone, ISymboleItem))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Same copy as the path constructor but from bytes such as those GetBytes returns; Fichier
        ''' stays unset.
        ''' </summary>
        Sub New(ByVal B() As Byte)
            Dim s As MySymbole = Open(B)
            If s IsNot Nothing Then
                For i As Integer = 0 To s.Count - 1
                    Add(CType(s(i).Clone, ISymboleItem))
                Next
            End If
        End Sub

#End Region

#Region "Propriétés"

        ''' <summary>
        ''' Plain access by list position, not by drawing order; the setter stores the item as
        ''' given, keeping its ID and Index.
        ''' </summary>
        Default Public Shadows Property Item(ByVal Index As Integer) As ISymboleItem
            Get
                Return MyBase.Item(Index)
            End Get
            Set(ByVal value As ISymboleItem)
                MyBase.Item(Index) = value
            End Set
        End Property

        ''' <summary>
        ''' Match is case-insensitive through ToUpper. The getter returns the first match or
        ''' Nothing; the setter replaces every item whose ID matches and does nothing if none does.
        ''' </summary>
        Default Public Shadows Property Item(ByVal ID As String) As ISymboleItem
            Get
                For i As Integer = 0 To Me.Count - 1
                    If Me.Item(i).ID.ToUpper = ID.ToUpper Then Return Me.Item(i)
                Next
                Return Nothing
            End Get
            Set(ByVal value As ISymboleItem)
                For i As Integer = 0 To Me.Count - 1
                    If Me.Item(i).ID.ToUpper = ID.ToUpper Then
                        MyBase.Item(i) = value
                    End If
                Next
            End Set
        End Property

        ''' <summary>
        ''' Finds the item whose drawing order equals Index, by linear search; Nothing if no item
        ''' has it.
        ''' </summary>
        Public ReadOnly Property ItemByPosition(ByVal Index As Integer) As ISymboleItem
            Get
                For i As Integer = 0 To Me.Count - 1
                    If Me.Item(i).Index = Index Then Return Me.Item(i)
                Next
                Return Nothing
            End Get
        End Property

        ''' <summary>
        ''' Same value as Count.
        ''' </summary>
        Public ReadOnly Property Length() As Integer
            Get
                Return MyBase.Count
            End Get
        End Property

#End Region

#Region "ArrayList"

        ''' <summary>
        ''' Overwrites the item's ID with a free one and places it last in drawing order, so IDs and
        ''' Index values already on T are lost.
        ''' </summary>
        Public Sub Add(ByVal T As ISymboleItem)
            T.ID = GetFreeID()
            T.Index = Me.Count
            MyBase.Add(T)
        End Sub

        ''' <summary>
        ''' Probes "Item 0", "Item 1"… until one is unused; with "Item 0" and "Item 2" present it
        ''' returns "Item 1".
        ''' </summary>
        Public Function GetFreeID() As String
            Dim nm As Integer
            Dim n As String = "Item "
            nm = 0
            Do While IDExiste(n & nm.ToString)
                nm += 1
            Loop
            Return n & nm.ToString
        End Function

        ''' <summary>
        ''' Case-insensitive, so "item 3" counts as taken when "Item 3" exists.
        ''' </summary>
        Public Function IDExiste(ByVal ID As String) As Boolean
            For i As Integer = 0 To Me.Count - 1
                If Me.Item(i).ID.ToUpper = ID.ToUpper Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Scans from the end and removes only the first matching item found. Before removing it,
        ''' every item drawn above it moves down one, so the orders stay contiguous: with Index 0,
        ''' 1, 2, removing the item at 1 turns the 2 into 1.
        ''' </summary>
        Public Overloads Sub Remove(ByVal ID As String)
            For i As Integer = Me.Count - 1 To 0 Step -1
                If Me.Item(i).ID.ToUpper = ID.ToUpper Then
                    Dim idx As Integer = Me.Item(i).Index
                    For j As Integer = 0 To Me.Count - 1
                        If Me.Item(j).Index > idx Then Me.Item(j).Index -= 1
                    Next
                    RemoveAt(i)
                    Exit Sub
                End If
            Next
        End Sub

#End Region

#Region "Save"

        ''' <summary>
        ''' Fichier is updated only after SaveSymbol returns, so a failed save leaves it unchanged.
        ''' </summary>
        Public Sub Save(ByVal Fichier As String)
            Dim a As New Formats.MIS.MyMIS
            Dim p As String = Config.Fonctions.RenvoiFichier(Fichier, "mis", False)
            a.SaveSymbol(p, Me)
            Me.Fichier = Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(p)
        End Sub

        ''' <summary>
        ''' Produces the .mis encoding by writing to a temporary file and reading it back; the file
        ''' is deleted afterwards, and Open(B()) turns these bytes back into a symbol.
        ''' </summary>
        Public Function GetBytes() As Byte()
            Dim mys As New Formats.MIS.MyMIS
            Dim s As String = Config.Fonctions.GetFreeFile("TEMP", "SymbolTemp", ".mis")
            mys.SaveSymbol(s, Me)
            Dim b() As Byte = mys.GetByteArray(s)
            IO.File.Delete(s)
            Return b
        End Function


        ''' <summary>
        ''' Asks the user for a target; the ".ico" ending, in any case, picks an icon, and every
        ''' other name is saved as a bitmap. Sizes of 1 or less do nothing.
        ''' </summary>
        Public Sub SaveBMP(ByVal Width As Integer, ByVal Height As Integer)
            If Width > 1 And Height > 1 Then
                Dim sf As New SaveFile
                sf.Filter = "Symbole Cynorel (*.bmp)|*.bmp|Icône (*.ico)|*.ico"
                If sf.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                    If sf.FileName.ToUpper.EndsWith(".ICO") Then
                        SaveIcon(sf.FileName, Width, Height)
                    Else
                        SaveBMP(sf.FileName, Width, Height)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Draws onto a transparent 32-bit ARGB canvas. The target rectangle ends at Width - 1 and
        ''' Height - 1 so the fitted symbol stays inside the last pixel column and row.
        ''' </summary>
        Public Sub SaveBMP(ByVal Fichier As String, ByVal Width As Integer, ByVal Height As Integer)
            If Width <= 1 Or Height <= 1 Then Exit Sub
            Dim b As New Bitmap(Width, Height, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
            Dim g As Graphics = Graphics.FromImage(b)
            g.Clear(Color.Transparent)
            Me.Draw(g, New RectangleF(0, 0, Width - 1, Height - 1), SmoothingMode.HighQuality)
            g.Dispose()
            b.Save(Fichier)
            b.Dispose()
        End Sub

        ''' <summary>
        ''' Releases the unmanaged icon handle that Bitmap.GetHicon creates.
        ''' </summary>
        Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

        ''' <summary>
        ''' Any failure is swallowed, so the caller gets no signal and the file may be missing or
        ''' partly written.
        ''' </summary>
        Private Sub SaveIcon(ByVal Fichier As String, ByVal Width As Integer, ByVal Height As Integer)
            Try
                ' This 16-bit format has no alpha channel, so the transparent clear below gives no
                ' real transparency; MakeTransparent supplies it afterwards.
                Dim b As New Bitmap(Width, Height, System.Drawing.Imaging.PixelFormat.Format16bppRgb555)
                Try
                    Dim g As Graphics = Graphics.FromImage(b)

                    g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

                    g.Clear(Color.Transparent)
                    Me.Draw(g, New RectangleF(0, 0, Width - 1, Height - 1), SmoothingMode.HighQuality)
                    g.Dispose()
                    ' Uses the top-left pixel's colour as the transparent key, so any drawn pixel
                    ' of that same colour also turns transparent.
                    b.MakeTransparent(b.GetPixel(0, 0))
                    Using w As IO.StreamWriter = System.IO.File.CreateText(Fichier)
                        ' GetHicon allocates a handle that the Finally block must free on NT
                        ' platforms, even when saving fails.
                        Dim hIcon As IntPtr = b.GetHicon
                        Try
                            Icon.FromHandle(hIcon).Save(w.BaseStream)
                        Finally
                            If Environment.OSVersion.Platform = PlatformID.Win32NT Then DestroyIcon(hIcon)
                        End Try
                    End Using
                Finally
                    b.Dispose()
                End Try
            Catch ex As Exception

            End Try
        End Sub

#End Region

#Region "Shared Open"

        ''' <summary>
        ''' The filter string comes from the language table; a cancelled dialog returns Nothing.
        ''' </summary>
        Public Shared Function Open() As MySymbole
            Dim o As New OpenFile
            o.Filter = LANGMESSAGES.GetStringByNumber("Filtre.14")
            If o.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Return Open(o.FileName)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the loader's own symbol, not a copy; any exception from path resolution or
        ''' parsing yields Nothing.
        ''' </summary>
        Public Shared Function Open(ByVal Fichier As String) As MySymbole
            Dim mys As New Formats.MIS.MyMIS
            Try
                Dim s As String = Config.Fonctions.RenvoiFichier(Fichier, "mis", False)
                mys.Lance(s)
                mys.Symbol.Fichier = Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(s)
                Return mys.Symbol
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Fichier is left as the loader set it; any failure yields Nothing.
        ''' </summary>
        Public Shared Function Open(ByVal B() As Byte) As MySymbole
            Dim mys As New Formats.MIS.MyMIS
            Try
                mys.Lance(B)
                Return mys.Symbol
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' With IsAssembly set, reads the embedded resource "Selrazo.Utilities.&lt;Fichier&gt;.mis"
        ''' from the executing assembly.
        ''' </summary>
        Public Shared Function Open(ByVal Fichier As String, ByVal IsAssembly As Boolean) As MySymbole
            ' Resource names join the "Selrazo.Utilities." prefix, the name and ".mis"; the stream
            ' overload then handles the read and its errors.
            If IsAssembly Then
                Dim a As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
                Return MySymbole.Open(a.GetManifestResourceStream("Selrazo.Utilities." & Fichier & ".mis"))
            Else
                Try
                    Dim mys As New Formats.MIS.MyMIS
                    Dim s As String = Config.Fonctions.RenvoiFichier(Fichier, "mis", False)
                    mys.Lance(s)
                    mys.Symbol.Fichier = Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(s)
                    Return mys.Symbol
                Catch ex As Exception
                End Try
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Like the two-argument overload, with EspaceNom inserted between the prefix and the name,
        ''' for symbols kept in a resource subfolder.
        ''' </summary>
        Public Shared Function Open(ByVal Fichier As String, ByVal EspaceNom As String, ByVal IsAssembly As Boolean) As MySymbole
            If IsAssembly Then
                Dim a As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly
                Return MySymbole.Open(a.GetManifestResourceStream("Selrazo.Utilities." & EspaceNom & "." & Fichier & ".mis"))
            Else
                Try
                    Dim mys As New Formats.MIS.MyMIS
                    Dim s As String = Config.Fonctions.RenvoiFichier(Fichier, "mis", False)
                    mys.Lance(s)
                    mys.Symbol.Fichier = Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(s)
                    Return mys.Symbol
                Catch ex As Exception
                End Try
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Loads the file and scales it uniformly so that it fits RF. Bounds of 200×100 against RF
        ''' 50×50 give p = min(0.25, 0.5) = 0.25, and the scaling is around the centre of all its
        ''' points.
        ''' </summary>
        Public Shared Function Open(ByVal Fichier As String, ByVal RF As RectangleF) As MySymbole
            Dim mys As New Formats.MIS.MyMIS
            Try
                Dim s As String = Config.Fonctions.RenvoiFichier(Fichier, "mis", False)
                mys.Lance(s)
                mys.Symbol.Fichier = Config.Fonctions.Get_Librairie_Dot_Nom_FromFile(s)
                Dim mrf As MyRectangleF = mys.Symbol.GetBounds
                ' Taking the smaller ratio keeps the aspect and guarantees both sides fit.
                Dim p As Double = Math.Min(RF.Width / mrf.Width, RF.Height / mrf.Height)
                mys.Symbol.Inflate(p)
                Return mys.Symbol
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' A stream has no file name, so Fichier is set to "".
        ''' </summary>
        Public Shared Function Open(ByVal IOStream As IO.Stream) As MySymbole
            Dim mys As New Formats.MIS.MyMIS
            Try
                mys.Lance(IOStream)
                mys.Symbol.Fichier = ""
                Return mys.Symbol
            Catch ex As Exception
            End Try
            Return Nothing
        End Function

#End Region

#Region "Shared"

        ''' <summary>
        ''' Compares, case-insensitively, each resource name minus its last four characters with
        ''' "&lt;assembly name&gt;.&lt;Nom&gt;", so Nom is given without its extension.
        ''' </summary>
        Public Shared Function IsAssemblySymbol(ByVal Nom As String) As Boolean
            Dim a As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim r() As String = a.GetManifestResourceNames
            For Each s As String In r
                ' Drops the last four characters of every resource, whatever its extension.
                Dim NomItem As String = s.Remove(s.Length - 4, 4)
                If NomItem.ToUpper = (a.GetName.Name.ToUpper & "." & Nom.ToUpper) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Same test with EspaceNom between the assembly name and Nom.
        ''' </summary>
        Public Shared Function IsAssemblySymbol(ByVal EspaceNom As String, ByVal Nom As String) As Boolean
            Dim a As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim r() As String = a.GetManifestResourceNames
            For Each s As String In r
                Dim NomItem As String = s.Remove(s.Length - 4, 4)
                If NomItem.ToUpper = (a.GetName.Name.ToUpper & "." & EspaceNom.ToUpper & "." & Nom.ToUpper) Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Lists embedded .mis resources under "&lt;assembly&gt;.&lt;EspaceNom&gt;." and then adds
        ''' every .mis file in the configured SYMBOLES folder. The folder part does not depend on
        ''' EspaceNom, and the result is sorted.
        ''' </summary>
        Public Shared Function GetListeSymboles(ByVal EspaceNom As String) As ArrayList
            Dim l As New ArrayList
            Dim a As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim b() As String = a.GetManifestResourceNames
            For Each s As String In b
                If s.ToUpper.StartsWith(a.GetName.Name.ToUpper & "." & EspaceNom.ToUpper & ".") And s.ToUpper.EndsWith(".MIS") Then
                    Dim n As String = s.Remove(s.Length - 4, 4)
                    ' Removes a fixed 14 characters plus the namespace and its dot from the front,
                    ' leaving the bare symbol name.
                    n = n.Remove(0, 14 + EspaceNom.Length + 1)
                    l.Add(n)
                End If
            Next
            ' The folder is read only when the SYMBOLES library is configured and the directory
            ' exists; otherwise only resource names are returned.
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("SYMBOLES") Then
                If IO.Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("SYMBOLES")) Then
                    Dim di As New IO.DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("SYMBOLES"))
                    Dim f As IO.FileInfo() = di.GetFiles("*.mis")
                    If f.Length > 0 Then
                        For Each Fi As System.IO.FileInfo In f
                            Select Case Fi.Extension.ToUpper
                                Case ".MIS"
                                    ' GetFiles("*.mis") also matches longer extensions, which the
                                    ' Select Case filters out. Names are stored without extension,
                                    ' and a name already listed, compared case-sensitively, is not
                                    ' added twice.
                                    If Not l.Contains(Fi.Name.Substring(0, Fi.Name.LastIndexOf("."))) Then
                                        l.Add(Fi.Name.Substring(0, Fi.Name.LastIndexOf(".")))
                                    End If
                            End Select
                        Next

                    End If
                End If
            End If
            l.Sort()
            Return l
        End Function

        ''' <summary>
        ''' Same as the namespaced overload but takes every .mis resource, whatever its namespace.
        ''' </summary>
        Public Shared Function GetListeSymboles() As ArrayList
            Dim l As New ArrayList
            Dim a As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim b() As String = a.GetManifestResourceNames
            For Each s As String In b
                If s.ToUpper.EndsWith(".MIS") Then
                    Dim n As String = s.Remove(s.Length - 4, 4)
                    ' Strips only the fixed 14-character prefix, so any namespace stays in the
                    ' returned name.
                    n = n.Remove(0, 14)
                    l.Add(n)
                End If
            Next
            If Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.NomExist("SYMBOLES") Then
                If IO.Directory.Exists(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("SYMBOLES")) Then
                    Dim di As New IO.DirectoryInfo(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs("SYMBOLES"))
                    Dim f As IO.FileInfo() = di.GetFiles("*.mis")
                    If f.Length > 0 Then
                        For Each Fi As System.IO.FileInfo In f
                            Select Case Fi.Extension.ToUpper
                                Case ".MIS"
                                    If Not l.Contains(Fi.Name.Substring(0, Fi.Name.LastIndexOf("."))) Then
                                        l.Add(Fi.Name.Substring(0, Fi.Name.LastIndexOf(".")))
                                    End If
                            End Select
                        Next

                    End If
                End If
            End If
            l.Sort()
            Return l
        End Function

#End Region

#Region "Groupes"

        ''' <summary>
        ''' True when at least one item has a non-empty group name.
        ''' </summary>
        Public Function HasGroupes() As Boolean
            Dim l As ArrayList = Me.GetListeGroupes
            If l.Count > 0 Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Distinct group names in list order; "" means an item has no group and is never listed.
        ''' </summary>
        Public Function GetListeGroupes() As ArrayList
            Dim l As New ArrayList
            For i As Integer = 0 To Me.Count - 1
                Dim sit As ISymboleItem = Me.Item(i)
                If sit.Groupe <> "" Then
                    If Not l.Contains(sit.Groupe) Then l.Add(sit.Groupe)
                End If
            Next
            Return l
        End Function

        ''' <summary>
        ''' Case-sensitive, unlike the ID checks.
        ''' </summary>
        Public Function GroupeExiste(ByVal Gr As String) As Boolean
            Dim l As ArrayList = Me.GetListeGroupes
            Return l.Contains(Gr)
        End Function

        ''' <summary>
        ''' Same probing as GetFreeID: the first unused "Groupe n".
        ''' </summary>
        Public Function GetFreeGroupe() As String
            Dim n As String = "Groupe "
            Dim nm As Integer = 0
            Do While GroupeExiste(n & nm.ToString)
                nm += 1
            Loop
            Return n & nm.ToString
        End Function

        ''' <summary>
        ''' Ungroups only the items in Gr; the items themselves are kept.
        ''' </summary>
        Public Sub ClearGroupe(ByVal Gr As String)
            For i As Integer = 0 To Me.Count - 1
                Dim sit As ISymboleItem = ItemByPosition(Me.Count - 1 - i)
                If sit.Groupe = Gr Then sit.Groupe = ""
            Next
        End Sub

        Public Sub ClearGroupes()
            For i As Integer = 0 To Me.Count - 1
                Dim sit As ISymboleItem = ItemByPosition(Me.Count - 1 - i)
                sit.Groupe = ""
            Next
        End Sub

        ''' <summary>
        ''' Searches from the top of the drawing order and returns the group of the first grouped
        ''' item under the point. Ungrouped items above it do not block it; "" means no group was
        ''' hit.
        ''' </summary>
        Public Function IsOnGroupe(ByVal x As Integer, ByVal y As Integer) As String
            For i As Integer = 0 To Me.Count - 1
                Dim sit As ISymboleItem = ItemByPosition(Me.Count - 1 - i)
                If sit.Groupe <> "" AndAlso sit.IsOnItem(x, y) Then Return sit.Groupe
            Next
            Return ""
        End Function

        ''' <summary>
        ''' IDs of the group's items, listed in drawing order.
        ''' </summary>
        Public Function GetSelectionFromGroupe(ByVal Gr As String) As ArrayList
            Dim l As New ArrayList
            For i As Integer = 0 To Me.Count - 1
                Dim sit As ISymboleItem = ItemByPosition(i)
                If sit.Groupe = Gr Then l.Add(sit.ID)
            Next
            Return l
        End Function

#End Region

#Region "Item Selection"

        ''' <summary>
        ''' Top-down hit test delegated to each item's own IsOnItem.
        ''' </summary>
        Public Function IsOnItem(ByVal x As Integer, ByVal y As Integer) As Boolean
            For i As Integer = 0 To Me.Count - 1
                Dim sit As ISymboleItem = ItemByPosition(Me.Count - 1 - i)
                If sit.IsOnItem(x, y) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Returns the topmost item under the point, or Nothing.
        ''' </summary>
        Public Function GetItem(ByVal x As Integer, ByVal y As Integer) As ISymboleItem
            For i As Integer = 0 To Me.Count - 1
                Dim sit As ISymboleItem = ItemByPosition(Me.Count - 1 - i)
                If sit.IsOnItem(x, y) Then Return sit
            Next
            Return Nothing
        End Function

#End Region

#Region "Inflate / Translate"

        ''' <summary>
        ''' Scales every item about the centre of the box around all points, so the symbol grows or
        ''' shrinks in place; an empty symbol is left as it is.
        ''' </summary>
        Public Sub Inflate(ByVal R As Double)
            Dim p As MyTriPointArray = Me.GetAllPoints
            If p.Count > 0 Then
                Dim ptCentre As MyTriPoint = p.Bounds.Centre
                For i As Integer = 0 To Me.Count - 1
                    Me.Item(i).Inflate(R, ptCentre)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Scales only the group's items, about the centre of that group's own box.
        ''' </summary>
        Public Sub Inflate(ByVal Groupe As String, ByVal R As Double)
            Dim p As MyTriPointArray = Me.GetAllPoints(Groupe)
            If p.Count > 0 Then
                Dim ptCentre As MyTriPoint = p.Bounds.Centre
                For i As Integer = 0 To Me.Count - 1
                    If Me.Item(i).Groupe = Groupe Then Me.Item(i).Inflate(R, ptCentre)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Maps the group's box onto RF, with separate x and y factors, by moving and resizing each
        ''' item's box. A group box of (0,0,100,50) and RF of (10,10,200,200) give rw = 2 and rh =
        ''' 4, so an item at (50,25,10,10) becomes (110,110,20,40).
        ''' </summary>
        Public Sub Inflate(ByVal Groupe As String, ByVal RF As MyRectangleF)
            Dim p As MyTriPointArray = Me.GetAllPoints(Groupe)
            If p.Count > 0 Then
                Dim r As MyRectangleF = p.Bounds
                If r.Width = 0 Or r.Height = 0 Then Exit Sub
                ' A zero-size group box was already rejected, so neither divisor is zero.
                Dim rw As Double = RF.Width / r.Width, rh As Double = RF.Height / r.Height
                Dim ptCentre As MyTriPoint = r.Centre
                For i As Integer = 0 To Me.Count - 1
                    If Me.Item(i).Groupe = Groupe Then
                        Dim r2 As MyRectangleF = CType(Me.Item(i).Bounds.Clone, MyRectangleF)
                        ' Keeps each item's offset within the group in proportion while moving the
                        ' group's origin to RF's origin.
                        r2 = New MyRectangleF(RF.X + (r2.X - r.X) * rw, RF.Y + (r2.Y - r.Y) * rh, r2.Width * rw, r2.Height * rh)
                        Me.Item(i).Inflate(r2)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' CInt rounds to the nearest whole number, with halves going to even, so 2.5 moves by 2
        ''' and fractional shifts can be lost.
        ''' </summary>
        Public Sub Translate(ByVal x As Double, ByVal y As Double)
            For i As Integer = 0 To Me.Count - 1
                Me.Item(i).Translate(CInt(x), CInt(y))
            Next
        End Sub

        ''' <summary>
        ''' Moves only the group's items; the rest stay in place.
        ''' </summary>
        Public Sub Translate(ByVal Groupe As String, ByVal x As Double, ByVal y As Double)
            For i As Integer = 0 To Me.Count - 1
                If Me.Item(i).Groupe = Groupe Then
                    Me.Item(i).Translate(CInt(x), CInt(y))
                End If
            Next
        End Sub

        ''' <summary>
        ''' Refreshes every item's point bounds, as GetAllPoints does before reading them.
        ''' </summary>
        Sub CalculeBounds()
            For i As Integer = 0 To Me.Count - 1
                Me.Item(i).Points.mOp.CalculBounds()
            Next
        End Sub

#End Region

#Region "Bounds"

        ''' <summary>
        ''' Collects every item's points into one array. Each item's bounds are recomputed first,
        ''' points are added with AddSansBounds, and the total bounds are computed once at the end.
        ''' Items with no Points or mOp add nothing.
        ''' </summary>
        Public Function GetAllPoints() As MyTriPointArray
            Dim R As New MyTriPointArray
            For i As Integer = 0 To Me.Count - 1
                If Item(i).Points IsNot Nothing AndAlso Item(i).Points.mOp IsNot Nothing Then
                    Item(i).Points.mOp.CalculBounds()
                    With Item(i).Points.mOp
                        For j As Integer = 0 To .Count - 1
                            R.AddSansBounds(.Item(j))
                        Next
                    End With
                End If
            Next
            ' Needed because AddSansBounds leaves Bounds unset; Bounds, Draw and Inflate all read
            ' it.
            R.CalculBounds()
            Return R
        End Function

        ''' <summary>
        ''' Same collection limited to items in Groupe; an unknown group gives an empty array.
        ''' </summary>
        Public Function GetAllPoints(ByVal Groupe As String) As MyTriPointArray
            Dim R As New MyTriPointArray
            For i As Integer = 0 To Me.Count - 1
                If Item(i).Groupe = Groupe AndAlso Item(i).Points IsNot Nothing AndAlso Item(i).Points.mOp IsNot Nothing Then
                    Item(i).Points.mOp.CalculBounds()
                    With Item(i).Points.mOp
                        For j As Integer = 0 To .Count - 1
                            R.AddSansBounds(.Item(j))
                        Next
                    End With
                End If
            Next
            R.CalculBounds()
            Return R
        End Function

        ''' <summary>
        ''' Box around every point of the symbol.
        ''' </summary>
        Public Function GetBounds() As MyRectangleF
            Dim a As MyTriPointArray = Me.GetAllPoints
            Return a.Bounds
        End Function

        Public Function GetBounds(ByVal Groupe As String) As MyRectangleF
            Dim a As MyTriPointArray = Me.GetAllPoints(Groupe)
            Return a.Bounds
        End Function

        ''' <summary>
        ''' Returns the groups whose whole box lies inside R; a group that only overlaps R is not
        ''' selected.
        ''' </summary>
        Public Function GetSelectionGroupesFromRectangle(ByVal R As Rectangle) As ArrayList
            Dim lg As ArrayList = Me.GetListeGroupes
            Dim ls As New ArrayList
            For i As Integer = 0 To lg.Count - 1
                Dim BG As MyRectangleF = GetBounds(lg.Item(i))
                If R.Contains(BG.ToRectangle) Then ls.Add(lg.Item(i))
            Next
            Return ls
        End Function

        ''' <summary>
        ''' Returns ungrouped items lying wholly inside R, as items rather than IDs, in drawing
        ''' order; grouped items are left to GetSelectionGroupesFromRectangle.
        ''' </summary>
        Public Function GetSelectionFromRectangle(ByVal R As Rectangle) As ArrayList
            Dim l As New ArrayList
            For i As Integer = 0 To Me.Count - 1
                Dim sit As ISymboleItem = ItemByPosition(i)
                If sit.Groupe = "" AndAlso R.Contains(sit.Bounds.ToRectangle) Then l.Add(sit)
            Next
            Return l
        End Function

#End Region

#Region "SetProprietes"

        ''' <summary>
        ''' Opens the properties dialog on this symbol and, on OK, replaces the contents with the
        ''' dialog's working list. The dialog is closed whatever the result.
        ''' </summary>
        Public Sub SetProprietes()
            Dim sp As New Formes.Proprietes.SymboleProprietes(Me)
            If sp.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
                Me.Clear()
                For i As Integer = 0 To sp.mS.Count - 1
                    ' MyBase.Add keeps the IDs and drawing order the dialog set, where Add would
                    ' renumber them.
                    MyBase.Add(sp.mS.Item(i))
                Next
            End If
            sp.Close()
        End Sub

#End Region

#Region "Draw"

        ''' <summary>
        ''' Loads, draws and disposes in one step; a symbol that cannot be opened draws nothing.
        ''' </summary>
        Public Shared Sub DrawMIS(ByVal g As Graphics, _
                                  ByVal Fichier As String, ByVal IsAssembly As Boolean, _
                                  ByVal RF As RectangleF, ByVal S As SmoothingMode)
            Dim s1 As MySymbole = MySymbole.Open(Fichier, IsAssembly)
            If s1 IsNot Nothing Then
                s1.Draw(g, RF, S)
                s1.Dispose()
            End If
        End Sub

        ''' <summary>
        ''' Fits the symbol into R with its aspect kept, centred, and draws the items in order. Mask
        ''' items clip the next non-mask item.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics, ByVal R As RectangleF, ByVal S As SmoothingMode)

            'Calcul du rectangle source
            Dim ArraySymbolePoints As MyTriPointArray = Me.GetAllPoints

            Dim OutBound As RectangleF

            Dim Rect As RectangleF = ArraySymbolePoints.Bounds.ToRectangleF
            'Cas des rectangles nuls
            If Rect.Width <= 0F Or Rect.Height <= 0F Then
                ' A single point is drawable only when it belongs to a lone text item, whose box
                ' is measured with g; any other single point draws nothing.
                If ArraySymbolePoints.Count = 1 And Me.Count = 1 Then
                    If Me.Item(0).TypeItem = Formats.MIS.MyMIS.ShapesEnum.Texte Then
                        Dim Txt As MySymboleItemTexte = CType(Me.Item(0), MySymboleItemTexte)
                        Rect = Txt.Bounds(g).ToRectangleF
                        If Rect.Width <= 0F Or Rect.Height <= 0F Then
                            Exit Sub
                        End If
                    Else
                        Exit Sub
                    End If
                Else
                    ' With one item whose box is flat in one direction, that side becomes 1 so the
                    ' ratios below do not divide by zero. A vertical line from (10,0) to (10,50)
                    ' gives (10,0,1,50); more than one item with a flat box draws nothing.
                    Dim PasBonus As Boolean = True
                    ''Cas des points que l'on transforme en ligne verticale ou horizontale
                    If Me.Count = 1 AndAlso (ArraySymbolePoints.Bounds.Width > 0D Or ArraySymbolePoints.Bounds.Height > 0D) Then

                        ' Zero width means a vertical line, so width becomes 1; otherwise the line
                        ' is horizontal and height becomes 1.
                        If ArraySymbolePoints.Bounds.Width = 0D Then
                            Rect = New RectangleF(CSng(ArraySymbolePoints.Bounds.X), CSng(ArraySymbolePoints.Bounds.Y), 1, CSng(ArraySymbolePoints.Bounds.Height))
                        Else
                            Rect = New RectangleF(CSng(ArraySymbolePoints.Bounds.X), CSng(ArraySymbolePoints.Bounds.Y), CSng(ArraySymbolePoints.Bounds.Width), 1)
                        End If
                        PasBonus = False
                    End If
                    If PasBonus = True Then
                        Exit Sub
                    End If
                End If
            End If

            'Cas du rectangles de destination nul
            If R.Width <= 0F Or R.Height <= 0F Then
                ' An empty target would make the ratio test divide by zero.
                Exit Sub
            End If

            'Récupération de la position du centre du rectangle Disponible
            Dim cx As PointF = New PointF(R.X + R.Width / 2, R.Y + R.Height / 2)

            'Vérification Des Proportions Des Rectangles
            If Rect.Height / Rect.Width >= R.Height / R.Width Then
                'Calcul du rectangle de Sortie
                Dim hsc As Single = Math.Min(R.Height, R.Width)
                ' The source is relatively taller than R, so height takes the shorter side of R.
                ' Rect 100×50 in R 400×200 gives hsc = 200 and wsc = 200 / 0.5 = 400.
                Dim wsc As Single = Math.Min(R.Height, R.Width) / (Rect.Height / Rect.Width)
                'Ajustement à l'aire de la page
                OutBound = New RectangleF(cx.X - wsc / 2, cx.Y - hsc / 2, wsc, hsc)
            Else
                ' The source is relatively wider. Rect 100×50 in R 200×200 gives wsc = 200 and hsc
                ' = 200 / 2 = 100, centred to (cx - 100, cy - 50).
                Dim hsc As Single = Math.Min(R.Height, R.Width) / (Rect.Width / Rect.Height)
                Dim wsc As Single = Math.Min(R.Height, R.Width)
                'Ajustement à l'aire de la page
                OutBound = New RectangleF(cx.X - wsc / 2, cx.Y - hsc / 2, wsc, hsc)
            End If

            ' Saved state to which the graphics return once a masked item has been drawn.
            Dim gsto As GraphicsState = g.Save()
            Dim Masque As Boolean = False
            For i As Integer = 0 To Me.Count - 1
                Dim sit As ISymboleItem = ItemByPosition(i)
                Try
                    ' A failure in one item is ignored so the remaining items still draw. Items
                    ' draw with the symbol's own quality, Smooth, which its .mis file keeps, not S.
                    sit.Draw(g, Rect, OutBound, Me.Smooth)
                Catch ex As Exception

                End Try

                ' A run of mask items sets the flag. The next non-mask item draws under their
                ' effect, and the state is then restored and saved again for later masks.
                If sit.TypeItem = Formats.MIS.MyMIS.ShapesEnum.MasqueEllipse Or _
                    sit.TypeItem = Formats.MIS.MyMIS.ShapesEnum.MasqueRectangle Or _
                     sit.TypeItem = Formats.MIS.MyMIS.ShapesEnum.MasquePolygon Then
                    Masque = True
                Else
                    If Masque Then
                        g.Restore(gsto)
                        gsto = g.Save()
                        Masque = False
                    End If

                End If
            Next

        End Sub

        ''' <summary>
        ''' Draws each item in its own coordinates, with no fitting. After the first non-mask item
        ''' following a mask, the state is restored to the single saved state.
        ''' </summary>
        Public Sub Draw(ByVal g As Graphics)

            Dim gsto As GraphicsState = g.Save()
            Dim Masque As Boolean = False
            For i As Integer = 0 To Me.Count - 1
                Dim sit As ISymboleItem = ItemByPosition(i)
                sit.Draw(g)
                If sit.TypeItem = Formats.MIS.MyMIS.ShapesEnum.MasqueEllipse Or _
                    sit.TypeItem = Formats.MIS.MyMIS.ShapesEnum.MasqueRectangle Or _
                     sit.TypeItem = Formats.MIS.MyMIS.ShapesEnum.MasquePolygon Then
                    Masque = True
                Else
                    ' Runs after that item's Draw, so the mask still applies to it.
                    If Masque Then g.Restore(gsto)
                End If
            Next

        End Sub

#End Region

#Region "Serialisation"

        ''' <summary>
        ''' Rebuilds the items through MySerialiseur; the type and flag arguments must match
        ''' GetObjectData for a round trip to work.
        ''' </summary>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()
            MySerialiseur.SetValues(Me, info, GetType(ISymboleItem), True, False)
        End Sub

        ''' <summary>
        ''' Writes the items through MySerialiseur with the same arguments the deserializing
        ''' constructor reads back.
        ''' </summary>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info, GetType(ISymboleItem), True, False)
        End Sub

#End Region

#Region "Clone"

        ''' <summary>
        ''' Deep-copies the items, but Add renumbers them: IDs restart at "Item 0" and drawing order
        ''' follows list order.
        ''' </summary>
        Public Shadows Function Clone() As Object
            Dim myS As New MySymbole
            myS.Fichier = Me.Fichier
            For i As Integer = 0 To Me.Count - 1
                myS.Add(CType(Me.Item(i).Clone, ISymboleItem))
            Next
            Return myS
        End Function

        ''' <summary>
        ''' Same item copy into a MySymboleButton, with the same renumbering by Add.
        ''' </summary>
        Public Function CloneSymboleButton() As MySymboleButton
            Dim myS As New MySymboleButton
            myS.Fichier = Me.Fichier
            For i As Integer = 0 To Me.Count - 1
                myS.Add(CType(Me.Item(i).Clone, ISymboleItem))
            Next
            Return myS
        End Function

#End Region

#Region "IDisposable"

        ''' <summary>
        ''' Disposes only each item's point arrays; the items stay in the list, so the symbol should
        ''' not be drawn afterwards.
        ''' </summary>
        Public Overloads Sub Dispose() Implements IDisposable.Dispose
            For i As Integer = 0 To Me.Count - 1
                If Me.Item(i).Points IsNot Nothing Then Me.Item(i).Points.Dispose()
            Next
        End Sub

#End Region

    End Class

End Namespace

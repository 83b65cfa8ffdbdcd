Imports Selrazo.Config
Imports Selrazo.Config.Symboles

''' <summary>
''' Menu item whose icon comes from a symbol, an embedded bitmap or a named resource, depending
''' on which constructor is used.
''' </summary>
Public Class MyToolStripMenuItem
    Inherits ToolStripMenuItem
    Sub New()

    End Sub
    Sub New(ByVal text As String, Strbmp As String, onClick As System.EventHandler, shortcut As System.Windows.Forms.Keys)
        MyBase.New(text, Nothing, onClick, shortcut)
        ' Mono's base constructor drops its shortcut argument: the key is set here, as on .NET.
        ShortcutKeys = shortcut
        ImageString = Strbmp
    End Sub
    Sub New(lang As MyLangueItem, Optional onClick As System.EventHandler = Nothing, Optional shortcut As System.Windows.Forms.Keys = Keys.None)
        MyBase.New(lang.ToString, Nothing, onClick, shortcut)
        ShortcutKeys = shortcut
        ImageString = lang.ImageString
        If Not String.IsNullOrEmpty(lang.Key) Then
            Name = lang.Key
        End If
        If Not String.IsNullOrEmpty(lang.ResourceIcon) Then
            Try
                ' If the resource is missing or the lookup throws, the error is swallowed and
                ' the item is built without an image.
                Image = My.Resources.Resources.ResourceManager.GetObject(lang.ResourceIcon, My.Resources.Resources.Culture)
            Catch ex As Exception

            End Try
        End If
    End Sub
    Sub New(lang As MyLangueItem, bmp As Bitmap, onClick As System.EventHandler, shortcut As System.Windows.Forms.Keys)
        MyBase.New(lang.ToString, Nothing, onClick, shortcut)
        ShortcutKeys = shortcut
        m_Bmp = bmp

        If Not String.IsNullOrEmpty(lang.Key) Then
            Name = lang.Key
        End If


    End Sub
    Sub New(ByVal text As String, onClick As System.EventHandler, Optional shortcut As System.Windows.Forms.Keys = Keys.None)
        MyBase.New(text, Nothing, onClick, shortcut)
        ShortcutKeys = shortcut

    End Sub
    ''' <summary>
    ''' Mono offers a shortcut to every item of the window that has it, in the order they were made: the hidden toolbars
    ''' of the main window's other child windows come first, so only an item of a shown menu or toolbar takes it. The
    ''' menus' handlers find the item's position through GetCurrentParent, which Mono sets only when the drop-down is
    ''' laid out: a shortcut pressed before its menu was ever opened lays it out first.
    ''' </summary>
    Protected Overrides Function ProcessCmdKey(ByRef m As Message, keyData As Keys) As Boolean
        If keyData = ShortcutKeys Then
            Dim Racine As ToolStripItem = Me
            While Racine.OwnerItem IsNot Nothing
                Racine = Racine.OwnerItem
            End While
            If Racine.Owner IsNot Nothing AndAlso Not Racine.Owner.Visible Then Return False
            If GetCurrentParent() Is Nothing AndAlso Owner IsNot Nothing Then Owner.PerformLayout()
        End If
        Return MyBase.ProcessCmdKey(m, keyData)
    End Function
    Private m_Bmp As Bitmap

    Private mText As String
    Private mImageString As String
    Private IsMis As Boolean = False

    ''' <summary>
    ''' Symbols are checked before embedded bitmaps, so a name that is both is drawn as a
    ''' symbol. Empty or Nothing only clears IsMis and leaves any earlier Image in place.
    ''' </summary>
    WriteOnly Property ImageString As String
        Set(value As String)
            mImageString = value
            If mImageString <> "" Then
                If MySymbole.IsAssemblySymbol(mImageString) Then
                    Dim m = MySymbole.Open(mImageString, True)
                    If m IsNot Nothing Then
                        IsMis = True
                        ' The symbol is rendered once into a 16x16 bitmap. Later changes to
                        ' the symbol are not reflected.
                        Dim myBmp = New Bitmap(16, 16)
                        Dim g = Graphics.FromImage(myBmp)
                        m.Draw(g, New RectangleF(0, 0, 15, 15))
                        g.Dispose()
                        Image = myBmp
                    Else
                        IsMis = False
                    End If
                Else
                    IsMis = False
                    If IsAssemblyBMP(mImageString) Then
                        Try
                            Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
                            ' Loads the resource found by the same case-insensitive match
                            ' as IsAssemblyBMP. Any load failure is swallowed and Image stays unchanged.
                            Image = New Bitmap(assembly.GetManifestResourceStream(Array.Find(assembly.GetManifestResourceNames(), Function(n) n.ToUpper = assembly.GetName.Name.ToUpper + "." + value.ToUpper + ".BMP")))
                        Catch ex As Exception

                        End Try

                    End If
                End If
            Else
                IsMis = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Case-insensitive match of "&lt;AssemblyName&gt;.&lt;Nom&gt;.BMP" against the manifest
    ''' names. For example, Nom "Open" in assembly "Foo" matches "foo.open.bmp".
    ''' </summary>
    Shared Function IsAssemblyBMP(ByVal Nom As String) As Boolean
        Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
        Dim s() As String = assembly.GetManifestResourceNames()
        For Each ss In s
            If ss.ToUpper = assembly.GetName.Name.ToUpper + "." + Nom.ToUpper + ".BMP" Then
                Return True
            End If
        Next
        Return False
    End Function

End Class

' Extends the standard split button with two ways to set its image. ImageString first tries a name
' as a symbol, drawn into a 16 x 16 bitmap, then as a BMP embedded in the executing assembly.
' SetImage scales any bitmap to 24 x 24. The constructors pass text and click handler to the base
' and can take a MyLangueItem's image name and key.
Imports Selrazo.Config
Imports Selrazo.Config.Symboles
Imports System.Reflection

Namespace ToolStrip
    Public Class MyToolStripSplitButton
        Inherits Global.System.Windows.Forms.ToolStripSplitButton


        Sub New()

        End Sub
        Sub New(ByVal text As String, Strbmp As String, onClick As Global.System.EventHandler, shortcut As System.Windows.Forms.Keys)
            ' The base's fourth parameter is the item's name, not a shortcut. The key is passed as
            ' its numeric text, because CStr of an enum gives its value, and that text becomes
            ' Name.
            MyBase.New(text, Nothing, onClick, CStr(shortcut))
            ImageString = Strbmp
        End Sub
        Sub New(lang As MyLangueItem, onClick As Global.System.EventHandler, shortcut As System.Windows.Forms.Keys)
            MyBase.New(lang.ToString, Nothing, onClick, CStr(shortcut))
            ImageString = lang.ImageString
            ' A non-empty Key replaces the numeric name set by the base constructor.
            If Not String.IsNullOrEmpty(lang.Key) Then
                Name = lang.Key
            End If
        End Sub
        Sub New(ByVal text As String, onClick As Global.System.EventHandler, shortcut As System.Windows.Forms.Keys)
            MyBase.New(text, Nothing, onClick, CStr(shortcut))

        End Sub
        Private m_Bmp As Bitmap
        Public Sub SetImage(b As Bitmap)
            If b IsNot Nothing Then
                ' Draws the source into a new 24 x 24 bitmap, scaled to fill it. Nothing leaves
                ' the current image as it was.
                Dim B2 = New Bitmap(24, 24)
                Dim G = Graphics.FromImage(B2)
                G.DrawImage(b, New Rectangle(0, 0, 24, 24))
                G.Dispose()
                Image = B2
            End If
        End Sub
        Private mText As String
        Private mImageString As String
        Private IsMis As Boolean = False

        Property ImageString As String
            Get
                Return mImageString
            End Get
            Set(value As String)
                mImageString = value
                ' IsMis is True only when a symbol was opened and drawn. An empty string leaves
                ' Image unchanged.
                If mImageString <> "" Then
                    If MySymbole.IsAssemblySymbol(mImageString) Then
                        Dim m = MySymbole.Open(mImageString, True)
                        If m IsNot Nothing Then
                            IsMis = True
                            Dim myBmp = New Bitmap(16, 16)
                            Dim g = Graphics.FromImage(myBmp)
                            m.Draw(g, New RectangleF(0, 0, 16, 16))
                            g.Dispose()
                            Image = myBmp
                        Else
                            IsMis = False
                        End If
                    Else
                        IsMis = False
                        ' The match ignores case: for an assembly named App, the value "Save"
                        ' matches a resource named "App.Save.bmp" in any letter case.
                        If IsAssemblyBMP(mImageString) Then
                            Try
                                Dim assembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
                                ' Loads the resource found by the same case-insensitive match
                                ' as IsAssemblyBMP. Failures are swallowed.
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
        ''' Compares upper-cased names, so the match ignores case. Returns False when no manifest
        ''' resource matches.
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


End Namespace

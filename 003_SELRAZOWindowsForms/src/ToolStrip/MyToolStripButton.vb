' Provides a tool-strip button whose image can come from three sources. A symbol drawn at 16x16,
' an embedded .bmp manifest resource, or a project resource bitmap rescaled to 24x24 through
' SetImage. ImageString and IconFile each replace the current image. IsMis records whether the
' last image came from a symbol. The button also carries a ButtonType and its own Selected flag,
' and both repaint the button when they change.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.ComponentModel
Imports System.Drawing.Design
Imports Selrazo.Config

Namespace ToolStrip
    Public Class MyToolStripButton
        Inherits System.Windows.Forms.ToolStripButton
        ''' <summary>
        ''' Default matches the DefaultValue attribute on ButtonType, so the designer does not
        ''' serialize the default.
        ''' </summary>
        Private mButtonType As ButtonType = ButtonType.Normal
        Private mSelected As Boolean = False
        Private mImageString As String = ""
        Private mIconFile As String = ""

        ''' <summary>
        ''' True only while the current image was drawn from a symbol via ImageString. IconFile
        ''' resets it when it loads its image.
        ''' </summary>
        Friend IsMis As Boolean = False

        <DefaultValue(GetType(ButtonType), "Normal")> Public Property ButtonType() As ButtonType
            Get
                Return mButtonType
            End Get
            Set(ByVal value As ButtonType)
                mButtonType = value
                Invalidate()
            End Set
        End Property

        Public Property IconFile() As String
            Get
                Return mIconFile
            End Get
            Set(ByVal value As String)
                ' Clears ImageString and the current image first, so a failed or missing resource
                ' leaves the button without an image. Any exception is swallowed and IsMis is then
                ' left as it was.
                mIconFile = value
                mImageString = ""
                Image = Nothing
                Try
                    Dim b As Bitmap
                    b = DirectCast(My.Resources.ResourceManager.GetObject(mIconFile, My.Resources.Culture), Bitmap)
                    SetImage(b)
                    IsMis = False
                Catch ex As Exception
                End Try
            End Set
        End Property

        ''' <summary>
        ''' Copies the bitmap onto a new 24x24 canvas, drawn into a 23x23 area at the top-left. This
        ''' gives icons of any source size the same footprint. A Nothing bitmap leaves the current
        ''' image in place.
        ''' </summary>
        Public Sub SetImage(ByVal b As Bitmap)
            If b Is Nothing Then Exit Sub
            Dim b1 As New Bitmap(24, 24)
            Dim g As Graphics = Graphics.FromImage(b1)
            g.DrawImage(b, New Rectangle(0, 0, 23, 23))
            g.Dispose()
            Image = b1
        End Sub

        Public Property ImageString() As String
            Get
                Return mImageString
            End Get
            Set(ByVal value As String)
                mImageString = value
                ' An empty string changes no image and only clears IsMis.
                If mImageString <> "" Then
                    If Symboles.MySymbole.IsAssemblySymbol(mImageString) Then

                        Dim s As Symboles.MySymbole = Symboles.MySymbole.Open(mImageString, True)
                        If s IsNot Nothing Then
                            IsMis = True
                            Dim b1 As New Bitmap(16, 16)
                            Dim g As Graphics = Graphics.FromImage(b1)
                            ' The symbol is drawn into a 15x15 area of the 16x16 bitmap.
                            s.Draw(g, New RectangleF(0, 0, 15, 15))
                            g.Dispose()
                            Me.Image = b1
                        Else
                            IsMis = False
                        End If

                    Else
                        IsMis = False
                        ' Without a symbol, a manifest .bmp resource is tried. A failure to open
                        ' or decode it is swallowed and leaves the previous image.
                        If IsAssemblyBMP(mImageString) Then
                            Try
                                Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly

                                Me.Image = New Bitmap(asm.GetManifestResourceStream(FindAssemblyBMP(value)))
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
        ''' Matching ignores case. With assembly name "App" and Nom "open", a resource named
        ''' "app.Open.bmp" matches, because both sides compare as "APP.OPEN.BMP".
        ''' </summary>
        Public Shared Function IsAssemblyBMP(ByVal Nom As String) As Boolean
            Dim A As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            Dim l() As String = A.GetManifestResourceNames
            For Each s As String In l
                If s.ToUpper = A.GetName.Name.ToUpper & "." & Nom.ToUpper & ".BMP" Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Returns the resource name in its stored casing for GetManifestResourceStream, or Nothing
        ''' when no name matches.
        ''' </summary>
        Private Shared Function FindAssemblyBMP(ByVal Nom As String) As String
            Dim A As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly
            For Each s As String In A.GetManifestResourceNames
                If s.ToUpper = A.GetName.Name.ToUpper & "." & Nom.ToUpper & ".BMP" Then Return s
            Next
            Return Nothing
        End Function

        <Browsable(True), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)> Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
                Invalidate()
            End Set
        End Property


        ''' <summary>
        ''' Kept in its own field. A Normal button does not repaint on change, while other button
        ''' types invalidate so the renderer can redraw their background.
        ''' </summary>
        <DefaultValue(GetType(Boolean), "False")> Public Property Selected() As Boolean
            Get
                Return mSelected
            End Get
            Set(ByVal value As Boolean)
                mSelected = value
                If mButtonType = ButtonType.Normal Then Exit Property
                Invalidate()
            End Set
        End Property

    End Class

End Namespace

Imports System.Runtime.Serialization
Imports Selrazo.Config.Serialisation

Namespace Symboles
    ''' <summary>
    ''' Classe permattant de définir un point dans une classe à tri-dimentions
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class MyTriPoint
        Implements ICloneable, ISerializable
        Private mX As Double
        Private mY As Double
        Private mZ As Double

        ''' <summary>
        ''' Initialise une coordonnee vide
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
        End Sub


        ''' <summary>
        ''' Initialise une coordonnee en X et Y
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal Coordonnees As PointF)
            mX = Coordonnees.X
            mY = Coordonnees.Y
        End Sub

        ''' <summary>
        ''' Initialise une coordonnee en X et Y
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal X As Double, ByVal Y As Double)
            mX = X
            mY = Y
        End Sub

        ''' <summary>
        ''' Initialise une coordonnee en X,Y et Z
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal X As Double, ByVal Y As Double, ByVal Z As Double)
            mX = X
            mY = Y
            mZ = Z
        End Sub

        ''' <summary>
        ''' Cordonnee X
        ''' </summary>
        ''' <remarks></remarks>
        Public Property X() As Double
            Get
                Return mX
            End Get
            Set(ByVal value As Double)
                mX = value
            End Set
        End Property

        ''' <summary>
        ''' Cordonnee Y
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Y() As Double
            Get
                Return mY
            End Get
            Set(ByVal value As Double)
                mY = value
            End Set
        End Property

        ''' <summary>
        ''' Cordonnees Z
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Z() As Double
            Get
                Return mZ
            End Get
            Set(ByVal value As Double)
                mZ = value
            End Set
        End Property

        ''' <summary>
        ''' Retourne la coordonnee par rapport a un Rectangle en PCT
        ''' </summary>
        ''' <param name="Bounds"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetPointFromPCT(ByVal Bounds As MyRectangleF) As MyTriPoint
            ' X and Y are fractions of the rectangle. Example: (0.5, 0.25) in (10, 20, 100, 40)
            ' gives (60, 30). Z is not carried over.
            Return New MyTriPoint(mX * Bounds.Width + Bounds.Left, mY * Bounds.Height + Bounds.Top)
        End Function

        ''' <summary>
        ''' Retourne le point en Pointf
        ''' </summary>
        ''' <returns>PointF</returns>
        ''' <remarks></remarks>
        Public Function ToPointF() As PointF
            ' Narrowing to Single can lose precision on large or finely spaced coordinates.
            Return New PointF(CSng(mX), CSng(mY))
        End Function

        ''' <summary>
        ''' Indique si deux points sont identiques
        ''' </summary>
        ''' <param name="T"></param>
        ''' <returns>Boolean</returns>
        ''' <remarks></remarks>
        Public Function Equals(ByVal T As MyTriPoint) As Boolean
            ' Z is ignored. Values are compared exactly, with no tolerance. This overload does not
            ' override Object.Equals, so collections still compare by reference. A Nothing
            ' argument throws.
            If mX.Equals(T.X) And mY.Equals(T.Y) Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Indique si deux points sont identiques
        ''' </summary>
        ''' <param name="T"></param>
        ''' <returns>Boolean</returns>
        ''' <remarks></remarks>
        Public Function Equals3D(ByVal T As MyTriPoint) As Boolean
            If mX.Equals(T.X) And mY.Equals(T.Y) And mZ.Equals(T.Z) Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Retourne la distance entre 2 points
        ''' </summary>
        ''' <param name="Pt1">MyTriPoint</param>
        ''' <param name="Pt2">MyTriPoint</param>
        ''' <returns>Double</returns>
        ''' <remarks></remarks>
        Public Shared Function Distance(ByVal Pt1 As MyTriPoint, ByVal Pt2 As MyTriPoint) As Double
            ' Planar distance; Z is ignored. Example: (0,0) to (3,4) is 5.
            Dim d As Double = Math.Pow(Pt1.X - Pt2.X, 2) + Math.Pow(Pt1.Y - Pt2.Y, 2)
            Return Math.Sqrt(d)
        End Function

        ''' <summary>
        ''' Retourne la distance entres deux points
        ''' </summary>
        ''' <param name="Pt1"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Distance(ByVal Pt1 As MyTriPoint) As Double
            Dim d As Double = Math.Pow(Pt1.X - mX, 2) + Math.Pow(Pt1.Y - mY, 2)
            Return Math.Sqrt(d)
        End Function

        ''' <summary>
        ''' Implémente IClonable pour le clonage d'une instance de MyTriPoint
        ''' </summary>
        ''' <returns>MyTriPoint</returns>
        ''' <remarks></remarks>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Retour As New MyTriPoint(Me.X, Me.Y, Me.Z)
            Return Retour
        End Function


        ''' <summary>
        ''' Pour la lecture à partir d'un sichier XML
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Starts from the empty constructor's defaults before the stored values are applied.
            Me.New()
            MySerialiseur.SetValues(Me, info)
        End Sub

        ''' <summary>
        ''' Pour la sauvegarde 
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info)
        End Sub

    End Class

    ''' <summary>
    ''' Classe permettant de définir un rectangles dans un plan à deux dimensions
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class MyRectangleF
        Implements ICloneable, ISerializable
        Private mX As Double = 0
        Private mY As Double = 0
        Private mWidth As Double = 0
        Private mHeight As Double = 0
        Private IsInit As Boolean = False

        ''' <summary>
        ''' Initialise un RectangleF vide
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
            IsInit = False
        End Sub


        ''' <summary>
        ''' Initialise le rectangle en X et Y en prenant 2 points pour P1 et P2
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal Pt1 As MyTriPoint, ByVal Pt2 As MyTriPoint)
            ' The corners may be given in any order. Example: (5,1) and (2,4) give (2, 1, 3, 3).
            ' Points sharing an X or Y give an empty rectangle.
            Me.New(Math.Min(Pt1.X, Pt2.X), Math.Min(Pt1.Y, Pt2.Y), Math.Abs(Pt1.X - Pt2.X), Math.Abs(Pt1.Y - Pt2.Y))
        End Sub

        ''' <summary>
        ''' Initialise un rectangleF en X et Y 
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New(ByVal X As Double, ByVal Y As Double, ByVal Width As Double, ByVal Height As Double)
            mX = X
            mY = Y
            mWidth = Width
            mHeight = Height

            ' A non-positive width or height empties both sizes and leaves the rectangle
            ' uninitialised. Example: New(0, 0, 10, 0) ends with width 0.
            If mWidth <= 0 Or mHeight <= 0 Then
                mWidth = 0
                mHeight = 0
                IsInit = False
            Else
                IsInit = True
            End If
        End Sub

        ''' <summary>
        ''' Cordonnee X
        ''' </summary>
        ''' <remarks></remarks>
        Public Property X() As Double
            Get
                Return mX
            End Get
            Set(ByVal value As Double)
                mX = value
            End Set
        End Property

        ''' <summary>
        ''' Cordonnee Y
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Y() As Double
            Get
                Return mY
            End Get
            Set(ByVal value As Double)
                mY = value
            End Set
        End Property

        ''' <summary>
        ''' Largeur de la zone
        ''' </summary>
        ''' <remarks></remarks>
        Public Property Width() As Double
            Get
                Return mWidth
            End Get
            Set(ByVal value As Double)
                mWidth = value
                ' A non-positive width also zeroes the height, so a rectangle is never left with
                ' only one size.
                If mWidth <= 0 Then
                    mWidth = 0
                    mHeight = 0
                End If
            End Set
        End Property

        ''' <summary>
        ''' Hauteur de la zone
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Height() As Double
            Get
                Return mHeight
            End Get
            Set(ByVal value As Double)
                mHeight = value
                ' A non-positive height also zeroes the width.
                If mHeight <= 0 Then
                    mWidth = 0
                    mHeight = 0
                End If
            End Set
        End Property

        ''' <summary>
        ''' Coordonnee Y du haut
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Top() As Double
            Get
                Return mY
            End Get
        End Property

        ''' <summary>
        ''' Coordonnee Y du bas
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Bottom() As Double
            Get
                Return mY + mHeight
            End Get
        End Property


        ''' <summary>
        ''' Coordonnee X de gauche
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Left() As Double
            Get
                Return mX
            End Get
        End Property

        ''' <summary>
        ''' Cooronnee X de droite
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Right() As Double
            Get
                Return mX + mWidth
            End Get
        End Property

        ''' <summary>
        ''' Retoourne les coordonnees du point bas gauche
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property BottomLeft() As MyTriPoint
            Get
                Return New MyTriPoint(mX, Bottom)
            End Get
        End Property

        ''' <summary>
        ''' Retourne les coordonnee du point bas droifre
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property BottomRight() As MyTriPoint
            Get
                Return New MyTriPoint(Right, Bottom)
            End Get
        End Property


        ''' <summary>
        ''' Retourne les coordonnees du point haut gauche
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TopLeft() As MyTriPoint
            Get
                Return New MyTriPoint(mX, mY)
            End Get
        End Property

        ''' <summary>
        ''' Retourne les coordonnees du point haut droite
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property TopRight() As MyTriPoint
            Get
                Return New MyTriPoint(Right, mY)
            End Get
        End Property

        ''' <summary>
        ''' Retourne les coordonnee du centre du rectangle
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Centre() As MyTriPoint
            Get
                Return New MyTriPoint(mX + mWidth / 2, mY + mHeight / 2)
            End Get
        End Property

        ''' <summary>
        ''' Déplace le rectangle
        ''' </summary>
        ''' <param name="x"></param>
        ''' <param name="y"></param>
        ''' <remarks></remarks>
        Public Sub Offset(ByVal x As Double, ByVal y As Double)
            mX += x
            mY += y
        End Sub

        ''' <summary>
        ''' Déplace le rectangle
        ''' </summary>
        ''' <param name="Pt"></param>
        ''' <remarks></remarks>
        Public Sub Offset(ByVal Pt As PointF)
            mX += Pt.X
            mY += Pt.Y
        End Sub

        ''' <summary>
        '''  Déplace le rectangle
        ''' </summary>
        ''' <param name="Pt"></param>
        ''' <remarks></remarks>
        Public Sub Offset(ByVal Pt As MyTriPoint)
            mX += Pt.X
            mY += Pt.Y
        End Sub

        ''' <summary>
        ''' Grossie le rectangle
        ''' </summary>
        ''' <param name="x"></param>
        ''' <param name="y"></param>
        ''' <remarks></remarks>
        Public Sub Inflate(ByVal x As Double, ByVal y As Double)
            mWidth += x
            mHeight += y
        End Sub

        ''' <summary>
        ''' Ajoute un tableau de points à boundings
        ''' </summary>
        ''' <param name="Pts"></param>
        ''' <remarks></remarks>
        Public Sub AddPoint(ByVal Pts As MyTriPointArray)
            For a As Integer = 0 To Pts.Count - 1
                AddPoint(Pts(a))
            Next
        End Sub

        ''' <summary>
        ''' Ajoute des point Pt à boundings
        ''' </summary>
        ''' <param name="Pt"></param>
        ''' <remarks></remarks>
        Public Sub AddPoint(ByVal Pt As MyTriPoint)
            AddPoint(Pt.X, Pt.Y)
        End Sub

        ''' <summary>
        ''' Ajoute des points à boundings
        ''' </summary>
        ''' <param name="x"></param>
        ''' <param name="y"></param>
        ''' <remarks></remarks>
        Public Sub AddPoint(ByVal x As Double, ByVal y As Double)
            ' The first point seeds a zero-size rectangle. An empty rectangle, or one built with a
            ' non-positive size, is reseeded rather than extended.
            If Not IsInit Then
                mX = x
                mY = y
                mWidth = 0
                mHeight = 0
                IsInit = True
                Exit Sub
            End If

            ' Example: seed (5,2), then (1,4). X moves to 1 with width 5 - 1 = 4, and height grows
            ' to 4 - 2 = 2, giving (1, 2, 4, 2).
            If x < mX Then
                mWidth = Right - x
                mX = x
            ElseIf x > Right Then
                mWidth = x - mX
            End If

            If y < mY Then
                mHeight = Bottom - y
                mY = y
            ElseIf y > Bottom Then
                mHeight = y - mY
            End If

        End Sub

        ''' <summary>
        ''' VIDE le rectangle
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub Clear()
            mX = 0
            mY = 0
            mWidth = 0
            mHeight = 0
            IsInit = False
        End Sub

        ''' <summary>
        ''' Retourne l'aire de la zone
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Aire() As Double
            Return mWidth * mHeight
        End Function

        ''' <summary>
        ''' Retourne le perimetre de la zone
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Perimetre() As Double
            Return 2 * (mWidth + mHeight)
        End Function

        ''' <summary>
        ''' Retourne le rectangle en rectangleF 
        ''' </summary>
        ''' <returns>RectangleF</returns>
        ''' <remarks></remarks>
        Public Function ToRectangleF() As RectangleF
            ' An empty size returns the all-zero RectangleF.
            If mWidth > 0 And mHeight > 0 Then
                Return New RectangleF(CSng(mX), CSng(mY), CSng(mWidth), CSng(mHeight))
            End If
            Return New RectangleF
        End Function

        ''' <summary>
        ''' Retourne le rectangle en rectangle 
        ''' </summary>
        ''' <returns>Rectangle</returns>
        ''' <remarks></remarks>
        Public Function ToRectangle() As Rectangle
            If mWidth > 0 And mHeight > 0 Then
                ' CInt rounds to the nearest integer with ties to even, so 2.5 becomes 2 and 3.5
                ' becomes 4.
                Return New Rectangle(CInt(mX), CInt(mY), CInt(mWidth), CInt(mHeight))
            End If
            Return New Rectangle
        End Function

        ''' <summary>
        ''' Indique si le point est dans le rectangle
        ''' </summary>
        ''' <param name="Pt"></param>
        ''' <returns>Boolean</returns>
        ''' <remarks></remarks>
        Public Function Contains(ByVal Pt As Point) As Boolean
            Return Contains(Pt.X, Pt.Y)
        End Function

        ''' <summary>
        ''' Indique si le point est dans le rectangle
        ''' </summary>
        ''' <param name="Pt"></param>
        ''' <returns>Boolean</returns>
        ''' <remarks></remarks>
        Public Function Contains(ByVal Pt As PointF) As Boolean
            Return Contains(Pt.X, Pt.Y)
        End Function

        ''' <summary>
        ''' Retourne si un point est dans le  rectangle
        ''' </summary>
        ''' <param name="Pt">MyTriPoint</param>
        ''' <returns>Boolean</returns>
        ''' <remarks></remarks>
        Public Function Contains(ByVal Pt As MyTriPoint) As Boolean
            Return Contains(Pt.X, Pt.Y)
        End Function

        ''' <summary>
        ''' Indique si le rectangle R est dans le rectangle R1
        ''' </summary>
        ''' <param name="R"></param>
        ''' <returns>Boolean</returns>
        ''' <remarks></remarks>
        Public Function Contains(ByVal R As MyRectangleF) As Boolean
            ' Checking two opposite corners is enough for axis-aligned rectangles. When either
            ' corner is outside, the function ends without a Return and gives the default False.
            If Contains(R.X, R.Y) And Contains(R.Right, R.Bottom) Then Return True
        End Function

        ''' <summary>
        ''' Indique si le rectangle R est dans le rectangle R1
        ''' </summary>
        ''' <param name="R"></param>
        ''' <returns>Boolean</returns>
        ''' <remarks></remarks>
        Public Function Contains(ByVal R As RectangleF) As Boolean
            If Contains(R.X, R.Y) And Contains(R.Right, R.Bottom) Then Return True
        End Function

        ''' <summary>
        ''' Indique si le rectangle R est dans le rectangle R1
        ''' </summary>
        ''' <param name="R"></param>
        ''' <returns>Boolean</returns>
        ''' <remarks></remarks>
        Public Function Contains(ByVal R As Rectangle) As Boolean
            If Contains(R.X, R.Y) And Contains(R.Right, R.Bottom) Then Return True
        End Function

        ''' <summary>
        ''' Indique si le point X,Y est dans le rectangle
        ''' </summary>
        ''' <param name="x"></param>
        ''' <param name="y"></param>
        ''' <returns>Boolean</returns>
        ''' <remarks></remarks>
        Public Function Contains(ByVal x As Double, ByVal y As Double) As Boolean
            ' Edges are inclusive, so a point on the border is inside.
            If (x <= Right) And (x >= Left) And ((y <= Bottom) And (y >= Top)) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Indique si deux rectangles sont identiques
        ''' </summary>
        ''' <param name="R"></param>
        ''' <returns>Boolean</returns>
        ''' <remarks></remarks>
        Public Function Equals(ByVal R As MyRectangleF) As Boolean
            If mX.Equals(R.X) And mY.Equals(R.Y) And mWidth.Equals(R.Width) And mHeight.Equals(R.Height) Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Indique si le rectangle est vide
        ''' </summary>
        ''' <returns>Boolean</returns>
        ''' <remarks></remarks>
        Public Function IsEmpty() As Boolean
            ' Only an exact zero counts; a size made negative by Inflate or the instance Intersect
            ' is not empty.
            If mWidth = 0 Or mHeight = 0 Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Retourne si un rectangle à des point commun avec lui meme
        ''' </summary>
        ''' <param name="R"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IntersectWith(ByVal R As MyRectangleF) As Boolean
            ' Strictly positive overlap is required, so rectangles that only share an edge do not
            ' intersect.
            Dim Width As Double = Math.Min(R.Right, Me.Right) - Math.Max(R.X, mX)
            Dim Height As Double = Math.Min(R.Bottom, Me.Bottom) - Math.Max(R.Y, mY)

            If Height > 0 And Width > 0 Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Retourne le rectangle en  tableau de 5 points formant une polyligne
        ''' </summary>
        ''' <returns>MyTriPointArray</returns>
        ''' <remarks></remarks>
        Public Function ToMyTripointArray() As MyTriPointArray
            Dim Retour As New MyTriPointArray
            Retour.AddSansBounds(New MyTriPoint(Left, Top)) '0
            Retour.AddSansBounds(New MyTriPoint(Right, Top)) '1
            Retour.AddSansBounds(New MyTriPoint(Right, Bottom)) '2
            Retour.AddSansBounds(New MyTriPoint(Left, Bottom)) '3
            Retour.AddSansBounds(New MyTriPoint(Left, Top)) '4
            ' The shape gets its own copy, so later changes to this rectangle do not move its
            ' bounds. Points are added without bounds so nothing is recomputed per point; area and
            ' centroid stay at their defaults.
            Retour.Bounds = CType(Me.Clone, MyRectangleF)
            Return Retour
        End Function

        ''' <summary>
        ''' Genere aprtir d'un rectangle
        ''' </summary>
        ''' <param name="RF"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function FromRectangleF(ByVal RF As RectangleF) As MyRectangleF
            Return New MyRectangleF(RF.X, RF.Y, RF.Width, RF.Height)
        End Function

        ''' <summary>
        ''' retourne un rectangleF resultant de l'intersection de deux rectangles
        ''' </summary>
        ''' <param name="R1"></param>
        ''' <param name="R2"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Intersect(ByVal R1 As MyRectangleF, ByVal R2 As MyRectangleF) As MyRectangleF
            ' Disjoint rectangles give a negative size, which the constructor turns into an empty
            ' rectangle positioned at the larger X and Y.
            Return New MyRectangleF(Math.Max(R1.X, R2.X), Math.Max(R1.Y, R2.Y), Math.Min(R1.Right, R2.Right) - Math.Max(R1.X, R2.X), Math.Min(R1.Bottom, R2.Bottom) - Math.Max(R1.Y, R2.Y))
        End Function

        ''' <summary>
        ''' Ajoute l'intersection de deux rectangles au rectangle 
        ''' </summary>
        ''' <param name="R"></param>
        ''' <remarks></remarks>
        Public Sub Intersect(ByVal R As MyRectangleF)
            ' Sizes are computed before X and Y move, because Right and Bottom read the current X,
            ' Y, width and height. No clamping happens here: disjoint rectangles leave a negative
            ' width or height.
            mWidth = Math.Min(R.Right, Me.Right) - Math.Max(R.X, mX)
            mHeight = Math.Min(R.Bottom, Me.Bottom) - Math.Max(R.Y, mY)
            mY = Math.Max(R.Y, mY)
            mX = Math.Max(R.X, mX)
        End Sub

        ''' <summary>
        ''' Retourne le rectangle réultant de l'union de deux rectangles
        ''' </summary>
        ''' <param name="R1"></param>
        ''' <param name="R2"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Union(ByVal R1 As MyRectangleF, ByVal R2 As MyRectangleF) As MyRectangleF
            ' Example: (0,0,2,2) with (1,1,3,3) gives (0,0,4,4).
            Return New MyRectangleF(Math.Min(R1.X, R2.X), Math.Min(R1.Y, R2.Y), Math.Max(R1.Right, R2.Right) - Math.Min(R1.X, R2.X), Math.Max(R1.Bottom, R2.Bottom) - Math.Min(R1.Y, R2.Y))
        End Function

        ''' <summary>
        ''' Fait l'union du rectangle avec R
        ''' </summary>
        ''' <param name="R"></param>
        ''' <remarks></remarks>
        Public Sub Union(ByVal R As MyRectangleF)
            ' As in Intersect, the sizes must be computed before X and Y move, since Right and
            ' Bottom depend on them.
            mWidth = Math.Max(R.Right, Me.Right) - Math.Min(R.X, mX)
            mHeight = Math.Max(R.Bottom, Me.Bottom) - Math.Min(R.Y, mY)
            mY = Math.Min(R.Y, mY)
            mX = Math.Min(R.X, mX)
        End Sub

        ''' <summary>
        ''' Implémente IClonable pour Cloner le rectangle
        ''' </summary>
        ''' <returns>MyRectangleF</returns>
        ''' <remarks></remarks>
        Public Function Clone() As Object Implements ICloneable.Clone
            Dim Retour As New MyRectangleF
            Retour.mX = mX
            Retour.mY = mY
            Retour.mWidth = mWidth
            Retour.mHeight = mHeight
            Retour.IsInit = IsInit
            Return Retour
        End Function


        ''' <summary>
        ''' Pour la lecture à partir d'un sichier XML
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()
            MySerialiseur.SetValues(Me, info)
        End Sub

        ''' <summary>
        ''' Pour la sauvegarde 
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info)
        End Sub

    End Class

    ''' <summary>
    ''' Classe generique pour la geration des tableaux a X Points de type MyTriPoint,
    ''' propose un calcul de sens, tableaux de point, de boutings ainsi que l'ajout 
    ''' supplementaires de fonctions necessaires
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class MyTriPointArray
        Inherits ArrayList
        Implements ISerializable
        ''' <summary>
        ''' Cached results, refreshed only by Add (bounds, area, centroid), Insert (bounds) and
        ''' CalculBounds (all five). AddSansBounds, the indexer setter and the inherited ArrayList
        ''' removals change points without touching these caches.
        ''' </summary>
        Private mBounds As New MyRectangleF
        Private mArea As Double = 0
        Private mCentroid As MyTriPoint = New MyTriPoint
        Private mClockWise As Boolean = True
        Private mConvexe As Boolean = True

        ''' <summary>
        ''' Initialise un tableau vide
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Retourne le point par sont index
        ''' </summary>
        ''' <param name="Index"></param>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Default Public Shadows Property Item(ByVal Index As Integer) As MyTriPoint
            Get
                Return CType(MyBase.Item(Index), MyTriPoint)
            End Get
            Set(ByVal value As MyTriPoint)
                MyBase.Item(Index) = value
            End Set
        End Property


        ''' <summary>
        ''' Retourne le nombre de points
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Length() As Integer
            Get
                Return MyBase.Count
            End Get
        End Property

        ''' <summary>
        ''' Les boundings
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Bounds() As MyRectangleF
            Get
                Return mBounds
            End Get
            Set(ByVal value As MyRectangleF)
                mBounds = value
            End Set
        End Property

        ''' <summary>
        ''' Retourne l'aire de la surface
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Area() As Double
            Get
                Return Math.Abs(mArea)
            End Get
            Set(ByVal value As Double)
                mArea = value
            End Set
        End Property

        ''' <summary>
        ''' Vrai si la forme generée par les points est convexe
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Convexe() As Boolean
            Get
                Return mConvexe
            End Get
            Set(ByVal value As Boolean)
                mConvexe = value
            End Set
        End Property

        ''' <summary>
        ''' Vrai se la forme est tournée dans le sens horaire
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property ClockWise() As Boolean
            Get
                Return mClockWise
            End Get
            Set(ByVal value As Boolean)
                mClockWise = value
            End Set
        End Property

        ''' <summary>
        ''' Retourne le centroid de la surface
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property Centroid() As MyTriPoint
            Get
                Return mCentroid
            End Get
            Set(ByVal value As MyTriPoint)
                mCentroid = value
            End Set
        End Property

        ''' <summary>
        ''' Ajout d'un point et gestion supplémentaire du bounding
        ''' </summary>
        ''' <param name="T"></param>
        ''' <remarks></remarks>
        Public Overloads Sub Add(ByVal T As MyTriPoint)
            ' Clearing when the list is empty stops a new shape from extending the bounds of
            ' earlier content. Orientation and convexity are not refreshed here.
            If Me.Count = 0 Then Bounds.Clear()
            Bounds.AddPoint(T)
            MyBase.Add(T)
            CalculCentroidArea()
        End Sub

        ''' <summary>
        ''' Ajoute point 
        ''' </summary>
        ''' <param name="T"></param>
        ''' <remarks></remarks>
        Public Sub AddSansBounds(ByVal T As MyTriPoint)
            MyBase.Add(T)
        End Sub

        ''' <summary>
        ''' Calcul le bounds général
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub CalculBounds()
            ' Clearing first makes the first point seed the rectangle, so old bounds never survive
            ' a shrink.
            Bounds.Clear()
            For a As Integer = 0 To Count - 1
                Bounds.AddPoint(Item(a))
            Next
            CalculCentroidArea()
            ' Must run after CalculCentroidArea, because IsOrientedClockwise reads the mArea that
            ' call has just refreshed.
            Me.ClockWise = IsOrientedClockwise()
            Me.Convexe = IsConvex()
        End Sub

        ''' <summary>
        ''' Calcul du centroide
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub CalculCentroidArea()
            FindCentroidAndArea()
        End Sub

        ''' <summary>
        ''' Insert un Pont a un index donné
        ''' </summary>
        ''' <param name="Index"></param>
        ''' <param name="T"></param>
        ''' <remarks></remarks>
        Public Overloads Sub Insert(ByVal Index As Integer, ByVal T As MyTriPoint)
            ' Unlike Add, this does not recompute area or centroid; call CalculBounds after
            ' inserting.
            If Me.Count = 0 Then Bounds.Clear()
            MyBase.Insert(Index, T)
            Bounds.AddPoint(T)
        End Sub

        ''' <summary>
        ''' Efface tout le tableau
        ''' </summary>
        ''' <remarks></remarks>
        Public Shadows Sub Clear()
            ' Area, centroid, orientation and convexity keep their last values. Being Shadows,
            ' this method is skipped when the object is cleared through an ArrayList reference.
            Bounds.Clear()
            MyBase.Clear()
        End Sub

        ''' <summary>
        ''' retourne le centre de gravité et la surface de la forme poltgonale
        ''' </summary>
        ''' <remarks>
        ''' http://en.wikipedia.org/wiki/Centroid
        ''' code modifier et sucé ailleur sur le WEB
        ''' </remarks>
        Private Sub FindCentroidAndArea()
            Dim term As Double
            Dim x_accum As Double = 0
            Dim y_accum As Double = 0
            ' Only consecutive pairs are summed; the closing edge from the last point back to the
            ' first is not. A closed shape must therefore repeat its first point at the end, as
            ' ToMyTripointArray does.
            For a As Integer = 0 To Count - 2
                Dim pt1 As MyTriPoint = Item(a)
                Dim pt2 As MyTriPoint = Item(a + 1)
                term = pt1.X * pt2.Y - pt2.X * pt1.Y
                x_accum += (pt1.X + pt2.X) * term
                y_accum += (pt1.Y + pt2.Y) * term
            Next
            mArea = SignedPolygonArea()
            ' Divides by 6 times the absolute area, then flips the sign below when mArea is not
            ' negative. This gives the true centroid for either point order. Example:
            ' (0,0),(2,0),(2,1),(0,1),(0,0) gives sums 12 and 6 with area 2, so the centroid is
            ' (12/12, 6/12) = (1, 0.5). A zero area divides by zero and yields NaN or infinity
            ' rather than an exception.
            x_accum /= 6 * Area
            y_accum /= 6 * Area
            ' If the polygon is not oriented clockwise, we need to reverse
            ' the centroid coordinates.
            If Not IsOrientedClockwise() Then
                x_accum = -x_accum
                y_accum = -y_accum
            End If
            mCentroid = New MyTriPoint(x_accum, y_accum)
        End Sub

        ''' <summary>
        ''' Retourne le sens de la signed polygon area
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Function SignedPolygonArea() As Double
            Dim area As Double = 0
            ' Sums (x2 - x1) * (y2 + y1) / 2 over consecutive pairs, which is the opposite sign of
            ' the usual shoelace sum. For the rectangle (0,0),(2,0),(2,1),(0,1),(0,0) it returns
            ' -2; that order turns clockwise on a screen whose Y axis points down.
            For A As Integer = 0 To Count - 2
                Dim pt1 As MyTriPoint = Item(A)
                Dim pt2 As MyTriPoint = Item(A + 1)
                area += (pt2.X - pt1.X) * (pt2.Y + pt1.Y) / 2
            Next
            Return area
        End Function

        ''' <summary>
        ''' Retourne le True si la forme est convexe
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>
        ''' http://www.codeproject.com/KB/graphics/PointInPolygon.aspx
        ''' code modifier et sucé ailleur sur le WEB
        ''' </remarks>
        Private Function IsConvex() As Boolean
            ' Returns False as soon as both turn signs have been seen. An empty list, one point or
            ' two points never see both, so they report True.
            Dim BX, CX As Integer
            Dim ccw, cw As Boolean
            Dim tmp_area As Single
            ccw = False
            cw = False
            Dim _max As Integer = Count - 1
            For A As Integer = 0 To _max
                BX = A + 1
                If BX > _max Then BX = 0
                CX = BX + 1
                If CX > _max Then CX = 0

                ' Cross product of BA and BC; its sign gives the turn at B. Example: A(1,0),
                ' B(0,0), C(0,1) gives 1. Indices wrap past the end. A zero result, from collinear
                ' or repeated points such as the closing duplicate, counts for neither direction.
                ' The Single cast turns values too small for Single into 0.
                tmp_area = CSng(CrossProductLength(Item(A).X, Item(A).Y, Item(BX).X, Item(BX).Y, Item(CX).X, Item(CX).Y))
                If (tmp_area < 0) Then ' counter clock wise
                    ccw = True
                ElseIf tmp_area > 0 Then
                    cw = True
                End If

                If ccw And cw Then
                    Return False  ' As a precondition, the polygon can be assumed to have no intersecting edges.
                End If
            Next
            Return True
        End Function

        ''' <summary>
        ''' Retourne la la taille du produit croisé de 2 vecteures.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>
        ''' http://www.codeproject.com/KB/graphics/PointInPolygon.aspx
        ''' code modifier et sucé ailleur sur le WEB
        ''' </remarks>
        Public Function CrossProductLength(ByVal Ax As Double, ByVal Ay As Double, ByVal Bx As Double, ByVal By As Double, ByVal Cx As Double, ByVal Cy As Double) As Double
            ' Get the vectors' coordinates.
            Dim BAx As Double = Ax - Bx
            Dim BAy As Double = Ay - By
            Dim BCx As Double = Cx - Bx
            Dim BCy As Double = Cy - By

            ' Calculate the Z coordinate of the cross product.
            Return (BAx * BCy - BAy * BCx)
        End Function

        ''' <summary>
        ''' Retourne le produit scalaire
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>
        ''' http://www.codeproject.com/KB/graphics/PointInPolygon.aspx
        ''' code modifier et sucé ailleur sur le WEB
        ''' </remarks>
        Private Function DotProduct(ByVal Ax As Double, ByVal Ay As Double, ByVal Bx As Double, ByVal By As Double, ByVal Cx As Double, ByVal Cy As Double) As Double
            ' Get the vectors' coordinates.
            Dim BAx As Double = Ax - Bx
            Dim BAy As Double = Ay - By
            Dim BCx As Double = Cx - Bx
            Dim BCy As Double = Cy - By

            ' Calculate the dot product.
            Return (BAx * BCx + BAy * BCy)
        End Function

        ''' <summary>
        ''' Retourne l'angle entre 3 point
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>
        ''' http://www.codeproject.com/KB/graphics/PointInPolygon.aspx
        ''' code modifier et sucé ailleur sur le WEB
        ''' </remarks>
        Public Function GetAngle(ByVal Ax As Double, ByVal Ay As Double, ByVal Bx As Double, ByVal By As Double, ByVal Cx As Double, ByVal Cy As Double) As Double
            ' Get the dot product.
            Dim dot_product As Double = DotProduct(Ax, Ay, Bx, By, Cx, Cy)
            ' Get the cross product.
            Dim cross_product As Double = CrossProductLength(Ax, Ay, Bx, By, Cx, Cy)

            ' Calculate the angle.
            Return (System.Math.Atan2(cross_product, dot_product))
        End Function

        ''' <summary>
        ''' retourne si le polygone est tourné dans le sens gauche
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IsOrientedClockwise() As Boolean
            ' Reads the cached mArea and does not recompute it. It is False while the area is
            ' still 0, and it goes stale after any change not followed by Add, CalculCentroidArea
            ' or CalculBounds.
            Return mArea < 0
        End Function

        ''' <summary>
        ''' Trie les point dans le sens gauche
        ''' </summary>
        ''' <remarks></remarks>
        Private Sub OrientPolygonClockwise()
            ' Reversing the point order flips the sign of the signed area, so only the area is
            ' recomputed. The centroid does not depend on point order.
            If Not IsOrientedClockwise() Then ' If it's counteclockwise, reverse the points
                Reverse()
                mArea = SignedPolygonArea()
            End If
        End Sub

        ''' <summary>
        ''' Symétrie verticale par rapport au centre
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SymetrieVerticale()
            Dim R As MyRectangleF = Me.Bounds
            Dim MilieuY As Double = R.Centre.Y
            ' Mirrors across the horizontal line through the bounds centre: y' = 2 * mid - y.
            ' Example: mid 20 turns y 12 into 28. The points are changed in place, so any other
            ' holder of the same MyTriPoint objects sees the mirror too.
            For i As Integer = 0 To Count - 1
                Item(i).Y = MilieuY - (Item(i).Y - MilieuY)
            Next
            ' Mirroring reverses the turning direction, so orientation must be recomputed along
            ' with area and centroid.
            CalculBounds()
        End Sub

        ''' <summary>
        ''' Symétrie horizontale par rapport au centre
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SymetrieHorizontale()
            Dim R As MyRectangleF = Bounds
            Dim MilieuX As Double = R.Centre.X
            ' Mirrors across the vertical line through the bounds centre: x' = 2 * mid - x.
            For i As Integer = 0 To Count - 1
                Item(i).X = MilieuX - (Item(i).X - MilieuX)
            Next
            CalculBounds()
        End Sub

        ''' <summary>
        ''' Retourne le tableau en tableau de point
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function ToTableauPointf() As PointF()
            ' With no points the upper bound is -1, which gives an empty array.
            Dim Retour(Length - 1) As PointF
            For a As Integer = 0 To Length - 1
                Retour(a) = Item(a).ToPointF
            Next
            Return Retour
        End Function

        ''' <summary>
        ''' retourne le tableau en path
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetPath() As System.Drawing.Drawing2D.GraphicsPath
            Dim Retour As New System.Drawing.Drawing2D.GraphicsPath
            ' Builds an open polyline; the path is not closed. AddLines needs at least two points,
            ' hence the guard.
            If Length > 1 Then Retour.AddLines(ToTableauPointf())
            Return Retour
        End Function

        ''' <summary>
        ''' retourne le tableaux de point en path
        ''' </summary>
        ''' <param name="Tension"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetPath(ByVal Tension As Integer) As System.Drawing.Drawing2D.GraphicsPath
            Dim Retour As New System.Drawing.Drawing2D.GraphicsPath
            ' Tension is given in hundredths, so 50 becomes 0.5.
            If Length > 1 Then Retour.AddCurve(ToTableauPointf, CSng(Tension / 100))
            Return Retour
        End Function

        ''' <summary>
        ''' retourne le tableaux de point en path
        ''' </summary>
        ''' <param name="Tension"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetPath(ByVal Tension As Single) As System.Drawing.Drawing2D.GraphicsPath
            Dim Retour As New System.Drawing.Drawing2D.GraphicsPath
            If Length > 1 Then Retour.AddCurve(ToTableauPointf, Tension)
            Return Retour
        End Function

        ''' <summary>
        ''' Retourne TRUE si le point est dans le tableau
        ''' </summary>
        ''' <param name="x"></param>
        ''' <param name="y"></param>
        ''' <returns></returns>
        ''' <remarks>
        ''' http://www.codeproject.com/KB/graphics/PointInPolygon.aspx
        ''' code modifier et sucé ailleur sur le WEB
        ''' </remarks>
        Public Function IsVisible(ByVal x As Double, ByVal y As Double) As Boolean
            ' Ray casting. A horizontal segment from just left of the bounds to (x, y) is tested
            ' against every consecutive edge, and an odd number of crossings means inside. Points
            ' outside the bounding box, edges included, are rejected at once, so Bounds must be
            ' current.
            If Bounds.Contains(x, y) Then
                Dim nbPointIntersect As Integer
                ' Starting one unit left of Bounds.X keeps the ray's start outside every edge.
                Dim XMin As Double = Bounds.X - 1
                Dim YMin As Double = y
                nbPointIntersect = 0
                ' Like the area sum, the closing edge is not tested, so the shape must repeat its
                ' first point to be treated as closed.
                For I As Integer = 1 To Count - 1
                    Dim PX0, PY0, PX1, PY1 As Double
                    PX0 = Item(I - 1).X
                    PY0 = Item(I - 1).Y
                    PX1 = Item(I).X
                    PY1 = Item(I).Y

                    If MyIntersection.IsSegmentsIntersection(XMin, YMin, x, y, PX0, PY0, PX1, PY1) Then
                        nbPointIntersect += 1
                        ' An edge whose start point lies exactly on the ray's line is not counted.
                        ' A vertex shared by two edges is then counted once, through the edge that
                        ' ends there. Horizontal edges are parallel to the ray, so they never
                        ' count.
                        If PY0 = y Then
                            nbPointIntersect -= 1
                        End If
                    End If
                Next

                ' This is the parity test. Example: 3 crossings gives 1.5 against 1, so the point
                ' is inside; 2 gives 1 against 1, so it is outside.
                If (nbPointIntersect / 2) <> Int(nbPointIntersect / 2) Then
                    Return True
                End If

            End If
            Return False
        End Function

        ''' <summary>
        ''' Retourne TRUE si le point appartient au tableaux
        ''' </summary>
        ''' <param name="Pt"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IsVisible(ByVal Pt As MyTriPoint) As Boolean
            Return IsVisible(Pt.X, Pt.Y)
        End Function

        ''' <summary>
        ''' retourne TRUE si un point est dans le tableau
        ''' </summary>
        ''' <param name="Pts"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IntersectWith(ByVal Pts As MyTriPointArray) As Boolean
            ' Only the vertices of Pts are tested. Shapes whose edges cross with no vertex inside
            ' the other still return False.
            For a As Integer = 0 To Pts.Count - 1
                If IsVisible(Pts(a)) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Retourne True si le rectangle touche la forme polygonale
        ''' </summary>
        ''' <param name="R"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IntersectWith(ByVal R As MyRectangleF) As Boolean
            ' Only this shape's vertices are tested, with R's edges counting as inside.
            For a As Integer = 0 To Count - 1
                If R.Contains(Me.Item(a)) Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' retourne TRUE si Pts est inclus dans le tableau
        ''' </summary>
        ''' <param name="Pts"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function IsInclus(ByVal Pts As MyTriPointArray) As Boolean
            ' An empty Pts returns True.
            For a As Integer = 0 To Pts.Count - 1
                If Not IsVisible(Pts(a)) Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' Retourne les boundings par rapport au closed shape
        ''' </summary>
        ''' <param name="Bounds"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetBoundsFromPCT(ByVal Bounds As MyRectangleF) As MyRectangleF
            ' Treats this shape's own bounds as fractions of the given rectangle. Example: own
            ' bounds (0.1, 0.2, 0.5, 0.5) inside (0, 0, 200, 100) give (20, 20, 100, 50). The
            ' parameter hides the property, so Me.Bounds is the shape's own.
            Dim Retour As MyTriPointArray = Me.Bounds.ToMyTripointArray
            For a As Integer = 0 To Retour.Length - 1
                Retour(a) = Retour(a).GetPointFromPCT(Bounds)
            Next
            Retour.CalculBounds()
            Return Retour.Bounds
        End Function

        ''' <summary>
        ''' implémente iclonage pour la classe
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shadows Function Clone() As MyTriPointArray
            ' Each point is cloned, so editing the copy's points leaves this list untouched. The
            ' cached values are copied as they are, not recomputed.
            Dim Retour As New MyTriPointArray
            For a As Integer = 0 To Length - 1
                Retour.AddSansBounds(CType(Item(a).Clone, MyTriPoint))
            Next
            Retour.Bounds = CType(Bounds.Clone, MyRectangleF)
            Retour.Centroid = CType(Centroid.Clone, MyTriPoint)
            Retour.Area = mArea
            Retour.Convexe = Convexe
            Retour.ClockWise = ClockWise
            Return Retour
        End Function

        ''' <summary>
        ''' Pour la lecture à partir d'un sichier XML
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            ' Starts from the empty constructor's defaults, including a fresh Bounds and Centroid,
            ' before the stored values are applied.
            Me.New()
            MySerialiseur.SetValues(Me, info)
        End Sub

        ''' <summary>
        ''' Pour la sauvegarde 
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info)
        End Sub

    End Class

    ''' <summary>
    ''' retourne un tableau de Point soit ArrayList de type PointF
    ''' </summary>
    ''' <remarks></remarks>
    <Serializable()> _
    Public Class MyPointFArray
        Inherits ArrayList
        Implements ISerializable

        ''' <summary>
        ''' Initialise un tableau vide
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' retourne le élément d'index Index
        ''' </summary>
        ''' <param name="Index"></param>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Default Public Shadows Property Item(ByVal Index As Integer) As PointF
            Get
                ' PointF is a structure, so the getter returns a copy. Changing that copy does not
                ' change the list; assign it back through the setter.
                Return CType(MyBase.Item(Index), PointF)
            End Get
            Set(ByVal value As PointF)
                MyBase.Item(Index) = value
            End Set
        End Property

        ''' <summary>
        ''' Ajoute un point T au tableau
        ''' </summary>
        ''' <param name="T"></param>
        ''' <remarks></remarks>
        Public Shadows Sub Add(ByVal T As PointF)
            MyBase.Add(T)
        End Sub

        ''' <summary>
        ''' Insert un point T a un index donné
        ''' </summary>
        ''' <param name="Index"></param>
        ''' <param name="T"></param>
        ''' <remarks></remarks>
        Public Shadows Sub Insert(ByVal Index As Integer, ByVal T As PointF)
            MyBase.Insert(Index, T)
        End Sub

        ''' <summary>
        ''' Pour la lecture à partir d'un sichier XML
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
            Me.New()
            MySerialiseur.SetValues(Me, info)
        End Sub

        ''' <summary>
        ''' Pour la sauvegarde 
        ''' </summary>
        ''' <param name="info"></param>
        ''' <param name="context"></param>
        ''' <remarks></remarks>
        Public Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext) Implements ISerializable.GetObjectData
            MySerialiseur.GetValues(Me, info)
        End Sub

    End Class


    ''' <summary>
    ''' Classe permettant de definir si deux segments, deux rectangles etc...
    ''' ou autres geometries definies ont des intersections
    ''' </summary>
    ''' <remarks></remarks>
    Public Class MyIntersection

        ''' <summary>
        ''' Indique si deux segments se croisent
        ''' </summary>
        ''' <param name="Ax">Cordonnees Ax du premiers segment</param>
        ''' <param name="Ay">Cordonnees Ay du premiers segment</param>
        ''' <param name="Bx">Cordonnees Bx du premiers segment</param>
        ''' <param name="By">Cordonnees By du premiers segment</param>
        ''' <param name="Cx">Cordonnees Cx du seconds segment</param>
        ''' <param name="Cy">Cordonnees Cy du seconds segment</param>
        ''' <param name="Dx">D Cordonnees Dx du seconds segment</param>
        ''' <param name="Dy">D Cordonnees Dy du seconds segment</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function IsSegmentsIntersection(ByVal Ax As Double, ByVal Ay As Double, ByVal Bx As Double, ByVal By As Double, ByVal Cx As Double, ByVal Cy As Double, ByVal Dx As Double, ByVal Dy As Double) As Boolean
            Dim denominator As Double
            Dim ua, ub As Double
            ' Parametric test. ua is the position along AB and ub the position along CD, both in
            ' 0..1 inclusive, so touching endpoints count. Example: A(0,0) B(2,2) against C(0,2)
            ' D(2,0) gives denominator -8 and ua = ub = 0.5. A zero denominator covers parallel
            ' and collinear segments, which return False even when they overlap.
            denominator = (Bx - Ax) * (Dy - Cy) - (By - Ay) * (Dx - Cx)
            If denominator = 0 Then Return False
            ua = ((Ay - Cy) * (Dx - Cx) - (Ax - Cx) * (Dy - Cy)) / denominator
            ub = ((Ay - Cy) * (Bx - Ax) - (Ax - Cx) * (By - Ay)) / denominator
            If (ua >= 0) And (ua <= 1) And (ub >= 0) And (ub <= 1) Then Return True
            Return False
        End Function

        ''' <summary>
        ''' Indique si deux segments se croisent
        ''' </summary>
        ''' <param name="PtA"></param>
        ''' <param name="PtB"></param>
        ''' <param name="PtC"></param>
        ''' <param name="PtD"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function IsSegmentsIntersection(ByVal PtA As MyTriPoint, ByVal PtB As MyTriPoint, ByVal PtC As MyTriPoint, ByVal PtD As MyTriPoint) As Boolean
            Return IsSegmentsIntersection(PtA.X, PtA.Y, PtB.X, PtB.Y, PtC.X, PtC.Y, PtD.X, PtD.Y)
        End Function

        ''' <summary>
        ''' Retourne les types d'intersections pour une liste de segment sous forme de Tableaux
        ''' de points Pts pour un segment Segment
        ''' </summary>
        ''' <param name="Pts">Tableau de Points définisseur de la polyligne</param>
        ''' <param name="PtC">Point Cx,Cy Segment</param>
        ''' <param name="PtD">Point Dx,Dy Segment</param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetIntersections(ByVal Pts As MyTriPointArray, ByVal PtC As MyTriPoint, ByVal PtD As MyTriPoint) As MyTriPointArray
            Dim Retour As New MyTriPointArray
            For a As Integer = 1 To Pts.Count - 1
                Dim PtA As MyTriPoint = Pts(a - 1)
                Dim PtB As MyTriPoint = Pts(a)
                ' Gives at most one point per edge, in edge order. A crossing exactly at a shared
                ' vertex is found by both adjacent edges and appears twice. The result's bounds
                ' are not filled.
                Dim Trouver As MyTriPoint = GetIntersection(PtA.X, PtA.Y, PtB.X, PtB.Y, PtC.X, PtC.Y, PtD.X, PtD.Y)

                ' Sauvegarde le point approprier
                If Trouver IsNot Nothing Then Retour.AddSansBounds(Trouver)

            Next
            Return Retour
        End Function

        ''' <summary>
        ''' Recoie les points dont Pa est le pont de Dist le plus petit à Pa est le
        ''' plus grand à Pa
        ''' </summary>
        ''' <param name="Pts"></param>
        ''' <param name="FromPt"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function GetSortedArraySegment(ByVal Pts As MyTriPointArray, ByVal FromPt As MyTriPoint) As MyTriPointArray
            ' Empties the Pts passed in. Points come out nearest first, and of equal distances the
            ' earlier index comes first. Each Add recomputes bounds, area and centroid.
            Dim DistantParPoint As New ArrayList
            For a As Integer = 0 To Pts.Count - 1
                DistantParPoint.Add(FromPt.Distance(Pts(a)))
            Next

            Dim Retour As New MyTriPointArray
            Do While Pts.Count > 0
                Dim MinIndex As Integer = GetMinIndex(DistantParPoint)
                Retour.Add(Pts(MinIndex))
                Pts.RemoveAt(MinIndex)
                DistantParPoint.RemoveAt(MinIndex)
            Loop
            Return Retour
        End Function

        ''' <summary>
        ''' Retourne l'indexe de la valeur minimm
        ''' </summary>
        ''' <param name="A"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Private Shared Function GetMinIndex(ByVal A As ArrayList) As Integer
            ' Returns -1 for an empty list, or when no value is below Double.MaxValue.
            Dim IndexMin As Integer = -1
            Dim DistanceDeDepart As Double = Double.MaxValue
            For i As Integer = 0 To A.Count - 1
                Dim Dist As Double = CDbl(A.Item(i))
                If Dist < DistanceDeDepart Then
                    DistanceDeDepart = Dist
                    IndexMin = i
                End If
            Next
            Return IndexMin
        End Function

        ''' <summary>
        ''' Retourne les types d'intersections pour une liste de segment sous forme de Tableaux
        ''' de points Pts pour un segment Segment
        ''' </summary>
        ''' <param name="PtA"></param>
        ''' <param name="PtB"></param>
        ''' <param name="PtC"></param>
        ''' <param name="PtD"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetIntersection(ByVal PtA As MyTriPoint, ByVal PtB As MyTriPoint, ByVal PtC As MyTriPoint, ByVal PtD As MyTriPoint) As MyTriPoint
            Return GetIntersection(PtA.X, PtA.Y, PtB.X, PtB.Y, PtC.X, PtC.Y, PtD.X, PtD.Y)
        End Function

        ''' <summary>
        ''' Retourne les types d'intersections pour une liste de segment sous forme de Tableaux
        ''' de points Pts pour un segment Segment
        ''' </summary>
        ''' <param name="Ax"></param>
        ''' <param name="Ay"></param>
        ''' <param name="Bx"></param>
        ''' <param name="By"></param>
        ''' <param name="Cx"></param>
        ''' <param name="Cy"></param>
        ''' <param name="Dx"></param>
        ''' <param name="Dy"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetIntersection(ByVal Ax As Double, ByVal Ay As Double, ByVal Bx As Double, ByVal By As Double, ByVal Cx As Double, ByVal Cy As Double, ByVal Dx As Double, ByVal Dy As Double) As MyTriPoint
            Dim denominator As Double
            Dim ua As Double
            Dim ub As Double
            denominator = (Bx - Ax) * (Dy - Cy) - (By - Ay) * (Dx - Cx)
            ' Parallel or collinear segments give Nothing, as do segments that miss each other.
            If denominator = 0 Then Return Nothing
            ua = ((Ay - Cy) * (Dx - Cx) - (Ax - Cx) * (Dy - Cy)) / denominator
            ub = ((Ay - Cy) * (Bx - Ax) - (Ax - Cx) * (By - Ay)) / denominator
            If (ua >= 0) And ua <= 1 And ub >= 0 And ub <= 1 Then
                ' The point is taken along AB at ua. With the example above that is (1, 1).
                Dim X As Double = Ax + ua * (Bx - Ax)
                Dim Y As Double = Ay + ua * (By - Ay)
                Return New MyTriPoint(X, Y)
            End If
            Return Nothing
        End Function

    End Class

End Namespace

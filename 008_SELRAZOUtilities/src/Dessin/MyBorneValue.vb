' Holds one bound in two forms, an absolute value and a fraction, and reads, writes, compares and
' prints the form that the caller's MyBorne.TypeIntervalleEnum selects. The fraction is stored
' divided by 100 but appears in XML as a percentage: SetXMLBulk divides what it reads and GetXML
' multiplies what it writes, so the two round-trip. Parsing and formatting both use the current
' culture.
Imports System

Imports Selrazo.Config
Imports System.Xml.XPath

Namespace Dessin

    Public Class MyBorneValue : Implements ICloneable

        Private mValeur As Double
        Private mPct As Double

        Public Sub New()
            mValeur = 0.0
            ' The default fraction 1.01 corresponds to a Pct of 101 in XML.
            mPct = 1.01
        End Sub

        Public Sub New(ByVal Value As Double, ByVal pct As Double)
            Me.New()
            mValeur = Value
            mPct = pct
        End Sub

        Public Property Valeur() As Double
            Get
                Return mValeur
            End Get
            Set(ByVal value As Double)
                mValeur = value
            End Set
        End Property

        Public Property Pct() As Double
            Get
                Return mPct
            End Get
            Set(ByVal value As Double)
                mPct = value
            End Set
        End Property

        ''' <summary>
        ''' Reads the Valeur and Pct children of the iterator's current node. A missing child leaves
        ''' its field unchanged, but a child that is present and unparsable sets the field to 0,
        ''' because TryParse zeroes its out argument on failure.
        ''' </summary>
        Public Sub SetXMLBulk(ByVal It As XPathNodeIterator)

            Dim VIt As XPathNodeIterator = It.Current.Select("Valeur")
            If VIt.MoveNext Then Double.TryParse(VIt.Current.Value, mValeur)

            VIt = It.Current.Select("Pct")
            If VIt.MoveNext Then
                If Double.TryParse(VIt.Current.Value, mPct) Then
                    ' Only a value that parsed is scaled: a Pct of 5 in XML becomes 0.05, while a
                    ' failed parse leaves 0.
                    mPct /= 100
                End If
            End If

        End Sub

        Public Function GetXML(ByVal niveau As Integer, ByVal TypeInter As MyBorne.TypeIntervalleEnum) As String

            Dim StrXML As New System.Text.StringBuilder

            'Positionner une indentation
            'dans la chaine de caractère
            Dim Ind As String = ""
            For i As Integer = 1 To niveau
                Ind &= vbTab
            Next

            Dim mInd As String = Ind & vbTab

            MyXML.SetBaliseOuvre(StrXML, niveau, "BorneValue")

            ' Only the field matching TypeInter is written, so any other type produces an empty
            ' BorneValue element.
            If TypeInter = MyBorne.TypeIntervalleEnum.Valeur Then MyXML.SetBalise(StrXML, niveau + 1, "Valeur", mValeur.ToString)
            If TypeInter = MyBorne.TypeIntervalleEnum.PCT Then MyXML.SetBalise(StrXML, niveau + 1, "Pct", (mPct * 100).ToString)

            MyXML.SetBaliseFerme(StrXML, niveau, "BorneValue")

            Return StrXML.ToString

        End Function

        Public Function Egale(ByVal bv As MyBorneValue, ByVal TypeInter As MyBorne.TypeIntervalleEnum) As Boolean

            ' Only the form selected by TypeInter is compared. Values are compared exactly, and
            ' fractions after rounding to six places, so 0.0500000004 and 0.05 match. Any other
            ' type compares equal.
            If TypeInter = MyBorne.TypeIntervalleEnum.Valeur And Not Me.mValeur.Equals(bv.Valeur) Then Return False
            If TypeInter = MyBorne.TypeIntervalleEnum.PCT And Not Math.Round(Me.mPct, 6).Equals(Math.Round(bv.Pct, 6)) Then Return False

            Return True

        End Function

        Public Overloads Function ToString(ByVal t As MyBorne.TypeIntervalleEnum) As String

            Dim res As String

            Select Case t

                Case MyBorne.TypeIntervalleEnum.PCT

                    ' Prints the stored fraction, not the percentage that GetXML writes.
                    res = "|" & mPct.ToString

                Case MyBorne.TypeIntervalleEnum.Valeur

                    res = "|" & mValeur.ToString

                Case Else

                    'Ne rien faire

            End Select

            Return res

        End Function

        Public Overloads Overrides Function ToString() As String
            Return "v = " & mValeur.ToString & ", q = " & mPct.ToString
        End Function

        Public Function Clone() As Object Implements System.ICloneable.Clone
            Return New MyBorneValue(mValeur, mPct)
        End Function

    End Class

End Namespace

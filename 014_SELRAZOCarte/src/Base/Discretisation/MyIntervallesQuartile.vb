' Holds one bound of a discretisation, stored either as a quartile position in Q or as a raw data
' value in V. IsQuartile tells which of the two is in force. GetXML writes the three fields as
' sibling XML elements, and SetXML or the XPathNavigator constructor reads them back from the node
' that owns them.
Imports System.Xml.XPath

Namespace Base.Discretisation
    <Serializable(), _
    System.Runtime.InteropServices.ComVisible(False)> _
    Public Class MyIntervallesQuartile
        Implements ICloneable

        Public Q As Double
        Public V As Double
        Public IsQuartile As Boolean = True

        Public Sub New(ByVal Q As Double, ByVal IsQuartile As Boolean)
            Me.IsQuartile = IsQuartile

            If Me.IsQuartile Then
                Me.Q = Q
            Else
                Me.V = Q
            End If

        End Sub

        Public Sub New(ByVal Node As XPathNavigator)
            SetXML(Node)
        End Sub

        Public Function GetXML(ByVal Niveau As Integer) As String
            Dim i As Integer
            Dim Decal As String
            For i = 1 To Niveau
                Decal += vbTab
            Next
            Dim S As String = Decal & "<Quartile>" & Q.ToString() & "</Quartile>" & vbCrLf
            S &= Decal & "<Valeur>" & V.ToString() & "</Valeur>" & vbCrLf
            S &= Decal & "<IsQuartile>" & IsQuartile.ToString & "</IsQuartile>" & vbCrLf
            Return S
        End Function

        ''' <summary>
        ''' Expects the node that owns the Quartile, Valeur and IsQuartile children. Without a
        ''' Quartile child nothing is read and the fields keep their values. Otherwise the body runs
        ''' once, because Ni ends on the one-item IsQuartile iterator and its next MoveNext fails.
        ''' </summary>
        Public Sub SetXML(ByVal N As XPathNavigator)
            Dim Ni As XPathNodeIterator = N.Select("Quartile")
            While Ni.MoveNext
                Ni = N.Select("Quartile")
                Ni.MoveNext()
                Q = Double.Parse(Ni.Current.Value)

                Ni = N.Select("Valeur")
                Ni.MoveNext()
                V = Double.Parse(Ni.Current.Value)

                Ni = N.Select("IsQuartile")
                Ni.MoveNext()
                IsQuartile = Boolean.Parse(Ni.Current.Value)
            End While
        End Sub

        ''' <summary>
        ''' The copy carries only the field in force, so a quartile bound comes back with V = 0 and
        ''' a value bound comes back with Q = 0.
        ''' </summary>
        Public Function Clone() As Object Implements System.ICloneable.Clone
            Dim Test As Boolean = True
            Select Case IsQuartile
                Case False
                    Return New MyIntervallesQuartile(V, False)
                Case Test
                    Return New MyIntervallesQuartile(Q, True)
            End Select
        End Function
    End Class
End Namespace

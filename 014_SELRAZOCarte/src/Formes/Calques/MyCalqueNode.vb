' Tree node that stands for one map layer (MyBMPCalque) in the layer tree. It is labelled with the
' layer's name, and it gets fixed child nodes chosen by the runtime type of the layer's oB object.
' GetNbChilds makes the same type tests as SetChilds and returns the matching child count.
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Carte.Objets
Imports System.Windows.Forms

Namespace Formes.Calques
Public Class MyCalqueNode
    Inherits System.Windows.Forms.TreeNode

    Private mBMPCalque As MyBMPCalque

    ''' <summary>
    ''' The layer must be stored before SetChilds runs, because SetChilds reads it back through
    ''' BMPCalque.oB.
    ''' </summary>
    Public Sub New(ByVal Bmpcalque As MyBMPCalque)
        mBMPCalque = Bmpcalque
        Me.Text = Bmpcalque.Nom
        SetChilds()
    End Sub

    <System.ComponentModel.DefaultValue("Nom du calque")> _
    Public Property BMPCalque() As MyBMPCalque
        Get
            Return mBMPCalque
        End Get
        Set(ByVal Value As MyBMPCalque)
            mBMPCalque = Value
        End Set
    End Property

    Private Function GetNbChilds() As Int16
        Dim n As Int16
        ' The counts match the children SetChilds adds. For example, a polygon layer gives 3
        ' (Interieur, Bordures, Etiquettes). Any type not tested leaves n at its default of 0.
        If TypeOf (BMPCalque.oB) Is MyCadreBackground Then
            n = 1
        ElseIf TypeOf (BMPCalque.oB) Is Selrazo.Utilities.Dessin.MyBackground Then
            n = 1
        ElseIf TypeOf (BMPCalque.oB) Is Selrazo.Utilities.Dessin.MyBord Then
            n = 1
        ElseIf TypeOf (BMPCalque.oB) Is Selrazo.Carte.Couches.MyPolygones Then
            n = 3
        ElseIf TypeOf (BMPCalque.oB) Is Selrazo.Carte.Couches.MyReseaux Then
            n = 2
        ElseIf TypeOf (BMPCalque.oB) Is Selrazo.Carte.Couches.MyVilles Then
            n = 2
        End If
        Return n
    End Function

    ''' <summary>
    ''' The first matching type test wins and adds its labels in the order shown. An oB of any other
    ''' type gets no child nodes.
    ''' </summary>
    Private Sub SetChilds()
        If TypeOf (BMPCalque.oB) Is MyCadreBackground Then
            Me.Nodes.Add("Cadre")

        ElseIf TypeOf (BMPCalque.oB) Is Selrazo.Utilities.Dessin.MyBackground Then
            Me.Nodes.Add("Interieur")

        ElseIf TypeOf (BMPCalque.oB) Is Selrazo.Utilities.Dessin.MyBord Then
            Me.Nodes.Add("Bordures")

        ElseIf TypeOf (BMPCalque.oB) Is Selrazo.Carte.Couches.MyPolygones Then
            Me.Nodes.Add("Interieur")
            Me.Nodes.Add("Bordures")
            Me.Nodes.Add("Etiquettes")

        ElseIf TypeOf (BMPCalque.oB) Is Selrazo.Carte.Couches.MyReseaux Then
            Me.Nodes.Add("Bordures")
            Me.Nodes.Add("Etiquettes")

        ElseIf TypeOf (BMPCalque.oB) Is Selrazo.Carte.Couches.MyVilles Then
            Me.Nodes.Add("Puces")
            Me.Nodes.Add("Etiquettes")
        End If
    End Sub

End Class
End Namespace

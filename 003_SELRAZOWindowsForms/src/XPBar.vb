<System.Drawing.ToolboxBitmap(GetType(XPBar), "XPBar.bmp")> _
Partial Public Class XPBar : Inherits ScrollableControl
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
    End Sub

    Private _bAutoscroll As Boolean = True
    ''' Activer l'AutoScroll
    <System.ComponentModel.DefaultValue(True)> _
    Public Overrides Property AutoScroll() As Boolean
        Get
            Return _bAutoscroll
        End Get
        Set(ByVal Value As Boolean)
            _bAutoscroll = Value
            MyBase.AutoScroll = Value
        End Set
    End Property

    ''' Définit la propriété Marge
    Private _iMarge As Integer = 12
    <System.ComponentModel.DefaultValue(12), _
    System.ComponentModel.Description("La distance entre les XPGroup")> _
    Public Property Marge() As Integer
        Get
            Return _iMarge
        End Get
        Set(ByVal Value As Integer)
            ' Takes effect on the next Redraw. The setter does not lay the groups out again.
            _iMarge = Value
        End Set
    End Property

    ''' Si un controle est ajouté au groupe, on vérifie qu'il s'agit bien d'un
    ''' controle XPGroup, et on met en place les handlers sur les évènements
    ''' de resize.
    Protected Overrides Sub OnControlAdded(ByVal e As System.Windows.Forms.ControlEventArgs)
        MyBase.OnControlAdded(e)
        ' The check is for the exact type, so subclasses of XPGroup also get the warning. A
        ' non-XPGroup control is still added, but Redraw ignores it.
        If Not GetType(XPGroup) Is e.Control.GetType Then
            MessageBox.Show("Ce contrôle est surtout prévu pour contenir des XPGroup", "Attention !", MessageBoxButtons.OK, MessageBoxIcon.Warning)

        Else
            Dim g As XPGroup = DirectCast(e.Control, XPGroup)
            g.BackColor = Me.BackColor
            AddHandler g.Resize, AddressOf Me.AfterItemResize
        End If
    End Sub

    ''' Lorsqu'un contrôle est supprimé du groupe, on redessine 
    ''' tout ce petit monde...
    Protected Overrides Sub OnControlRemoved(ByVal e As System.Windows.Forms.ControlEventArgs)
        MyBase.OnControlRemoved(e)
        If GetType(XPGroup) Is e.Control.GetType Then
            RemoveHandler DirectCast(e.Control, XPGroup).Resize, AddressOf Me.AfterItemResize
        End If
        ' Re-lays out the remaining groups so the gap left by the removed one closes.
        Me.AfterItemResize(Me, EventArgs.Empty)
    End Sub


    ''' On redessine tout ce petit monde 
    Public Sub Redraw()
        ' DisplayRectangle.Top is negative once scrolled, so positions follow the scroll offset.
        ' With Marge 12, width 200 and groups 50 and 80 high, the tops are 12 and 74 and the width
        ' is 176.
        Dim t As Integer = Marge + Me.DisplayRectangle.Top
        For Each c As Control In Controls
            If GetType(XPGroup) Is c.GetType Then
                c.Top = t
                c.Left = Marge
                ' Changing Width raises the group's Resize, which calls Redraw again. That pass
                ' assigns the same values, so it goes no further.
                c.Width = Me.DisplayRectangle.Width - (Marge * 2)
                c.BackColor = Me.BackColor
                t += Marge + c.Height
            End If
        Next
    End Sub

    ''' On informe les groupes du bouleversement.... 
    Protected Sub AfterItemResize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        Me.Redraw()
    End Sub

    Private Class XPGOrdre
        Public XPGroup As XPGroup
        Public Index As Integer
    End Class

    ''' On récupère la liste des groupes, ddans l'ordre d'affichage..... 
    <System.ComponentModel.Browsable(False), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
    Public ReadOnly Property XPGroups() As ArrayList
        Get
            ' A new list on each call, in Controls order. Changing it has no effect until passed
            ' to setXPGroups.
            Dim listeGroup As New ArrayList
            For Each c As Control In Me.Controls
                If GetType(XPGroup) Is c.GetType Then
                    listeGroup.Add(c)
                End If
            Next
            Return listeGroup
        End Get
    End Property

    ''' On les remet dans l'ordre....
    Friend Sub setXPGroups(ByVal oA As ArrayList)
        ' Clear does not dispose the groups. Re-adding them in list order makes that the display
        ' order, and a non-Control entry throws InvalidCastException.
        Me.Controls.Clear()
        Dim o As Object
        For Each o In oA
            Me.Controls.Add(CType(o, Control))
        Next
    End Sub

End Class

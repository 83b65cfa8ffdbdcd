' Shows the map control's CalquesControl in a floating window that stays on top of its owner. On
' load the control is pulled out of the docked host panel that holds it, and that host is hidden.
' On closing the control goes back into the same host, which Load keeps in ParentControl.
Imports Selrazo.Carte.Base.Divers
Imports Selrazo.Windows.Forms
Imports Selrazo.Utilities
Imports System.Windows.Forms
Imports Selrazo.Carte.Base

Namespace Formes.Tools
Public Class Calques
    Inherits ToolWindowFactory
    ''' <summary>
    ''' The grandparent of CalquesControl as found on load. If it is Nothing, the control is neither
    ''' removed from a host nor put back on closing.
    ''' </summary>
    Private ParentControl As Control
    Public Sub New(Appliform As Object, CC As ICarteControl)
        MyBase.New()
        InitializeComponent()
        Me.Key = ToolWindowEnum.Calques
        Me.ICarteControl = CC
        Me.TopMost = True
        Me.Owner = Appliform
    End Sub


    Private Overloads Sub CalquesPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' IsLock stays set for the whole time the control is being moved between containers.
        IsLock = True
        ICarteControl.CalquesControl.Dock = System.Windows.Forms.DockStyle.Fill
        ParentControl = ICarteControl.CalquesControl.Parent.Parent
        If ParentControl IsNot Nothing Then
            ' The control is removed here before the Add below, since a control can have only one
            ' parent. The cast throws if the grandparent is not a MyDockFormPanelNew.
            DirectCast(ParentControl, MyDockFormPanelNew).Panel1.Controls.Remove(ICarteControl.CalquesControl)
            ParentControl.Visible = False
        End If
        SuspendLayout()
        Panel1.Controls.Add(ICarteControl.CalquesControl)
        ResumeLayout(False)
        IsLock = False
    End Sub

    ''' <summary>
    ''' The list goes back to the docked host it was taken from (closing this window disposes what it
    ''' holds); its Dock is reset and focus goes back to the map.
    ''' </summary>
    Private Overloads Sub Calques_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If ICarteControl Is Nothing Then Exit Sub

        ICarteControl.CalquesControl.Dock = System.Windows.Forms.DockStyle.Fill
        If ParentControl IsNot Nothing Then DirectCast(ParentControl, MyDockFormPanelNew).Panel1.Controls.Add(ICarteControl.CalquesControl)
        CType(ICarteControl, Control).Focus()

    End Sub
    Private Overloads Sub Calques_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd

    End Sub

End Class
End Namespace

' A simpler tool window that, on load, applies the configured back colour, font and text colour to
' itself and to the direct children of PanelControls, without language files or a painted title
' bar.
Imports Selrazo.Config
Imports System.Windows.Forms
Imports System.Drawing

Public Class MyToolBoxStyleProg
    Dim Lock As Boolean = False
    Public Sub New()
        MyBase.New()

        'Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        Me.SetStyle(ControlStyles.ResizeRedraw, True)

    End Sub

#Region " Chargement "
    Private Sub MyToolBoxStyleLoad(ByVal sender As Object, _
                     ByVal e As System.EventArgs) _
                     Handles MyBase.Load

        Me.BackColor = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsC2

        Me.Font = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsFont
        Me.ForeColor = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsCPolice

        ' Only direct children are visited, and each one gets the configured font whole, so its
        ' own size and style are replaced.
        For Each c As Control In Me.PanelControls.Controls
            Try
                c.Font = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsFont
                c.ForeColor = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.ToolWindowsCPolice
            Catch ex As Exception
            End Try
        Next
    End Sub
#End Region

End Class

''' <summary>
''' Avis de mise à jour : le message, la version installée et la version disponible. Avec
''' IsMiseAJour, OK accepte la mise à jour, que l'appelant lance par Update/SolbeZo.exe.
''' </summary>
Public Class MajDispo
    Inherits Selrazo.Config.MyAvertissement

    Public Sub New(ByVal VersionInstallee As String, ByVal VersionDisponible As String, ByVal Message As String, ByVal IsMiseAJour As Boolean)
        MyBase.New()
        Me.Text = "Mise à jour"
        setType(Message & vbCrLf & vbCrLf & "Version installée : " & VersionInstallee & vbCrLf & "Version disponible : " & VersionDisponible, _
                If(IsMiseAJour, MsgBoxStyle.OkCancel, MsgBoxStyle.Information))
    End Sub

End Class

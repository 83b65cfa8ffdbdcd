' Manages named groups of map zones. It lists the identifier of each map held by mCC.mCarte, lists
' the known groups, and lists the zones in the selected group. Handlers add or remove group names
' in each map's Groupes collection. Group membership is stored only in those collections, so the
' lists are rebuilt from mCC.mCarte after every change. SetCarteControl must run before any button
' is used, because every handler reads mCC.
Imports SELRAZO.Carte.Base
Imports SELRAZO.Config

Namespace Formes.Duplication
Public Class GroupesZones
    Inherits SELRAZO.Windows.Forms.MyToolBoxStyle


    Sub New()

        ' This call is necessary by the Windows Form Designer.
        InitializeComponent()
        ' Add initialization code after the call to InitializeComponent

    End Sub
    ''' <summary>
    ''' The group name and identifiers are only stored here; they are applied in Init, once
    ''' SetCarteControl has supplied the maps.
    ''' </summary>
    Sub New(ByVal NomGr As String, ByVal A As ArrayList)

        ' This call is necessary by the Windows Form Designer.
        InitializeComponent()
        ' Add initialization code after the call to InitializeComponent
        GrToAdd = NomGr
        AToAdd = A
    End Sub

    Private mCC As CartesControl
    Private GrToAdd As String
    Private AToAdd As ArrayList

    Friend Sub SetCarteControl(ByVal CC As CartesControl)
        mCC = CC
        Init()
    End Sub

    Friend Sub Init()
        Dim UneCarte As MyCarte

        LZ.Items.Clear()

        For Each UneCarte In mCC.mCarte
            LZ.Items.Add(UneCarte.Identifiant)
        Next

        If LZ.Items.Count > 0 Then
            ' Preselects the first zone so the add button has a target straight away.
            LZ.Text = LZ.Items.Item(0)
        End If


        ' Identifiers that IDExiste rejects are skipped, and Contains stops a name from being
        ' added twice. For example, NomGr "G1" with A = {"Z1","Z9"}, where only Z1 exists, adds G1
        ' to Z1 alone.
        If GrToAdd <> "" And Not AToAdd Is Nothing Then
            If AToAdd.Count > 0 Then
                Dim C As Integer

                For C = 0 To AToAdd.Count - 1
                    Dim M As MyCarte
                    If mCC.mCarte.IDExiste(AToAdd.Item(C)) Then
                        M = mCC.mCarte.Item(AToAdd.Item(C))
                        If GrToAdd <> "" Then
                            If Not M.Groupes.Contains(GrToAdd) Then
                                M.Groupes.Add(GrToAdd)
                            End If
                        End If
                    End If
                Next
            End If
        End If

        ' Runs after the pending membership is applied, so that group already appears in the list.
        ReInitLGR()

    End Sub

    ''' <summary>
    ''' Rebuilds the group list from GetListeGroupes and selects its first entry, which raises
    ''' LGR.TextChanged and refreshes the zone list.
    ''' </summary>
    Private Sub ReInitLGR()
        Dim L As MyStringArray
        Dim C As Integer
        L = mCC.mCarte.GetListeGroupes
        Me.LGR.Items.Clear()
        For C = 0 To L.Count - 1
            LGR.Items.Add(L(C))
        Next
        If L.Count > 0 Then
            Me.LGR.Text = LGR.Items.Item(0)
        End If

    End Sub

    Private Sub ReInitLZSel()
        Dim A As ArrayList
        Dim C As Integer
        Me.LZSel.Items.Clear()
        Me.LZSel.Text = ""
        ' Zones are listed only when GRExiste accepts the selected group name; otherwise the list
        ' stays empty.
        If mCC.mCarte.GRExiste(Me.LGR.Text) Then
            A = mCC.mCarte.GetListeIDZonesDansGroupe(Me.LGR.Text)
            For C = 0 To A.Count - 1
                LZSel.Items.Add(A.Item(C))
            Next
            Me.LZSel.Text = LZSel.Items.Item(0)
        End If
    End Sub

    ''' <summary>
    ''' Every change of the selected group, whether typed or set in code, reloads its zones.
    ''' </summary>
    Private Sub LGR_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LGR.TextChanged
        ReInitLZSel()
    End Sub

    ''' <summary>
    ''' Adds the zone chosen in LZ to the selected group, once only, then refreshes that group's
    ''' zones.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        If mCC.mCarte.IDExiste(Me.LZ.Text) Then
            Dim C As MyCarte
            C = mCC.mCarte.Item(LZ.Text)
            If Me.LGR.Text <> "" Then
                If Not C.Groupes.Contains(Me.LGR.Text) Then
                    C.Groupes.Add(Me.LGR.Text)
                End If
                ReInitLZSel()
            End If
        End If
    End Sub


    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The new name goes only into the list. No map records it until a zone is added to it with
    ''' Button5.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        If NomGR.Text <> "" Then
            LGR.Items.Add(NomGR.Text)
            LGR.Text = NomGR.Text
        End If
    End Sub

    ''' <summary>
    ''' Removes only the selected zone from the selected group.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If mCC.mCarte.GRExiste(Me.LGR.Text) Then
            If mCC.mCarte.IDExiste(LZSel.Text) Then
                Dim C As MyCarte
                C = mCC.mCarte.Item(LZSel.Text)
                If C.Groupes.Contains(Me.LGR.Text) Then
                    C.Groupes.Remove(Me.LGR.Text)
                End If
                ReInitLZSel()

            End If


        End If
    End Sub

    ''' <summary>
    ''' Strips the group from every map; because groups come from the maps, ReInitLGR then drops it
    ''' from the list.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        If mCC.mCarte.GRExiste(Me.LGR.Text) Then
            Dim C As MyCarte
            For Each C In mCC.mCarte
                If C.Groupes.Contains(Me.LGR.Text) Then
                    C.Groupes.Remove(Me.LGR.Text)
                End If
            Next

            ReInitLGR()
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the list so any group created by CreerGroupeZonesFiltre appears.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        mCC.CreerGroupeZonesFiltre()
        ReInitLGR()
    End Sub
End Class
End Namespace

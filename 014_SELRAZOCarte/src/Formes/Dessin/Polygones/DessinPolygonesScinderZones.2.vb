' Splits one multi-part shape into two new shapes from a tool window; the shape is either a map
' feature or a polygon of a named polygon layer. On load the major part is set aside, and NumZone
' picks one of the remaining parts, each pick sending two preview paths to the map control.
' Applying builds one shape from the major part plus every unpicked part and another from the
' picked part. It then rewrites the attribute file so the original row becomes two rows carrying
' the new IDs, shifts file positions, removes the original and saves. Every close clears the
' previews and handlers and restores normal edit mode.
Imports SELRAZO.Carte.Base
Imports System.Windows.Forms
Imports SELRAZO.Config
Imports SELRAZO.Config.Déclarations
Imports SELRAZO.Parseur.GeoProjections

Namespace Formes.Dessin.Polygones
Partial Public Class DessinPolygonesScinderZones
    Inherits Windows.Forms.MyToolBoxStyle

    ''' <summary>
    ''' Chooses the target store: Carte works on mCC.mCarte by index, Polygone on the layer
    ''' mCC.mCarte.mPolygones(mPolys); it also decides where AjouterLigne reads the ID column from.
    ''' </summary>
    Private Enum TypeDePolygone
        Carte
        Polygone
    End Enum

    Private Declare Function SetParent Lib "user32" (ByVal hWndChild As IntPtr, ByVal hwndNewParent As IntPtr) As IntPtr

    ''' <summary>
    ''' Only this constructor sets oParent, so only a form built here hands the DessinPolygones
    ''' window back on close.
    ''' </summary>
    Public Sub New(ByVal oP As DessinPolygones, ByVal Appliform As Object, ByVal CC As CartesControl, ByVal Polys As String, ByVal Poly As Couches.Polygones.MyPolygone)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        oParent = oP
        mCC = CC
        mPolys = Polys
        mPoly = Poly
        ' The form edits mOp, a Clone of the polygon's points, and removes the major part from it
        ' on load.
        mOp = mPoly.mPts.Clone
        mType = TypeDePolygone.Polygone
        Me.TopMost = True
        Me.Owner = Appliform

    End Sub

    Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl, ByVal Polys As String, ByVal Poly As Couches.Polygones.MyPolygone)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        mCC = CC
        mPolys = Polys
        mPoly = Poly
        mOp = mPoly.mPts.Clone
        mType = TypeDePolygone.Polygone
        Me.TopMost = True
        Me.Owner = Appliform

    End Sub

    ''' <summary>
    ''' Map-feature variant: the feature is addressed by Index in mCC.mCarte, and CreerCartes later
    ''' removes it by that same index.
    ''' </summary>
    Public Sub New(ByVal Appliform As Object, ByVal CC As CartesControl, ByVal Index As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        mCC = CC
        mIndex = Index
        mOp = mCC.mCarte(Index).mPts.Clone
        mType = TypeDePolygone.Carte
        Me.TopMost = True
        Me.Owner = Appliform

    End Sub

    Private Sub DessinPolygonesScinder_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Example: four parts; the major one is kept in mOp1 and removed, leaving three, so
        ' NumZone runs 0 to 2. With a single part mOp1 stays Nothing, NumZone_ValueChanged returns
        ' early and IsValide fails.
        If mOp.Count > 1 Then
            mOp1 = mOp.GetMajeurPoints.Clone
            mOp.Remove(mOp.GetMajeurPointsIndex)
            NumZone.Minimum = 0
            NumZone.Value = 0
            NumZone.Maximum = mOp.Count - 1
        End If
        SetHandlers()
    End Sub

    ''' <summary>
    ''' mDecoupePath1 shows the major part and mDecoupePath2 the picked part; invalidating mCC.P
    ''' repaints the map with both, and Fermeture disposes them later.
    ''' </summary>
    Private Sub NumZone_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles NumZone.ValueChanged
        If mOp1 Is Nothing Then Exit Sub
        mCC.mDecoupePath1 = mOp1.GetPath
        mCC.mDecoupePath2 = mOp(NumZone.Value).GetPath
        mCC.P.Invalidate()
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button2.Click
        ' If validation fails nothing happens and the form stays open; on success Me.Close
        ' triggers the Closing handler and its cleanup.
        If Appliquer() Then
            Select Case mType
                Case TypeDePolygone.Carte
                    CreerCartes()
                    mCC.InitialiseProgressBar(2)
                    mCC.onDemarreProgress()
                    mCC.mCarte.ReDraw()
                    mCC.onFinProgress()
                    mCC.P.Invalidate()
                    Me.Close()
                Case TypeDePolygone.Polygone
                    CreerPolygones()
                    mCC.InitialiseProgressBar(2)
                    mCC.onDemarreProgress()
                    ' Polygon layers are redrawn and then composed into the final bitmap, whereas
                    ' a map split redraws the whole map.
                    mCC.mCarte.RedrawPolygones(False)
                    mCC.mCarte.RedrawBMPFinal()
                    mCC.onFinProgress()
                    mCC.P.Invalidate()
                    Me.Close()
            End Select
        End If
    End Sub

    Private Sub Fermer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Fermer.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs on every close, including after a successful split, and makes the parent window visible
    ''' again after refreshing it.
    ''' </summary>
    Private Sub DessinPolygonesScinder_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Fermeture()
        If oParent IsNot Nothing Then
            oParent.ReInitLID()
            oParent.Redraw()
            oParent.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Undoes what the form put on the shared control: handlers, both preview paths (disposed, then
    ''' set to Nothing so no stale path is drawn) and the edit mode.
    ''' </summary>
    Private Sub Fermeture()
        RemoveHandlers()
        If mCC.mDecoupePath1 IsNot Nothing Then
            mCC.mDecoupePath1.Dispose()
            mCC.mDecoupePath1 = Nothing
        End If
        If mCC.mDecoupePath2 IsNot Nothing Then
            mCC.mDecoupePath2.Dispose()
            mCC.mDecoupePath2 = Nothing
        End If
        mCC.Mode = ModificationMode.Normal
    End Sub

    Private Function Appliquer() As Boolean
        If IsValide(True) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function IsValide(ByVal msg As Boolean) As Boolean
        ' Needs at least two parts left after the major one is removed and a picked index above 0;
        ' the msg argument has no effect on the result.
        If mOp.Count > 1 And NumZone.Value > 0 Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Rewrites the attribute file Pref.selrazo. Row i is dropped and two copies of it are
    ''' appended, with column k set to NewID1 and NewID2. Requires 1 &lt;= i &lt;= txt.N and a valid
    ''' column k, otherwise s or s(k) is unusable.
    ''' </summary>
    Public Sub AjouterLigne(ByVal Pref As String, ByVal i As Integer, ByVal NewID1 As String, ByVal NewID2 As String)
        ' k is the ID column index, taken from the map for Carte and from the layer mPolys for
        ' Polygone.
        Dim k As Integer
        Select Case mType
            Case TypeDePolygone.Carte
                k = mCC.mCarte.mIDIndex
            Case TypeDePolygone.Polygone
                Dim Ps As Couches.Polygones.MyPolygones = mCC.mCarte.mPolygones(mPolys)
                k = Ps.mIDIndex
        End Select

        Dim txt As Data.MyTable = New Data.MyTable() 'Texte original 
        txt.Fichier = Pref & ".selrazo"
        ' Rows go to a fresh temp file in the TEMP folder, which is copied over the original only
        ' after every row is written.
        Dim filename As String = GetFreeFile(Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.mLibs.Chemin("TEMP"), "_temp", "selrazo") 'Texte=>Modifs temp
        Dim txtM As Data.MyTable = New Data.MyTable()
        txtM.NouveauFichier = filename
        Dim v As Parseur.MyVariables = txt.VariablesAttributs
        If k > -1 Then
            Dim vAttr As Parseur.MyVariable = v.Item(k)
            ' Only text columns are widened. Example: length 5 with new IDs "12345" and "123456"
            ' becomes length 6 so the longer ID fits; numeric columns stay as they are.
            If vAttr IsNot Nothing AndAlso Not Parseur.MyVariable.IsTypeNumeric(vAttr.mType) Then
                Dim l As Integer = vAttr.Longueur
                If l < NewID1.Length Or l < NewID2.Length Then v.Item(k).Longueur = Math.Max(NewID1.Length, NewID2.Length)
            End If
        End If
        txtM.InitTab(v)
        Dim Offset As Integer = 1
        Dim s As String() = Nothing

        Dim Count As Integer = txt.N
        ' Rows are 1-based from Offset to txt.N; row i is held back in s and every other row is
        ' copied in its original order.
        For j As Integer = Offset To Count
            Dim stemp As String() = txt.RecupLigneTexte(j)
            If j = i Then
                s = stemp
            Else
                v.SetValues(stemp)
                txtM.RempliTab(v, True)
            End If
        Next
        ' The same array s is written twice, first with NewID1, then with column k overwritten by
        ' NewID2, so the two new rows differ only in that column.
        s(k) = NewID1
        v.SetValues(s)
        txtM.RempliTab(v, True)

        s(k) = NewID2
        v.SetValues(s)
        txtM.RempliTab(v, True)


        ' The source table is closed before File.Copy overwrites it, and DCBind runs after the
        ' copy so the control binds to the rewritten file before the temp file is deleted.
        txt.CloseTable()
        txtM.RempliFin()
        System.IO.File.Copy(filename, txt.Fichier, True)
        mCC.DCBind()
        System.IO.File.Delete(filename)
    End Sub

    ''' <summary>
    ''' Returns the chosen .msh name without its extension and copies the layer's attribute file
    ''' there unless it is the current file, compared case-insensitively; Cancel returns an empty
    ''' string.
    ''' </summary>
    Friend Function EnregistrerPolysGroupeSous(ByVal Ps As Couches.Polygones.MyPolygones) As String
        Dim s As Windows.Forms.Librairies.SaveFile = New Windows.Forms.Librairies.SaveFile
        s.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        s.Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
        s.IsValideNameCouche = True
        Dim result As DialogResult = s.ShowDialog()
        If result = DialogResult.OK Then
            Dim NewDirPoly As String = s.FileName.Substring(0, s.FileName.LastIndexOf("."))
            If NewDirPoly.ToLower & ".selrazo" <> Ps.TaSELRAZO.Fichier.ToLower Then
                System.IO.File.Copy(Ps.TaSELRAZO.Fichier, NewDirPoly & ".selrazo", True)
            End If
            Return NewDirPoly
        Else
            Return ""
        End If

    End Function


    Private Sub CreerPolygones()
        Dim oFond As Couches.Polygones.MyPolygones
        Dim MyRes As Parseur.GeoProjections.MyRectangleF = mCC.mCarte.Bounds
        Dim ChFich As String = ""

        ' ChFich is a path without extension: a new name from the dialog or the current attribute
        ' file's name with its extension stripped.
        If MsgBox("Voulez-vous enregistrer le fond de carte sous un nouveau nom ?", MsgBoxStyle.YesNo, "Sauvegarde") = MsgBoxResult.Yes Then
            ChFich = EnregistrerPolysGroupeSous(mCC.mCarte.mPolygones(mPolys))
        Else
            ChFich = mCC.mCarte.mPolygones(mPolys).TaSELRAZO.Fichier
            ChFich = ChFich.Substring(0, ChFich.LastIndexOf("."))
        End If

        ' Stops before any shape is created if no attribute file exists under ChFich.
        If Not System.IO.File.Exists(ChFich & ".selrazo") Then
            MsgBox("L'opération a été annulée !", MsgBoxStyle.Information, "Sauvegarde")
            Exit Sub
        End If

        Dim MyPoly As Couches.Polygones.MyPolygone = New Couches.Polygones.MyPolygone
        ' MyPoly is added before the second GetFreeID call, so that call runs against a layer
        ' already holding the first new ID.
        MyPoly.ID = mCC.mCarte.mPolygones(mPolys).GetFreeID(mPoly.ID)
        MyPoly.IsDessine = True
        mCC.mCarte.mPolygones(mPolys).Add(MyPoly)
        Dim MyPoly2 As Couches.Polygones.MyPolygone = New Couches.Polygones.MyPolygone
        MyPoly2.ID = mCC.mCarte.mPolygones(mPolys).GetFreeID(mPoly.ID)
        MyPoly2.IsDessine = True
        mCC.mCarte.mPolygones(mPolys).Add(MyPoly2)

        ' Example: remaining parts 0, 1, 2 with 1 picked; MyPoly gets the major part plus parts 0
        ' and 2, MyPoly2 gets part 1.
        MyPoly.mPts.Add(mOp1.Clone)
        For i As Integer = 0 To mOp.Count - 1
            If CDec(i) <> NumZone.Value Then
                MyPoly.mPts.Add(mOp(i).Clone)
            End If
        Next

        MyPoly2.mPts.Add(mOp(NumZone.Value).Clone)


        oFond = mCC.mCarte.mPolygones(mPolys)
        If oFond.TaSELRAZO IsNot Nothing Then
            Dim n As Integer = mPoly.IndexPostionDansFichier
            If n > -1 Then
                ' Example: ten polygons matching rows 1 to 10, splitting row 4. After both adds
                ' Count is 12, so the new shapes get 11 and 12; the loop lowers every position
                ' above 4, giving 10 and 11, which match the two rows AjouterLigne appends after
                ' dropping row 4.
                MyPoly.IndexPostionDansFichier = oFond.Count - 1
                MyPoly2.IndexPostionDansFichier = oFond.Count
                AjouterLigne(ChFich, n, MyPoly.ID, MyPoly2.ID)
                For i As Integer = 0 To oFond.Count - 1
                    Dim fTmp As Couches.Polygones.MyPolygone = oFond.Item(i)
                    If fTmp.IndexPostionDansFichier > n Then
                        fTmp.IndexPostionDansFichier -= 1
                    End If
                Next
            End If
        End If
        ' The original is removed only after its row was split and positions shifted, because n
        ' comes from it.
        mCC.mCarte.mPolygones(mPolys).Remove(mPoly.ID)
        EnregistrerPolysGroupeSous(ChFich, mCC.mCarte.mPolygones(mPolys))

    End Sub

    ''' <summary>
    ''' Same as EnregistrerPolysGroupeSous, but copies the map's attribute file.
    ''' </summary>
    Friend Function EnregistrerCartesSous() As String
        Dim s As Windows.Forms.Librairies.SaveFile = New Windows.Forms.Librairies.SaveFile
        s.InitialDirectory = Global.SELRAZO.Config.Déclarations.CONFIG.GENERAL.LastDirectoryVisited
        s.Filter = "Fichier de formes Cynorel (*.msh)|*.msh"
        s.IsValideNameCouche = True
        Dim result As DialogResult = s.ShowDialog()
        If result = DialogResult.OK Then
            Dim NewDirPoly As String = s.FileName.Substring(0, s.FileName.LastIndexOf("."))
            If NewDirPoly.ToLower & ".selrazo" <> mCC.mCarte.TaSELRAZO.Fichier.ToLower Then
                System.IO.File.Copy(mCC.mCarte.TaSELRAZO.Fichier, NewDirPoly & ".selrazo", True)
            End If
            Return NewDirPoly
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Map counterpart of CreerPolygones: the same steps on mCC.mCarte, with the source feature at
    ''' mIndex.
    ''' </summary>
    Private Sub CreerCartes()
        Dim ChFich As String = ""

        If MsgBox("Voulez-vous enregistrer le fond de carte sous un nouveau nom ?", MsgBoxStyle.YesNo, "Sauvegarde") = MsgBoxResult.Yes Then
            ChFich = EnregistrerCartesSous()
        Else
            ChFich = mCC.mCarte.TaSELRAZO.Fichier.Substring(0, mCC.mCarte.TaSELRAZO.Fichier.LastIndexOf("."))
        End If

        If Not System.IO.File.Exists(ChFich & ".selrazo") Then
            MsgBox("L'opération a été annulée !", MsgBoxStyle.Information, "Sauvegarde")
            Exit Sub
        End If

        Dim MyCarte As MyCarte = New MyCarte
        ' Both new IDs are requested from mIndex as text; MyCarte is added first, so the second
        ' request sees its ID.
        MyCarte.ID = mCC.mCarte.GetFreeID(mIndex.ToString)
        mCC.mCarte.Add(MyCarte, False)
        For Each mp As MyPoint In MyCarte.mPts
            mp.CalculCentre()
        Next
        Dim MyCarte2 As MyCarte = New MyCarte
        MyCarte2.ID = mCC.mCarte.GetFreeID(mIndex.ToString)
        mCC.mCarte.Add(MyCarte2, False)
        For Each mp As MyPoint In MyCarte2.mPts
            mp.CalculCentre()
        Next

        MyCarte.mPts.Add(mOp1.Clone)
        For i As Integer = 0 To mOp.Count - 1
            If CDec(i) <> NumZone.Value Then
                MyCarte.mPts.Add(mOp(i).Clone)
            End If
        Next

        MyCarte2.mPts.Add(mOp(NumZone.Value).Clone)


        If mCC.mCarte.TaSELRAZO IsNot Nothing Then
            ' n is read here, before mCC.mCarte.Remove(mIndex) below; the renumbering follows the
            ' same arithmetic as in CreerPolygones.
            Dim n As Integer = mCC.mCarte(mIndex).IndexPostionDansFichier
            If n > -1 Then
                MyCarte.IndexPostionDansFichier = mCC.mCarte.Count - 1
                MyCarte2.IndexPostionDansFichier = mCC.mCarte.Count
                AjouterLigne(ChFich, n, MyCarte.ID, MyCarte2.ID)
                For i As Integer = 0 To mCC.mCarte.Count - 1
                    Dim fTmp As MyCarte = mCC.mCarte.Item(i)
                    If fTmp.IndexPostionDansFichier > n Then
                        fTmp.IndexPostionDansFichier -= 1
                    End If
                Next
            End If
        End If
        mCC.mCarte.Remove(mIndex, True)
        EnregistrerCartesSous(ChFich)
    End Sub


End Class
End Namespace

' Keeps the toolbar bands of a symbol bar in a list, loads and saves their layout as an XML file,
' and passes each band's click events on to whoever listens on the list. Bands join through Add,
' which links them to the parent control and to this list and wires their events, except for
' Sample bands, whose events are not relayed. Loading merges each /Barres/Barre node into an
' existing custom band with the same title, or adds a new band, and then makes sure a hidden
' Deplacement band and a hidden Zoom band exist. Mouse moves give event handlers to at most one
' band at a time, the first non-Sample band under the pointer.
Imports Selrazo.Config
Imports Selrazo.Config.Déclarations
Imports Selrazo.Config.Fonctions
Imports Selrazo.Editeur
Imports System.Windows.Forms
Imports System.IO

Namespace Symboles
Public Class MySymboleButtonBandArray
    Inherits ArrayList

#Region "Membres(variables)"
    ''' <summary>
    ''' Parent control handed to every band added through Add and to the properties dialogs; it
    ''' stays Nothing when the parameterless constructor is used.
    ''' </summary>
    Dim mParent As IBarreSymboleControl = Nothing
#End Region

    ''' <summary>
    ''' Typed view over the base list; reading an index that holds anything other than a
    ''' MySymboleButtonBand throws InvalidCastException from the CType.
    ''' </summary>
    Default Public Overloads Property Item(ByVal Index As Integer) As MySymboleButtonBand
        Get
            Return CType(MyBase.Item(Index), MySymboleButtonBand)
        End Get
        Set(ByVal Value As MySymboleButtonBand)
            MyBase.Item(Index) = Value
        End Set
    End Property

#Region "Gestion des boutons"
    ''' <summary>
    ''' Each event below is raised again with the same arguments when a band added through Add
    ''' raises its own event of that name.
    ''' </summary>
    Event Click(ByVal Sender As MySymboleButtonBand, ByVal value As Double)
    Event ClickLeft(ByVal Sender As MySymboleButtonBand, ByVal value As Double)
    Event ClickRight(ByVal Sender As MySymboleButtonBand, ByVal value As Double)
    Event ClickUp(ByVal Sender As MySymboleButtonBand, ByVal value As Double)
    Event ClickDown(ByVal Sender As MySymboleButtonBand, ByVal value As Double)
    Event IndexClick(ByVal Index As Integer)
    Event ActionPersonnalise(ByVal Code As String)
#End Region

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal CC As IBarreSymboleControl)
        mParent = CC
    End Sub

#Region "Gestion des boutons"
    ''' <summary>
    ''' The band gets its Parent and ParentArray before it is stored. Sample bands are kept in the
    ''' list but get no handlers, so their clicks never reach listeners of this list.
    ''' </summary>
    Overloads Sub Add(ByVal T As MySymboleButtonBand)
        T.Parent = mParent
        T.ParentArray = Me
        If T.mType <> MySymboleButtonBand.TypeBarres.Sample Then
            AddHandler T.ActionPersonnalise, AddressOf onActionPersonnalise
            AddHandler T.Click, AddressOf onClick
            AddHandler T.ClickLeft, AddressOf onClickLeft
            AddHandler T.ClickRight, AddressOf onClickRight
            AddHandler T.ClickUp, AddressOf onClickUp
            AddHandler T.ClickDown, AddressOf onClickDown
            AddHandler T.IndexClick, AddressOf onIndexClick
        End If
        MyBase.Add(T)
    End Sub
    ''' <summary>
    ''' Goes straight to the base list, so the band gets no Parent or ParentArray from here and no
    ''' event handlers.
    ''' </summary>
    Overloads Sub Insert(ByVal Index As Integer, ByVal T As MySymboleButtonBand)
        MyBase.Insert(Index, T)
    End Sub
    ''' <summary>
    ''' Returns the first band of the Sample type, or Nothing when there is none; the next two
    ''' lookups work the same way for Zoom and Deplacement.
    ''' </summary>
    Friend Function GetSampleBand() As MySymboleButtonBand
        For i = 0 To Count - 1
            If Me(i).mType = MySymboleButtonBand.TypeBarres.Sample Then
                Return Me(i)
            End If
        Next
        Return Nothing
    End Function
    Friend Function GetZoomBand() As MySymboleButtonBand
        For i = 0 To Count - 1
            If Me(i).mType = MySymboleButtonBand.TypeBarres.Zoom Then
                Return Me(i)
            End If
        Next
        Return Nothing
    End Function
    Friend Function GetDeplacementBand() As MySymboleButtonBand
        For i = 0 To Count - 1
            If Me(i).mType = MySymboleButtonBand.TypeBarres.Deplacement Then
                Return Me(i)
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Only custom bands (not Sample, Deplacement or Zoom) with a non-empty Text can match, and the
    ''' comparison ignores case through ToUpper, so "dessin" finds a band titled "Dessin", while an
    ''' empty Titre never matches anything.
    ''' </summary>
    Function GetBandByTitre(ByVal Titre As String) As MySymboleButtonBand
        For i = 0 To Count - 1
            If Me(i).mType <> MySymboleButtonBand.TypeBarres.Sample And Me(i).mType <> MySymboleButtonBand.TypeBarres.Deplacement And Me(i).mType <> MySymboleButtonBand.TypeBarres.Zoom Then
                If Me(i).Text <> "" Then
                    If Me(i).Text.ToUpper = Titre.ToUpper Then
                        Return Me(i)
                    End If
                End If
            End If
        Next
        Return Nothing
    End Function
#End Region

#Region "Propriétés"
    ''' <summary>
    ''' The file is written before BarresChanged is called, so the parent reacts to a layout that is
    ''' already saved; Cancel changes neither.
    ''' </summary>
    Overloads Sub SetProprietes()
        Dim P As New MySymbolesButtonBandProprietes(mParent)
        If P.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            SaveBarresXML()
            mParent.BarresChanged()
        End If
    End Sub
    Overloads Sub SetProprietes(ByVal B As MySymboleButtonBand)
        Dim S As New MySymbolesButtonBandProprietes(mParent, B.Text)
        If S.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            SaveBarresXML()
            mParent.BarresChanged()
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Returns True as soon as a visible or hidden non-Sample band contains the point, and that
    ''' band alone keeps its handlers; a Sample band under the pointer is passed over and the search
    ''' goes on. With no hit, -1 strips handlers from every band.
    ''' </summary>
    Function onMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) As Boolean
        For i = 0 To Count - 1
            If Me(i).IsOnToolBar(e.X, e.Y) Then
                If Me(i).mType <> MySymboleButtonBand.TypeBarres.Sample Then
                    RemoveHandlersExcept(i)
                    Return True
                End If
            End If
        Next
        RemoveHandlersExcept(-1)
        Return False
    End Function
    ''' <summary>
    ''' Any Index outside 0 to Count-1, such as -1, removes handlers from every band.
    ''' </summary>
    Sub RemoveHandlersExcept(ByVal Index As Integer)
        For i = 0 To Count - 1
            If i <> Index Then
                Me(i).RemoveHandlers()
            Else
                Me(i).SetHandlers()
            End If
        Next
    End Sub
    ''' <summary>
    ''' Unlike onMouseMove, hidden bands are ignored here.
    ''' </summary>
    Overloads Function IsOnItem(ByVal x As Integer, ByVal y As Integer) As Boolean
        For i = 0 To Count - 1
            If Me(i).Visible Then
                If Me(i).mType <> MySymboleButtonBand.TypeBarres.Sample Then
                    If Me(i).IsOnToolBar(x, y) Then
                        Return True
                    End If
                End If
            End If
        Next
        Return False
    End Function

    Sub onClick(ByVal Sender As MySymboleButtonBand, ByVal value As Double)
        RaiseEvent Click(Sender, value)
    End Sub
    Sub onClickLeft(ByVal Sender As MySymboleButtonBand, ByVal value As Double)
        RaiseEvent ClickLeft(Sender, value)
    End Sub
    Sub onClickRight(ByVal Sender As MySymboleButtonBand, ByVal value As Double)
        RaiseEvent ClickRight(Sender, value)
    End Sub
    Sub onClickUp(ByVal Sender As MySymboleButtonBand, ByVal value As Double)
        RaiseEvent ClickUp(Sender, value)
    End Sub
    Sub onClickDown(ByVal Sender As MySymboleButtonBand, ByVal value As Double)
        RaiseEvent ClickDown(Sender, value)
    End Sub
    Sub onIndexClick(ByVal Index As Integer)
        RaiseEvent IndexClick(Index)
    End Sub
    Sub onActionPersonnalise(ByVal Code As String)
        RaiseEvent ActionPersonnalise(Code)
    End Sub

    ''' <summary>
    ''' An empty or absent Type attribute leaves the band Personalisée; otherwise the enum parse of
    ''' the attribute decides it. A band is built for every node, but when a custom band with the
    ''' same title already exists only its properties are copied, so loading the same file twice
    ''' does not duplicate custom bands. Zoom, Deplacement and Sample nodes never match
    ''' GetBandByTitre and are always added.
    ''' </summary>
    Sub SetXML(ByVal xPathDoc As Xml.XPath.XPathDocument)
        Dim xNodes As Xml.XPath.XPathNodeIterator
        Dim xNavigator As Xml.XPath.XPathNavigator = xPathDoc.CreateNavigator()

        xNodes = xNavigator.Select("/Barres/Barre")
        While xNodes.MoveNext()

            Dim titre As String = xNodes.Current.GetAttribute("Titre", "")
            Dim ttype As String = xNodes.Current.GetAttribute("Type", "")
            Dim type As MySymboleButtonBand.TypeBarres = MySymboleButtonBand.TypeBarres.Personalisée

            If ttype <> "" Then
                [Enum].TryParse(ttype, type)
            End If

            Dim B As New MySymboleButtonBand(type, titre, mParent, xNodes.Current)
            Dim existingB As MySymboleButtonBand = GetBandByTitre(titre)
            If existingB Is Nothing Then
                Add(B)
            Else
                existingB.GetProprieteFrom(B)
            End If
        End While
    End Sub
    ''' <summary>
    ''' "/Boutons" can only match the document element, so this adds at most one Sample band per
    ''' document.
    ''' </summary>
    Sub SetXMLBoutons(ByVal xPathDoc As Xml.XPath.XPathDocument)
        Dim xNodes As Xml.XPath.XPathNodeIterator
        Dim xNavigator As Xml.XPath.XPathNavigator = xPathDoc.CreateNavigator()

        xNodes = xNavigator.Select("/Boutons")
        While xNodes.MoveNext()
            Dim B As New MySymboleButtonBand(MySymboleButtonBand.TypeBarres.Sample, mParent, xNodes.Current)
            Add(B)
        End While
    End Sub
    ''' <summary>
    ''' Builds the text that SetXML reads back: Sample bands are left out, each other band becomes a
    ''' Barre element indented by two tabs, with its Text escaped and its type written by enum name,
    ''' and the band's own GetXML(4) output goes inside. A band titled "A &amp; B" of type Zoom
    ''' gives Titre="A &amp;amp; B" Type="Zoom".
    ''' </summary>
    Function GetXML() As String
        Dim L As String
        Dim LT As String = ""
        Dim i As Integer
        For i = 1 To 2
            LT &= vbTab
        Next
        GetXML = "<?xml version='1.0' encoding='UTF-8'?>" & vbCrLf
        GetXML &= vbCrLf
        GetXML &= "<Barres>" & vbCrLf

        For j = 0 To Count - 1
            Dim MSB As MySymboleButtonBand = CType(Me(j), MySymboleButtonBand)
            If MSB.mType <> MySymboleButtonBand.TypeBarres.Sample Then
                L = LT & "<Barre Titre=" & Chr(34) & System.Security.SecurityElement.Escape(MSB.Text) & Chr(34) & " Type=" & Chr(34) & MSB.mType.ToString & Chr(34) & ">" & vbCrLf
                GetXML &= L
                GetXML &= MSB.GetXML(4)
                GetXML &= LT & "</Barre>" & vbCrLf
            End If
        Next
        GetXML &= "</Barres>" & vbCrLf
    End Function

    ''' <summary>
    ''' Writes BarreOutils.xml in the application root, replacing any earlier file through
    ''' FileMode.Create; when the root folder does not exist nothing is written.
    ''' </summary>
    Sub SaveBarresXML()
        Dim racineP As String = Déclarations.AppRacine ' Définit le répertoire racine de travail.
        If Directory.Exists(racineP) Then
            racineP &= "\BarreOutils.xml"

            Dim FS As New System.IO.FileStream(racineP, IO.FileMode.Create)
            Dim SR As New System.IO.StreamWriter(FS)
            SR.Write(GetXML)
            SR.Close()
            FS.Close()
        End If
    End Sub

    ''' <summary>
    ''' Merges into the current list without clearing it. The hidden Deplacement and Zoom bands are
    ''' added only after a file was actually read, so with no root folder or no file the list is
    ''' left unchanged.
    ''' </summary>
    Sub LoadBarresXML()
        Dim racineP As String = Déclarations.AppRacine ' Définit le répertoire racine de travail.
        If Directory.Exists(racineP) Then
            racineP &= "\BarreOutils.xml"
            If File.Exists(racineP) Then

                ' The stream is closed before the extra bands are added, so the file is released
                ' even if adding them fails.
                Using FS As New System.IO.FileStream(racineP, IO.FileMode.Open)
                Dim xpathDoc As New Xml.XPath.XPathDocument(FS)
                SetXML(xpathDoc)
                FS.Close()
                End Using
                If GetDeplacementBand() Is Nothing Then
                    Dim mSB As New MySymboleButtonBand(MySymboleButtonBand.TypeBarres.Deplacement, mParent)
                    mSB.Visible = False
                    Add(mSB)
                End If
                If GetZoomBand() Is Nothing Then
                    Dim mSB As New MySymboleButtonBand(MySymboleButtonBand.TypeBarres.Zoom, mParent)
                    mSB.Visible = False
                    Add(mSB)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same merge and extra bands as the overload above, for the path returned by RenvoiFichier.
    ''' Any exception while reading or merging is caught and not passed on, so bands merged before
    ''' the failure stay in the list.
    ''' </summary>
    Sub LoadBarresXML(ByVal Path As String)
        Path = RenvoiFichier(Path, ".xml", False)
        If File.Exists(Path) Then
            Try
                Using FS As New System.IO.FileStream(Path, IO.FileMode.Open)
                Dim xpathDoc As New Xml.XPath.XPathDocument(FS)
                SetXML(xpathDoc)
                FS.Close()
                End Using

                If GetDeplacementBand() Is Nothing Then
                    Dim mSB As New MySymboleButtonBand(MySymboleButtonBand.TypeBarres.Deplacement, mParent)
                    mSB.Visible = False
                    Add(mSB)
                End If
                If GetZoomBand() Is Nothing Then
                    Dim mSB As New MySymboleButtonBand(MySymboleButtonBand.TypeBarres.Zoom, mParent)
                    mSB.Visible = False
                    Add(mSB)
                End If
            Catch ex As Exception

            End Try

        End If
    End Sub

End Class
End Namespace

' Holds the display settings of a log view and the table of abbreviations, and converts both to
' and from XML. Journal keeps a background colour, four keyword styles, a font, line-number
' colours and two flags in public fields. Its properties carry the Category and Description
' attributes that a property grid uses to group them. GetXElement writes these fields to a
' "Journal" element and Load reads them back, so the element names in the two methods must stay
' identical. MyAbbreviations is a sorted dictionary whose keys are stored in upper case, and it
' calls MyCONFIG.SaveAbbreviations after each add or remove.
Imports System.Drawing

Namespace Configuration
''' <summary>
''' Définit le comportement du journal
''' </summary>
Public Class Journal
    ''' <summary>
    ''' The fields are public, so code that writes them directly and code that uses the properties
    ''' share the same state, and GetXElement and Load work on the fields.
    ''' </summary>
    Public mBackColor As Color = Color.White
    ''' <summary>
    ''' Each keyword style starts as Regular in its own colour. Load replaces these objects with new
    ''' ones and does not change the existing instances.
    ''' </summary>
    Public mColNOTE As New FontCONFIG With {.Couleur = Color.Chocolate, .Style = FontStyle.Regular}
    Public mColERREUR As New FontCONFIG With {.Couleur = Color.Red, .Style = FontStyle.Regular}
    Public mColATTENTION As New FontCONFIG With {.Couleur = Color.Green, .Style = FontStyle.Regular}
    Public mColNORMALE As New FontCONFIG With {.Couleur = Color.Black, .Style = FontStyle.Regular}
    Public mFont As New Font("Arial", 9)
    ''' <summary>
    ''' Stays Nothing until SetNewJournalFile assigns it, and it is not written to XML.
    ''' </summary>
    Public mFile As String
    Public mNumBack As Color = Color.LightGray
    Public mNumSel As Color = Color.Red
    Public mNumNormal As Color = Color.Blue
    Public mIsNum As Boolean = False
    ''' <summary>
    ''' No property exposes this flag, so it is reached only through the field and the XML round
    ''' trip.
    ''' </summary>
    Public mIsDock As Boolean = True
    ''' <summary>
    ''' Couleur d'arrière plan
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Couleurs"), System.ComponentModel.Description("Couleur d'arrière plan")> _
    Public Property BackColor() As Color
        Get
            Return mBackColor
        End Get
        Set(ByVal value As Color)
            mBackColor = value
        End Set
    End Property
    ''' <summary>
    ''' Couleur et style des NOTES
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Mots clés"), System.ComponentModel.Description("Couleur et style des NOTES")> _
    Public Property NOTE() As FontCONFIG
        Get
            Return mColNOTE
        End Get
        Set(ByVal value As FontCONFIG)
            mColNOTE = value
        End Set
    End Property
    ''' <summary>
    ''' Couleur et style des ERREUR
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Mots clés"), System.ComponentModel.Description("Couleur et style des ERREUR")> _
    Public Property ERREUR() As FontCONFIG
        Get
            Return mColERREUR
        End Get
        Set(ByVal value As FontCONFIG)
            mColERREUR = value
        End Set
    End Property
    ''' <summary>
    ''' Couleur et style des ATTENTION
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Mots clés"), System.ComponentModel.Description("Couleur et style des ATTENTION")> _
    Public Property ATTENTION() As FontCONFIG
        Get
            Return mColATTENTION
        End Get
        Set(ByVal value As FontCONFIG)
            mColATTENTION = value
        End Set
    End Property
    ''' <summary>
    ''' Couleur et style du texte normale 
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Mots clés"), System.ComponentModel.Description("Couleur et style du texte normale ")> _
    Public Property NORMALE() As FontCONFIG
        Get
            Return mColNORMALE
        End Get
        Set(ByVal value As FontCONFIG)
            mColNORMALE = value
        End Set
    End Property
    ''' <summary>
    ''' Police de caractères
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Police"), System.ComponentModel.Description("Police de caractères")> _
    Public Property Font() As Font
        Get
            Return mFont
        End Get
        Set(ByVal value As Font)
            mFont = value
        End Set
    End Property
    ''' <summary>
    ''' Couleur d'arrière plan des numéros de ligne
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Numéros de lignes"), System.ComponentModel.Description("Couleur d'arrière plan des numéros de ligne")> _
    Public Property NumberBackColor() As Color
        Get
            Return mNumBack
        End Get
        Set(ByVal value As Color)
            mNumBack = value
        End Set
    End Property
    ''' <summary>
    ''' Couleur du numéro de ligne en cours
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Numéros de lignes"), System.ComponentModel.Description("Couleur du numéro de ligne en cours")> _
    Public Property NumberSelected() As Color
        Get
            Return mNumSel
        End Get
        Set(ByVal value As Color)
            mNumSel = value
        End Set
    End Property
    ''' <summary>
    ''' Couleur des numéros de ligne normale
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Numéros de lignes"), System.ComponentModel.Description("Couleur des numéros de ligne normale")> _
    Public Property NumberNormal() As Color
        Get
            Return mNumNormal
        End Get
        Set(ByVal value As Color)
            mNumNormal = value
        End Set
    End Property
    ''' <summary>
    ''' Affiche ou non les numéros de ligne
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <System.ComponentModel.Category("Numéros de lignes"), System.ComponentModel.Description("Affiche ou non les numéros de ligne"), System.ComponentModel.DefaultValue(True)> _
    Public Property IsNumber() As Boolean
        Get
            Return mIsNum
        End Get
        Set(ByVal value As Boolean)
            mIsNum = value
        End Set
    End Property
    ''' <summary>
    ''' Colours, the font and the keyword styles are turned into text by the MyXML helpers. Booleans
    ''' are written by ToString as "True" or "False", a form that Boolean.TryParse in Load accepts.
    ''' The font is written under the name "Police".
    ''' </summary>
    Public Function GetXElement(ByVal ns As XNamespace) As XElement
        Dim xReturn As XElement
        xReturn = New XElement(ns + "Journal",
                               New XElement(ns + "BackColor", MyXML.GetXMLColor(mBackColor)),
                               New XElement(ns + "NumBack", MyXML.GetXMLColor(mNumBack)),
                               New XElement(ns + "NumSel", MyXML.GetXMLColor(mNumSel)),
                               New XElement(ns + "NumNormal", MyXML.GetXMLColor(mNumNormal)),
                               New XElement(ns + "IsNum", mIsNum.ToString),
                               New XElement(ns + "IsDock", mIsDock.ToString),
                               New XElement(ns + "Police", MyXML.GetXMLFont(mFont)),
                               New XElement(ns + "ColNOTE", MyXML.GetXMLFontConfig(mColNOTE)),
                               New XElement(ns + "ColERREUR", MyXML.GetXMLFontConfig(mColERREUR)),
                               New XElement(ns + "ColATTENTION", MyXML.GetXMLFontConfig(mColATTENTION)),
                               New XElement(ns + "ColNORMALE", MyXML.GetXMLFontConfig(mColNORMALE)))
        Return xReturn
    End Function
    Public Sub Load(ByVal gpxDoc As XDocument, ByVal fTcx As XNamespace)
        ' The query is deferred and runs when the For Each enumerates it. If any expected child
        ' element is missing, s.Element returns Nothing and reading .Value throws at that point.
        Dim JournalColl = From s In gpxDoc.Descendants(fTcx + "Configuration").Descendants(fTcx + "Journal") Select New MyJournalXMLHelper With {
            .BackColor = s.Element(fTcx + "BackColor").Value,
            .ColATTENTION = s.Element(fTcx + "ColATTENTION").Value,
            .ColERREUR = s.Element(fTcx + "ColERREUR").Value,
            .ColNORMALE = s.Element(fTcx + "ColNORMALE").Value,
            .ColNOTE = s.Element(fTcx + "ColNOTE").Value,
            .IsDock = s.Element(fTcx + "IsDock").Value,
            .IsNum = s.Element(fTcx + "IsNum").Value,
            .Font = s.Element(fTcx + "Police").Value,
            .NumSel = s.Element(fTcx + "NumSel").Value,
            .NumBack = s.Element(fTcx + "NumBack").Value,
            .NumNormal = s.Element(fTcx + "NumNormal").Value}
        ' Every Journal element found under Configuration is applied in document order, so the
        ' last one wins. If none is found, all fields keep their current values.
        For Each xJournal In JournalColl
            mBackColor = MyXML.GetColorFromXML3(xJournal.BackColor)
            mNumBack = MyXML.GetColorFromXML3(xJournal.NumBack)
            mNumNormal = MyXML.GetColorFromXML3(xJournal.NumNormal)
            mNumSel = MyXML.GetColorFromXML3(xJournal.NumSel)
            mColATTENTION = MyXML.GetFontConfigFromXML(xJournal.ColATTENTION)
            mColERREUR = MyXML.GetFontConfigFromXML(xJournal.ColERREUR)
            mColNORMALE = MyXML.GetFontConfigFromXML(xJournal.ColNORMALE)
            mColNOTE = MyXML.GetFontConfigFromXML(xJournal.ColNOTE)
            mFont = MyXML.GetFontFromXML(xJournal.Font)
            ' TryParse writes straight into the field. Text that does not parse sets the field to
            ' False instead of keeping its old value. Case is ignored, so "true" and "True" both
            ' give True.
            Boolean.TryParse(xJournal.IsNum, mIsNum)
            Boolean.TryParse(xJournal.IsDock, mIsDock)
        Next
    End Sub
    ''' <summary>
    ''' Looks in the folder registered under "JOURNAL" in CONFIG.GENERAL.mLibs for the first free
    ''' number. If Journal_1.log and Journal_2.log exist, the loop stops at 3 and mFile becomes
    ''' Journal_3.log. If only Journal_2.log exists, it picks Journal_1.log. The file itself is not
    ''' created here.
    ''' </summary>
    Public Sub SetNewJournalFile()
        Dim xDir As String = CONFIG.GENERAL.mLibs.Item("JOURNAL")
        Dim xFile As String = "Journal_"
        Dim xIndex As Integer = 1
        While IO.File.Exists(IO.Path.Combine(xDir, xFile & xIndex.ToString & ".log"))
            xIndex += 1
        End While
        mFile = IO.Path.Combine(xDir, xFile & xIndex.ToString & ".log")
    End Sub
End Class

''' <summary>
''' Keys are upper-cased on every write and lookup, so "abc" and "ABC" name the same entry, and
''' entries are sorted by their upper-case key.
''' </summary>
Public Class MyAbbreviations
    Inherits SortedDictionary(Of String, String)

    ''' <summary>
    ''' The getter returns Nothing for an unknown key instead of throwing. The setter changes only
    ''' keys that already exist and quietly ignores new ones. Because these members use Shadows,
    ''' code that holds the object as a SortedDictionary calls the base members and skips the
    ''' upper-casing.
    ''' </summary>
    Default Public Shadows Property Item(ByVal key As String) As String
        Get
            Return If(ContainsKey(key), MyBase.Item(key.ToUpper), Nothing)
        End Get
        Set(value As String)
            If ContainsKey(key) Then MyBase.Item(key.ToUpper) = value
        End Set
    End Property
    ''' <summary>
    ''' A Nothing key throws here when ToUpper is called.
    ''' </summary>
    Public Shadows Function ContainsKey(key As String) As Boolean
        Return MyBase.ContainsKey(key.ToUpper)
    End Function
    ''' <summary>
    ''' Unlike the base Add, an existing key has its value replaced instead of raising an error.
    ''' Every call saves the whole table.
    ''' </summary>
    Public Shadows Sub Add(ByVal key As String, ByVal value As String)
        If ContainsKey(key) Then
            Item(key.ToUpper) = value
        Else
            MyBase.Add(key.ToUpper, value)
        End If
        MyCONFIG.SaveAbbreviations()
    End Sub

    ''' <summary>
    ''' Turns each pair into a MyXMLLib, with the key in Nom and the value in Path, in sorted key
    ''' order.
    ''' </summary>
    Public Function GetXList() As List(Of MyXMLLib)
        Dim xReturn As New List(Of MyXMLLib)
        For Each xItem In Me
            Dim xLib As New MyXMLLib
            xLib.Nom = xItem.Key
            xLib.Path = xItem.Value
            xReturn.Add(xLib)
        Next
        Return xReturn
    End Function
    ''' <summary>
    ''' Reverse lookup by value, ignoring case, that scans every entry. It returns the first
    ''' matching key in sorted order, or "" if no value matches.
    ''' </summary>
    Public Function GetCle(ByVal Code As String) As String
        For Each xItem In Me
            If xItem.Value.ToUpper = Code.ToUpper Then Return xItem.Key
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Saves only when an entry was actually removed.
    ''' </summary>
    Public Shadows Sub Remove(ByVal key As String)
        If (ContainsKey(key)) Then
            MyBase.Remove(key.ToUpper)
            MyCONFIG.SaveAbbreviations()
        End If
    End Sub
    Public Function GetXElement(ByVal ns As XNamespace) As XElement
        Dim xReturn As XElement
        ' Each entry becomes an "Abbreviation" element with a "Nom" attribute and the value as its
        ' text, which is the layout Load expects.
        xReturn = New XElement(ns + "Abbreviations", From xItem In GetXList Select New XElement(ns + "Abbreviation", New XAttribute("Nom", xItem.Nom), xItem.Path))
        Return xReturn
    End Function
    Public Sub Load(ByVal gpxDoc As XDocument, ByVal fTcx As XNamespace)
        ' An Abbreviation element without a "Nom" attribute makes .Value throw during enumeration.
        Dim JournalColl = From s In gpxDoc.Descendants(fTcx + "Abbreviations").Descendants(fTcx + "Abbreviation") Select New MyXMLLib With {.Nom = s.Attribute("Nom").Value, .Path = s.Value}
        ' The table is cleared first, so the document replaces the current entries instead of
        ' merging with them.
        Me.Clear()
        For Each xLib In JournalColl
            ' Goes through the custom Add, so keys that differ only in case collapse to one entry
            ' with the later value. A save also runs for each entry loaded.
            Me.Add(xLib.Nom, xLib.Path)
        Next
    End Sub

End Class

End Namespace

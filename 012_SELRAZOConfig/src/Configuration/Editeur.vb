' Holds the code editor's display settings: the background and line-number colours, whether line
' numbers are shown, the font, a colour-and-style pair for each syntax-highlighting category, and
' collections of abbreviations, macro subroutines and matrix functions. GetXElement writes these
' settings into an "Editeur" XML element, and Load reads them back from every "Editeur" element
' under "Configuration", so the child element names used by the two methods must stay matched. The
' properties expose the same fields to a property grid through Description and Category attributes
' and hide the three collections from it. Of the three collections, only the abbreviations are
' saved and loaded here.
Imports Selrazo.Config.Configuration
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Xml.Linq

Namespace Configuration

    Public Class Editeur

#Region "Membres"

        ''' <summary>
        ''' Default background; the BackColor property reads and writes this same field, so code may
        ''' use either one.
        ''' </summary>
        Public mBackColor As Drawing.Color = Color.White

        ' mots clés
        Public mColCode As New FontCONFIG With {.Couleur = Color.Brown, .Style = FontStyle.Regular}
        ''' <summary>
        ''' Each highlighting category owns its own FontCONFIG instance, and these defaults stay in
        ''' effect until Load assigns new references from the XML.
        ''' </summary>
        Public mColLogique As New FontCONFIG With {.Couleur = Color.Blue, .Style = FontStyle.Regular}
        Public mColMath As New FontCONFIG With {.Couleur = Color.DarkGoldenrod, .Style = FontStyle.Regular}
        Public mColOp As New FontCONFIG With {.Couleur = Color.Coral, .Style = FontStyle.Regular}
        Public mColOper As New FontCONFIG With {.Couleur = Color.Orange, .Style = FontStyle.Regular}
        Public mColTabProc As New FontCONFIG With {.Couleur = Color.Blue, .Style = FontStyle.Regular}
        Public mColProcédure As New FontCONFIG With {.Couleur = Color.DarkCyan, .Style = FontStyle.Regular}
        Public mColNORMALE As New FontCONFIG With {.Couleur = Color.Black, .Style = FontStyle.Regular}
        Public mColChaine As New FontCONFIG With {.Couleur = Color.HotPink, .Style = FontStyle.Regular}
        Public mColCommentaires As New FontCONFIG With {.Couleur = Color.Green, .Style = FontStyle.Regular}
        Public mColMacro As New FontCONFIG With {.Couleur = Color.Red, .Style = FontStyle.Regular}
        Public mColMacroFonc As New FontCONFIG With {.Couleur = Color.OrangeRed, .Style = FontStyle.Regular}

        ' numéro de ligne
        Public mNumBack As Drawing.Color = Color.White
        ''' <summary>
        ''' Colour of the current line's number, exposed as NumberSelected.
        ''' </summary>
        Public mNumSel As Drawing.Color = Color.MidnightBlue
        Public mNumNormal As Drawing.Color = Color.Blue
        ''' <summary>
        ''' Starts as True, which matches DefaultValue(True) on IsNumber, so the property grid shows
        ''' it as unchanged until it is switched off.
        ''' </summary>
        Public mIsNum As Boolean = True

        ''' <summary>
        ''' Default font, which Load replaces with the one read from the "Police" element.
        ''' </summary>
        Public mFont As New Drawing.Font("Courier New", 9)

        ' abbreviations
        Public mAbbs As New MyAbbreviations

        ' fonctions MACROS
        Public mSubs As New MySubRoutines

        ' fonctions Matrix
        Public mFoncsMatrix As New MyDefFONCs

#End Region

        '#################################################################
#Region "Fonctions"
#Region "Save"
        ''' <summary>
        ''' Builds one "Editeur" element in namespace ns, with one child per setting and an
        ''' "Abbreviations" child holding one "Abbreviation" per entry of mAbbs.GetXList. Each entry
        ''' carries its Nom as an attribute and its Path as text. mSubs and mFoncsMatrix are not
        ''' written.
        ''' </summary>
        Public Function GetXElement(ns As XNamespace) As XElement

            ' Child names must match what Load reads: the font goes under "Police", and
            ' mColProcédure goes under "ColProcedure" without the accent. IsNum is written with
            ' Boolean.ToString as "True" or "False", which Boolean.TryParse in Load accepts.
            Return New XElement(ns + "Editeur", _
                                New XElement(ns + "BackColor", MyXML.GetXMLColor(mBackColor)), _
                                New XElement(ns + "NumBack", MyXML.GetXMLColor(mNumBack)), _
                                New XElement(ns + "NumSel", MyXML.GetXMLColor(mNumSel)), _
                                New XElement(ns + "NumNormal", MyXML.GetXMLColor(mNumNormal)), _
                                New XElement(ns + "IsNum", mIsNum.ToString), _
                                New XElement(ns + "Police", MyXML.GetXMLFont(mFont)), _
                                New XElement(ns + "ColCode", MyXML.GetXMLFontConfig(mColCode)), _
                                New XElement(ns + "ColLogique", MyXML.GetXMLFontConfig(mColLogique)), _
                                New XElement(ns + "ColMath", MyXML.GetXMLFontConfig(mColMath)), _
                                New XElement(ns + "ColOp", MyXML.GetXMLFontConfig(mColOp)), _
                                New XElement(ns + "ColOper", MyXML.GetXMLFontConfig(mColOper)), _
                                New XElement(ns + "ColTabProc", MyXML.GetXMLFontConfig(mColTabProc)), _
                                New XElement(ns + "ColProcedure", MyXML.GetXMLFontConfig(mColProcédure)), _
                                New XElement(ns + "ColNORMALE", MyXML.GetXMLFontConfig(mColNORMALE)), _
                                New XElement(ns + "ColChaine", MyXML.GetXMLFontConfig(mColChaine)), _
                                New XElement(ns + "ColCommentaires", MyXML.GetXMLFontConfig(mColCommentaires)), _
                                New XElement(ns + "ColMacro", MyXML.GetXMLFontConfig(mColMacro)), _
                                New XElement(ns + "ColMacroFonc", MyXML.GetXMLFontConfig(mColMacroFonc)), _
                                New XElement(ns + "Abbreviations", _
                                             From xlist In mAbbs.GetXList _
                                             Select New XElement(ns + "Abbreviation", New XAttribute("Nom", xlist.Nom), xlist.Path) _
                                            ) _
                                )

        End Function
#End Region

#Region "Load"
        Public Sub Load(gpxDoc As XDocument, fTcx As XNamespace)

            ' The query is deferred and runs only when the For Each below enumerates it. Each
            ' Element(...).Value then needs that child to exist, so an Editeur lacking any one of
            ' these children stops the load with an exception. The nested Abbreviations query is
            ' also lazy, and an Abbreviation without a "Nom" attribute fails when it is
            ' enumerated.
            Dim xEditeurs = From el In gpxDoc.Descendants(fTcx + "Configuration").Descendants(fTcx + "Editeur") _
                            Select New MyEditeurXMLHelper With _
                            {
                                .BackColor = el.Element(fTcx + "BackColor").Value, _
                                .ColChaine = el.Element(fTcx + "ColChaine").Value, _
                                .ColCode = el.Element(fTcx + "ColCode").Value, _
                                .ColCommentaires = el.Element(fTcx + "ColCommentaires").Value, _
                                .ColLogique = el.Element(fTcx + "ColLogique").Value, _
                                .ColMacro = el.Element(fTcx + "ColMacro").Value, _
                                .ColMacroFonc = el.Element(fTcx + "ColMacroFonc").Value, _
                                .ColMath = el.Element(fTcx + "ColMath").Value, _
                                .ColNORMALE = el.Element(fTcx + "ColNORMALE").Value, _
                                .ColOp = el.Element(fTcx + "ColOp").Value, _
                                .ColOper = el.Element(fTcx + "ColOper").Value, _
                                .ColProcédure = el.Element(fTcx + "ColProcedure").Value, _
                                .ColTabProc = el.Element(fTcx + "ColTabProc").Value, _
                                .Font = el.Element(fTcx + "Police").Value, _
                                .IsNum = el.Element(fTcx + "IsNum").Value, _
                                .NumBack = el.Element(fTcx + "NumBack").Value, _
                                .NumNormal = el.Element(fTcx + "NumNormal").Value, _
                                .NumSel = el.Element(fTcx + "NumSel").Value, _
                                .Abbreviations = From abb In el.Descendants(fTcx + "Abbreviations").Descendants(fTcx + "Abbreviation") Select New MyXMLLib With {.Nom = abb.Attribute("Nom").Value, .Path = abb.Value} _
                            }

            ' Each matching Editeur element overwrites the same fields, so with several elements
            ' the last one wins. With none, every field keeps its current value, and the
            ' abbreviations are not cleared either.
            For Each itm As MyEditeurXMLHelper In xEditeurs
                ' Clearing first makes the loaded list replace the existing abbreviations instead
                ' of being appended to them. Because the clear runs for each element, only the
                ' last element's abbreviations remain.
                mAbbs.Clear()
                For Each abb As MyXMLLib In itm.Abbreviations
                    mAbbs.Add(abb.Nom, abb.Path)
                Next
                ' Colours are converted from their stored text by GetColorFromXML3 and font
                ' settings by GetFontConfigFromXML, and each call's result is assigned as a new
                ' reference rather than copied into the existing object.
                mBackColor = MyXML.GetColorFromXML3(itm.BackColor)
                mNumBack = MyXML.GetColorFromXML3(itm.NumBack)
                mNumNormal = MyXML.GetColorFromXML3(itm.NumNormal)
                mNumSel = MyXML.GetColorFromXML3(itm.NumSel)
                ' TryParse sets mIsNum to False whenever the text is not a valid Boolean, so a
                ' malformed value turns line numbers off instead of keeping the previous setting.
                ' For example, " true " parses to True because case and surrounding spaces are
                ' ignored, while "1" gives False.
                Boolean.TryParse(itm.IsNum, mIsNum)
                ' Replaces the font reference as a whole; the old Font object is not reused.
                mFont = MyXML.GetFontFromXML(itm.Font)
                mColChaine = MyXML.GetFontConfigFromXML(itm.ColChaine)
                mColCode = MyXML.GetFontConfigFromXML(itm.ColCode)
                mColCommentaires = MyXML.GetFontConfigFromXML(itm.ColCommentaires)
                mColLogique = MyXML.GetFontConfigFromXML(itm.ColLogique)
                mColMacro = MyXML.GetFontConfigFromXML(itm.ColMacro)
                mColMacroFonc = MyXML.GetFontConfigFromXML(itm.ColMacroFonc)
                mColMath = MyXML.GetFontConfigFromXML(itm.ColMath)
                mColNORMALE = MyXML.GetFontConfigFromXML(itm.ColNORMALE)
                mColOp = MyXML.GetFontConfigFromXML(itm.ColOp)
                mColOper = MyXML.GetFontConfigFromXML(itm.ColOper)
                ' The XML element is "ColProcedure" without an accent, as written by GetXElement.
                mColProcédure = MyXML.GetFontConfigFromXML(itm.ColProcédure)
                mColTabProc = MyXML.GetFontConfigFromXML(itm.ColTabProc)
            Next
        End Sub
#End Region
#End Region

#Region "Propriétés"
        ''' <summary>
        ''' Each property below passes straight through to its field with no validation, so Nothing
        ''' or any colour is stored as given. Category decides the property-grid group it appears
        ''' under.
        ''' </summary>
        <Description("Couleur d'arrière plan"), Category("Couleurs")> _
        Property BackColor() As Drawing.Color
            Get
                Return mBackColor
            End Get
            Set(ByVal value As Drawing.Color)
                mBackColor = value
            End Set
        End Property

        ''''''''''''''''''''''''''
        ' mots clés
        <Description("Couleur du code"), Category("Mots clés")> _
        Property Code() As FontCONFIG
            Get
                Return mColCode
            End Get
            Set(ByVal value As FontCONFIG)
                mColCode = value
            End Set
        End Property

        ''' <summary>
        ''' Logique, Math and the other keyword properties return the FontCONFIG instance itself, so
        ''' editing its colour or style through the grid changes the stored setting directly.
        ''' </summary>
        <Description("Couleur des opérateurs logiques"), Category("Mots clés")> _
        Property Logique() As FontCONFIG
            Get
                Return mColLogique
            End Get
            Set(ByVal value As FontCONFIG)
                mColLogique = value
            End Set
        End Property

        <Description("Couleur des fonctions"), Category("Mots clés")> _
        Property Math() As FontCONFIG
            Get
                Return mColMath
            End Get
            Set(ByVal value As FontCONFIG)
                mColMath = value
            End Set
        End Property

        ''' <summary>
        ''' OptionsProc is backed by mColOp (saved as "ColOp"), while Operateur below is backed by
        ''' mColOper (saved as "ColOper"); the two are easy to confuse.
        ''' </summary>
        <Description("Couleur des options de procédure"), Category("Mots clés")> _
        Property OptionsProc() As FontCONFIG
            Get
                Return mColOp
            End Get
            Set(ByVal value As FontCONFIG)
                mColOp = value
            End Set
        End Property

        <Description("Couleur des opérateurs"), Category("Mots clés")> _
        Property Operateur() As FontCONFIG
            Get
                Return mColOper
            End Get
            Set(ByVal value As FontCONFIG)
                mColOper = value
            End Set
        End Property

        ''' <summary>
        ''' TabProc is backed by mColTabProc and saved under "ColTabProc".
        ''' </summary>
        <Description("Couleur de Proc, Tab, Matrix"), Category("Mots clés")> _
        Property TabProc() As FontCONFIG
            Get
                Return mColTabProc
            End Get
            Set(ByVal value As FontCONFIG)
                mColTabProc = value
            End Set
        End Property

        ''' <summary>
        ''' The property name has an accent and so does the field, but the saved element name does
        ''' not.
        ''' </summary>
        <Description("Couleur des noms de procédure"), Category("Mots clés")> _
        Property Procédure() As FontCONFIG
            Get
                Return mColProcédure
            End Get
            Set(ByVal value As FontCONFIG)
                mColProcédure = value
            End Set
        End Property

        <Description("Couleur du texte normal"), Category("Mots clés")> _
        Property NORMALE() As FontCONFIG
            Get
                Return mColNORMALE
            End Get
            Set(ByVal value As FontCONFIG)
                mColNORMALE = value
            End Set
        End Property

        <Description("Couleur des chaînes de caractères"), Category("Mots clés")> _
        Property Chaine() As FontCONFIG
            Get
                Return mColChaine
            End Get
            Set(ByVal value As FontCONFIG)
                mColChaine = value
            End Set
        End Property

        <Description("Couleur des commentaires"), Category("Mots clés")> _
        Property Commentaires() As FontCONFIG
            Get
                Return mColCommentaires
            End Get
            Set(ByVal value As FontCONFIG)
                mColCommentaires = value
            End Set
        End Property

        <Description("Couleur du macro langage"), Category("Mots clés")> _
        Property Macro() As FontCONFIG
            Get
                Return mColMacro
            End Get
            Set(ByVal value As FontCONFIG)
                mColMacro = value
            End Set
        End Property

        <Description("Couleur des macros fonctions"), Category("Mots clés")> _
        Property MacroFonc() As FontCONFIG
            Get
                Return mColMacroFonc
            End Get
            Set(ByVal value As FontCONFIG)
                mColMacroFonc = value
            End Set
        End Property

        ''''''''''''''''''''''''''
        ' numéros de lignes
        <Description("Couleur d'arrière plan des numéros de ligne"), Category("Numéros de lignes")> _
        Property NumberBackColor() As Drawing.Color
            Get
                Return mNumBack
            End Get
            Set(ByVal value As Drawing.Color)
                mNumBack = value
            End Set
        End Property

        <Description("Couleur du numéro de ligne en cours"), Category("Numéros de lignes")> _
        Property NumberSelected() As Drawing.Color
            Get
                Return mNumSel
            End Get
            Set(ByVal value As Drawing.Color)
                mNumSel = value
            End Set
        End Property

        <Description("Couleur des numéros de ligne normale"), Category("Numéros de lignes")> _
        Property NumberNormal() As Drawing.Color
            Get
                Return mNumNormal
            End Get
            Set(ByVal value As Drawing.Color)
                mNumNormal = value
            End Set
        End Property

        ''' <summary>
        ''' DefaultValue(True) lets the property grid reset this value to True and show it in bold
        ''' only when it differs.
        ''' </summary>
        <Description("Affiche ou non les numéros de ligne"), Category("Numéros de lignes"), DefaultValue(True)> _
        Property IsNumber() As Boolean
            Get
                Return mIsNum
            End Get
            Set(ByVal value As Boolean)
                mIsNum = value
            End Set
        End Property

        ''''''''''''''''''''''''''
        <Description("Police de caractères"), Category("Police")> _
        Property Font() As Drawing.Font
            Get
                ' Returns the stored Font reference itself; the setter stores whatever reference
                ' it is given.
                Return mFont
            End Get
            Set(ByVal value As Drawing.Font)
                mFont = value
            End Set
        End Property

        ''''''''''''''''''''''''''
        <Browsable(False)> _
        Property Abbreviations() As MyAbbreviations
            Get
                ' Hidden from the grid by Browsable(False). Assigning a new collection changes
                ' which object Load clears and refills and which object GetXElement saves.
                Return mAbbs
            End Get
            Set(ByVal value As MyAbbreviations)
                mAbbs = value
            End Set
        End Property

        <Browsable(False)> _
        Property FoncMacros() As MySubRoutines
            Get
                ' Hidden from the grid; this collection is not written by GetXElement nor read by
                ' Load, so it must be persisted elsewhere if needed.
                Return mSubs
            End Get
            Set(ByVal value As MySubRoutines)
                mSubs = value
            End Set
        End Property

        <Browsable(False)> _
        Property FonctionsMatrix() As MyDefFONCs
            Get
                ' Like FoncMacros, this collection is hidden from the grid and is not part of the
                ' Editeur XML that this class saves and loads.
                Return mFoncsMatrix
            End Get
            Set(ByVal value As MyDefFONCs)
                mFoncsMatrix = value
            End Set
        End Property
#End Region

    End Class

End Namespace

Imports System.ComponentModel
Imports System.Xml.Linq

Namespace Configuration
Public Class Donnees

#Region "Variables"

    Private mF As Drawing.Font
    Private mDegrade11 As Color = Color.White
    Private mDegrade12 As Color = Color.White
    Private mDegrade21 As Color = Color.White
    Private mDegrade22 As Color = Color.LightGray
    Private mDegradeObs1 As Color = Color.LightGray
    Private mDegradeObs2 As Color = Color.LightGray
    Private mTextColorSel As Color = Color.Red
    Private mTextColor As Color = Color.Black
    Private mTextObsColor As Color = Color.Black
    Private mBordSel As Color = Color.Red
    Private mBord As Color = Color.Black
    Private mTitreColor As Color = Color.Black
    Private mTitreColorSel As Color = Color.Black
    Private mTitreDegrade1 As Color = Color.LightGray
    Private mTitreDegrade2 As Color = Color.LightGray
    Private mTitreBordSel As Color = Color.Red
    Private mTitreBord As Color = Color.Gray
    Private mIsObs As Boolean = False
    Private mIsLabel As Boolean = True
    Private mMaxWidth As Integer = 150

#End Region

    Public Sub New()
        mF = New Font("Arial", 8, FontStyle.Regular)
    End Sub

#Region "Propriétés"

    <Category("Police"), Description("Police de caractères")>
    Public Property Font As Drawing.Font
        Get
            Return mF
        End Get
        Set(value As Drawing.Font)
            mF = value
        End Set
    End Property

    <Category("Cellules"), Description("Couleur des cellules impaires")>
    Public Property Degrade11 As Color
        Get
            Return mDegrade11
        End Get
        Set(value As Color)
            mDegrade11 = value
        End Set
    End Property

    <Category("Cellules"), Description("Couleur du dégradé des cellules impaires")>
    Public Property Degrade12 As Color
        Get
            Return mDegrade12
        End Get
        Set(value As Color)
            mDegrade12 = value
        End Set
    End Property

    <Category("Cellules"), Description("Couleur des cellules paires")>
    Public Property Degrade21 As Color
        Get
            Return mDegrade21
        End Get
        Set(value As Color)
            mDegrade21 = value
        End Set
    End Property

    <Category("Cellules"), Description("Couleur du dégradé des cellules paires")>
    Public Property Degrade22 As Color
        Get
            Return mDegrade22
        End Get
        Set(value As Color)
            mDegrade22 = value
        End Set
    End Property

    <Category("Observations"), Description("Couleur des observations")>
    Public Property DegradeObs1 As Color
        Get
            Return mDegradeObs1
        End Get
        Set(value As Color)
            mDegradeObs1 = value
        End Set
    End Property

    <Category("Observations"), Description("Couleur du dégradé des observations")>
    Public Property DegradeObs2 As Color
        Get
            Return mDegradeObs2
        End Get
        Set(value As Color)
            mDegradeObs2 = value
        End Set
    End Property

    <Category("Variables"), Description("Couleur des noms de variables")>
    Public Property TitreDegrade1 As Color
        Get
            Return mTitreDegrade1
        End Get
        Set(value As Color)
            mTitreDegrade1 = value
        End Set
    End Property

    <Category("Variables"), Description("Couleur du dégradé des noms de variables")>
    Public Property TitreDegrade2 As Color
        Get
            Return mTitreDegrade2
        End Get
        Set(value As Color)
            mTitreDegrade2 = value
        End Set
    End Property

    <Category("Cellules"), Description("Couleur des bordures des cellules")>
    Public Property Bord As Color
        Get
            Return mBord
        End Get
        Set(value As Color)
            mBord = value
        End Set
    End Property

    <Category("Cellules"), Description("Couleur des bordures des cellules selectionnées")>
    Public Property BordSel As Color
        Get
            Return mBordSel
        End Get
        Set(value As Color)
            mBordSel = value
        End Set
    End Property

    <Category("Cellules"), Description("Couleur du texte des cellules")>
    Public Property TextColor As Color
        Get
            Return mTextColor
        End Get
        Set(value As Color)
            mTextColor = value
        End Set
    End Property

    <Category("Cellules"), Description("Couleur du texte des cellules sélectionnées")>
    Public Property TextColorSel As Color
        Get
            Return mTextColorSel
        End Get
        Set(value As Color)
            mTextColorSel = value
        End Set
    End Property

    <Category("Observations"), Description("Couleur du texte des observations")>
    Public Property TextObsColor As Color
        Get
            Return mTextObsColor
        End Get
        Set(value As Color)
            mTextObsColor = value
        End Set
    End Property

    <Category("Variables"), Description("Couleur de la bordure des noms de variables")>
    Public Property TitreBord As Color
        Get
            Return mTitreBord
        End Get
        Set(value As Color)
            mTitreBord = value
        End Set
    End Property

    <Category("Variables"), Description("Couleur de la bordure des noms de variables sélectionnés")>
    Public Property TitreBordSel As Color
        Get
            Return mTitreBordSel
        End Get
        Set(value As Color)
            mTitreBordSel = value
        End Set
    End Property

    <Category("Variables"), Description("Couleur du texte des noms de variables")>
    Public Property TitreColor As Color
        Get
            Return mTitreColor
        End Get
        Set(value As Color)
            mTitreColor = value
        End Set
    End Property

    <Category("Variables"), Description("Couleur du texte des noms de variables sélectionnés")>
    Public Property TitreColorSel As Color
        Get
            Return mTitreColorSel
        End Get
        Set(value As Color)
            mTitreColorSel = value
        End Set
    End Property

    <Category("Variables"), Description("Largeur maximum des colonnes")>
    Public Property MaxWidth As Integer
        Get
            Return mMaxWidth
        End Get
        Set(value As Integer)
            mMaxWidth = value
        End Set
    End Property

    <Category("Numéros de lignes"), Description("Affiche ou non les numéros de ligne"), DefaultValue(True)>
    Public Property IsNumber As Boolean
        Get
            Return mIsObs
        End Get
        Set(value As Boolean)
            mIsObs = value
        End Set
    End Property

    <Category("Variables"), Description("Affiche les labels au lieu des noms de variables"), DefaultValue(False)>
    Public Property IsLabel As Boolean
        Get
            Return mIsLabel
        End Get
        Set(value As Boolean)
            mIsLabel = value
        End Set
    End Property

#End Region

#Region "Xml"

    Public Function GetXElement(ns As XNamespace) As XElement
        Dim result As New XElement(ns + "Donnees",
               New XElement(ns + "Degrade11", MyXML.GetXMLColor(mDegrade11)),
                 New XElement(ns + "Degrade12", MyXML.GetXMLColor(mDegrade12)),
                 New XElement(ns + "Degrade21", MyXML.GetXMLColor(mDegrade21)),
                 New XElement(ns + "Degrade22", MyXML.GetXMLColor(mDegrade22)),
                 New XElement(ns + "DegradeObs1", MyXML.GetXMLColor(mDegradeObs1)),
                 New XElement(ns + "DegradeObs2", MyXML.GetXMLColor(mDegradeObs2)),
                  New XElement(ns + "TextColorSel", MyXML.GetXMLColor(mTextColorSel)),
                 New XElement(ns + "TextColor", MyXML.GetXMLColor(mTextColor)),
                 New XElement(ns + "TextObsColor", MyXML.GetXMLColor(mTextObsColor)),
                 New XElement(ns + "BordSel", MyXML.GetXMLColor(mBordSel)),
                 New XElement(ns + "Bord", MyXML.GetXMLColor(mBord)),
                 New XElement(ns + "TitreColor", MyXML.GetXMLColor(mTitreColor)),
                 New XElement(ns + "TitreColorSel", MyXML.GetXMLColor(mTitreColorSel)),
                 New XElement(ns + "TitreDegrade1", MyXML.GetXMLColor(mTitreDegrade1)),
                 New XElement(ns + "TitreDegrade2", MyXML.GetXMLColor(mTitreDegrade2)),
                 New XElement(ns + "TitreBordSel", MyXML.GetXMLColor(mTitreBordSel)),
                 New XElement(ns + "TitreBord", MyXML.GetXMLColor(mTitreBord)),
                 New XElement(ns + "IsObs", mIsObs.ToString),
                 New XElement(ns + "IsLabel", mIsLabel.ToString),
                 New XElement(ns + "MaxWidth", mMaxWidth.ToString),
                 New XElement(ns + "Police", MyXML.GetXMLFont(mF))
                )
        Return result
    End Function

#End Region

#Region "Chargement"

    Public Sub Load(ByVal gpxDoc As XDocument, ByVal fTcx As XNamespace)
        Dim ranking = From feed In gpxDoc.Descendants(fTcx + "Configuration").Descendants(fTcx + "Donnees")
                      Select New MyDonneesXMLHelper With {
                          .Bord = feed.Element(fTcx + "Bord").Value,
                          .BordSel = feed.Element(fTcx + "BordSel").Value,
                          .Degrade11 = feed.Element(fTcx + "Degrade11").Value,
                          .Degrade12 = feed.Element(fTcx + "Degrade12").Value,
                          .Degrade21 = feed.Element(fTcx + "Degrade21").Value,
                          .Degrade22 = feed.Element(fTcx + "Degrade22").Value,
                          .DegradeObs1 = feed.Element(fTcx + "DegradeObs1").Value,
                          .DegradeObs2 = feed.Element(fTcx + "DegradeObs2").Value,
                          .F = feed.Element(fTcx + "Police").Value,
                          .IsLabel = feed.Element(fTcx + "IsLabel").Value,
                          .IsObs = feed.Element(fTcx + "IsObs").Value,
                          .MaxWidth = feed.Element(fTcx + "MaxWidth").Value,
                          .TextColor = feed.Element(fTcx + "TextColor").Value,
                          .TextColorSel = feed.Element(fTcx + "TextColorSel").Value,
                          .TextObsColor = feed.Element(fTcx + "TextObsColor").Value,
                          .TitreBord = feed.Element(fTcx + "TitreBord").Value,
                          .TitreBordSel = feed.Element(fTcx + "TitreBordSel").Value,
                          .TitreColor = feed.Element(fTcx + "TitreColor").Value,
                          .TitreColorSel = feed.Element(fTcx + "TitreColorSel").Value,
                          .TitreDegrade1 = feed.Element(fTcx + "TitreDegrade1").Value,
                          .TitreDegrade2 = feed.Element(fTcx + "TitreDegrade2").Value
                      }

        For Each itm As MyDonneesXMLHelper In ranking
            Me.Bord = MyXML.GetColorFromXML3(itm.Bord)
            Me.BordSel = MyXML.GetColorFromXML3(itm.BordSel)
            Me.Degrade11 = MyXML.GetColorFromXML3(itm.Degrade11)
            Me.Degrade12 = MyXML.GetColorFromXML3(itm.Degrade12)
            Me.Degrade21 = MyXML.GetColorFromXML3(itm.Degrade21)
            Me.Degrade22 = MyXML.GetColorFromXML3(itm.Degrade22)
            Me.DegradeObs1 = MyXML.GetColorFromXML3(itm.DegradeObs1)
            Me.DegradeObs2 = MyXML.GetColorFromXML3(itm.DegradeObs2)
            Me.Font = MyXML.GetFontFromXML(itm.F)
            Boolean.TryParse(itm.IsLabel, Me.IsLabel)
            Boolean.TryParse(itm.IsObs, Me.IsNumber)
            Integer.TryParse(itm.MaxWidth, Me.MaxWidth)
            Me.TextColor = MyXML.GetColorFromXML3(itm.TextColor)
            Me.TextColorSel = MyXML.GetColorFromXML3(itm.TextColorSel)
            Me.TextObsColor = MyXML.GetColorFromXML3(itm.TextObsColor)
            Me.TitreBord = MyXML.GetColorFromXML3(itm.TitreBord)
            Me.TitreBordSel = MyXML.GetColorFromXML3(itm.TitreBordSel)
            Me.TitreColor = MyXML.GetColorFromXML3(itm.TitreColor)
            Me.TitreColorSel = MyXML.GetColorFromXML3(itm.TitreColorSel)
            Me.TitreDegrade1 = MyXML.GetColorFromXML3(itm.TitreDegrade1)
            Me.TitreDegrade2 = MyXML.GetColorFromXML3(itm.TitreDegrade2)
        Next
    End Sub

#End Region

End Class
End Namespace

' Holds the shared state of a series-type graph item: the series values, their data source,
' colour, border and bullet schemas, the legend, and the text styles for abscissa and value
' labels, all exposed as designer-editable properties. SetXMLISerie and GetXMLISerie read and
' write this state in the same node order, and SetXMLData and GetXMLData handle the values and the
' source when WithData is set. Assigning DataSource reloads mSeries from the source and raises
' DataSourceChanged, which MyGraphItems relays. GetBack and GetBord pick per-series styling from
' the schemas. Translate, GetFirstPoint and GetBoundsSeries walk the numeric X values and the
' numeric series in mSeries.
Imports System.ComponentModel
Imports System.Drawing
Imports Selrazo.Utilities.Dessin
Imports Selrazo.Utilities
Imports Selrazo.Utilities.TypeConverters
Imports Selrazo.Utilities.Dessin.TypeConverters
Imports Selrazo.Utilities.Schemas
Imports Selrazo.Graph.TypeConverters
Imports Selrazo.Config

<Serializable()> Public MustInherit Class MyGraphItemSerie
    Inherits MyGraphItemFactory
    Implements ISerie

    ''' <summary>
    ''' These public fields back the properties below. The XML loaders and Translate write them
    ''' directly, so those paths change state without raising DataSourceChanged.
    ''' </summary>
    Public mSeries As New MyGraphSerie
    Public mDataSource As New MyDataSource
    ''' <summary>
    ''' The default colour schema takes its name from the graph configuration, whereas the other
    ''' schemas and the legend start from "Defaut".
    ''' </summary>
    Public mSchema As New MySchemaCouleur(Global.SELRAZO.Config.Déclarations.CONFIG.GRAPH.SchemaDefaut)
    Public mSchemaBordure As New MySchemaBord("Defaut")
    Public mSchemaPuce As New MySchemaPuce("Defaut")
    Public mPoliceAbscisses As New MyTexte
    Public mPoliceValeurs As New MyTexte
    Public mIsAbscisseLabel As Boolean = True
    Public mIsValuesLabel As Boolean = True
    ''' <summary>
    ''' When False, GetBack and GetBord ignore every schema and return the item's own background and
    ''' its border.
    ''' </summary>
    Public mIsSchema As Boolean = True
    Public mLegend As New MyLegend("Defaut")

    <Category("Apparence"), Editor(GetType(MySchemaUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), TypeConverter(GetType(MySchemaConverter)), Description("Schéma de couleurs")> _
    Public Overridable Property Schema() As MySchemaCouleur Implements ISerie.Schema
        Get
            Return mSchema
        End Get
        Set(ByVal value As MySchemaCouleur)
            mSchema = value
        End Set
    End Property

    <Category("Apparence"), Editor(GetType(MySchemaBordUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), TypeConverter(GetType(MySchemaBordConverter)), Description("Schéma de bordures")> _
    Public Overridable Property SchemaBordure() As Schemas.MySchemaBord Implements ISerie.SchemaBordure
        Get
            Return mSchemaBordure
        End Get
        Set(ByVal value As Schemas.MySchemaBord)
            mSchemaBordure = value
        End Set
    End Property

    <Category("Legende"), Editor(GetType(MyLegendeUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), TypeConverter(GetType(MyLegendeConverter)), Description("Legende de la série")> _
    Public Property Legende() As MyLegend Implements ISerie.Legende
        Get
            Return mLegend
        End Get
        Set(ByVal value As MyLegend)
            mLegend = value
        End Set
    End Property

    <Category("Apparence"), Editor(GetType(MySchemaUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), TypeConverter(GetType(MySchemaConverter)), Description("Schéma de couleurs")> _
    Public Overridable Property SchemaPuce() As MySchemaPuce Implements ISerie.SchemaPuce
        Get
            Return mSchemaPuce
        End Get
        Set(ByVal value As MySchemaPuce)
            mSchemaPuce = value
        End Set
    End Property

    <DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Données"), Editor(GetType(MyGraphSerieUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), TypeConverter(GetType(MyGraphSerieConverter)), Description("Valeurs des séries")> _
    Public Overridable Property Series() As MyGraphSerie Implements ISerie.Series
        Get
            Return mSeries
        End Get
        Set(ByVal value As MyGraphSerie)
            mSeries = value
            ' Unlike the DataSource setter, replacing the series does not reload it from
            ' mDataSource, so the new values are kept as given.
            RaiseEvent DataSourceChanged(Me)
        End Set
    End Property

    <Category("Données"), Editor(GetType(MyDataSourceUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), TypeConverter(GetType(MyDataSourceConverter)), Description("Source de données")> _
    Public Overridable Property DataSource() As MyDataSource Implements ISerie.DataSource
        Get
            Return mDataSource
        End Get
        Set(ByVal value As MyDataSource)
            mDataSource = value
            ' The series are refilled before the event is raised, so DataSourceChanged handlers
            ' already see the values from the new source.
            mSeries.GetDataFromDataSource(mDataSource)
            RaiseEvent DataSourceChanged(Me)
        End Set
    End Property

    <Category("Texte"), Editor(GetType(MyTexteUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), TypeConverter(GetType(MyTexteConverter)), Description("Police et arrière plan du texte des abscisses")> _
    Public Overridable Property PoliceAbscisses() As Utilities.Dessin.MyTexte Implements ISerie.PoliceAbscisses
        Get
            Return mPoliceAbscisses
        End Get
        Set(ByVal value As Utilities.Dessin.MyTexte)
            mPoliceAbscisses = value
        End Set
    End Property

    <Category("Texte"), Editor(GetType(MyTexteUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), TypeConverter(GetType(MyTexteConverter)), Description("Police et arrière plan du texte des valeurs")> _
    Public Overridable Property PoliceValeurs() As Utilities.Dessin.MyTexte Implements ISerie.PoliceValeurs
        Get
            Return mPoliceValeurs
        End Get
        Set(ByVal value As Utilities.Dessin.MyTexte)
            mPoliceValeurs = value
        End Set
    End Property

    <Category("Texte"), Description("Affichage des labels des abscisses")> _
    Public Overridable Property IsAbscisseLabel() As Boolean Implements ISerie.IsAbscisseLabel
        Get
            Return mIsAbscisseLabel
        End Get
        Set(ByVal value As Boolean)
            mIsAbscisseLabel = value
        End Set
    End Property

    <Category("Texte"), Description("Affichage des labels des valeurs")> _
    Public Overridable Property IsValuesLabel() As Boolean Implements ISerie.IsValuesLabel
        Get
            Return mIsValuesLabel
        End Get
        Set(ByVal value As Boolean)
            mIsValuesLabel = value
        End Set
    End Property

    <Category("Apparence"), Description("Utilisation du schéma de couleurs ou de bordures")> _
    Public Overridable Property IsSchema() As Boolean Implements ISerie.IsSchema
        Get
            Return mIsSchema
        End Get
        Set(ByVal value As Boolean)
            mIsSchema = value
        End Set
    End Property

    <Category("Legende"), Description("Affichage de la légende")> _
    Public Property IsLegende() As Boolean
        Get
            ' IsLegende has no field of its own: it reads and writes the flag inside the current
            ' legend, so assigning Legende also changes what IsLegende reports.
            Return mLegend.mIsLegende
        End Get
        Set(ByVal value As Boolean)
            mLegend.mIsLegende = value
        End Set
    End Property

    ''' <summary>
    ''' Each child node is optional, and a missing node leaves the current value as it was. The
    ''' colour, border and bullet schemas are rebuilt as new objects, while the legend and both text
    ''' styles are filled in place.
    ''' </summary>
    Public Sub SetXMLISerie(ByVal It As System.Xml.XPath.XPathNodeIterator, ByVal WithData As Boolean)
        Dim Ito As Xml.XPath.XPathNodeIterator = It.Current.Select("Groupe")
        If Ito.MoveNext Then
            Dim g As Integer = Groupe
            Integer.TryParse(Ito.Current.Value, g)
            Groupe = g
        End If
        Ito = It.Current.Select("IsSchema")
        If Ito.MoveNext Then
            ' Boolean.Parse accepts the True or False text written by GetXMLISerie. Any other text
            ' throws, and the rest of the load is skipped.
            IsSchema = Boolean.Parse(Ito.Current.Value)
        End If
        Ito = It.Current.Select("Schema")
        If Ito.MoveNext Then
            ' The schema is created from the node's Nom attribute and then filled by SetXMLAll
            ' from the same node. The previous object is replaced, not updated.
            mSchema = New MySchemaCouleur(Ito.Current.GetAttribute("Nom", ""))
            mSchema.SetXMLAll(Ito)
        End If
        Ito = It.Current.Select("SchemaBord")
        If Ito.MoveNext Then
            mSchemaBordure = New MySchemaBord(Ito.Current.GetAttribute("Nom", ""))
            mSchemaBordure.SetXMLAll(Ito)
        End If
        Ito = It.Current.Select("SchemaPuce")
        If Ito.MoveNext Then
            mSchemaPuce = New MySchemaPuce(False)
            mSchemaPuce.SetXMLAll(Ito)
        End If

        Ito = It.Current.Select("Legende")
        If Ito.MoveNext Then
            mLegend.SetXML(Ito)
        End If

        Ito = It.Current.Select("Valeurs/IsTexte")
        If Ito.MoveNext Then
            IsValuesLabel = Boolean.Parse(Ito.Current.Value)
        End If

        Ito = It.Current.Select("Valeurs/Texte")
        If Ito.MoveNext Then
            mPoliceValeurs.SetXMLAll(Ito)
        End If

        Ito = It.Current.Select("Abscisses/IsTexte")
        If Ito.MoveNext Then
            IsAbscisseLabel = Boolean.Parse(Ito.Current.Value)
        End If

        Ito = It.Current.Select("Abscisses/Texte")
        If Ito.MoveNext Then
            mPoliceAbscisses.SetXMLAll(Ito)
        End If

        ' Series and data source both read from the same node; a table source refills the series.
        If WithData Then SetXMLData(It)
    End Sub

    ''' <summary>
    ''' Writes the element sequence that SetXMLISerie reads back: Groupe, IsSchema, the colour,
    ''' border and bullet schemas, the legend, then the Valeurs and Abscisses blocks, and finally
    ''' the data when WithData is True. niveau is the depth passed on to MyXML and to each part's
    ''' writer.
    ''' </summary>
    Public Function GetXMLISerie(ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim s As New System.Text.StringBuilder, i As Integer
        Dim t As String = ""
        For i = 1 To niveau
            t &= vbTab
        Next
        Dim t1 As String = t & vbTab

        MyXML.SetBalise(s, niveau, "Groupe", Groupe.ToString)
        MyXML.SetBalise(s, niveau, "IsSchema", IsSchema.ToString)
        ' A named schema is written through GetXMLNamed, otherwise it is written in full with
        ' GetXML. The border schema and the legend follow the same rule.
        If mSchema.IsNamed Then
            s.Append(mSchema.GetXMLNamed(niveau))
        Else
            s.Append(mSchema.GetXML(False, niveau))
        End If
        If mSchemaBordure.IsNamed Then
            s.Append(mSchemaBordure.GetXMLNamed(niveau))
        Else
            s.Append(mSchemaBordure.GetXML(False, niveau))
        End If
        s.Append(mSchemaPuce.GetXMLAll(niveau))
        If mLegend.IsNamed Then
            s.Append(mLegend.GetXMLNamed(niveau))
        Else
            s.Append(mLegend.GetXML(False, niveau))
        End If
        ' The label flag and text style sit one level deeper inside their Valeurs or Abscisses
        ' wrapper, matching the Valeurs/IsTexte and Valeurs/Texte paths read by SetXMLISerie.
        MyXML.SetBaliseOuvre(s, niveau, "Valeurs")
        MyXML.SetBalise(s, niveau + 1, "IsTexte", IsValuesLabel.ToString)
        s.Append(mPoliceValeurs.GetXML(False, niveau + 1, True))
        MyXML.SetBaliseFerme(s, niveau, "Valeurs")
        MyXML.SetBaliseOuvre(s, niveau, "Abscisses")
        MyXML.SetBalise(s, niveau + 1, "IsTexte", IsAbscisseLabel.ToString)
        s.Append(mPoliceAbscisses.GetXML(False, niveau + 1, True))
        MyXML.SetBaliseFerme(s, niveau, "Abscisses")
        If WithData Then
            s.Append(GetXMLData(niveau))
        End If
        Return s.ToString
    End Function

    ''' <summary>
    ''' Literal series values are written only when no table is attached to the data source, because
    ''' SetXMLData refills the series from the source after reading it. The source description is
    ''' always written, one level deeper than niveau.
    ''' </summary>
    Public Function GetXMLData(ByVal niveau As Integer) As String
        Dim s As New System.Text.StringBuilder
        If mDataSource.Table Is Nothing Then
            s.Append(mSeries.GetXML(niveau + 1))
        End If
        s.Append(mDataSource.GetXML(niveau + 1))
        Return s.ToString
    End Function

    ''' <summary>
    ''' The order matters: the series are read first, then the source, and GetDataFromDataSource
    ''' then runs against that freshly loaded source, so data it supplies overrides values read from
    ''' the node.
    ''' </summary>
    Public Sub SetXMLData(ByVal It As System.Xml.XPath.XPathNodeIterator)
        mSeries.SetXML(It.Current)
        mDataSource.SetXML(It.Current)
        mSeries.GetDataFromDataSource(mDataSource)
    End Sub

    ''' <summary>
    ''' Returns the fill for series number NumSerie. For example, with schemas on and a three-colour
    ''' schema, NumSerie 1 gives mSchema(1) while NumSerie 3 falls back to mBack. With mIsSchema
    ''' False, every series gets mBack.
    ''' </summary>
    Public Overridable Function GetBack(ByVal NumSerie As Integer) As Utilities.Dessin.MyBackground
        If Not mIsSchema Then Return mBack
        If Not mSchema Is Nothing AndAlso mSchema.Count > NumSerie Then
            Return mSchema(NumSerie)
        End If
        Return mBack
    End Function

    ''' <summary>
    ''' Applies the same selection as GetBack to borders: mSchemaBordure(NumSerie) when schemas are
    ''' on and the schema has that many entries, otherwise the border of mBack.
    ''' </summary>
    Public Overridable Function GetBord(ByVal NumSerie As Integer) As MyBord
        If Not mIsSchema Then Return mBack.Bord
        If Not mSchemaBordure Is Nothing AndAlso mSchemaBordure.Count > NumSerie Then
            Return mSchemaBordure(NumSerie)
        End If
        Return mBack.Bord
    End Function

    ''' <summary>
    ''' Shifts the stored points by Trans. X values move by Trans.X when the X variable is numeric,
    ''' each numeric series moves by Trans.Y, and missing values are skipped.
    ''' </summary>
    Public Overrides Sub Translate(ByVal Trans As System.Drawing.PointF)
        Dim i As Integer
        ' The shift runs only while mDataSource.mTa is Nothing. Otherwise a message is shown and
        ' no value changes.
        If mDataSource.mTa Is Nothing Then
            If mSeries.mX.IsNumeric Then
                For i = 0 To mSeries.mX.Count - 1
                    Dim v As Utilities.MyValue = mSeries.mX(i)
                    If Not v.mIsMissing Then
                        v.mValeur += Trans.X
                    End If
                Next
            End If
            For Each de As DictionaryEntry In mSeries.mSeries
                Dim s As MySerie = CType(de.Value, MySerie)
                If s.IsNumeric Then
                    For i = 0 To s.Count - 1
                        Dim v As MyValue = s(i)
                        If Not v.mIsMissing Then
                            v.mValeur += Trans.Y
                        End If
                    Next
                End If
            Next
        Else
            MsgBox("Vous devez déconnecter la source de données pour pouvoir appliquer la translation.", MsgBoxStyle.Information, "Source de données")
        End If
    End Sub

    ''' <summary>
    ''' Scans the first series in order and returns the first index where both its value and the X
    ''' value at that index are present. For example, with Y missing at index 0 and both present at
    ''' index 1, the point is (X(1), Y(1)).
    ''' </summary>
    Public Overridable Function GetFirstPoint() As System.Drawing.PointF Implements ISerie.GetFirstPoint
        If mSeries.mSeries.Count > 0 Then
            Dim s As MySerie = mSeries.mSeries.GetFirstSerie
            If mSeries.mX.IsNumeric And s.IsNumeric Then
                For i = 0 To s.Count - 1
                    Dim v As MyValue = s(i)
                    If Not v.mIsMissing Then
                        ' An X value of Nothing is treated like a missing one, and the scan moves
                        ' on to the next index.
                        Dim xv As MyValue = mSeries.mX(i)
                        If Not xv Is Nothing AndAlso Not xv.mIsMissing Then
                            Return New PointF(CSng(xv.Valeur), CSng(v.Valeur))
                        End If
                    End If
                Next
            End If
        End If
        ' Nothing becomes an empty PointF, (0, 0), when there is no series, no numeric data or no
        ' complete pair. Callers cannot tell this from a real point at the origin.
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds a one-line series declaration from the variable names. For example, X named A and
    ''' series B and C give "Series Type = " plus the item's Type, then " VarX = 'A' Vars = 'B,C'
    ''' ;". VarBounds and VarLabel are added only when those variables hold values.
    ''' </summary>
    Public Overridable Function GetSyntaxeSerie() As String Implements ISerie.GetSyntaxeSerie
        Dim t As String = "Series Type = " & Type.ToString & " VarX = '" & mSeries.mX.mNom & "'"
        Dim listeV As String = ""
        For Each de As DictionaryEntry In mSeries.mSeries
            Dim s As MySerie = CType(de.Value, MySerie)
            listeV &= "," & s.Nom
        Next
        If listeV.Length > 0 Then
            ' Each name was prefixed with a comma, so the first character is dropped. With no
            ' series, the Vars clause is omitted.
            listeV = listeV.Substring(1)
            t &= " Vars = '" & listeV & "'"
        End If
        If mSeries.mBounds.Count > 0 Then t &= " VarBounds = '" & mSeries.mBounds.Nom & "'"
        If mSeries.mLabel.Count > 0 Then t &= " VarLabel = '" & mSeries.mLabel.Nom & "'"
        t &= " ;"
        Return t
    End Function

    ''' <summary>
    ''' Computes the box covering all non-missing numeric X values horizontally and all non-missing
    ''' values of every numeric series vertically. For example, X values 1 to 4 and series values 2
    ''' and 7 give a rectangle at (1, 2) of width 3 and height 5.
    ''' </summary>
    Public Overridable Function GetBoundsSeries() As System.Drawing.RectangleF

        ' The extremes start at opposite limits so that the first real value replaces both, and a
        ' limit still at its start value means no value was found on that axis.
        Dim minX As Double = Double.MaxValue
        Dim maxX As Double = Double.MinValue
        Dim minY As Double = Double.MaxValue
        Dim maxY As Double = Double.MinValue
        If mSeries.mX.IsNumeric Then
            For i = 0 To mSeries.mX.Count - 1
                Dim v As Utilities.MyValue = mSeries.mX(i)
                If Not v.mIsMissing Then
                    If v.Valeur < minX Then
                        minX = CType(v.Valeur, Double)
                    End If
                    If v.Valeur > maxX Then
                        maxX = CType(v.Valeur, Double)
                    End If
                End If
            Next
        End If


        For Each de As DictionaryEntry In mSeries.mSeries
            Dim s As MySerie = CType(de.Value, MySerie)
            If s.IsNumeric Then
                For i = 0 To s.Count - 1
                    Dim v As MyValue = s(i)
                    If Not v.mIsMissing Then
                        If v.Valeur < minY Then
                            minY = CType(v.Valeur, Double)
                        End If
                        If v.Valeur > maxY Then
                            maxY = CType(v.Valeur, Double)
                        End If
                    End If
                Next
            End If
        Next

        If minX <> Double.MaxValue And minY <> Double.MaxValue And maxX <> Double.MinValue And maxX <> Double.MinValue Then
            Return New RectangleF(CSng(minX), CSng(minY), CSng(maxX - minX), CSng(maxY - minY))
        End If
        ' When no usable X or Y value was found, the result is an empty RectangleF.
        Return Nothing

    End Function

    ''' <summary>
    ''' Raised by the Series and DataSource setters. MyGraphItems.Add subscribes to it and re-raises
    ''' it from the collection.
    ''' </summary>
    Public Event DataSourceChanged(ByVal Sender As Graph.MyGraphItemSerie)

End Class

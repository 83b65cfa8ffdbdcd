' Base class for graph items that plot one or more data series. It holds the series values, their
' data source, the colour, border and marker schemes, a legend and the label text styles, shows
' them as designer-editable properties, and reads and writes them as XML. Setting Series or
' DataSource raises DataSourceChanged, and the DataSource setter first reloads mSeries from the
' new source, so listeners get series that match the source. SetXMLISerie and GetXMLISerie use the
' same element names, and the data part is optional. GetBack and GetBord pick a drawing style for
' each series from the schemes and fall back to the item's own background; Translate,
' GetFirstPoint and GetBoundsSeries work on numeric X values paired with numeric Y series.
Imports System.ComponentModel
Imports System.Drawing
Imports SELRAZO.Utilities
Imports SELRAZO.Utilities.Dessin
Imports SELRAZO.Utilities.Schemas

<Serializable()> _
Public MustInherit Class MyGraphItemSerie
    Inherits MyGraphItemFactory
    Implements ISerie

#Region "Declarations"
    ''' <summary>
    ''' These fields are public, so assigning them directly skips the property setters:
    ''' DataSourceChanged is not raised and the series are not reloaded.
    ''' </summary>
    Public mSeries As New MyGraphSerie
    Public mDataSource As New MyDataSource
    ''' <summary>
    ''' The colour scheme starts from the configured default scheme name; the border scheme, marker
    ''' scheme and legend start from "Defaut".
    ''' </summary>
    Public mSchema As New MySchemaCouleurs(Config.CONFIG.GRAPH.SchemaDefaut)
    Public mSchemaBordure As New MySchemaBordures("Defaut")
    Public mSchemaPuce As New MySchemaPuces("Defaut")
    Public mPoliceAbscisses As New MyTexte
    Public mPoliceValeurs As New MyTexte
    Public mIsAbscisseLabel As Boolean = True
    Public mIsValuesLabel As Boolean = True
    ''' <summary>
    ''' When False, GetBack and GetBord ignore every scheme and return the item's own background and
    ''' border.
    ''' </summary>
    Public mIsSchema As Boolean = True
    Public mLegend As New MyLegend("Defaut")
    ''' <summary>
    ''' Raised only by the Series and DataSource setters; MyGraphItems forwards it to its own
    ''' listeners.
    ''' </summary>
    Public Event DataSourceChanged(ByVal Sender As MyGraphItemSerie)
#End Region

#Region "Contructeurs"
    ''' <summary>
    ''' Protected, so only derived graph types can create an instance.
    ''' </summary>
    Protected Sub New()
    End Sub
#End Region

#Region "Propriétés"

#Region "Tout"
    <Category("Apparence"), TypeConverter(GetType(Utilities.Dessin.TypeConverters.MySchemaConverter)), Editor(GetType(Utilities.Dessin.TypeConverters.MySchemaUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), Description("Schéma de couleurs")> Public Overridable Property Schema() As MySchemaCouleurs Implements ISerie.Schema
        Get
            Return mSchema
        End Get
        Set(ByVal value As MySchemaCouleurs)
            mSchema = value
        End Set
    End Property

    <Category("Apparence"), TypeConverter(GetType(Utilities.Dessin.TypeConverters.MySchemaBorduresConverter)), Editor(GetType(Utilities.Dessin.TypeConverters.MySchemaBorduresUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), Description("Schéma de bordures")> Public Overridable Property SchemaBordure() As MySchemaBordures Implements ISerie.SchemaBordure
        Get
            Return mSchemaBordure
        End Get
        Set(ByVal value As MySchemaBordures)
            mSchemaBordure = value
        End Set
    End Property

    <Category("Legende"), TypeConverter(GetType(TypeConverters.MyLegendeConverter)), Editor(GetType(TypeConverters.MyLegendeUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), Description("Legende de la série")> Public Property Legende() As MyLegend Implements ISerie.Legende
        Get
            Return mLegend
        End Get
        Set(ByVal value As MyLegend)
            mLegend = value
        End Set
    End Property

    <Category("Apparence"), TypeConverter(GetType(Utilities.Dessin.TypeConverters.MySchemaConverter)), Editor(GetType(Utilities.Dessin.TypeConverters.MySchemaUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), Description("Schéma de couleurs")> Public Overridable Property SchemaPuce() As MySchemaPuces Implements ISerie.SchemaPuce
        Get
            Return mSchemaPuce
        End Get
        Set(ByVal value As MySchemaPuces)
            mSchemaPuce = value
        End Set
    End Property

    <Category("Données"), TypeConverter(GetType(TypeConverters.MyGraphSerieConverter)), Editor(GetType(TypeConverters.MyGraphSerieUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), Description("Valeurs des séries")> Public Overridable Property Series() As MyGraphSerie Implements ISerie.Series
        Get
            Return mSeries
        End Get
        Set(ByVal value As MyGraphSerie)
            mSeries = value
            ' Raised after the new value is stored, so handlers read the new series.
            RaiseEvent DataSourceChanged(Me)
        End Set
    End Property

    <Category("Données"), TypeConverter(GetType(Utilities.TypeConverters.MyDataSourceConverter)), Editor(GetType(Utilities.TypeConverters.MyDataSourceUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), Description("Source de données")> Public Overridable Property DataSource() As MyDataSource Implements ISerie.DataSource
        Get
            Return mDataSource
        End Get
        Set(ByVal value As MyDataSource)
            mDataSource = value
            ' The series are refilled from the new source before the event, so handlers see data
            ' that matches the source.
            mSeries.GetDataFromDataSource(mDataSource)
            RaiseEvent DataSourceChanged(Me)
        End Set
    End Property

    <Category("Texte"), TypeConverter(GetType(Utilities.Dessin.TypeConverters.MyTexteConverter)), Editor(GetType(Utilities.Dessin.TypeConverters.MyTexteUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), Description("Police et arrière plan du texte des abscisses")> Public Overridable Property PoliceAbscisses() As MyTexte Implements ISerie.PoliceAbscisses
        Get
            Return mPoliceAbscisses
        End Get
        Set(ByVal value As MyTexte)
            mPoliceAbscisses = value
        End Set
    End Property

    <Category("Texte"), TypeConverter(GetType(Utilities.Dessin.TypeConverters.MyTexteConverter)), Editor(GetType(Utilities.Dessin.TypeConverters.MyTexteUITypeEditor), GetType(System.Drawing.Design.UITypeEditor)), Description("Police et arrière plan du texte des valeurs")> Public Overridable Property PoliceValeurs() As MyTexte Implements ISerie.PoliceValeurs
        Get
            Return mPoliceValeurs
        End Get
        Set(ByVal value As MyTexte)
            mPoliceValeurs = value
        End Set
    End Property

    <Category("Texte"), Description("Affichage des labels des abscisses")> Public Overridable Property IsAbscisseLabel() As Boolean Implements ISerie.IsAbscisseLabel
        Get
            Return mIsAbscisseLabel
        End Get
        Set(ByVal value As Boolean)
            mIsAbscisseLabel = value
        End Set
    End Property

    <Category("Texte"), Description("Affichage des labels des valeurs")> Public Overridable Property IsValuesLabel() As Boolean Implements ISerie.IsValuesLabel
        Get
            Return mIsValuesLabel
        End Get
        Set(ByVal value As Boolean)
            mIsValuesLabel = value
        End Set
    End Property

    <Category("Apparence"), Description("Utilisation du schéma de couleurs ou de bordures")> Public Overridable Property IsSchema() As Boolean Implements ISerie.IsSchema
        Get
            Return mIsSchema
        End Get
        Set(ByVal value As Boolean)
            mIsSchema = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is stored on the legend object itself, so assigning a new Legende also brings in
    ''' that legend's flag value.
    ''' </summary>
    <Category("Legende"), Description("Affichage de la légende")> Public Property IsLegende() As Boolean
        Get
            Return mLegend.mIsLegende
        End Get
        Set(ByVal value As Boolean)
            mLegend.mIsLegende = value
        End Set
    End Property

#End Region

#End Region

#Region "Methodes Interface"
    Public Overloads Sub SetXMLISerie(ByVal It As System.Xml.XPath.XPathNodeIterator, ByVal WithData As Boolean)
        ' Every element is optional and a missing one keeps the current value; paths are relative
        ' to the node the iterator is on.
        Dim ittmp As Xml.XPath.XPathNodeIterator = It.Current.Select("Groupe")
        If ittmp.MoveNext Then
            Dim sTmp As String = ittmp.Current.Value
            Dim i As Integer = Groupe
            ' TryParse avoids an exception on non-numeric text; i starts from the current Groupe.
            Integer.TryParse(sTmp, i)
            Groupe = i
        End If
        ittmp = It.Current.Select("IsSchema")
        If ittmp.MoveNext Then
            ' Boolean.Parse accepts the "True"/"False" text that GetXMLISerie writes through
            ' ToString, in any case, and throws on other text.
            IsSchema = Boolean.Parse(ittmp.Current.Value)
        End If
        ittmp = It.Current.Select("Schema")
        If ittmp.MoveNext Then
            ' The scheme is rebuilt from its "Nom" attribute before SetXML fills it, so a scheme
            ' written by name through GetXMLNamed is restored by that name.
            mSchema = New MySchemaCouleurs(ittmp.Current.GetAttribute("Nom", ""))
            mSchema.SetXML(ittmp)
        End If
        ittmp = It.Current.Select("SchemaBord")
        If ittmp.MoveNext Then
            mSchemaBordure = New MySchemaBordures(ittmp.Current.GetAttribute("Nom", ""))
            mSchemaBordure.SetXML(ittmp)
        End If
        ittmp = It.Current.Select("SchemaPuces")
        If ittmp.MoveNext Then
            mSchemaPuce = New MySchemaPuces(ittmp.Current.GetAttribute("Nom", ""))
            mSchemaPuce.SetXML(ittmp)
        End If
        ittmp = It.Current.Select("Legende")
        If ittmp.MoveNext Then
            ' The legend and the two text styles are updated in place rather than replaced.
            mLegend.SetXML(ittmp)
        End If
        ittmp = It.Current.Select("Valeurs/IsTexte")
        If ittmp.MoveNext Then
            IsValuesLabel = Boolean.Parse(ittmp.Current.Value)
        End If
        ittmp = It.Current.Select("Valeurs/Texte")
        If ittmp.MoveNext Then
            mPoliceValeurs.SetXML(ittmp)
        End If
        ittmp = It.Current.Select("Abscisses/IsTexte")
        If ittmp.MoveNext Then
            IsAbscisseLabel = Boolean.Parse(ittmp.Current.Value)
        End If
        ittmp = It.Current.Select("Abscisses/Texte")
        If ittmp.MoveNext Then
            mPoliceAbscisses.SetXML(ittmp)
        End If

        ' The series and the data source are read from the same node; unlike SetXMLData, mSeries
        ' is not refilled from the data source here.
        If WithData Then
            mSeries.SetXML(It.Current)
            mDataSource.SetXML(It.Current)
        End If

    End Sub

    ''' <summary>
    ''' Writes the elements that SetXMLISerie reads, at nesting level niveau; the Valeurs and
    ''' Abscisses wrappers put their children one level deeper.
    ''' </summary>
    Public Overloads Function GetXMLISerie(ByVal niveau As Integer, ByVal WithData As Boolean) As String
        Dim sb As New System.Text.StringBuilder

        Dim bal As String = ""
        For i As Integer = 1 To niveau
            bal &= Chr(9)
        Next
        Dim BalTmp As String = bal & Chr(9)

        Config.MyXML.SetBalise(sb, niveau, "Groupe", Groupe.ToString)

        Config.MyXML.SetBalise(sb, niveau, "IsSchema", IsSchema.ToString)
        ' A named scheme is written by reference through GetXMLNamed; any other scheme is written
        ' out in full. The border, marker and legend objects follow the same rule.
        If mSchema.IsNamedSchema Then
            sb.Append(mSchema.GetXMLNamed(niveau))
        Else
            sb.Append(mSchema.GetXML(False, niveau))
        End If
        If mSchemaBordure.IsNamed Then
            sb.Append(mSchemaBordure.GetXMLNamed(niveau))
        Else
            sb.Append(mSchemaBordure.GetXML(False, niveau))
        End If
        If mSchemaPuce.IsNamed Then
            sb.Append(mSchemaPuce.GetXMLNamed(niveau))
        Else
            sb.Append(mSchemaPuce.GetXML(False, niveau))
        End If
        If mLegend.IsNamedLegende Then
            sb.Append(mLegend.GetXMLNamed(niveau))
        Else
            sb.Append(mLegend.GetXML(False, niveau))
        End If
        Config.MyXML.SetBaliseOuvre(sb, niveau, "Valeurs")
        Config.MyXML.SetBalise(sb, niveau + 1, "IsTexte", IsValuesLabel.ToString)
        sb.Append(mPoliceValeurs.GetXML(False, niveau + 1, True))
        Config.MyXML.SetBaliseFerme(sb, niveau, "Valeurs")
        Config.MyXML.SetBaliseOuvre(sb, niveau, "Abscisses")
        Config.MyXML.SetBalise(sb, niveau + 1, "IsTexte", IsAbscisseLabel.ToString)
        sb.Append(mPoliceAbscisses.GetXML(False, niveau + 1, True))
        Config.MyXML.SetBaliseFerme(sb, niveau, "Abscisses")

        ' The data is appended last, and only when requested.
        If WithData Then
            sb.Append(GetXMLData(niveau))
        End If

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Series values are written only when the data source has no Table; the data source
    ''' description is always written. Both go one level below niveau.
    ''' </summary>
    Public Function GetXMLData(ByVal niveau As Integer) As String
        Dim sb As New System.Text.StringBuilder
        If mDataSource.Table Is Nothing Then
            sb.Append(mSeries.GetXML(niveau + 1))
        End If
        sb.Append(mDataSource.GetXML(niveau + 1))
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Reads the series and the source, then refills the series from the source so the loaded
    ''' values agree with it.
    ''' </summary>
    Public Sub SetXMLData(ByVal It As System.Xml.XPath.XPathNodeIterator)
        mSeries.SetXML(It.Current)
        mDataSource.SetXML(It.Current)
        mSeries.GetDataFromDataSource(mDataSource)
    End Sub
#End Region

#Region "Methodes Publique"
    ''' <summary>
    ''' Example: with IsSchema True and a colour scheme of 3 entries, NumSerie 0 to 2 returns that
    ''' entry's background, and NumSerie 3 falls back to the inherited mBack.
    ''' </summary>
    Public Overridable Function GetBack(ByVal NumSerie As Integer) As MyPathBackground
        If Not mIsSchema Then
            Return mBack
        End If
        If (Not mSchema Is Nothing) AndAlso (mSchema.Count > NumSerie) Then
            Return mSchema.Item(NumSerie).mBack
        End If
        Return mBack
    End Function

    ''' <summary>
    ''' Uses the same choice as GetBack but draws on the border scheme; each fallback is the border
    ''' of mBack.
    ''' </summary>
    Public Overridable Function GetBord(ByVal NumSerie As Integer) As MyBordReseau
        If Not mIsSchema Then
            Return mBack.Bord
        End If
        If (Not mSchemaBordure Is Nothing) AndAlso (mSchemaBordure.Count > NumSerie) Then
            Return mSchemaBordure.Item(NumSerie).mBord
        End If
        Return mBack.Bord
    End Function

    ''' <summary>
    ''' Adds Trans.X to every non-missing X value when X is numeric, and Trans.Y to every
    ''' non-missing value of each numeric series; non-numeric series are left unchanged.
    ''' </summary>
    Public Overrides Sub Translate(ByVal Trans As System.Drawing.PointF)
        ' The shift is applied only when mDataSource.mTa is Nothing; otherwise the user is told to
        ' disconnect the data source and no value changes.
        If mDataSource.mTa Is Nothing Then
            If mSeries.mX.IsNumeric Then
                For i As Integer = 0 To mSeries.mX.Count - 1
                    Dim value As Utilities.MyValue = mSeries.mX.Item(i)
                    If Not value.mIsMissing Then
                        value.mValeur += Trans.X
                    End If
                Next
            End If
            For Each entr As DictionaryEntry In mSeries.mSeries
                Dim serie As Utilities.MySerie = DirectCast(entr.Value, Utilities.MySerie)
                If serie.IsNumeric Then
                    For i As Integer = 0 To serie.Count - 1
                        Dim value As Utilities.MyValue = serie.Item(i)
                        If Not value.mIsMissing Then
                            value.mValeur += Trans.Y
                        End If
                    Next
                End If
            Next
        Else
            MsgBox("Vous devez déconnecter la source de données pour pouvoir appliquer la translation.", MsgBoxStyle.Information, "Source de données")
        End If
    End Sub

    ''' <summary>
    ''' Scans the first series for the first index where both its value and the X at that index are
    ''' present. Example: Y is missing at 0 and at 1 is 8 with X 5, giving (5, 8). With no series,
    ''' non-numeric data or no such pair, it returns a PointF at (0, 0).
    ''' </summary>
    Public Overridable Function GetFirstPoint() As System.Drawing.PointF Implements ISerie.GetFirstPoint
        If mSeries.mSeries.Count > 0 Then
            Dim serie As Utilities.MySerie = mSeries.mSeries.GetFirstSerie
            If mSeries.mX.IsNumeric And serie.IsNumeric Then
                For i As Integer = 0 To serie.Count - 1
                    Dim value As Utilities.MyValue = serie.Item(i)
                    If Not value.mIsMissing Then
                        Dim vx As Utilities.MyValue = mSeries.mX.Item(i)
                        If Not vx Is Nothing AndAlso Not vx.mIsMissing Then
                            Return New PointF(CType(vx.Valeur, Single), CType(value.Valeur, Single))
                        End If
                    End If
                Next
            End If
        End If
        Return New PointF
    End Function

    ''' <summary>
    ''' Example: an X variable named T with series A and B gives "Series Type = &lt;type name&gt;
    ''' VarX = 'T' Vars = 'A,B' ;". VarBounds and VarLabel are added only when those variables hold
    ''' values.
    ''' </summary>
    Public Overridable Function GetSyntaxeSerie() As String Implements ISerie.GetSyntaxeSerie
        Dim syn As String = "Series Type = " & Type.ToString & " VarX = '" & mSeries.mX.mNom & "'"
        Dim Vars As String = ""
        For Each entr As DictionaryEntry In mSeries.mSeries
            Dim serie As Utilities.MySerie = DirectCast(entr.Value, Utilities.MySerie)
            Vars &= "," & serie.Nom
        Next
        If Vars.Length > 0 Then
            ' Drops the leading comma the loop adds, so ",A,B" becomes "A,B".
            Vars = Vars.Substring(1)
            syn &= " Vars = '" & Vars & "'"
        End If
        If mSeries.mBounds.Count > 0 Then
            syn &= " VarBounds = '" & mSeries.mBounds.Nom & "'"
        End If
        If mSeries.mLabel.Count > 0 Then
            syn &= " VarLabel = '" & mSeries.mLabel.Nom & "'"
        End If
        syn &= " ;"
        Return syn
    End Function

    ''' <summary>
    ''' Each minimum starts at the largest double and each maximum at the smallest, so the first
    ''' value counted sets both. Missing values and non-numeric data are skipped, and the Y range
    ''' covers all numeric series together.
    ''' </summary>
    Public Overridable Function GetBoundsSeries() As RectangleF

        Dim minX As Double = Double.MaxValue
        Dim maxX As Double = Double.MinValue
        Dim minY As Double = Double.MaxValue
        Dim maxY As Double = Double.MinValue

        If mSeries.mX.IsNumeric Then
            For i As Integer = 0 To mSeries.mX.Count - 1
                Dim vx As Utilities.MyValue = mSeries.mX.Item(i)
                If Not vx.mIsMissing Then
                    If vx.Valeur < minX Then
                        minX = vx.Valeur
                    End If
                    If vx.Valeur > maxX Then
                        maxX = vx.Valeur
                    End If
                End If
            Next
        End If

        For Each entr As DictionaryEntry In mSeries.mSeries
            Dim serie As Utilities.MySerie = DirectCast(entr.Value, Utilities.MySerie)

            If serie.IsNumeric Then
                For i As Integer = 0 To serie.Count - 1
                    Dim value As Utilities.MyValue = serie.Item(i)
                    If Not value.mIsMissing Then
                        If value.Valeur < minY Then
                            minY = value.Valeur
                        End If
                        If value.Valeur > maxY Then
                            maxY = value.Valeur
                        End If
                    End If
                Next
            End If
        Next

        ' With no X value or no Y value found, an empty rectangle is returned. Example: X values 1
        ' and 4 with Y values 2 and 7 give RectangleF(1, 2, 3, 5).
        If (Not (minX = Double.MaxValue)) And (Not (minY = Double.MaxValue)) And (Not (maxX = Double.MinValue)) And (Not (maxX = Double.MinValue)) Then
            Return New RectangleF(CType(minX, Single), CType(minY, Single), CType(maxX - minX, Single), CType(maxY - minY, Single))
        End If
        Return New RectangleF

    End Function

#End Region

End Class

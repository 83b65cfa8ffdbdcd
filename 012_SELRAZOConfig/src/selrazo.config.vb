' Builds one bilingual text entry from an XML element read through an XPathNavigator, and returns
' its French or English form according to the configured culture. The constructor parses
' everything once through SetXML, and the properties then expose or overwrite the parsed values.
' ToString, ToTooltip and ToShortString read Déclarations.CONFIG.GENERAL.Culture on every call, so
' a culture change applies without rebuilding the item. The key, cat and id attributes are
' upper-cased on load.
Imports System.Xml.XPath

Public Class MyLangueItem
    Sub New(ByVal Node As XPathNavigator)
        SetXML(Node)
    End Sub

    Private mKey As String
    Private mCat As String
    Private mId As String
    Private mFR As String
    Private mEN As String
    Private mMis As String
    Private mIcon As String

    Private mToolFR As String
    Private mToolEN As String
    Private mTextEN As String
    Private mTextFR As String

    Private Sub SetXML(ByVal Node As XPathNavigator)
        ' GetAttribute returns an empty string for a missing attribute, so these three fields are
        ' never Nothing after parsing.
        mKey = Node.GetAttribute("key", "").ToUpper
        mCat = Node.GetAttribute("cat", "").ToUpper
        mId = Node.GetAttribute("id", "").ToUpper

        Dim it As XPathNodeIterator

        ' Each EN child becomes one line of the text. For example, children "A" and "B" give "A" +
        ' vbCrLf + "B" once the trailing break is trimmed.
        it = Node.Select("EN")
        mEN = ""
        Do While it.MoveNext
            mEN += it.Current.Value + vbCrLf
        Loop
        ' This drops the vbCrLf added by the last iteration. With no EN child the string stays
        ' empty, and the length guard skips Remove.
        If mEN.Length >= 2 Then mEN = mEN.Remove(mEN.Length - 2, 2)

        it = Node.Select("FR")
        mFR = ""
        Do While it.MoveNext
            mFR += it.Current.Value + vbCrLf
        Loop
        If mFR.Length >= 2 Then mFR = mFR.Remove(mFR.Length - 2, 2)

        it = Node.Select("mis")
        ' Only the first mis child is used. If there is none, mMis stays Nothing.
        If it.MoveNext Then
            mMis = it.Current.Value
        End If

        it = Node.Select("icon")
        If it.MoveNext Then
            mIcon = it.Current.Value
        End If


        it = Node.Select("Tooltip")
        ' Every Tooltip element resets both tooltip fields, so when there are several only the
        ' last one's text remains. With no Tooltip child, both fields stay Nothing.
        Do While it.MoveNext
            'Test EN
            Dim it2 = it.Current.Select("EN")
            mToolEN = ""
            Do While it2.MoveNext
                mToolEN += it2.Current.Value + vbCrLf
            Loop
            If mToolEN.Length >= 2 Then mToolEN = mToolEN.Remove(mToolEN.Length - 2, 2)

            it2 = it.Current.Select("FR")
            mToolFR = ""
            Do While it2.MoveNext
                mToolFR += it2.Current.Value + vbCrLf
            Loop
            If mToolFR.Length >= 2 Then mToolFR = mToolFR.Remove(mToolFR.Length - 2, 2)
        Loop


        ' This follows the same last-one-wins rule as Tooltip. Each Text child overwrites the
        ' short-text fields.
        it = Node.Select("Text")
        Do While it.MoveNext

            Dim it2 = it.Current.Select("EN")
            mTextEN = ""
            Do While it2.MoveNext
                mTextEN += it2.Current.Value + vbCrLf
            Loop
            If mTextEN.Length >= 2 Then mTextEN = mTextEN.Remove(mTextEN.Length - 2, 2)

            it2 = it.Current.Select("FR")
            mTextFR = ""
            Do While it2.MoveNext
                mTextFR += it2.Current.Value + vbCrLf
            Loop
            If mTextFR.Length >= 2 Then mTextFR = mTextFR.Remove(mTextFR.Length - 2, 2)
        Loop
    End Sub

    Public Property Key() As String
        Get
            Return mKey
        End Get
        Set(ByVal value As String)
            mKey = value
        End Set
    End Property
    Public Property Cat() As String
        Get
            Return mCat
        End Get
        Set(ByVal value As String)
            mCat = value
        End Set
    End Property
    Public Property Id() As String
        Get
            Return mId
        End Get
        Set(ByVal value As String)
            mId = value
        End Set
    End Property

    ''' <summary>
    ''' The setters below change what ToString returns. ToShortString still prefers the separate
    ''' Text values whenever those are non-empty.
    ''' </summary>
    Public Property English() As String
        Get
            Return mEN
        End Get
        Set(ByVal value As String)
            mEN = value
        End Set
    End Property
    Public Property Francais() As String
        Get
            Return mFR
        End Get
        Set(ByVal value As String)
            mFR = value
        End Set
    End Property
    Public Property ImageString() As String
        Get
            Return mMis
        End Get
        Set(ByVal value As String)
            mMis = value
        End Set
    End Property
    Public Property ResourceIcon() As String
        Get
            Return mIcon
        End Get
        Set(ByVal value As String)
            mIcon = value
        End Set
    End Property

    Overrides Function ToString() As String
        ' Any culture other than fr-FR or en-US falls back to the French text.
        Dim mstring As String = mFR
        If Déclarations.CONFIG.GENERAL.Culture = "fr-FR" Then
            mstring = mFR
        ElseIf Déclarations.CONFIG.GENERAL.Culture = "en-US" Then
            mstring = mEN
        End If
        Return mstring
    End Function
    Function ToTooltip() As String
        ' This can return Nothing when the element had no Tooltip child.
        Dim mstring As String = mToolFR
        If Déclarations.CONFIG.GENERAL.Culture = "fr-FR" Then
            mstring = mToolFR
        ElseIf Déclarations.CONFIG.GENERAL.Culture = "en-US" Then
            mstring = mToolEN
        End If
        Return mstring
    End Function

    Function ToShortString() As String
        Dim mstring As String = mFR
        If Déclarations.CONFIG.GENERAL.Culture = "fr-FR" Then
            ' The Text variant is used when present, and the main text otherwise. For example, an
            ' empty mTextFR with mFR "Ouvrir" returns "Ouvrir".
            mstring = If(String.IsNullOrEmpty(mTextFR), mFR, mTextFR)
        ElseIf Déclarations.CONFIG.GENERAL.Culture = "en-US" Then
            mstring = If(String.IsNullOrEmpty(mTextEN), mEN, mTextEN)
        End If
        Return mstring
    End Function
End Class

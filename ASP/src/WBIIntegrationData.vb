Imports Xml = System.Xml
''' <summary>
''' Integration settings persisted as one XML string through XMLData; setters mark IsDirty only when
''' a value really changes.
''' </summary>
<Serializable()> _
Public Class WBIIntegrationData

    Private _ClientWorkorderReportID As Guid = Guid.Empty
    Public Property ClientWorkorderReportID() As Guid
        Get
            Return _ClientWorkorderReportID
        End Get
        Set(ByVal value As Guid)
            If (_ClientWorkorderReportID <> value) Then
                _ClientWorkorderReportID = value
                Me.IsDirty = True
            End If
        End Set
    End Property

    Private _CSRInfoText As String = ""
    Public Property CSRInfoText() As String
        Get
            Return _CSRInfoText
        End Get
        Set(ByVal value As String)
            If (_CSRInfoText <> value) Then
                _CSRInfoText = value
                Me.IsDirty = True
            End If
        End Set
    End Property
    ''' <summary>
    ''' False for both Nothing and empty text.
    ''' </summary>
    Public ReadOnly Property HasCSRInfoText() As Boolean
        Get
            Return Not String.IsNullOrEmpty(_CSRInfoText)
        End Get
    End Property

    Private _ClientViewWorkorderWiki As Boolean
    Public Property ClientViewWorkorderWiki() As Boolean
        Get
            Return _ClientViewWorkorderWiki
        End Get

        Set(ByVal value As Boolean)
            If (_ClientViewWorkorderWiki <> value) Then
                _ClientViewWorkorderWiki = value
                Me.IsDirty = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' Only ever set to True in this class; clearing it is left to the caller.
    ''' </summary>
    Public IsDirty As Boolean

    Public Property XMLData() As String
        Get

            Dim BaseString As New System.Text.StringBuilder()
            Dim tw As New Xml.XmlTextWriter(New IO.StringWriter(BaseString))

            tw.Formatting = Xml.Formatting.Indented
            tw.WriteStartDocument(True)
            tw.WriteStartElement(A.M.A(22304))

            ' XmlConvert writes culture-independent text, so the setter can read it back with
            ' ToGuid and ToBoolean.
            tw.WriteElementString(A.M.A(22327), Xml.XmlConvert.ToString(Me._ClientWorkorderReportID))
            tw.WriteElementString(A.M.A(22374), Me._CSRInfoText)
            tw.WriteElementString(A.M.A(22397), Xml.XmlConvert.ToString(Me._ClientViewWorkorderWiki))

            tw.WriteEndElement()
            tw.WriteEndDocument()
            tw.Flush()
            ' Close flushes the writer, so BaseString holds the whole document after this.
            tw.Close()
            Return BaseString.ToString()

        End Get
        Set(ByVal value As String)
            ' Loading assigns the fields directly, so IsDirty is not changed by it.
            Dim doc As New Xml.XmlDocument
            ' With no resolver, loading cannot pull in external entities or DTDs.
            doc.XmlResolver = Nothing
            Try
                'Final string is valid XML
                'now we can work with it
                doc.LoadXml(value)
            Catch ex As Exception
                ' The load error's message is carried into the new exception's message.
                Throw New ApplicationException(A.M.A(22444) & ex.Message, ex.InnerException)
            End Try
            'Get fields here
            Me._ClientWorkorderReportID = Xml.XmlConvert.ToGuid(doc.SelectSingleNode(A.M.A(22578)).InnerText)
            ' This node and the report ID node are required; if either is absent SelectSingleNode
            ' returns Nothing and the read throws.
            Me._CSRInfoText = doc.SelectSingleNode(A.M.A(22651)).InnerText
            'Doing this here to accomodate a rush of data from import code that occured before the customer had the chance to purchase full wbi
            'if they had purchased then they would have been re-centralized again after upgrading
            'if not, upgraded to wbi eh, that's life
            If (doc.SelectSingleNode(A.M.A(22700))) IsNot Nothing Then
                Me._ClientViewWorkorderWiki = Xml.XmlConvert.ToBoolean(doc.SelectSingleNode(A.M.A(22700)).InnerText)
            Else
                Me._ClientViewWorkorderWiki = False
            End If


        End Set
    End Property

End Class

''' <summary>
''' Event data that carries a message text and its type to handlers.
''' </summary>
Public Class AYMessageEventArgs
    Inherits System.EventArgs

    Private _MessageType As AYMessageType

    ''' <summary>Gets/Sets the message type, info, warning, error</summary>
    Public Property MessageType() As AYMessageType
        Get
            Return _MessageType
        End Get
        Set(ByVal value As AYMessageType)
            _MessageType = value
        End Set
    End Property

    Private _Message As String

    ''' <summary>Gets/Sets the Message text</summary>
    Public Property Message() As String
        Get
            Return _Message
        End Get
        Set(ByVal value As String)
            _Message = value
        End Set
    End Property

    Private _MessageObject As Object
    ''' <summary>Gets/Sets the message object</summary>
    Public Property MessageObject() As Object
        Get
            Return _MessageObject
        End Get
        Set(ByVal value As Object)
            _MessageObject = value
        End Set
    End Property

    Public Sub New(ByVal messageType As AYMessageType, ByVal message As String, ByVal messageObject As Object)
        _MessageType = messageType
        _Message = message
        _MessageObject = messageObject
    End Sub

    ''' <summary>
    ''' MessageObject stays Nothing here, so handlers must check it before use.
    ''' </summary>
    Public Sub New(ByVal messageType As AYMessageType, ByVal message As String)
        _MessageType = messageType
        _Message = message
        _MessageObject = Nothing
    End Sub
End Class

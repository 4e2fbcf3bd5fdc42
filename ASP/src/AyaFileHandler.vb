Imports System.Web
Imports System.Web.SessionState
Imports GARRATO.GarroNex.BLL

Public Class AyaFileHandler
	Implements System.Web.IHttpHandler, IReadOnlySessionState


#Region " IHttpHandler Members"

	''' <summary>
	''' False tells ASP.NET not to reuse this handler instance for other requests.
	''' </summary>
	Public ReadOnly Property IsReusable() As Boolean Implements System.Web.IHttpHandler.IsReusable
		Get
			Return False
		End Get
	End Property

	Public Sub ProcessRequest(ByVal context As System.Web.HttpContext) Implements System.Web.IHttpHandler.ProcessRequest
		'write the binary file data out to the response stream
		Dim cacheKey = context.Request.QueryString(BaseThemePage.QueryStr_CurrentItem)
		Dim id As Guid = Guid.Empty
		' Only a non-empty value that is not a GUID gives 404; a missing value leaves id as
		' Guid.Empty and still reaches the calls below.
		If Not String.IsNullOrEmpty(cacheKey) AndAlso Not Guid.TryParse(cacheKey, id) Then
			context.Response.StatusCode = 404
			Exit Sub
		End If
		If context.Request.QueryString("action") = "Delete" Then
			' The location handed to the delete call is the referrer, or the application path when
			' the request sends no referrer.
			Util.DeleteAyaFile(context.Response, id, If(context.Request.UrlReferrer Is Nothing, context.Request.ApplicationPath, context.Request.UrlReferrer.ToString))
			Exit Sub
		End If
		Util.WriteAyaFileToResponse(context.Response, id)
	End Sub

#End Region

End Class

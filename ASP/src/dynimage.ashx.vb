Imports System.Web
Imports System.Web.Services
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Web.SessionState

Public Class dynimage
    Implements System.Web.IHttpHandler


    Public Sub ProcessRequest(ByVal context As HttpContext) Implements IHttpHandler.ProcessRequest

        Dim fmt As String = context.Request.QueryString("fmt")


        ' Any other fmt value returns an empty response.
        Select Case fmt
            Case "dyn1"

                Using bmpTemp As Bitmap = New Bitmap(context.Server.MapPath("images/navhead_title.gif"))
                ' The color value is a signed 32-bit ARGB integer with alpha in the high byte, so
                ' -16776961 (0xFF0000FF) is opaque blue. A missing or non-numeric value throws.
                Dim newColor As Color = Color.FromArgb(Integer.Parse(context.Request.QueryString("color")))
                swapcolor(Color.FromArgb(255, 0, 0, 0), newColor, bmpTemp)
                context.Response.Clear()
                context.Response.ContentType = "image/png"

                Using objMemStream As New MemoryStream()
                    bmpTemp.Save(objMemStream, ImageFormat.Png)
                    objMemStream.WriteTo(context.Response.OutputStream)
                End Using
                End Using

        End Select

    End Sub

    Public ReadOnly Property IsReusable() As Boolean Implements IHttpHandler.IsReusable
        Get
            Return False
        End Get
    End Property


    Protected Sub swapcolor(ByVal oldColor As Color, ByVal newColor As Color, ByVal baseImage As Bitmap)
        If newColor <> oldColor Then
            For x As Integer = 0 To baseImage.Width - 1

                For y As Integer = 0 To baseImage.Height - 1
                    Dim basePixel As Color = baseImage.GetPixel(x, y)
                    ' Only exactly opaque black pixels change; near-black edge pixels keep their
                    ' colour.
                    If basePixel = oldColor Then
                        baseImage.SetPixel(x, y, newColor)
                    End If
                Next
            Next
        End If
    End Sub
End Class

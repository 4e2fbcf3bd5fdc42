Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    ''' <summary>
    ''' Builds the page's markup in code: a doctype and html wrapper, a head titled "Info", and a
    ''' form holding one literal, wiring up the form1 and litlic fields that globalx uses.
    ''' </summary>
    Public Class globalx_aspx
        Inherits globalx

        ''' <summary>
        ''' The base initialization runs first and the control tree is added after it, so the
        ''' controls and fields exist before globalx's Page_Load fills them.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
        End Sub

        Private Sub BuildControlTree(ByVal page As globalx_aspx)
            page.EnableEventValidation = False
            Dim parser As IParserAccessor = page
            parser.AddParsedSubObject(New LiteralControl("<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            parser.AddParsedSubObject(BuildHead())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf))
            parser.AddParsedSubObject(BuildForm())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        Private Function BuildHead() As HtmlHead
            Dim head As New HtmlHead()
            Dim title As New HtmlTitle()
            Dim titleParser As IParserAccessor = title
            titleParser.AddParsedSubObject(New LiteralControl("Info"))
            Dim headParser As IParserAccessor = head
            headParser.AddParsedSubObject(title)
            Return head
        End Function

        Private Function BuildForm() As HtmlForm
            Dim frm As New HtmlForm()
            ' form1 is set here so the base class can reference the form it declares.
            form1 = frm
            frm.ID = "form1"
            Dim formParser As IParserAccessor = frm
            formParser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div>" & vbCrLf))
            Dim lit As New Literal()
            ' The inherited field is assigned before the literal joins the form so that Page_Load
            ' can set litlic.Text; without this assignment the field stays Nothing.
            litlic = lit
            lit.ID = "litlic"
            formParser.AddParsedSubObject(lit)
            formParser.AddParsedSubObject(New LiteralControl(vbCrLf & "    </div>" & vbCrLf))
            Return frm
        End Function

    End Class
End Namespace

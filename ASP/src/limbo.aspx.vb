' Declares the limbo page's base class, whose load handler does nothing.
Imports GARRATO.GarroNex.BLL
Imports GARRATO.GarroNex.DAL
Imports GARRATO.GarroNex.Util

Partial Public Class ClientLimbo
    Inherits System.Web.UI.Page


    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
End Class

Option Strict On
Option Explicit On


Namespace ASP
Partial Public Class unitedit_aspx
End Class
End Namespace

''' <summary>
''' Declares a form class; the body shown here is empty.
''' </summary>
Public Class frmGWnetUpdComprova

End Class

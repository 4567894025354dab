Imports System.IO.Compression

Partial Public Class Collector
#Region "Déclarations"
    Inherits System.Windows.Forms.Form

#End Region

End Class

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

#Region "Déclaration des variables"

#Region "Déclaration des contrôles"

#End Region

#End Region

End Class

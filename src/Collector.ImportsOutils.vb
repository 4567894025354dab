Imports Outils.Couleur
Imports ADOX
Imports DAO
Imports VB = Microsoft.VisualBasic
Imports Outils
Imports System.Security.Cryptography
Imports System.Net.Sockets
Imports System.DirectoryServices

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

End Class

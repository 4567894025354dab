Imports System.Data.OleDb
Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Zip
Imports System.ComponentModel
Imports Microsoft.Win32

Partial Public Class Collector
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

#End Region

End Class

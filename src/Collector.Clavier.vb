' Intercepts command keys on the form to record whether Escape was pressed and which control has
' focus, and clears AlbumsModif2 when ListBox_AnnéesAlbum has focus.
Imports BDLib
Imports Outils
Imports System
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Math
Imports System.Net
Imports System.Net.Mail
Imports ICSharpCode
Imports Microsoft.Win32
Imports System.Security.AccessControl
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Security.Cryptography
Imports System.Drawing.Imaging
Imports System.Xml.XPath
Imports System.Windows.Forms

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    '-----------------------------------------------
    ' GRID DATA 


    ' FTP POUR TELEPHONE ET FICHE ALBUM
    ' FicheFTP

    Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
        ' This is recomputed on every command key, so CancelPressed stays True only until the next
        ' non-Escape key resets it.
        CancelPressed = (keyData = Keys.Escape)

        Composant_Actif = Me.ActiveControl.Name
        ' AlbumsModif2 is cleared only for this control; keys in other controls leave it
        ' unchanged.
        If Composant_Actif = "ListBox_AnnéesAlbum" Then
            AlbumsModif2 = False
        End If
        ' Nothing converts to False for a Boolean, so the key is never marked handled and normal
        ' processing continues.
        Return Nothing
    End Function
#End Region

End Class

' Manages the album-page watermark: a checkbox turns it on or off, a button imports an image as
' the watermark, and both redraw the preview for the selected tab. The imported image is copied
' into the Photos folder under Dossier_Appli as FILIGRANE with its format as extension, and the
' other two formats are deleted so only one watermark file remains. On the catalogue tab (index
' 0), enabling the watermark unchecks the grid and perforation options and sets TrackBar1 to its
' maximum before AfficheHTML runs; the photo tab (index 1) calls AfficheHTMLPhotos instead.
Option Explicit On
Imports System.IO
Imports Microsoft.Win32
Imports System.DirectoryServices
Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Data.OleDb

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    Private Sub CbPhiligrane_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPhiligrane.CheckedChanged
        ' While Start is 0, the toggle only restores the cursor and skips the redraw.
        If Start = 0 Then
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor


        DeplacerWeb = False

        ' MODE CATALOGUES
        If TabControl_Albums.SelectedIndex = 0 Then
            ' On the catalogue tab, the watermark excludes the grid and the perforations, so
            ' checking it clears both before the redraw.
            If cbPhiligrane.CheckState = CheckState.Checked And cbGrille.CheckState = CheckState.Checked _
            Then cbGrille.CheckState = CheckState.Unchecked

            If cbPhiligrane.CheckState = CheckState.Checked And cbPerforations.CheckState = CheckState.Checked Then _
                cbPerforations.CheckState = CheckState.Unchecked

            If cbPhiligrane.Checked = True Then TrackBar1.Value = TrackBar1.Maximum ' On met les photos HTML à fond

            AfficheHTML()
        End If

        ' The photo tab redraws without touching the grid or perforation options.
        If TabControl_Albums.SelectedIndex = 1 Then AfficheHTMLPhotos()

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub Bouton_Choix_Philigrane_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_Choix_Philigrane.Click
        OpenFileDialog1.InitialDirectory = Dossier_Appli & "\Photos\"
        OpenFileDialog1.FileName = ""
        OpenFileDialog1.Filter = "Filigrane JPG (*.jpg)|*.jpg|Filigrane GIF (*.gif)|*.gif|Filigrane PNG (*.png)|*.png"
        OpenFileDialog1.Title = "Importer le Filigrane de Page d'Album"

        ' FileName was emptied beforehand, so a cancelled dialog still reads "" and leaves the
        ' handler.
        OpenFileDialog1.ShowDialog()
        Select Case OpenFileDialog1.FileName
            Case ""
                Exit Sub

            Case Else
                ' Any file name containing "filigrane", in any case, is ignored, including the stored
                ' FILIGRANE files themselves.
                If InStr(IO.Path.GetFileName(OpenFileDialog1.FileName).ToLower, "filigrane") <> 0 Then Exit Sub
                Dim Choix_Section As String = ""

                ' Only the file extension is tested, so "C:\gif\a.png" gives PNG.
                If InStr(IO.Path.GetExtension(OpenFileDialog1.FileName).ToLower, "jpg") <> 0 Then Choix_Section = "JPG"
                If InStr(IO.Path.GetExtension(OpenFileDialog1.FileName).ToLower, "gif") <> 0 Then Choix_Section = "GIF"
                If InStr(IO.Path.GetExtension(OpenFileDialog1.FileName).ToLower, "png") <> 0 Then Choix_Section = "PNG"

                ' Overwrite is True, so a new image of the same format replaces the current
                ' watermark.
                IO.File.Copy(OpenFileDialog1.FileName, Dossier_Appli & "\Photos\" & "FILIGRANE." & Choix_Section, True)

                ' This keeps exactly one watermark file, for example picking a.png writes
                ' FILIGRANE.PNG and removes FILIGRANE.JPG and FILIGRANE.GIF. Errors from deleting
                ' absent files are ignored, as are any later errors in this handler.
                On Error Resume Next
                If Choix_Section = "JPG" Then
                    System.IO.File.Delete(Dossier_Appli & "\Photos\" & "FILIGRANE.GIF")
                    System.IO.File.Delete(Dossier_Appli & "\Photos\" & "FILIGRANE.PNG")
                End If

                If Choix_Section = "GIF" Then
                    System.IO.File.Delete(Dossier_Appli & "\Photos\" & "FILIGRANE.JPG")
                    System.IO.File.Delete(Dossier_Appli & "\Photos\" & "FILIGRANE.PNG")
                End If

                If Choix_Section = "PNG" Then
                    System.IO.File.Delete(Dossier_Appli & "\Photos\" & "FILIGRANE.JPG")
                    System.IO.File.Delete(Dossier_Appli & "\Photos\" & "FILIGRANE.GIF")
                End If

                ' Same refresh as the checkbox handler, but grid and perforations are left as they
                ' are.
                If TabControl_Albums.SelectedIndex = 0 Then
                    If cbPhiligrane.Checked = True Then TrackBar1.Value = TrackBar1.Maximum ' On met les photos HTML à fond
                    AfficheHTML()
                End If

                If TabControl_Albums.SelectedIndex = 1 Then AfficheHTMLPhotos()

                Me.Cursor = Cursors.Default
        End Select
    End Sub

    Private Sub Bouton_Statistiques_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Bouton_Statistiques.Click
        Infos_Collection()
    End Sub

    Private Sub Bouton_Statistiques_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Label_Photo.Text = "Actualiser les statistiques générales des catalogues et de la Collection de timbres."
    End Sub

End Class

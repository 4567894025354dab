' Builds the album views in the form's embedded browsers. Each display routine reads the option
' checkboxes and trackbar, passes them to a generator that returns a file path, and navigates the
' matching browser to that path. The page view can render several selected pages in turn, setting
' the shared SelMultiplePages flag during the loop and limiting the selection to 25 pages. A small
' helper pads page labels with spaces, and another enables or disables the three record buttons.
Imports System.IO
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.DirectoryServices
Imports ICSharpCode.SharpZipLib

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pads a page label so labels line up. With a dot, 5 minus the dot's 1-based position spaces
    ''' are added, so "12.3" (dot at 3) gets two spaces and its dot lands in column 5. Without a
    ''' dot, labels shorter than 4 characters are padded to 4, so "7" gets three spaces.
    ''' </summary>
    Private Function GetStringPage(Stmp As String)
        Dim Pos, Lg As Object
        Pos = InStr(1, Stmp, ".")
        Lg = Stmp.Length
        If Pos <> 0 Then
            Return StrDup(5 - Pos, " ") + Stmp
        Else
            If Lg < 5 Then
                Stmp = StrDup(4 - Lg, " ") + Stmp
            End If
            Return Stmp
        End If
    End Function

    'Permet de masquer ou afficher les boutons Modifier, Ajouter et Supprimer.
    Private Sub Set_Bouton_Fiche(bModifier As Boolean, bAjouter As Boolean, bSupprimer As Boolean)
        Bouton_Modifier.Enabled = bModifier
        Bouton_Ajouter.Enabled = bAjouter
        Bouton_Supprimer.Enabled = bSupprimer
    End Sub

    Public Sub AfficheHTML()
        Try
            Dim n As Integer = ListBox_PagesAlbum.SelectedItems.Count
            Dim Max_Page As Integer = 25
            Dim Stmp2 As String = ""
            Dim Stmp As String

            ' Clears any Album.html left over from an earlier display before new pages are
            ' generated.
            If File.Exists(Dossier_Appli & "\Album.html") Then
                File.Delete(Dossier_Appli & "\Album.html")
            End If

            If n > 1 Then
                MiseEnPage.Opacity = 0.0#
                SelMultiplePages = True
                cbZoom.Enabled = False

                For i As Integer = 0 To ListBox_PagesAlbum.SelectedItems.Count - 1
                    Stmp = ListBox_PagesAlbum.SelectedItems(i).ToString
                    ' After 25 pages have been rendered, the selection is trimmed from the last
                    ' selected index back to the current one. The indices are copied first because
                    ' removing items changes SelectedIndices.
                    If i > Max_Page - 1 Then
                        Dim tmp(n - 1) As Object
                        ListBox_PagesAlbum.SelectedIndices.CopyTo(tmp, 0)
                        For j As Integer = n - 1 To i Step -1
                            Dim index As Integer = CType(tmp(j), Integer)
                            Dim item As String = CType(ListBox_PagesAlbum.Items.Item(index), String)
                            ListBox_PagesAlbum.SelectedItems.Remove(item)
                        Next
                        ListBox_PagesAlbum.Refresh()
                        Exit For
                    End If
                    ' Each call receives the page's position i, but only the path from the last
                    ' call is kept for navigation. Zoom is effectively passed as off, because
                    ' cbZoom was disabled above.
                    Stmp2 = GenerateHtmlPage(Trim(Stmp), ListBox_PaysAlbum.Text, cbNumerotation.Checked, cbEncadrement.Checked, cbFondNoir.Checked, cbPhotos.Checked, TrackBar1.Value / 10, cbCadre.Checked, cbGrille.Checked, cbTextes.Checked, cbZoom.Checked And cbZoom.Enabled, cbCadreExt.Checked, cbTitre.Checked, cbPage.Checked, cbPhiligrane.Checked, cB_Valeur_Couleur.Checked, cbPerforations.Checked, cbEnNoirEtBlanc.Checked, i)
                Next
                SelMultiplePages = False
            Else
                If cbPerforations.Checked Then
                    cbZoom.Enabled = False
                Else
                    cbZoom.Enabled = True
                End If

                Stmp2 = GenerateHtmlPage(Trim(ListBox_PagesAlbum.Text), ListBox_PaysAlbum.Text, cbNumerotation.Checked, cbEncadrement.Checked, cbFondNoir.Checked, cbPhotos.Checked, TrackBar1.Value / 10, cbCadre.Checked, cbGrille.Checked, cbTextes.Checked, cbZoom.Checked, cbCadreExt.Checked, cbTitre.Checked, cbPage.Checked, cbPhiligrane.Checked, cB_Valeur_Couleur.Checked, cbPerforations.Checked, cbEnNoirEtBlanc.Checked, 0)
            End If


            If Len(Stmp2) > 0 Then
                If DeplacerWeb Then
                    WebBrowser_Pages.Refresh()
                    ' The #findepage fragment makes the browser jump to that anchor when
                    ' DeplacerWeb is set.
                    WebBrowser_Pages.Navigate(New System.Uri(Stmp2 & "#findepage"))
                Else
                    WebBrowser_Pages.Navigate(New System.Uri(Stmp2))
                End If
            End If
        Catch ex As Exception
            ' The flag is reset here so that a failure inside the loop does not leave multi-page
            ' mode switched on. The message box is skipped while Feuilleté is set.
            SelMultiplePages = False
            If Not Feuilleté Then MsgBox("Une erreur est intervenue lors de l'affichage de la page de l'Album virtuel." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Album virtuel")
        End Try
    End Sub

    Private Sub AfficheHTMLPhotos()
        Dim Stmp As String

        If ListBox_PaysAlbum.Items.Count = 0 Then Exit Sub
        If ListBox_AnnéesAlbum.SelectedIndex = -1 Then Exit Sub

        ' Resets TimbresAnnéeAffichée to a 3-by-1 array before the photos page is generated.
        ReDim TimbresAnnéeAffichée(2, 0)
        cbZoom.Enabled = False

        Stmp = GenerateHtmlPhotos(ListBox_AnnéesAlbum.Text, ListBox_PaysAlbum.Text, cbNumerotation.Checked, cbEncadrement.Checked, cbFondNoir.Checked, cbPhotos.Checked, TrackBar1.Value / 10, cbCadre.Checked, cbSouris.Checked, cbEnCollection.Checked, cbEnNoirEtBlanc.Checked)

        If Len(Stmp) > 0 Then
            Me.Cursor = Cursors.WaitCursor
            WebBrowser_Photos.Navigate(New System.Uri(Stmp))
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub AfficheHTMLTimbre()
        Dim Stmp As Object

        ' Unlike the photos view, no year selection is required here; the year list's text is
        ' passed as it stands.
        If ListBox_PaysAlbum.Items.Count = 0 Then Exit Sub

        Stmp = GenerateHtmlApercu(ListBox_AnnéesAlbum.Text, ListBox_PaysAlbum.Text, cbNumerotation.Checked, cbCadre.Checked, cbEnCollection.Checked, cbEnNoirEtBlanc.Checked)

        If Len(Stmp) > 0 Then
            Me.Cursor = Cursors.WaitCursor
            WebBrowser_Timbre.Navigate(New System.Uri(Stmp))
            Me.Cursor = Cursors.Default
        End If
    End Sub

End Class

' Writes an activities report to an HTML file in the application folder, and redraws the album
' views when display options change. The report holds financial totals and a table built from a
' DataGridView. Most checkbox handlers follow one pattern: do nothing while Start is 0, show a
' wait cursor, set DeplacerWeb to False, then call AfficheHTML, AfficheHTMLPhotos or
' AfficheHTMLTimbre for tab 0, 1 or 2. The frame-size combo box turns "WxH" text into LCadre and
' HCadre, saves them under sRegPHILA and toggles cbCadreExt, whose own handler redraws. Printing
' writes page-setup values under sRegIE before opening the active tab's print preview.
Imports System.IO

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Overwrites Liste.html in Dossier_Appli with UTF-8 text, because the append flag is False.
    ''' Returns the file's path so the caller can display it.
    ''' </summary>
    Public Function GenerateHtmlActivites(dgv As DataGridView)
        Dim FichierHTML As Object = Dossier_Appli + "\Liste.html"
        Dim file As StreamWriter
        file = New StreamWriter(FichierHTML, False, System.Text.Encoding.UTF8)

        'Entête du bilan financier
        file.WriteLine("<HEAD><meta charset='utf-8'><HTML><body bgcolor=white>")
        file.WriteLine("<b><font face=arial,helvetica size=2 color=black>")
        file.WriteLine("Activités et budget philatélique<br><br></font></b>")
        file.WriteLine("<font face=arial,helvetica size=2 color=black>")
        ' The balance is Revenus_Totaux minus Dépenses_Totales, with two decimals in the current
        ' culture's currency format. The last two arguments turn on parentheses for negatives and
        ' digit grouping, so revenues of 100 and expenses of 150 print as a parenthesised 50.
        file.WriteLine("Bilan financier des activités : " + FormatCurrency(Revenus_Totaux - Dépenses_Totales, 2, , vbTrue, vbTrue) + "<br>")
        file.WriteLine("Total des dépenses : " + FormatCurrency(Dépenses_Totales, 2, , vbTrue, vbTrue) + "<br>")
        file.WriteLine("Total des revenus : " + FormatCurrency(Revenus_Totaux, 2, , vbTrue, vbTrue) + "<br>")
        file.WriteLine("Cote totale représentée par mes achats : " + FormatCurrency(Cote_Achats, 2, , vbTrue, vbTrue) + "<br>")
        file.WriteLine("Cote totale représentée par mes ventes : " + FormatCurrency(Cote_Ventes, 2, , vbTrue, vbTrue) + "<br>")
        file.WriteLine("</font><br>")

        Dim i As Integer                                    'Lignes du tableau
        Dim j As Integer
        ' These arrays are indexed by grid column number. Only slots 1 to 6 are True, so column 0
        ' and any column above 6 never appear in the HTML.
        Dim Choix(12) As Boolean                           'True si la colonne est à afficher
        Choix(1) = True
        Choix(2) = True
        Choix(3) = True
        Choix(4) = True
        Choix(5) = True
        Choix(6) = True
        ' The width units are multiplied by 5 when written. For example, the label column's 50
        ' becomes width=250px.
        Dim L(12) As Integer                               'Largeur de la colonne
        L(1) = 16                                          'Lien
        L(2) = 36                                          'Bouton Photo
        L(3) = 36                                          'Bouton Vignette
        L(4) = 50                                          'Libellé
        L(5) = 16                                          'Coté 1
        L(6) = 16                                          'Coté 2
        ' Gives the maximum number of characters kept from each cell. The label column keeps its
        ' first 65 characters.
        Dim ML(12) As Integer                              'Tronquage de la colonne
        ML(1) = 10
        ML(2) = 33
        ML(3) = 33
        ML(4) = 65
        ML(5) = 16
        ML(6) = 16

        'Entête du tableau
        file.WriteLine("<TABLE border=0 cellspacing=0 cellpadding=1>")
        file.WriteLine("<TR>")
        For j = 0 To (dgv.ColumnCount - 1)
            If Choix(j) = True Then
                ' The header row uses the same width rule as the data rows, so headers and cells
                ' line up.
                Dim largeur As Object = L(j) * 5 & "px"
                file.WriteLine("<TD height= 12px width=" + largeur + " bgcolor=#DDDDDD><b>")
                ' Columns 5 and 6 are right-aligned in both the header and the body.
                If j >= 5 Then file.WriteLine("<p align=right>")
                file.WriteLine("<font face=arial,helvetica size=2 color=black>")
                Dim Temp As String = dgv.Columns(j).HeaderText         'Lecture du titre : Activités philatéliques
                file.WriteLine(Temp)
                file.WriteLine("</font></b>")
                If j >= 5 Then file.WriteLine("</p>")
                file.WriteLine("</TD>")
            End If
        Next
        file.WriteLine("</TR>")
        ' Couleur is not reassigned anywhere in this method, so every row gets a white background.
        Dim Couleur As Object = "#FFFFFF"                  'Couleur de fond pour l'alternance

        'Contenu du tableau
        For i = 0 To dgv.RowCount - 1
            file.WriteLine("<TR>")
            For j = 0 To (dgv.ColumnCount - 1)
                If Choix(j) = True Then
                    Dim Largeur As Object = L(j) * 5 & "px"
                    file.WriteLine("<TD width=" + Largeur + " bgcolor=" + Couleur + ">")
                    If j >= 5 Then file.WriteLine("<p align=right>")
                    file.WriteLine("<font face=arial,helvetica size=2 color=black>")
                    ' The empty string is written back into the grid cell itself, so after the
                    ' export the grid holds "" where it held DBNull.
                    If IsDBNull(dgv(j, i).Value) Then             'Remplacement de <RIEN>
                        dgv(j, i).Value = ""
                    End If
                    ' Left returns at most ML(j) characters, and shorter values pass through
                    ' unchanged.
                    Dim Temp As String = Microsoft.VisualBasic.Left(dgv(j, i).Value, ML(j))
                    file.WriteLine(Temp)
                    file.WriteLine("</font>")
                    file.WriteLine("</TD>")
                End If
            Next
            file.WriteLine("</TR>")
        Next

        ' Flush and Close must run before the path is returned, so that the file is complete when
        ' the caller opens it.
        file.WriteLine("</TABLE></HTML></HEAD>")
        file.Flush()
        file.Close()
        Return FichierHTML
    End Function

    ''' <summary>
    ''' While Start is 0 only the cursor is reset, so setting options while Start is 0 triggers no
    ''' redraw. Once Start is set, a change redraws only the currently selected tab.
    ''' </summary>
    Private Sub CbNumerotation_CheckedChanged(sender As Object, e As EventArgs) Handles cbNumerotation.CheckedChanged
        If Start = 0 Then
            Cursor = Cursors.Default
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        DeplacerWeb = False
        If TabControl_Albums.SelectedIndex = 0 Then AfficheHTML()
        If TabControl_Albums.SelectedIndex = 1 Then AfficheHTMLPhotos()
        If TabControl_Albums.SelectedIndex = 2 Then AfficheHTMLTimbre()
        Cursor = Cursors.Default
    End Sub

    Private Sub CbEncadrement_CheckedChanged(sender As Object, e As EventArgs) Handles cbEncadrement.CheckedChanged
        If Start = 0 Then
            Cursor = Cursors.Default
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        DeplacerWeb = False
        If TabControl_Albums.SelectedIndex = 0 Then AfficheHTML()
        If TabControl_Albums.SelectedIndex = 1 Then AfficheHTMLPhotos()
        If TabControl_Albums.SelectedIndex = 2 Then AfficheHTMLTimbre()
        Cursor = Cursors.Default
    End Sub

    Private Sub CbFondNoir_CheckedChanged(sender As Object, e As EventArgs) Handles cbFondNoir.CheckedChanged
        If Start = 0 Then
            Cursor = Cursors.Default
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        DeplacerWeb = False
        If TabControl_Albums.SelectedIndex = 0 Then AfficheHTML()
        If TabControl_Albums.SelectedIndex = 1 Then AfficheHTMLPhotos()
        If TabControl_Albums.SelectedIndex = 2 Then AfficheHTMLTimbre()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Photo visibility only affects tabs 0 and 1; tab 2 is left as it is.
    ''' </summary>
    Private Sub CbPhotos_CheckedChanged(sender As Object, e As EventArgs) Handles cbPhotos.CheckedChanged
        If Start = 0 Then
            Cursor = Cursors.Default
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        DeplacerWeb = False
        If TabControl_Albums.SelectedIndex = 0 Then AfficheHTML()
        If TabControl_Albums.SelectedIndex = 1 Then AfficheHTMLPhotos()
        Cursor = Cursors.Default
    End Sub

    Private Sub CbTextes_CheckedChanged(sender As Object, e As EventArgs) Handles cbTextes.CheckedChanged
        If Start = 0 Then
            Cursor = Cursors.Default
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        DeplacerWeb = False
        If TabControl_Albums.SelectedIndex = 0 Then AfficheHTML()
        If TabControl_Albums.SelectedIndex = 1 Then AfficheHTMLPhotos()
        Cursor = Cursors.Default
    End Sub

    Private Sub CbGrille_CheckedChanged(sender As Object, e As EventArgs) Handles cbGrille.CheckedChanged
        If Start = 0 Then
            Cursor = Cursors.Default
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        DeplacerWeb = False
        If TabControl_Albums.SelectedIndex = 0 Then
            ' On tab 0, the grid excludes both the watermark and perforation options. Checking the
            ' grid unchecks whichever of them is on.
            If cbPhiligrane.CheckState = CheckState.Checked And cbGrille.CheckState = CheckState.Checked Then cbPhiligrane.CheckState = CheckState.Unchecked
            If cbGrille.CheckState = CheckState.Checked And cbPerforations.CheckState = CheckState.Checked Then cbPerforations.CheckState = CheckState.Unchecked
            If cbGrille.Checked = True Then
                ' When the grid is shown, the slider is pushed to its maximum.
                TrackBar1.Value = TrackBar1.Maximum
                ' The label message depends on the mode. CbZoom_CheckedChanged keeps cbZoom and
                ' cbSouris exclusive, so only one of these two lines normally applies.
                If cbZoom.Checked = True Then Label_Page_Multiple.Text = "L'affichage de la grille AVEC mise en page est actif"
                If cbSouris.Checked = True Then Label_Page_Multiple.Text = "L'affichage de la grille AVEC survol de la souris est actif"
            End If
            AfficheHTML()
        End If
        If TabControl_Albums.SelectedIndex = 1 Then AfficheHTMLPhotos()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' This handler has no Start guard at the top, so the exclusivity below is enforced even while
    ''' Start is 0.
    ''' </summary>
    Private Sub CbZoom_CheckedChanged(sender As Object, e As EventArgs) Handles cbZoom.CheckedChanged
        Cursor = Cursors.WaitCursor
        DeplacerWeb = False
        ' Checking zoom unchecks cbSouris, and unchecking zoom checks it, so exactly one of the
        ' two ends up checked.
        If cbZoom.CheckState = CheckState.Checked Then
            cbSouris.CheckState = CheckState.Unchecked
            Label_Page_Multiple.Text = "Déplacer les pochettes et les TEXTES est actif"
        Else
            cbSouris.CheckState = CheckState.Checked
        End If
        If Start = 0 Then
            Cursor = Cursors.Default
            Exit Sub
        End If
        ' No redraw is done for tab 0 here.
        If TabControl_Albums.SelectedIndex = 1 Then AfficheHTMLPhotos()
        If TabControl_Albums.SelectedIndex = 2 Then AfficheHTMLTimbre()
        Cursor = Cursors.Default
    End Sub

    Private Sub CbCadre_CheckedChanged(sender As Object, e As EventArgs) Handles cbCadre.CheckedChanged
        If Start = 0 Then
            Cursor = Cursors.Default
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        DeplacerWeb = False
        If TabControl_Albums.SelectedIndex = 0 Then AfficheHTML()
        If TabControl_Albums.SelectedIndex = 1 Then AfficheHTMLPhotos()
        If TabControl_Albums.SelectedIndex = 2 Then AfficheHTMLTimbre()
        Cursor = Cursors.Default
    End Sub

    Private Sub CbCadreExt_CheckedChanged(sender As Object, e As EventArgs) Handles cbCadreExt.CheckedChanged
        If Start = 0 Then
            Cursor = Cursors.Default
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        DeplacerWeb = False
        If TabControl_Albums.SelectedIndex = 0 Then AfficheHTML()
        If TabControl_Albums.SelectedIndex = 1 Then AfficheHTMLPhotos()
        If TabControl_Albums.SelectedIndex = 2 Then AfficheHTMLTimbre()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Title and page options redraw only tabs 0 and 1.
    ''' </summary>
    Private Sub CbTitre_CheckedChanged(sender As Object, e As EventArgs) Handles cbTitre.CheckedChanged
        If Start = 0 Then
            Cursor = Cursors.Default
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        DeplacerWeb = False
        If TabControl_Albums.SelectedIndex = 0 Then AfficheHTML()
        If TabControl_Albums.SelectedIndex = 1 Then AfficheHTMLPhotos()
        Cursor = Cursors.Default
    End Sub

    Private Sub CbPage_CheckedChanged(sender As Object, e As EventArgs) Handles cbPage.CheckedChanged
        If Start = 0 Then
            Cursor = Cursors.Default
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        DeplacerWeb = False
        If TabControl_Albums.SelectedIndex = 0 Then AfficheHTML()
        If TabControl_Albums.SelectedIndex = 1 Then AfficheHTMLPhotos()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' The margin, header and footer values are written under sRegIE before the preview opens, so
    ''' the preview uses them.
    ''' </summary>
    Private Sub Bouton_ImpPage_Click(sender As Object, e As EventArgs) Handles Bouton_ImpPage.Click
        ' MiseEnPage is made fully transparent before printing.
        MiseEnPage.Opacity = 0.0
        My.Computer.Registry.SetValue(sRegIE, "margin_left", "0.000000")
        My.Computer.Registry.SetValue(sRegIE, "margin_right", "0.000000")
        My.Computer.Registry.SetValue(sRegIE, "margin_top", "0.000000")
        My.Computer.Registry.SetValue(sRegIE, "margin_bottom", "0.000000")
        My.Computer.Registry.SetValue(sRegIE, "footer", "")
        My.Computer.Registry.SetValue(sRegIE, "header", "")
        If TabControl_Albums.SelectedIndex = 0 Then WebBrowser_Pages.ShowPrintPreviewDialog()
        If TabControl_Albums.SelectedIndex = 1 Then WebBrowser_Photos.ShowPrintPreviewDialog()
        If TabControl_Albums.SelectedIndex = 2 Then WebBrowser_Timbre.ShowPrintPreviewDialog()
        ' For tab 3, the zero margins written above are overwritten with 0.166670 on every side.
        ' The header and footer stay empty.
        If TabControl_Albums.SelectedIndex = 3 Then
            My.Computer.Registry.SetValue(sRegIE, "margin_left", "0.166670")
            My.Computer.Registry.SetValue(sRegIE, "margin_right", "0.166670")
            My.Computer.Registry.SetValue(sRegIE, "margin_top", "0.166670")
            My.Computer.Registry.SetValue(sRegIE, "margin_bottom", "0.166670")
            WebBrowser_Aperçu.ShowPrintPreviewDialog()
        End If
    End Sub

    ''' <summary>
    ''' Pressing Enter with non-empty text runs the search handler with Nothing arguments. The
    ''' cursor is then reset and focus goes back to the combo box.
    ''' </summary>
    Private Sub TextBox_Saisies_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox_Texte_Saisi.KeyPress
        If e.KeyChar = Chr(13) Then
            If ComboBox_Texte_Saisi.Text <> "" Then
                Bouton_Rechercher_Click(Nothing, Nothing)
                Cursor = Cursors.Default
                ComboBox_Texte_Saisi.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Pressing Enter commits the frame size the same way as leaving the box does.
    ''' </summary>
    Private Sub ComboBox_Cadre_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ComboBox_Cadre.KeyPress
        If e.KeyChar = Chr(13) Then
            ComboBox_Cadre_Leave(Nothing, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Typing "Aucun" turns the outer frame off without touching LCadre or HCadre.
    ''' </summary>
    Private Sub ComboBox_Cadre_Leave(sender As Object, e As EventArgs) Handles ComboBox_Cadre.Leave
        ComboBox_Cadre.Text = Trim(ComboBox_Cadre.Text)
        If ComboBox_Cadre.Text = "Aucun" Then
            cbCadreExt.Checked = False
            Exit Sub
        End If
        ' Appending "x" makes Split give at least two parts even when only a width was typed. For
        ' example, "150" becomes "150x", which splits into "150" and "", so the height falls back
        ' to 140.
        Dim Saisie As String = ComboBox_Cadre.Text & "x"
        ' Empty text, text starting with "x", or input longer than 7 typed characters is rejected.
        ' For example, "1500x200" gives "1500x200x", which has 9 characters. Selecting index 10
        ' also fires SelectedIndexChanged, which unchecks the frame.
        If Saisie = "x" Or InStr(Saisie, "x") = 1 Or Saisie.Length > 8 Then
            ComboBox_Cadre.SelectedIndex = 10
            ComboBox_Cadre.Text = "Aucun"
            cbCadreExt.Checked = False
            Exit Sub
        End If
        Dim I As String() = Split(Saisie, "x")
        If IsNumeric(I(0)) Then
            ' The width is clamped to 100..205; any value under 101 becomes 100. For example,
            ' "90x300" ends up as 100x285.
            LCadre = I(0)
            If LCadre < 101 Then LCadre = 100
            If LCadre > 205 Then LCadre = 205
        Else
            LCadre = 100
        End If
        ' The height is clamped the same way, to 140..285. Non-numeric text gives 140.
        If IsNumeric(I(1)) Then
            HCadre = I(1)
            If HCadre < 141 Then HCadre = 140
            If HCadre > 285 Then HCadre = 285
        Else
            HCadre = 140
        End If
        My.Computer.Registry.SetValue(sRegPHILA, "LCadre", LCadre)
        My.Computer.Registry.SetValue(sRegPHILA, "HCadre", HCadre)
        ' Writes the clamped, normalised size back into the box, for example "180x250".
        ComboBox_Cadre.Text = LCadre & "x" & HCadre
        ' If the frame is already on and tab 0 is shown, the page is redrawn directly. Otherwise
        ' checking cbCadreExt fires its handler, which redraws when Start is not 0. Setting
        ' Checked to True when it is already True raises no event, so other tabs are not redrawn.
        If cbCadreExt.Checked = True And TabControl_Albums.SelectedIndex = 0 Then AfficheHTML() Else cbCadreExt.Checked = True
    End Sub

#Region "Détail des modifications"

    ''' <summary>
    ''' Index 10 means no frame. Any other entry turns the frame on and reads the size from the
    ''' text.
    ''' </summary>
    Private Sub ComboBox_Cadre_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ComboBox_Cadre.SelectedIndexChanged
        If ComboBox_Cadre.SelectedIndex = 10 Then
            cbCadreExt.Checked = False
        Else
            cbCadreExt.Checked = True
            Dim Pos As Object = InStr(1, ComboBox_Cadre.Text, "x")
            DeplacerWeb = False
            ' Width is everything before "x", and height is up to 3 characters after it. For
            ' example, "180x250" gives 180 and 250. Unlike the Leave handler, no clamping is done
            ' here.
            LCadre = Mid(ComboBox_Cadre.Text, 1, Pos - 1)
            HCadre = Mid(ComboBox_Cadre.Text, Pos + 1, 3)
            My.Computer.Registry.SetValue(sRegPHILA, "LCadre", LCadre)
            My.Computer.Registry.SetValue(sRegPHILA, "HCadre", HCadre)
        End If
        ' The size is saved to the registry even while Start is 0, but the redraw only happens
        ' once Start is set and tab 0 is shown.
        If Start = 0 Then
            Cursor = Cursors.Default
            Exit Sub
        End If
        If TabControl_Albums.SelectedIndex = 0 Then AfficheHTML()
    End Sub
#End Region

End Class

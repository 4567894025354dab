' Exports the rows currently visible in DataGrid_Listes to a new Microsoft Excel workbook through
' COM interop, and can place a small JPEG thumbnail of each item's photo in column A. The click
' handler first builds the header block and the column layout. It then walks the grid row by row,
' packing the visible rows from sheet row 4 downward, and ends with a totals row and title lines
' before showing Excel to the user. While it runs, most of the form's controls are disabled, and
' DoEvents is called after each row so that the CancelPressed flag can be set and checked. Any
' runtime error jumps to a handler that restores the controls and passes the Excel instance to
' QuitterExcel to be closed and released.
Imports Microsoft.Office.Interop
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.IO

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

#Region "Export MS EXCEL"

    ''' <summary>
    ''' Builds the whole workbook in one pass and leaves it open and unsaved in a visible Excel
    ''' window, so the user saves it from Excel. It does nothing when there is no list, no grid row,
    ''' or (for search index 15) no album name.
    ''' </summary>
    Private Sub Bouton_Exportxls_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Bouton_Exportxls.Click


        'ANNULER SI AUCUNE LISTE
        If ListBox_Pays_Lots.Items.Count = 0 Then Return

        'ANNULER SI AUCUN ENREGISTREMENT
        If DataGrid_Listes.Rows.Count = 0 Then Return

        'ANNULER SI LISTE D'ALBUM VIDE ET RECHERCHE PAR ALBUM
        If ComboBox_Album2.Text = "" And ListBox_Recherches.SelectedIndex = 15 Then Return

        'AFFICHER IMAGES OU PAS
        Dim Res As Object, Mode_Image As Boolean
        Mode_Image = True
        Res = MsgBox("Générer le fichier Excel avec les images en basse résolution ?" & vbNewLine & _
        vbNewLine & "Répondre « Non » pour obtenir la liste sans image." & vbNewLine & _
        "Répondre « Oui » pour générer les images basse résolution.", MsgBoxStyle.Question + MsgBoxStyle.YesNo, _
        "Export vers Microsoft MS Excel")
        ' Only an explicit No turns images off, so closing the box any other way keeps Mode_Image
        ' True.
        If Res = MsgBoxResult.No Then Mode_Image = False

        'PREPARATION EXPORT
        Exportation = True
        ' The per-row DoEvents lets the form handle input mid-export, so these controls are
        ' disabled to stop the grid or the search settings from changing under the loop. Both exit
        ' paths re-enable them.
        DataGrid_Listes.Enabled = False
        ListBox_Pays_Lots.Enabled = False
        ListBox_Années.Enabled = False
        ListBox_Recherches.Enabled = False
        Bouton_Exportmdb.Enabled = False
        Bouton_Exportxls.Enabled = False
        Bouton_Exportcsv.Enabled = False
        Bouton_ImpRecherche.Enabled = False
        Bouton_Rechercher.Enabled = False
        DataGrid_Listes.Enabled = False
        DataGrid_Listes.Visible = False
        ComboBox_Filtrer_Recherche.Enabled = False
        CheckBox_Rechercher.Enabled = False
        CheckBox_Texte_Exact.Enabled = False

        Dim Nom_feuille As String
        Nom_feuille = ListBox_Pays_Lots.SelectedItem
        ' With search index 15 and no country or lot selected, the album name from ComboBox_Album2
        ' becomes the sheet name instead.
        If IsNothing(Nom_feuille) And ListBox_Recherches.SelectedIndex = 15 Then Nom_feuille = ComboBox_Album2.Text
        Cursor = Cursors.WaitCursor
        ' From here on, any runtime error, including a failure to start Excel, jumps to Erreur.
        ' That label restores the UI and quits whatever Excel instance was created.
        On Error GoTo Erreur

        'CRÉER LA PAGE EXCEL
        Dim Application As New Excel.Application
        Dim Classeur As Excel.Workbook = Application.Workbooks.Add
        Dim Feuille As Excel.Worksheet
        Feuille = Classeur.Sheets(1)

        'NOMMER LA PAGE
        Nom_feuille = Nom_feuille.Replace("\", "")
        Nom_feuille = Nom_feuille.Replace("/", "")
        Nom_feuille = Nom_feuille.Replace(":", "")
        Nom_feuille = Nom_feuille.Replace("*", "")
        Nom_feuille = Nom_feuille.Replace("?", "")
        Nom_feuille = Nom_feuille.Replace("""", "")
        Nom_feuille = Nom_feuille.Replace("<", "")
        Nom_feuille = Nom_feuille.Replace(">", "")
        Nom_feuille = Nom_feuille.Replace("|", "")
        Nom_feuille = Nom_feuille.Replace(",", "")
        Nom_feuille = Nom_feuille.Replace(";", "")
        Nom_feuille = Nom_feuille.Replace("!", "")
        Nom_feuille = Nom_feuille.Replace("'", "")
        Feuille.Name = Trim(Strings.Left(Nom_feuille, 31)).ToUpper

        'CREATION TITRES
        Dim num As Integer = 0

        'ENTÊTE PRINCIPAL
        With Feuille
            .Range("A1:P1").Borders(Excel.XlBordersIndex.xlEdgeTop).Weight = -4138
            .Range("A1:P1").Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = -4138
            .Range("A1").Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = -4138
            .Range("P1").Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = -4138
            .Range("A1:P1").Interior.ColorIndex = 36
            .Cells(1, 1).Font.Bold = True
            .Cells(1, 1).Font.Size = 16
            .Rows(1).RowHeight = 37.5
            .Rows(2).RowHeight = 15
            .Rows(3).RowHeight = 15
            .Cells(1, 16).Font.Bold = True
            .Cells(1, 16).Font.Size = 11
            .Cells(1, 16) = "PHILA-Collector v" & VersionLogiciel + " "
        End With

        'ENTÊTES DE COLONNES
        num = 1
        ' Runs for columns 1 to 16 and styles each header cell in row 3. Grid column headers 1 to
        ' 13 are copied into sheet columns 3 to 15, shifted by two. Columns 13 to 15 are then
        ' overwritten by the fixed captions below.
        Do
            If num < 14 Then
                Feuille.Cells(3, num + 2) = Trim(DataGrid_Listes.Columns(num).HeaderText)
            End If
            With Feuille.Cells(3, num)
                .Font.Bold = True
                .Interior.ColorIndex = 37
                .Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = 2
                .Borders(Excel.XlBordersIndex.xlEdgeTop).Weight = 2
                .Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = 2
                .Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = 2
            End With
            num += 1
        Loop Until num > 16

        Feuille.Cells(3, 1) = "Image"
        Feuille.Cells(3, 2) = "Pays"
        Feuille.Cells(3, 13) = "N**"
        Feuille.Cells(3, 14) = "Obl."
        Feuille.Cells(3, 15) = "Cote tot."
        Feuille.Cells(3, 16) = "Observations"

        'FORMATTEXTE ET ALIGNEMENT
        Feuille.Columns("C:C").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        Feuille.Columns("D:D").HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        Feuille.Columns("G:I").HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
        Feuille.Cells(1, 15).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
        Feuille.Columns("O:P").HorizontalAlignment = Excel.XlHAlign.xlHAlignRight
        Feuille.Columns("A:A").ColumnWidth = 25
        ' A width of 0 hides the column, so the country value in B stays in the sheet but is not
        ' displayed; J, K and L are hidden the same way.
        Feuille.Columns("B:B").ColumnWidth = 0
        Feuille.Columns("C:C").ColumnWidth = 10
        Feuille.Columns("C:C").NumberFormat = "0000"
        Feuille.Columns("D:D").ColumnWidth = 7
        Feuille.Columns("E:E").ColumnWidth = 18
        Feuille.Columns("E:E").Font.Bold = True
        Feuille.Columns("F:F").ColumnWidth = 29
        Feuille.Columns("G:G").ColumnWidth = 10
        Feuille.Columns("H:H").ColumnWidth = 10
        Feuille.Columns("I:I").ColumnWidth = 12
        Feuille.Columns("G:I").NumberFormat = "# ##0.00 €"
        Feuille.Columns("J:J").ColumnWidth = 0
        Feuille.Columns("K:K").ColumnWidth = 0
        Feuille.Columns("L:L").ColumnWidth = 0
        Feuille.Columns("J:N").HorizontalAlignment = Excel.XlHAlign.xlHAlignCenter
        Feuille.Columns("M:M").ColumnWidth = 5
        Feuille.Columns("M:M").Font.Bold = True
        Feuille.Columns("N:N").ColumnWidth = 5
        Feuille.Columns("N:N").Font.Bold = True
        Feuille.Columns("O:O").ColumnWidth = 12
        Feuille.Columns("O:O").NumberFormat = "# ##0.00 €"
        Feuille.Columns("P:P").ColumnWidth = 29

        'DETERMINER ORIENTATION DES IMAGES ET LEUR TAILLE
        Dim Index_Echelle, Taille_Img As Integer
        Index_Echelle = ComboBox_Echelles.SelectedIndex
        Taille_Img = 0
        ' Taille_Img is used only as the left position of the stamp picture. If the scale combo is
        ' not at index 0 or 1, it stays 0 and the stamp lands at the left edge, and it also picks
        ' the 85.8 row height below.
        If Index_Echelle = 0 Then Taille_Img = 757
        If Index_Echelle = 1 Then Taille_Img = 784

        ' The stamp picture is optional: when the GIF is absent, the header simply has no picture.
        If System.IO.File.Exists(Dossier_Appli & "\Photos\Timbre.gif") Then
            'CREER IMAGE TIMBRE
            Classeur.ActiveSheet.Shapes.AddPicture(Dossier_Appli & "\Photos\Timbre.gif", False, True, Taille_Img, 3, 32, 32)
        End If

        'CREATION DES LIGNES
        Dim Ligne_Grille As Integer
        Dim Index_ligne, Index_ligne2 As Integer
        Dim Taille_Row As Double
        Dim Numero_Lu As String
        Label_ExportXLS2.Visible = True
        Label_ExportXLS2.BringToFront()
        Index_ligne2 = 0
        Index_ligne = 0
        Taille_Row = 85.5
        If Taille_Img <> 757 Then Taille_Row = 85.8
        Dim Deb, taille_I, Mx4, Mx17, Mx18, Mx19, P As Integer
        Dim Nbr_enregs As String
        ' Deb is the last grid index, so the For loop visits every row, hidden ones included.
        Deb = DataGrid_Listes.Rows.Count - 1
        Nbr_enregs = DataGrid_Listes.Rows.Count.ToString
        taille_I = DataGrid_Listes.GetCellCount(DataGridViewElementStates.Visible)
        Mx4 = DataGrid_Listes.Columns(4).Visible
        Mx17 = DataGrid_Listes.Columns(17).Visible
        Mx18 = DataGrid_Listes.Columns(18).Visible
        Mx19 = DataGrid_Listes.Columns(19).Visible
        ' In VB a True Boolean converts to -1, so each visible column among 4, 17, 18 and 19 adds
        ' 1 to the divisor. For example, with two of them visible and 140 visible cells, P = 140 /
        ' 14 = 10, the row count shown in the progress label.
        P = taille_I / (12 - Mx4 - Mx17 - Mx18 - Mx19)
        Dim TEMP_Img As String
        ' A single temporary JPEG is reused for every row. Each thumbnail is written there and
        ' then inserted at once, so saving must come before AddPicture.
        TEMP_Img = Dossier_Appli & "\Photos\TEMP.JPG"
        Dim Entete As String
        Entete = vbNewLine & vbNewLine & vbNewLine & vbNewLine & "Traitement de la ligne "

        'ALIGNEMENT LIGNE 1
        Feuille.Rows(1).VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        Feuille.Cells(1, 11).HorizontalAlignment = Excel.XlHAlign.xlHAlignRight

        For Ligne_Grille = 0 To Deb
            If DataGrid_Listes.Rows.Item(Ligne_Grille).Visible = True Then
                ' Index_ligne2 counts the hidden rows skipped so far, so visible rows are packed
                ' with no gaps starting at sheet row 4. For example, if grid rows 0 and 2 are
                ' visible and row 1 is hidden, they go to sheet rows 4 and 2+4-1 = 5.
                Index_ligne = Ligne_Grille + 4 - Index_ligne2
                Label_ExportXLS2.Text = Entete & Index_ligne - 3 & " sur " & _
                P.ToString & vbCr & "(Touche « Échap » pour arrêter)"
                If Mode_Image Then
                    Feuille.Rows(Index_ligne).RowHeight = Taille_Row
                Else
                    Feuille.Rows(Index_ligne).RowHeight = 37.5
                End If
                Numero_Lu = DataGrid_Listes.Item(1, Ligne_Grille).Value
                Dim Pays_Lu As Object = DataGrid_Listes.Item(17, Ligne_Grille).Value
                ' The photo path is built from the grid's column 17 value as a subfolder and the
                ' column 1 number prefixed with N.
                Dim SImage As String = Dossier_Appli + "\Photos\" + Pays_Lu + "\N" + Numero_Lu + ".jpg"
                If Mode_Image Then
                    If File.Exists(SImage) Then
                        'Si image trouvée => la sauvegarder en JPG
                        Dim fs As New System.IO.FileStream(SImage, _
                                IO.FileMode.Open)
                        ' The stream and the source image are disposed before the thumbnail is
                        ' saved, so the photo file is not left locked.
                        Dim imgSourceFS As Image = Image.FromStream(fs)
                        Dim w As Integer = imgSourceFS.Width
                        Dim h As Integer = imgSourceFS.Height
                        'CALCUL DES PROPORTIONS
                        Dim prop As Double = w / h
                        'Si image très allongée
                        If prop > 1.59 Then
                            w = 132
                            h = 132 / prop
                        Else
                            h = 83
                            w = 83 * prop
                        End If
                        Dim imgTemp As System.Drawing.Image
                        imgTemp = imgSourceFS.GetThumbnailImage(w, h, Nothing, IntPtr.Zero)
                        imgSourceFS.Dispose()
                        fs.Close()
                        imgTemp.Save(TEMP_Img.Replace("\", "/"), ImageFormat.Jpeg)
                        'IMPORTER IMAGE DANS ONGLET
                        Classeur.ActiveSheet.Shapes.AddPicture(TEMP_Img, False, True, 2, 69 + (Index_ligne - 4) * Taille_Row, w, h)
                        imgTemp.Dispose()
                    Else
                        'SINON IMPORTER IMAGE AUCUNE IMAGE
                        Feuille.Cells(Index_ligne, 1) = "AUCUNE IMAGE"
                    End If
                Else
                    Feuille.Cells(Index_ligne, 1) = "EXPORT SANS IMAGE"
                End If
                Feuille.Rows(Index_ligne).WrapText = True
                Feuille.Rows(Index_ligne).VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
                'COMPLETER CELLULES
                Feuille.Cells(Index_ligne, 2) = DataGrid_Listes.Item(17, Ligne_Grille).Value
                num = 1

                Do
                    ' Copies grid columns 1 to 13 into sheet columns 3 to 15. Column 15 is then
                    ' replaced by the formula, and column 16 takes grid column 18.
                    Feuille.Cells(Index_ligne, num + 2) = DataGrid_Listes.Item(num, Ligne_Grille).Value
                    num += 1
                Loop Until num > 13
                ' Whole-column references in a single-cell Formula resolve to the cell's own row,
                ' so column O holds G*M + H*N for that row only.
                Feuille.Cells(Index_ligne, 15).Formula = "=G:G*M:M+H:H*N:N"
                Feuille.Cells(Index_ligne, 16) = DataGrid_Listes.Item(18, Ligne_Grille).Value
                'BORDURE BAS DE LIGNE
                Feuille.Range("A" & Index_ligne & ":" & "P" & Index_ligne).Borders( _
                    Excel.XlBordersIndex.xlEdgeBottom).Weight = 2

            Else
                Index_ligne2 += 1
            End If
            ' The flag is cleared before DoEvents, so only a key press handled during this
            ' DoEvents call can trigger the prompt.
            CancelPressed = False
            System.Windows.Forms.Application.DoEvents()

            'SI ANNULER ACTIVE ALORS POURSUIVRE OU PAS ?
            If CancelPressed Then
                Dim R As MsgBoxResult
                R = MsgBox("Désirez-vous poursuivre la création du fichier MS Excel ?" _
                & " (Appuyez la touche « Échap » pour arrêter)." _
                & " A tout moment vous pouvez interrompre le processus et basculer vers" _
                & " MS Excel pour sauvegarder le fichier.", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.Critical, "Export MS Excel")
                ' Setting the loop variable to the last index makes Next end the For loop,
                ' stopping the export while keeping the rows already written.
                If R = MsgBoxResult.No Then Ligne_Grille = DataGrid_Listes.Rows.Count - 1
            End If
        Next
        CancelPressed = False
        Dim ENLIGNE As String
        ' Index_ligne stays 0 only when no visible row was written. In that case there is no
        ' totals row and the title shows a count of x0.
        If Index_ligne > 0 Then
            'MISE EN PLACE DE LA BORDURE DE LIGNE >
            Feuille.Range("A4:A" & Index_ligne).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = 2
            Feuille.Range("B4:B" & Index_ligne).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = 1
            Feuille.Range("C4:C" & Index_ligne).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = 1
            Feuille.Range("D4:D" & Index_ligne).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = 1
            Feuille.Range("E4:E" & Index_ligne).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = 1
            Feuille.Range("F4:F" & Index_ligne).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = 1
            Feuille.Range("G4:G" & Index_ligne).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = 1
            Feuille.Range("H4:H" & Index_ligne).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = 1
            Feuille.Range("I4:I" & Index_ligne).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = 1
            Feuille.Range("J4:J" & Index_ligne).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = 1
            Feuille.Range("K4:K" & Index_ligne).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = 1
            Feuille.Range("L4:L" & Index_ligne).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = 1
            Feuille.Range("M4:M" & Index_ligne).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = 1
            Feuille.Range("N4:N" & Index_ligne).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = 1
            Feuille.Range("O4:O" & Index_ligne).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = 1
            Feuille.Range("P4:P" & Index_ligne).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = 1

            ' The totals row is the row just below the last data row. Only I, M, N and O are boxed
            ' and summed there.
            Feuille.Range("I" & Index_ligne + 1).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = 2
            Feuille.Range("I" & Index_ligne + 1).Borders(Excel.XlBordersIndex.xlEdgeBottom).Weight = 2
            Feuille.Range("I" & Index_ligne + 1).Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = 2
            Feuille.Range("M" & Index_ligne + 1 & ":" & "O" & Index_ligne + 1).Borders( _
                    Excel.XlBordersIndex.xlEdgeBottom).Weight = 2
            Feuille.Range("M" & Index_ligne + 1).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = 2
            Feuille.Range("N" & Index_ligne + 1).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = 2
            Feuille.Range("O" & Index_ligne + 1).Borders(Excel.XlBordersIndex.xlEdgeLeft).Weight = 2
            Feuille.Range("O" & Index_ligne + 1).Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = 2
            Feuille.Range("P4:P" & Index_ligne).Borders(Excel.XlBordersIndex.xlEdgeRight).Weight = 2
            Feuille.Rows(Index_ligne + 1).Font.Bold = True

            'MISE EN PLACE CELLULES DE CALCUL >
            ENLIGNE = Index_ligne.ToString & ")"
            Feuille.Range("I" & Index_ligne + 1).Formula = "=SUM(I4:I" & ENLIGNE
            Feuille.Range("M" & Index_ligne + 1).Formula = "=SUM(M4:M" & ENLIGNE
            Feuille.Range("N" & Index_ligne + 1).Formula = "=SUM(N4:N" & ENLIGNE
            Feuille.Range("O" & Index_ligne + 1).Formula = "=SUM(O4:O" & ENLIGNE

            '-----TITRE CONCERNANT LE PAYS-----
            If ListBox_Pays_Lots.SelectedItem <> "" Then
                ' Index_ligne - 3 is the number of exported rows, for example 9 when the last data
                ' row is 12. The title uses the country or lot selection, or the album name when
                ' that is empty.
                Feuille.Cells(1, 1) = " " & ListBox_Pays_Lots.SelectedItem.ToString.ToUpper & " / " & _
                    ListBox_Années.SelectedItem.ToString.Replace("Toutes", "Toutes les années") & " (x" & Index_ligne - 3 & ")"
            Else
                Feuille.Cells(1, 1) = " " & ComboBox_Album2.Text.ToUpper & " / " & _
                ListBox_Années.SelectedItem.ToString.Replace("Toutes", "Toutes les années") & " (x" & Index_ligne - 3 & ")"
            End If
        Else
            '-----TITRE CONCERNANT LE PAYS-----
            If ListBox_Pays_Lots.SelectedItem <> "" Then
                Feuille.Cells(1, 1) = " " & ListBox_Pays_Lots.SelectedItem.ToString.ToUpper & " / " & _
                ListBox_Années.SelectedItem.ToString.Replace("Toutes", "Toutes les années") & " (x0)"
            Else
                Feuille.Cells(1, 1) = " " & ComboBox_Album2.Text.ToUpper & " / " & _
                ListBox_Années.SelectedItem.ToString.Replace("Toutes", "Toutes les années") & " (x0)"
            End If
            Feuille.Rows(1).VerticalAlignment = Excel.XlVAlign.xlVAlignCenter
        End If

        'Recherche sur (...)
        Dim liste_telectures() As String
        ' The subtitle in A2 is the second line of Texte_Temp2. If it has fewer than two lines,
        ' the index fails and control goes to the Erreur handler.
        liste_telectures = Split(Texte_Temp2, vbNewLine)

        If ListBox_Recherches.SelectedItem <> "" Then
            Dim Txt As String
            Txt = ""
            If ComboBox_Filtrer_Recherche.Enabled Then Txt = " / " & ComboBox_Filtrer_Recherche.Text
            Feuille.Cells(2, 1) = " " & liste_telectures(1).Replace("Toutes", "Toutes les années") & Txt
        End If
        Feuille.Cells(2, 16) = "Le " & Today.ToLongDateString

        ' Showing Excel is the end of the export. The instance is not quit or released here,
        ' because the user keeps working in it.
        Application.Visible = True
        Cursor = Cursors.Default
        Label_ExportXLS2.Visible = False
        ListBox_Pays_Lots.Enabled = True
        ListBox_Années.Enabled = True
        ListBox_Recherches.Enabled = True
        Bouton_Exportmdb.Enabled = True
        Bouton_Exportxls.Enabled = True
        Bouton_Exportcsv.Enabled = True
        Bouton_ImpRecherche.Enabled = True
        Bouton_Rechercher.Enabled = True
        DataGrid_Listes.Enabled = True
        DataGrid_Listes.Visible = True
        ComboBox_Filtrer_Recherche.Enabled = True
        CheckBox_Rechercher.Enabled = True
        ' CheckBox_Texte_Exact is re-enabled only for search indices 17 to 30, so for other
        ' searches it stays disabled after the export.
        If ListBox_Recherches.SelectedIndex > 16 And ListBox_Recherches.SelectedIndex < 31 Then CheckBox_Texte_Exact.Enabled = True

        ' Exit Sub keeps the success path from falling through into the error handler below.
        Exit Sub

Erreur:
        MsgBox("La génération du fichier Excel a échoué pour une raison inconnue." & _
        " Microsoft Office et MS Excel ne sont peut-être pas installés sur votre ordinateur.", MsgBoxStyle.Exclamation,
         "Export MS Excel")
        Label_ExportXLS2.Visible = False
        ListBox_Pays_Lots.Enabled = True
        ListBox_Années.Enabled = True
        ListBox_Recherches.Enabled = True
        Bouton_Exportmdb.Enabled = True
        Bouton_Exportxls.Enabled = True
        Bouton_Exportcsv.Enabled = True
        Bouton_ImpRecherche.Enabled = True
        Bouton_Rechercher.Enabled = True
        DataGrid_Listes.Enabled = True
        DataGrid_Listes.Visible = True
        ComboBox_Filtrer_Recherche.Enabled = True
        CheckBox_Rechercher.Enabled = True
        If ListBox_Recherches.SelectedIndex > 16 And ListBox_Recherches.SelectedIndex < 31 Then CheckBox_Texte_Exact.Enabled = True
        ' Quits the Excel instance started for this export; when it was never created, Application
        ' is Nothing and QuitterExcel skips it.
        QuitterExcel(Application)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Closes Excel without a save prompt and releases the COM reference; any exception raised
    ''' while doing so is swallowed, so the caller's error path always completes.
    ''' </summary>
    Private Sub QuitterExcel(ByVal App As Excel.Application)
        Try
            If App IsNot Nothing Then
                ' Without this, Quit would prompt to save the unsaved workbook and block the
                ' shutdown.
                App.DisplayAlerts = False
                App.Quit()
                ' Releasing the runtime callable wrapper drops this process's hold on the Excel
                ' object instead of waiting for garbage collection.
                Marshal.ReleaseComObject(App)
            End If
        Catch
        End Try
    End Sub

#End Region

End Class

Imports System.Data.OleDb 'Outil de gestion de la base de données
Imports System.IO 'Outils d'entrées / sorties
Imports System.Text 'Classes de gestion des caractères et chaines de caractères
Imports Microsoft.VisualBasic.Strings 'Classe d'accès aux chaines de caractères
Imports System.Math
Imports ICSharpCode.SharpZipLib.Zip  'Librairie open source : http://www.icsharpcode.net/OpenSource/SharpZipLib


Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    'Variables concernant la recherche de timbres

    'Procédure Extraire_Recherche : extrait de la base de données les timbres correspondant aux critères de recherche choisis 

    Private Sub Extraire_Recherche()

        If RequeteSQL = "" Then Exit Sub 'Pas de sélection SQL

        Dim CommandeSQL As OleDbCommand = BddTimbres.CreateCommand
        CommandeSQL.CommandText = RequeteSQL
        Dim TbrPhila As OleDbDataReader = CommandeSQL.ExecuteReader 'Extraction des enregistrements de la table des cotes, des caractéristiques

        DataGrid_Listes.Rows.Clear() 'Réinitialisation de la liste des résultats (et de la liste des codes des timbres sélectionnés)
        ComboBox_Filtrer_Recherche.SelectedIndex = 0
        ComboBox_Filtrer_Recherche.Enabled = False
        ' Header, picture column width and row height are reset on every search because later
        ' steps change column 3 and the row height.
        DataGrid_Listes.Columns.Item(3).HeaderText = "Valeur / Coul."
        DataGrid_Listes.Columns(19).Width = 100
        DataGrid_Listes.RowTemplate.Height = 64

        Dim i As Integer = 0
        ' Totals are reset on every search. The local sums below start at zero.
        Valeur_Totale = 0
        Nb_Total_Réf = 0
        Prix_Total = 0
        Nb_Total_Oblitérés = 0
        Dim Valeur_N As Double, Valeur_Obl As Double, Valeur_Totale_Obl As Double
        Dim NbTbrsSélectionnés As Integer = 0
        Dim NbTbrsSélectionnésExtraits As Integer = 0

        'Calcul du nombre de timbres sélectionnés à partir de la requêtesql

        Dim k_select As Integer = 0
        ' This first run of the query only counts rows. The count is used solely in the progress
        ' text ("record i of k_select").
        If TbrPhila.HasRows Then
            Do While TbrPhila.Read()
                k_select = k_select + 1
            Loop
        End If
        ' Closed before the same query is executed again for the fill loop.
        TbrPhila.Close()

        Dim SelectedYear As Integer
        SelectedYear = ListBox_Années.SelectedIndex
        Bouton_Exportmdb.Enabled = False
        Bouton_Exportxls.Enabled = False
        Bouton_Exportcsv.Enabled = False
        Bouton_ImpRecherche.Enabled = False
        Bouton_Rechercher.Enabled = False
        CheckBox_Rechercher.Enabled = False
        CheckBox_Texte_Exact.Enabled = False
        DataGrid_Listes.Enabled = False
        ' The grid is hidden while it fills and shown again once the summary is written.
        DataGrid_Listes.Visible = False

        Dim CommandeSQL2 As OleDbCommand = BddTimbres.CreateCommand
        CommandeSQL2.CommandText = RequeteSQL
        Dim TbrPhila2 As OleDbDataReader = CommandeSQL2.ExecuteReader 'Extraction des enregistrements de la table des cotes, des caractéristiques

        Dim FichierPhoto As String
        FichierPhoto = Dossier_Appli & "\Photos\MANQUANT.jpg"

        ' Unchecked converts to False and any other state to True. The test below may hide the
        ' column again.
        DataGrid_Listes.Columns(19).Visible = CheckBox_Rech_Photos.CheckState

        If CheckBox_Rechercher.CheckState = CheckState.Unchecked Then
            ' With the free-text box checked, the picture column follows only the photo box and
            ' rows keep a height of 64.
            If SelectedYear = 0 Or CheckBox_Rech_Photos.CheckState = CheckState.Unchecked Or ListBox_Années.SelectedItems.Count > 1 Then 'Aucune année sélectionnée ou nbre d'années sélectionnées > 1
                DataGrid_Listes.Columns(19).Visible = False
                DataGrid_Listes.RowTemplate.Height = 18
            End If
        End If

        Dim CheckBox_Rech_Photos_Checked As Boolean
        ' Bitwise And of the CheckState (Unchecked = 0, Checked = 1) with two Booleans (True = -1)
        ' is nonzero only when the box is checked, the first year entry is not selected and
        ' exactly one year is selected. For example, 1 And -1 And -1 = 1.
        CheckBox_Rech_Photos_Checked = (CheckBox_Rech_Photos.CheckState And SelectedYear <> 0 And ListBox_Années.SelectedItems.Count = 1)
        ' A free-text search always shows thumbnails, whatever years are selected.
        If CheckBox_Rechercher.CheckState Then CheckBox_Rech_Photos_Checked = True
        'Condition : la case "Photos" est cochée et 1 et une seule année est sélectionnée

        If CheckBox_Rech_Photos_Checked Then
            DataGrid_Listes.Columns(3).Width = 115
        Else
            DataGrid_Listes.Columns(3).Width = 215
        End If

        'Concaténation des lignes des caractéristiques dans la DataGrid_Listes 

        Try
        Do While TbrPhila2.Read()

            ' Set on each row and restored only at the end, so with no rows the cursor never
            ' changes.
            Cursor = Cursors.WaitCursor 'Sablier (fenêtre indisponible)

            ' From the 52nd row on, the selection lists are disabled, so input processed by
            ' DoEvents cannot change the selection while the loop runs.
            If i > 50 Then 'Affichage des labels d'avertissement si le nombre de références extraites > 50
                ListBox_Pays_Lots.Enabled = False
                ListBox_Années.Enabled = False
                ListBox_Recherches.Enabled = False
                Label_ExportMC.Enabled = True
                Label_ExportMC.Visible = True
            End If

            'Inscription des données dans la grille des résultats
            'Incrémentation de la grille des résultats

            DataGrid_Listes.RowCount = i + 1

            DataGrid_Listes.Item(0, i).Value = TbrPhila2.GetValue(0) 'Table Données - SendNoPhilanum
            Dim Numero_Lu As String
            ' GetString needs non-null text in column 1. This value also names the picture files
            ' below.
            Numero_Lu = TbrPhila2.GetString(1) 'Table Données - Numero
            DataGrid_Listes.Item(1, i).Value = Numero_Lu 'Table Données - Numero
            DataGrid_Listes.Item(2, i).Value = TbrPhila2.GetValue(2) 'Table Données - Annee
            DataGrid_Listes.Item(3, i).Value = TbrPhila2.GetValue(3).ToString 'Table Données - Valeur + couleur 
            DataGrid_Listes.Item(3, i).ReadOnly = False
            DataGrid_Listes.Item(4, i).Value = TbrPhila2.GetValue(4) 'Table Données - Table Données - Dent millésime choisi (dentelé, non dentelé, roulette, percé en lignes, etc.)
            DataGrid_Listes.Item(4, i).ReadOnly = False
            DataGrid_Listes.Item(5, i).Value = TbrPhila2.GetValue(5) 'Table Données - CoteN**
            ' Unit values are summed once per reference, whatever the number of copies. They feed
            ' the "Cote à l'unité" line.
            Valeur_N = Valeur_N + TbrPhila2.GetValue(5)
            DataGrid_Listes.Item(5, i).ReadOnly = False
            DataGrid_Listes.Item(6, i).Value = TbrPhila2.GetValue(6) 'Table Données - Cote Obl.
            Valeur_Obl = Valeur_Obl + TbrPhila2.GetValue(6)
            DataGrid_Listes.Item(6, i).ReadOnly = False
            DataGrid_Listes.Item(7, i).Value = TbrPhila2.GetValue(12) 'Table Données - PrixN** ancien
            DataGrid_Listes.Item(7, i).ReadOnly = False
            DataGrid_Listes.Item(8, i).Value = TbrPhila2.GetValue(9).ToString 'Table Données - Contrôle ancien
            DataGrid_Listes.Item(8, i).ReadOnly = False
            DataGrid_Listes.Item(9, i).Value = TbrPhila2.GetValue(10).ToString 'Table Données - Nuances ancien
            DataGrid_Listes.Item(9, i).ReadOnly = False
            DataGrid_Listes.Item(10, i).Value = TbrPhila2.GetValue(11).ToString 'Table Données - Aspect
            DataGrid_Listes.Item(10, i).ReadOnly = False
            ' Column 11 holds the mint count: total copies (field 7) minus used copies (field 8).
            ' For example, 5 − 2 = 3.
            DataGrid_Listes.Item(11, i).Value = CDec(TbrPhila2.GetValue(7)) - CDec(TbrPhila2.GetValue(8))  'Différence entre le nombre total de timbres et le nombre total de timbres oblitérés
            DataGrid_Listes.Item(12, i).Value = CDec(TbrPhila2.GetValue(8)) 'Table Données - Nombre total oblitérés

            ' Shown in red when there is no mint copy. Otherwise the reference counts towards the
            ' mint references given in the summary.
            If DataGrid_Listes.Item(11, i).Value = "0" Then  'Nbre total TN** = 0
                DataGrid_Listes.Item(11, i).Style.ForeColor = Color.Red
            Else
                NbTbrsSélectionnés = NbTbrsSélectionnés + 1 'Incrémentation du nombre de timbres sélectionnés (N**)
                DataGrid_Listes.Item(11, i).Style.ForeColor = Color.Green
            End If

            ' Same rule for used copies, counted in NbTbrsSélectionnésExtraits.
            If TbrPhila2.GetValue(8) = "0" Then 'Nbre total Obl = 0
                DataGrid_Listes.Item(12, i).Style.ForeColor = Color.Red
            Else
                NbTbrsSélectionnésExtraits = NbTbrsSélectionnésExtraits + 1 'Incrémentation du nombre de timbres sélectionnés (Obl. )
                DataGrid_Listes.Item(12, i).Style.ForeColor = Color.Green
            End If

            DataGrid_Listes.Item(11, i).ReadOnly = False
            DataGrid_Listes.Item(12, i).ReadOnly = False
            DataGrid_Listes.Item(16, i).ReadOnly = False
            ' Value of the reference: mint count × mint catalogue value + used count × used
            ' catalogue value. For example, 5 copies of which 2 are used, at 1.50 and 0.80, give 3
            ' × 1.50 + 2 × 0.80 = 6.10.
            ValeurTbrPays_Select = (TbrPhila2.GetValue(7) - TbrPhila2.GetValue(8)) * TbrPhila2.GetValue(5) + TbrPhila2.GetValue(6) * TbrPhila2.GetValue(8) 'Valeur des timbres du pays sélectionné
            PrixTbrPays_Select = (TbrPhila2.GetValue(12)) 'Prix d'achat des timbres du pays sélectionné
            DataGrid_Listes.Item(13, i).Value = CDec(ValeurTbrPays_Select) 'Valeur des timbres du pays sélectionné
            Dim Pays_Lu As String, Lot_Lu As String
            Pays_Lu = TbrPhila2.GetValue(14).ToString
            Lot_Lu = TbrPhila2.GetValue(15).ToString
            DataGrid_Listes.Item(17, i).Value = Pays_Lu 'Champ invisible : Pays
            DataGrid_Listes.Item(18, i).ReadOnly = False
            DataGrid_Listes.Item(18, i).Value = TbrPhila2.GetValue(16).ToString 'Variété / cadre
            DataGrid_Listes.Item(20, i).Value = Lot_Lu  'Numéro PHILA du timbre de la collection personnelle
            Dim FichierPhoto_Coll_Pers As String
            Dim ImageReduite As Bitmap
            Dim Résultat_Ratio As Double
            Dim Largeur, Hauteur As Integer

            If CheckBox_Rech_Photos_Checked Then 'Si Cocher images est coché et 1 et une seule année est sélectionnée

                ' Placeholder at 64 × 64, used when no picture file is found.
                ImageReduite = My.Resources.phila_no_picture
                Largeur = 64 : Hauteur = 64

                FichierPhoto_Coll_Pers = Dossier_Appli & "\Photos\" & Pays_Lu & "\N" & Numero_Lu & ".jpg" 'Recherche de l'image principale
                Dim FichierPhoto_Coll_Pers_Mini As String
                FichierPhoto_Coll_Pers_Mini = Dossier_Appli & "\Miniatures\" & Pays_Lu & "\N" & Numero_Lu & ".jpg" 'Recherche de l'image miniature
                ' The miniature is preferred. The full image is read only when no miniature
                ' exists, and the placeholder stays when neither file exists.
                If File.Exists(FichierPhoto_Coll_Pers_Mini) Then 'Si image non présente alors affichage de l'image "phila no image"
                    Dim FichierImageMini As FileStream 'Recherche de l'image miniature
                    FichierImageMini = New FileStream(FichierPhoto_Coll_Pers_Mini, IO.FileMode.Open, IO.FileAccess.Read)
                    Try
                        Using ImageLue As Image = Image.FromStream(FichierImageMini)
                            ImageReduite = New Bitmap(ImageLue)
                        End Using
                    Catch
                        ImageReduite = My.Resources.phila_no_picture
                    Finally
                        FichierImageMini.Close()
                    End Try
                    Résultat_Ratio = ImageReduite.Width / ImageReduite.Height
                    ' Thumbnails fit a 100 × 64 box. Below a ratio of 1.56 the height is fixed at
                    ' 64 and the width is ratio × 64 (1.2 gives 77 × 64). Otherwise the width is
                    ' fixed at 100 and the height is 100 / ratio (2.0 gives 100 × 50). Since 1.56
                    ' × 64 ≈ 100, both rules meet at the limit.
                    If Résultat_Ratio < 1.56 Then
                        Largeur = Résultat_Ratio * 64 'Dimensions de l'image après réduction
                        Hauteur = 64 'Dimensions de l'image après réduction
                    Else
                        Largeur = 100 'Dimensions de l'image après réduction
                        Hauteur = 100 / Résultat_Ratio 'Dimensions de l'image après réduction
                    End If
                Else
                    If File.Exists(FichierPhoto_Coll_Pers) Then 'Si image non présente alors affichage de l'image "phila no image"
                        Dim FichierImage As FileStream 'Recherche de l'image
                        FichierImage = New FileStream(FichierPhoto_Coll_Pers, IO.FileMode.Open, IO.FileAccess.Read)
                        Try
                            Using ImageLue As Image = Image.FromStream(FichierImage)
                                ImageReduite = New Bitmap(ImageLue)
                            End Using
                            FichierImage.Close()
                            Résultat_Ratio = ImageReduite.Width / ImageReduite.Height
                            ' Same sizing rule as for the miniature.
                            If Résultat_Ratio < 1.56 Then
                                Largeur = Résultat_Ratio * 64 'Dimensions de l'image après réduction
                                Hauteur = 64 'Dimensions de l'image après réduction
                            Else
                                Largeur = 100 'Dimensions de l'image après réduction
                                Hauteur = 100 / Résultat_Ratio 'Dimensions de l'image après réduction
                            End If
                        Catch
                            FichierImage.Close()
                            ImageReduite = My.Resources.phila_no_picture
                        End Try
                    End If
                End If

                ' The scaled copy goes into picture column 19.
                DataGrid_Listes.Item(19, i).Value = ImageReduite.GetThumbnailImage(Largeur, Hauteur, Nothing, System.IntPtr.Zero) 'Magnification de l'image
                ImageReduite.Dispose()

            End If

            i = i + 1 'Incrémentation du compteur
            Valeur_Totale += ValeurTbrPays_Select 'Incrémentation de Timbres.valeur_totale
            Prix_Total += PrixTbrPays_Select 'Incrémentation de Timbres.Prix_total
            Nb_Total_Réf += TbrPhila2.GetValue(7)
            Nb_Total_Oblitérés += TbrPhila2.GetValue(8)
            ' The used-copy value is kept apart so the summary can split the total into a mint
            ' part (Valeur_Totale minus this) and a used part.
            Valeur_Totale_Obl += TbrPhila2.GetValue(8) * TbrPhila2.GetValue(6)

            'Actualisation de l'affichage du label "Export Mémoire Collector en cours"

            If i Mod 9 = 1 Then

                ' Runs on every ninth row (i = 1, 10, 19…). Pending messages are processed so that
                ' the Escape key can set CancelPressed and the progress label can repaint.
                Application.DoEvents()
                If CheckBox_Rech_Photos_Checked Then
                    Label_ExportMC.Text = vbCrLf & "Extraction de l'enregistrement " & CStr(i) & " sur " & CStr(k_select) & vbCrLf & "Traitement de l'image N" & Numero_Lu & ".jpg" & vbCrLf & "(Touche « Échap » pour arrêter)"
                Else
                    Label_ExportMC.Text = vbCrLf & "Extraction de l'enregistrement " & CStr(i) & " sur " & CStr(k_select) & vbCrLf & "(Touche « Échap » pour arrêter)"
                End If

                Label_ExportMC.Refresh()

                If CancelPressed Then
                    ' Cleared before asking, so answering No resumes the loop and a later Escape
                    ' asks again.
                    CancelPressed = False
                    Dim Reponse
                    Reponse = MsgBox("Interrompre l'extraction des données en cours ?", vbYesNo + vbQuestion, "Afficher le résultat de la recherche")
                    ' Rows already extracted stay in the grid, and the totals and summary cover
                    ' only those rows.
                    If Reponse = vbYes Then Exit Do 'Sortie de boucle
                End If
            End If
        Loop
        Catch
            ListBox_Pays_Lots.Enabled = True
            ListBox_Années.Enabled = True
            ListBox_Recherches.Enabled = True
            Bouton_ImpRecherche.Enabled = True
            CheckBox_Rechercher.Enabled = True
            If ComboBox_Texte_Saisi.Enabled Then Bouton_Rechercher.Enabled = True
            DataGrid_Listes.Visible = True
            Label_ExportMC.Visible = False
            DataGrid_Listes.Enabled = True
            Cursor = Cursors.Default
            Throw
        Finally
            TbrPhila2.Close()
        End Try

        'Calcul de la hauteur des boutons "Modif." et "Suppr." (affichage de la barre de défilement ou non)
        Dim Barrevisible As Boolean

        ' A vertical scrollbar whose Maximum exceeds 100 is taken as visible. The columns are then
        ' narrowed to leave room for it.
        For Each CellBox As Control In DataGrid_Listes.Controls 'Scan des contrôles de la DataGrid
            If CellBox.GetType Is GetType(VScrollBar) Then
                Dim Scrollbar As VScrollBar = CellBox
                If Scrollbar.Maximum > 100 Then Barrevisible = True
            End If
        Next

        'Test si pays/lot est dans la liste des thèmes

        Dim PaysLotSélectionné As String = ""
        If Not IsNothing(ListBox_Pays_Lots.SelectedItem) Then 'Si le pays est sélectionné : PaysLotSélectionné = cet item
            PaysLotSélectionné = ListBox_Pays_Lots.SelectedItem
        End If

        'Affectation de la largeur des colonnes code millésime et nouvelle valeur
        If Barrevisible = True Then
            ' Themes, lots and an empty selection get the narrower millésime column.
            If Liste_Lots_Thèmes.Items.IndexOf(PaysLotSélectionné) <> -1 Or PaysLotSélectionné = "" Then
                DataGrid_Listes.Columns(1).Width = 65 'Largeur colonne millésime
                DataGrid_Listes.Columns(3).Width = 100 'Largeur colonne nouvelle valeur
            Else
                DataGrid_Listes.Columns(1).Width = 90 'Largeur colonne millésime
                DataGrid_Listes.Columns(3).Width = 140 'Largeur colonne nouvelle valeur
            End If
        Else
            If Liste_Lots_Thèmes.Items.IndexOf(PaysLotSélectionné) <> -1 Or PaysLotSélectionné = "" Then
                DataGrid_Listes.Columns(1).Width = 70 'Largeur colonne millésime
                DataGrid_Listes.Columns(3).Width = 110 'Largeur colonne nouvelle valeur
            Else
                DataGrid_Listes.Columns(1).Width = 90 'Largeur colonne millésime
                DataGrid_Listes.Columns(3).Width = 155 'Largeur colonne nouvelle valeur
            End If
        End If

        'Affichage des résultats 
        Dim Texte_Rech_Photos As String = ""
        ' Indices 17 to 30 are free-text searches. The typed text, in quotes, replaces the "..."
        ' placeholder already in the result text.
        If ListBox_Recherches.SelectedIndex > 16 And ListBox_Recherches.SelectedIndex < 31 Then 'Sujet/couleur ou variété
            Texte_Rech_Photos = "« " & ComboBox_Texte_Saisi.Text & " »" 'Mise d'un label avec guillemets pour la recherche libre
        End If
        TextBox_Résultat.Text = TextBox_Résultat.Text.Replace("...", Texte_Rech_Photos) & vbCrLf & "Nb de références extraites : " & CStr(DataGrid_Listes.RowCount)
        TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Cote à l'unité N** : " & FormatCurrency(Valeur_N, 2, , True, True)
        TextBox_Résultat.Text = TextBox_Résultat.Text & ", Obl. : " & FormatCurrency(Valeur_Obl, 2, , True, True)

        ' Index 9 or the DISPOLISTE lot gives the for-sale summary, index 10 or MANCOLISTE gives
        ' the wanted summary, and anything else gives the owned summary.
        If ListBox_Recherches.SelectedIndex = 9 Or ListBox_Pays_Lots.SelectedItem = "DISPOLISTE" Then 'Timbres à vendre
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Nombre de timbres à vendre : " & CStr(Nb_Total_Réf) & " dont " & CStr(Nb_Total_Réf - Nb_Total_Oblitérés) & " N** et " & CStr(Nb_Total_Oblitérés) & " Obl."
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Nb de références à vendre : " & CStr(NbTbrsSélectionnés) & " N**, " & CStr(NbTbrsSélectionnésExtraits) & " Obl."
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Cote totale des timbres à vendre : " & FormatCurrency(Valeur_Totale, 2, , True, True)
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Montant total des timbres à vendre : " & FormatCurrency(Prix_Total, 2, , True, True)
        Else
            If ListBox_Recherches.SelectedIndex = 10 Or ListBox_Pays_Lots.SelectedItem = "MANCOLISTE" Then 'Timbres manquants
                TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Nombre de timbres recherchés : " & CStr(Nb_Total_Réf) & " dont " & CStr(Nb_Total_Réf - Nb_Total_Oblitérés) & " N** et " & CStr(Nb_Total_Oblitérés) & " Obl."
                TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Nb de références recherchées : " & CStr(NbTbrsSélectionnés) & " N**, " & CStr(NbTbrsSélectionnésExtraits) & " Obl."
                TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Cote totale des timbres recherchés : " & FormatCurrency(Valeur_Totale, 2, , True, True)
                TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Montant total des timbres recherchés : " & FormatCurrency(Prix_Total, 2, , True, True)
            Else
                If ListBox_Recherches.SelectedIndex <> 9 And ListBox_Recherches.SelectedIndex <> 10 Then
                    TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Nb de timbres possédés : " & CStr(Nb_Total_Réf) & " dont " & CStr(Nb_Total_Réf - Nb_Total_Oblitérés) & " N** et " & CStr(Nb_Total_Oblitérés) & " Obl."
                    TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Nb de références possédées : " & CStr(NbTbrsSélectionnés) & " N**, " & CStr(NbTbrsSélectionnésExtraits) & " Obl."
                    TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Cote totale des timbres possédés : " & FormatCurrency(Valeur_Totale, 2, , True, True)
                    TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "dont " & FormatCurrency(Valeur_Totale - Valeur_Totale_Obl, 2, , True, True) & " en N** et " & FormatCurrency(Valeur_Totale_Obl, 2, , True, True) & " en Obl."
                    TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Montant total des achats : " & FormatCurrency(Prix_Total, 2, , True, True)
                End If
            End If
        End If

        ' Kept for the print procedure, which reuses the summary text.
        Texte_Temp2 = TextBox_Résultat.Text 'Texte de la recherche effectuée (variable réutilisée par la procédure "Impression du résultat de la recherche")

        'Activation ou pas des boutons de sauvegarde en format Access et Excel

        If i > 0 And ListBox_Recherches.SelectedIndex <> 38 And ListBox_Recherches.SelectedIndex <> 37 Then
            ' Export stays off when nothing was extracted and for searches 37 and 38.
            Bouton_Exportmdb.Enabled = True
            Bouton_Exportxls.Enabled = True
            Bouton_Exportcsv.Enabled = True
        Else
            Bouton_Exportmdb.Enabled = False
            Bouton_Exportxls.Enabled = False
            Bouton_Exportcsv.Enabled = False
        End If

        ListBox_Pays_Lots.Enabled = True
        ListBox_Années.Enabled = True
        ListBox_Recherches.Enabled = True
        Bouton_ImpRecherche.Enabled = True
        CheckBox_Rechercher.Enabled = True
        If ComboBox_Texte_Saisi.Enabled Then Bouton_Rechercher.Enabled = True 'La recherche libre n'est possible que si le combobox "ComboBox_Texte_Saisi" n'est pas grisé
        If ListBox_Recherches.SelectedIndex > 16 And ListBox_Recherches.SelectedIndex < 31 Then 'Concerne les listes "Sujet/couleur" et "Variété"
            CheckBox_Texte_Exact.Enabled = True
        End If
        DataGrid_Listes.Visible = True
        Label_ExportMC.Visible = False
        DataGrid_Listes.Enabled = True

        DataGrid_Listes.PerformLayout()
        'Il faut réactiver le composant avant de définir une première cellule
        If Not IsNothing(DataGrid_Listes.CurrentCell) Then DataGrid_Listes.CurrentRow.Selected = True

        ' The filter was reset to its first entry and disabled at the start. It is offered again
        ' only when rows exist.
        If DataGrid_Listes.Rows.Count > 0 Then
            ComboBox_Filtrer_Recherche.Enabled = True
            ComboBox_Filtrer_Recherche.BackColor = Color.LemonChiffon
        End If

        ListBox_Années.Focus()
        Cursor = Cursors.Default 'Flèche normale (fenêtre disponible)

    End Sub

End Class

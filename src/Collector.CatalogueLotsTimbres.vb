' Event handlers for the collector form that keep the stamp lists, the lot list and the record
' fields in step, and track unsaved edits to the current record. The state is shared through form
' fields. Fiche_TextChanged sets AModifier when a field really changes. When the mouse or focus
' enters a list while something is selected, EnregistrerOuiNon asks whether to save and then sets
' NbModification to 1, so the next text change is swallowed. Choosing a lot clears the country
' choice, refreshes the stamp lists and refills the year list and the field combos through queries
' on BddTimbres.
Imports System.Data.OleDb
Imports System.Text
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Math
Imports ICSharpCode.SharpZipLib.Zip

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

#Region "Les listes"
    '........................................................................................................................................................
    Private Sub Liste_Timbres_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Liste_Timbres.MouseEnter, Liste_Timbres.Enter
        ' Entering the stamp list puts the country, lot and year lists back to their narrow width,
        ' which undoes the widening done in Liste_Lots_Thèmes_MouseEnter.
        Liste_Pays.Width = 155 : Liste_Lots_Thèmes.Width = 155 : Liste_Années.Width = 155
        ' The status label reuses the list's tooltip without the hint about turning tooltips off.
        Label_Photo.Text = ToolTip_Aide.GetToolTip(Liste_Timbres).Replace(vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.", "")
        ' Only the first line of the tooltip is kept, so the selection count below always sits on
        ' the second line.
        If InStr(Label_Photo.Text, vbCrLf) > 0 Then Label_Photo.Text = Label_Photo.Text.Substring(0, Label_Photo.Text.IndexOf(vbCrLf))
        Label_Photo.Text &= vbCrLf & Liste_Timbres.SelectedIndices.Count.ToString & " référence(s) sélectionnée(s)"
        ' The save prompt only matters while some record is selected in one of the four lists;
        ' EnregistrerOuiNon itself checks whether anything changed.
        If Liste_Timbres.SelectedItems.Count <> 0 Or Liste_Timbres2.SelectedItems.Count <> 0 Or ListBox_Mancoliste.SelectedItems.Count <> 0 _
            Or ListBox_Dispoliste.SelectedItems.Count <> 0 Then EnregistrerOuiNon()
    End Sub
    '........................................................................................................................................................
    Private Sub Fiche_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles RichTextBox_Observation.TextChanged, TextBox_Année.TextChanged, TextBox_CoteOblitere.TextChanged, _
        TextBox_CoteNeuf.TextChanged, TextBox_ValeurCouleur.TextChanged, TextBox_Description.TextChanged, _
        TextBox_Numero_Timbre.TextChanged, ComboBox_Lots.TextChanged, ComboBox_Pays.TextChanged, TextBox_Tirage.TextChanged, _
        ComboBox_Dessinateur.TextChanged, ComboBox_Graveur.TextChanged, ComboBox_Impression.TextChanged, ComboBox_Dentelure.TextChanged, _
        TextBox_DateEmission.TextChanged, TextBox_DateRetrait.TextChanged, TextBox_ObsActivité.TextChanged
        ' While Start is 0, field changes are not tracked at all.
        If Start = 0 Then Exit Sub
        ' The earlier flag is kept so that an equal-value quote edit below can restore it instead
        ' of leaving the record marked as changed.
        Dim Modifié As Boolean = AModifier
        AModifier = True
        ' A value of 1 means one change event must be swallowed. EnregistrerOuiNon sets it after
        ' its prompt, and here it is used up and reset to 0 so later edits count again. AModifier
        ' has already been set to True by this point.
        If NbModification = 1 Then NbModification = 0 : Exit Sub
        NbModification = 0
        If sender.name = "ComboBox_Pays" Then Call Drapeau1()
        ' A quote counts as an edit only if its euro value differs from the stored reference text.
        ' If a reformatted but equal amount is typed, the record keeps the state it had before.
        If sender.name = "TextBox_CoteNeuf" Then If GetEuro(TextBox_CoteNeuf.Text) = GetEuro(Text_TextBox_CoteNeuf) Then AModifier = Modifié : NbModification = 0 : Exit Sub
        If sender.name = ("TextBox_CoteOblitere") Then If GetEuro(TextBox_CoteOblitere.Text) = GetEuro(Text_TextBox_CoteOblitere) Then AModifier = Modifié : NbModification = 0 : Exit Sub
        If sender.name = ("ComboBox_Lots") Then
            ' The two special lots MANCOLISTE and DISPOLISTE lock the lot, country, year and
            ' number fields and grey them out. Exit Sub skips the unlocking line below.
            If ComboBox_Lots.Text = "MANCOLISTE" Then ComboBox_Lots.Enabled = False : ComboBox_Pays.Enabled = False : TextBox_Année.Enabled = False : TextBox_Numero_Timbre.Enabled = False : TextBox_Année.BackColor = Color.WhiteSmoke : TextBox_Numero_Timbre.BackColor = Color.WhiteSmoke : Exit Sub
            If ComboBox_Lots.Text = "DISPOLISTE" Then ComboBox_Lots.Enabled = False : ComboBox_Pays.Enabled = False : TextBox_Année.Enabled = False : TextBox_Numero_Timbre.Enabled = False : TextBox_Année.BackColor = Color.WhiteSmoke : TextBox_Numero_Timbre.BackColor = Color.WhiteSmoke : Exit Sub
            ' Any other lot name unlocks those fields and gives year and number their editable
            ' LemonChiffon background.
            ComboBox_Lots.Enabled = True : ComboBox_Pays.Enabled = True : TextBox_Année.Enabled = True : TextBox_Numero_Timbre.Enabled = True : TextBox_Année.BackColor = Color.LemonChiffon : TextBox_Numero_Timbre.BackColor = Color.LemonChiffon
        End If
        ' These counters show the length against the 512 limit shown to the user; nothing here
        ' cuts longer text.
        If sender.name = ("TextBox_Description") Then Label_Car_Desc.Text = TextBox_Description.Text.Length & " / 512"
        If sender.name = ("RichTextBox_Observation") Then Label_Car_Obs.Text = RichTextBox_Observation.Text.Length & " / 512"
        If sender.name = ("TextBox_ObsActivité") Then Label_Car_Activités.Text = TextBox_ObsActivité.Text.Length & " / 512"
    End Sub
    '........................................................................................................................................................
    Private Sub EnregistrerOuiNon()
        ' The prompt appears only when a tracked edit exists and no event is waiting to be
        ' swallowed. After a prompt, NbModification stays 1 until Fiche_TextChanged uses it up, so
        ' entering lists again does not ask twice.
        If AModifier = True And NbModification = 0 Then
            Bouton_Modifier.BackColor = Color.PaleGreen
            Dim Reponse As Object = MsgBox("Avant de continuer, voulez-vous enregistrer les modifications apportées à la sélection en cours ?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, "Enregistrer les modifications ?")
            If Reponse = vbYes Then
                ' On Yes, the save runs by calling the Modify button's click handler directly, but
                ' only when the first tab of TabControl_Fiche is shown.
                If TabControl_Fiche.SelectedIndex = 0 Then Bouton_Modifier.Focus() : Bouton_Modifier_Click(Nothing, Nothing)
            Else
                Bouton_Modifier.BackColor = Color.White
            End If
            ' Whatever the answer, the edit flag is dropped and the next field change event is
            ' marked to be ignored.
            AModifier = False
            NbModification = 1
        End If
        ' Even with no prompt, leaving this method always clears AModifier.
        AModifier = False
    End Sub
    '........................................................................................................................................................
    Private Sub Liste_Timbres2_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Liste_Timbres2.SelectedIndexChanged
        ' SelMultiple blocks re-entry while this handler rewrites the selection of Liste_Timbres.
        If SelMultiple = True Then Exit Sub
        ' This is the last selected position; with nothing selected it is -1 and both loops are
        ' skipped.
        Dim Comptage As Object = Liste_Timbres2.SelectedItems.Count - 1
        SelMultiple = True
        Liste_Timbres.ClearSelected()
        ' Index gains one slot per pass through ReDim Preserve, so it always ends with an unused
        ' last slot. For example, two selected rows give three slots.
        Dim Index(0) As Object
        For i As Integer = 0 To Comptage
            ' ListBox_Clés_Collection is read at the same position as the visible row, so it must
            ' stay parallel to Liste_Timbres2. For example, selected rows 2 and 5 give the keys
            ' stored at positions 2 and 5.
            Index(i) = ListBox_Clés_Collection.Items.Item(Liste_Timbres2.SelectedIndices(i))
            ReDim Preserve Index(i + 1)
        Next
        For I As Integer = 0 To Comptage
            ' Each key is looked up in ListBox_Clés_Timbres, the key list parallel to
            ' Liste_Timbres, to find the matching row to select there.
            Liste_Timbres.SelectedIndex = ListBox_Clés_Timbres.Items.IndexOf(Index(I))
        Next
        SelMultiple = False
        ' The display is then refreshed as the collection list "C", and any tracked edit is
        ' cleared.
        Liste_Sélectionnée = "C"
        Call Afficher_Listes_Timbres(Liste_Sélectionnée)
        AModifier = False
    End Sub
    '........................................................................................................................................................
    Private Sub Liste_Timbres_Manco_Dispo_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles ListBox_Mancoliste.MouseEnter, ListBox_Dispoliste.MouseEnter, Liste_Timbres2.MouseEnter
        ' One handler serves three lists; the sender gives both the tooltip text and the count of
        ' selected items.
        Dim Liste As Object = sender
        ' Unlike Liste_Timbres_MouseEnter, this handler leaves the width of the year list as it
        ' is.
        Liste_Pays.Width = 155 : Liste_Lots_Thèmes.Width = 155
        Label_Photo.Text = ToolTip_Aide.GetToolTip(Liste).Replace(vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.", "")
        If InStr(Label_Photo.Text, vbCrLf) > 0 Then Label_Photo.Text = Label_Photo.Text.Substring(0, Label_Photo.Text.IndexOf(vbCrLf))
        Label_Photo.Text &= vbCrLf & Liste.SelectedIndices.Count.ToString & " référence(s) sélectionnée(s)"
        If Liste_Timbres.SelectedItems.Count <> 0 Or Liste_Timbres2.SelectedItems.Count <> 0 Or ListBox_Mancoliste.SelectedItems.Count <> 0 _
            Or ListBox_Dispoliste.SelectedItems.Count <> 0 Then EnregistrerOuiNon()
    End Sub
    '........................................................................................................................................................
    Private Sub Liste_Lots_Thèmes_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Liste_Lots_Thèmes.SelectedIndexChanged
        ' Choosing a lot starts a fresh context, so pending edit tracking and the swallow counter
        ' are both reset.
        AModifier = False : NbModification = 0
        Choix_Lot = Liste_Lots_Thèmes.SelectedItem
        Index_Lot = Liste_Lots_Thèmes.SelectedIndex
        Call Drapeau1()
        ' An empty choice stops after the flag update, leaving the lists as they were.
        If Choix_Lot = "" Then Exit Sub
        ' Lot and country filters exclude each other. Clearing the country means that, since
        ' Choix_Lot is not empty here, each later Choix_Lot query replaces its Choix_Pays
        ' alternative.
        Liste_Pays.ClearSelected() : Choix_Pays = ""
        ' InStr gives 0 when "OLISTE" is absent, which equals False. So every lot name without
        ' that text is shown as a collection ("C"). A name that contains it but is neither special
        ' list shows no list here.
        If InStr(Choix_Lot, "OLISTE") = False Then
            Liste_Sélectionnée = "C"
            Call Afficher_Listes_Timbres("C")
        End If
        If Choix_Lot = "MANCOLISTE" Then
            Liste_Sélectionnée = "M"
            Call Afficher_Listes_Timbres("M")
        End If
        If Choix_Lot = "DISPOLISTE" Then
            Liste_Sélectionnée = "D"
            Call Afficher_Listes_Timbres("D")
        End If
        ComboBox_Lots.Text = Choix_Lot
        Dim Select_Lots_Timbres As OleDbCommand = BddTimbres.CreateCommand
        ' The year list leaves out TEXTE rows and any year of 1800 or earlier, which also drops
        ' zero or missing years.
        Select_Lots_Timbres.CommandText = "SELECT DISTINCT Annee FROM Timbres WHERE (Numero NOT LIKE 'TEXTE%') And (Lot = " & GetStringSQL(Choix_Lot) & ") AND (Annee > 1800) ORDER BY Annee"
        Dim Reader_Lots_Timbres As OleDbDataReader = Select_Lots_Timbres.ExecuteReader
        ' All stamp lists are emptied, so no stamp stays selected from the previous lot.
        Liste_Années.Items.Clear() : Liste_Timbres.Items.Clear() : Liste_Timbres2.Items.Clear()
        ListBox_Mancoliste.Items.Clear() : ListBox_Dispoliste.Items.Clear()
        Do While Reader_Lots_Timbres.Read()
            Liste_Années.Items.Add(Reader_Lots_Timbres.GetValue(0))
        Loop
        ' The label follows the count: 1 gives "1 année", 4 gives "4 années", and 0 resets both
        ' the year and stamp labels to their titles.
        If Liste_Années.Items.Count <> 0 Then
            If Liste_Années.Items.Count = 1 Then Label_Années.Text = "1 année"
            If Liste_Années.Items.Count > 1 Then Label_Années.Text = CStr(Liste_Années.Items.Count) & " " & "années"
        Else
            Label_Années.Text = "Années"
            Label_Timbres.Text = "Timbres"
        End If
        ' Str puts a leading space before positive numbers, so 4 is shown as " 4".
        TextBox_Nb_Années.Text = Str(Liste_Années.Items.Count)
        TextBox_Nb_Timbres.Text = ""
        Reader_Lots_Timbres.Close()
        Call Set_Bouton_Fiche(False, True, False)
        ComboBox_Album.Enabled = False : Panel_Pochette2.Enabled = False : TextBox_Numero2.BackColor = Color.WhiteSmoke
        Dim Select_Graveurs As OleDbCommand = BddTimbres.CreateCommand
        If Choix_Pays <> "" Then Select_Graveurs.CommandText = "SELECT DISTINCT Graveur FROM Timbres WHERE (Pays = " & GetStringSQL(Choix_Pays) & ") AND (Clef > 0) AND (Graveur IS NOT NULL) AND (Graveur <> '') AND (Lot IS NULL) ORDER BY Graveur"
        ' Each field combo is filled by the same pattern: a DISTINCT query on one column for the
        ' chosen lot, ignoring rows with Clef not above 0 and empty values.
        If Choix_Lot <> "" Then Select_Graveurs.CommandText = "SELECT DISTINCT Graveur FROM Timbres WHERE (Lot = " & GetStringSQL(Choix_Lot) & ") AND (Clef > 0) AND (Graveur IS NOT NULL) AND (Graveur <> '') ORDER BY Graveur"
        Dim ReaderSelect_Graveurs As OleDbDataReader = Select_Graveurs.ExecuteReader
        ComboBox_Graveur.Items.Clear()
        Do While ReaderSelect_Graveurs.Read()
            ' The IsDBNull and IndexOf checks repeat the query's own filters, so the combo never
            ' gets a null or duplicate entry.
            If IsDBNull(ReaderSelect_Graveurs.GetValue(0)) = False And ComboBox_Graveur.Items.IndexOf(ReaderSelect_Graveurs.GetValue(0)) = -1 Then ComboBox_Graveur.Items.Add(ReaderSelect_Graveurs.GetValue(0))
        Loop
        ReaderSelect_Graveurs.Close()
        Dim Select_Dessinateurs As OleDbCommand = BddTimbres.CreateCommand
        If Choix_Pays <> "" Then Select_Dessinateurs.CommandText = "SELECT DISTINCT Utilisateur1 FROM Timbres WHERE (Pays = " & GetStringSQL(Choix_Pays) & ") AND (Clef > 0) AND (Utilisateur1 IS NOT NULL) AND (Utilisateur1 <> '') AND (Lot IS NULL) ORDER BY Utilisateur1"
        ' Column Utilisateur1 feeds the designer combo.
        If Choix_Lot <> "" Then Select_Dessinateurs.CommandText = "SELECT DISTINCT Utilisateur1 FROM Timbres WHERE (Lot = " & GetStringSQL(Choix_Lot) & ") AND (Clef > 0) AND (Utilisateur1 IS NOT NULL) AND (Utilisateur1 <> '') ORDER BY Utilisateur1"
        Dim ReaderSelect_Dessinateurs As OleDbDataReader = Select_Dessinateurs.ExecuteReader
        ComboBox_Dessinateur.Items.Clear()
        Do While ReaderSelect_Dessinateurs.Read()
            If IsDBNull(ReaderSelect_Dessinateurs.GetValue(0)) = False And ComboBox_Dessinateur.Items.IndexOf(ReaderSelect_Dessinateurs.GetValue(0)) = -1 Then ComboBox_Dessinateur.Items.Add(ReaderSelect_Dessinateurs.GetValue(0))
        Loop
        ReaderSelect_Dessinateurs.Close()
        Dim Select_Imprimeurs As OleDbCommand = BddTimbres.CreateCommand
        If Choix_Pays <> "" Then Select_Imprimeurs.CommandText = "SELECT DISTINCT Impression FROM Timbres WHERE (Pays = " & GetStringSQL(Choix_Pays) & ") AND (Clef > 0) AND (Impression IS NOT NULL) AND (Impression <> '') AND (Lot IS NULL) ORDER BY Impression"
        If Choix_Lot <> "" Then Select_Imprimeurs.CommandText = "SELECT DISTINCT Impression FROM Timbres WHERE (Lot = " & GetStringSQL(Choix_Lot) & ") AND (Clef > 0) AND (Impression IS NOT NULL) AND (Impression <> '') ORDER BY Impression"
        Dim ReaderSelect_Imprimeurs As OleDbDataReader = Select_Imprimeurs.ExecuteReader
        ComboBox_Impression.Items.Clear()
        Do While ReaderSelect_Imprimeurs.Read()
            If IsDBNull(ReaderSelect_Imprimeurs.GetValue(0)) = False And ComboBox_Impression.Items.IndexOf(ReaderSelect_Imprimeurs.GetValue(0)) = -1 Then ComboBox_Impression.Items.Add(ReaderSelect_Imprimeurs.GetValue(0))
        Loop
        ReaderSelect_Imprimeurs.Close()
        Dim Select_Dentelure As OleDbCommand = BddTimbres.CreateCommand
        If Choix_Pays <> "" Then Select_Dentelure.CommandText = "SELECT DISTINCT Dentelure FROM Timbres WHERE (Pays = " & GetStringSQL(Choix_Pays) & ") AND (Clef > 0) AND (Dentelure IS NOT NULL) AND (Dentelure <> '') AND (Lot IS NULL) ORDER BY Dentelure"
        If Choix_Lot <> "" Then Select_Dentelure.CommandText = "SELECT DISTINCT Dentelure FROM Timbres WHERE (Lot = " & GetStringSQL(Choix_Lot) & ") AND (Clef > 0) AND (Dentelure IS NOT NULL) AND (Dentelure <> '') ORDER BY Dentelure"
        Dim ReaderSelect_Dentelure As OleDbDataReader = Select_Dentelure.ExecuteReader
        ComboBox_Dentelure.Items.Clear()
        Do While ReaderSelect_Dentelure.Read()
            If IsDBNull(ReaderSelect_Dentelure.GetValue(0)) = False And ComboBox_Dentelure.Items.IndexOf(ReaderSelect_Dentelure.GetValue(0)) = -1 Then ComboBox_Dentelure.Items.Add(ReaderSelect_Dentelure.GetValue(0))
        Loop
        ReaderSelect_Dentelure.Close()
        Dim Select_Pages As OleDbCommand = BddTimbres.CreateCommand
        ' Pages still set to "A définir" are left out of the page choices.
        Select_Pages.CommandText = "SELECT DISTINCT Page FROM Timbres WHERE (Lot = " & GetStringSQL(Choix_Lot) & ") AND (Page <> " & GetStringSQL("A définir") & ") ORDER BY Page"
        ' For the two special lists, TEXTE rows are also excluded, as in the year query.
        If Choix_Lot = "MANCOLISTE" Or Choix_Lot = "DISPOLISTE" Then Select_Pages.CommandText = "SELECT DISTINCT Page FROM Timbres WHERE (Numero NOT LIKE 'TEXTE%') And (Lot = " & GetStringSQL(Choix_Lot) & ") AND (Page <> " & GetStringSQL("A définir") & ") ORDER BY Page"
        Dim ReaderSelect_Pages As OleDbDataReader = Select_Pages.ExecuteReader
        ComboBox_Page.Items.Clear() : ListBox3.Items.Clear()
        Do While ReaderSelect_Pages.Read()
            ' Apostrophes are removed before GetStringPage formats each page, and ListBox3
            ' collects the results.
            If IsDBNull(ReaderSelect_Pages.GetValue(0)) = False Then ListBox3.Items.Add(GetStringPage(ReaderSelect_Pages.GetString(0).ToString.Replace("'", "")))
        Loop
        ReaderSelect_Pages.Close()
        ' The page combo gets the trimmed ListBox3 entries in the same order.
        For I As Object = 0 To ListBox3.Items.Count - 1 : ComboBox_Page.Items.Add(Trim(ListBox3.Items(I))) : Next
        Dim Select_Couleur2 As OleDbCommand = BddTimbres.CreateCommand
        ' Column Utilisateur2 feeds the album combo.
        If Choix_Pays <> "" Then Select_Couleur2.CommandText = "SELECT DISTINCT Utilisateur2 FROM Timbres WHERE (Pays = " & GetStringSQL(Choix_Pays) & ") AND (Clef > 0) AND (Utilisateur2 IS NOT NULL) AND (Utilisateur2 <> '') ORDER BY Utilisateur2"
        If Choix_Lot <> "" Then Select_Couleur2.CommandText = "SELECT DISTINCT Utilisateur2 FROM Timbres WHERE (Lot = " & GetStringSQL(Choix_Lot) & ") AND (Clef > 0) AND (Utilisateur2 IS NOT NULL) AND (Utilisateur2 <> '') ORDER BY Utilisateur2"
        Dim ReaderSelect_Couleur2 As OleDbDataReader = Select_Couleur2.ExecuteReader
        ComboBox_Album.Items.Clear()
        Do While ReaderSelect_Couleur2.Read()
            If IsDBNull(ReaderSelect_Couleur2.GetValue(0)) = False And ComboBox_Album.Items.IndexOf(ReaderSelect_Couleur2.GetValue(0)) = -1 Then ComboBox_Album.Items.Add(ReaderSelect_Couleur2.GetValue(0))
        Loop
        ' The lot name itself is always offered as an album choice, even if no record uses it yet.
        If Choix_Lot <> "" Then If ComboBox_Album.Items.IndexOf(Choix_Lot) = -1 Then ComboBox_Album.Items.Add(Choix_Lot)
        ReaderSelect_Couleur2.Close()
        ' The combo is disabled above, so this prompt text stays shown until something enables it.
        ComboBox_Album.Text = "Sélectionner ou saisir au clavier."
        Label_Timbres.Text = "Aucun timbre" : Label_Collec_Manco_Dispo.Text = "Aucun timbre"
    End Sub
    '........................................................................................................................................................
    Private Sub Liste_Lots_Thèmes_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles Liste_Lots_Thèmes.MouseEnter, Liste_Lots_Thèmes.Enter
        ' The lot list is widened to 240 only when CheckBox_LongPays is checked; otherwise the
        ' widths stay as they are.
        If CheckBox_LongPays.Checked = True Then
            Liste_Pays.Width = 155 : Liste_Lots_Thèmes.Width = 240 : Liste_Années.Width = 155
        End If
        ' Unlike the stamp lists, the full tooltip is shown here, with no first-line cut and no
        ' selection count.
        Label_Photo.Text = ToolTip_Aide.GetToolTip(Liste_Lots_Thèmes).Replace(vbCrLf & "Désactivez les info-bulles dans l'onglet Configurer.", "")
        If Liste_Timbres.SelectedItems.Count <> 0 Or Liste_Timbres2.SelectedItems.Count <> 0 Or ListBox_Mancoliste.SelectedItems.Count <> 0 _
            Or ListBox_Dispoliste.SelectedItems.Count <> 0 Then EnregistrerOuiNon()
    End Sub
#End Region
End Class

' Handles the layout form's two selection lists, one of text blocks and one of stamp images, and
' the position box that edits them. Selecting in one list clears the other, enables only the
' controls that apply, and loads the item's position from Collector's 1-based arrays. For texts it
' also loads size, style, colour and alignment. Position changes go through TextBox_XYTexte and
' are saved by calling Bouton_ModTexte_Click while the item is selected; top alignment relies on
' this by selecting items one at a time. Hover and focus handlers keep the status label's text in
' Collector.TexteAlbum_Temp before showing a hint, and leaving the position box puts it back.
Partial Public Class MiseEnPage
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region

    Sub Liste_Textes_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Liste_Textes.SelectedIndexChanged
        ' Clearing the selection raises this event with -1, including the ClearSelected call in
        ' the stamp list's handler; returning here leaves the controls as they are.
        If Liste_Textes.SelectedIndex = -1 Then Exit Sub

        Label_ErreurTexte.Text = ""
        Collector.TexteAlbum_Temp = ""
        Bouton_CopieTexte.Enabled = True
        Liste_Timbres_Page.ClearSelected()

        TextBox_Prochain.Enabled = True
        ComboBox_Pas.Enabled = True
        ComboBox_Taille.Enabled = True
        TextBox_Texte.Enabled = True
        cbGras.Enabled = True
        cbItalique.Enabled = True
        cbSouligné.Enabled = True
        ListBox_Couleur.Enabled = True
        Bouton_ModTexte.Enabled = True
        Bouton_AjoutTexte.Enabled = True
        Bouton_SupTexte.Enabled = True
        PictureAlignDroite.Visible = False
        cbGauche.Enabled = True
        cbCentre.Enabled = True
        cbDroite.Enabled = True

        Dim i
        If Liste_Textes.SelectedIndex > -1 Then
            Collector.Choix_Texte = Liste_Textes.SelectedItem
            ' The row is SelectedIndex + 1 because Collector.Textes is read from row 1. Column 2
            ' holds the "XxY" position, column 3 the style string and column 4 the text.
            TextBox_XYTexte.Text = Collector.Textes(Liste_Textes.SelectedIndex + 1, 2)
            ' The stored text uses "&nbsp" for spaces, and it is shown with plain spaces for
            ' editing.
            TextBox_Texte.Text = Collector.Textes(Liste_Textes.SelectedIndex + 1, 4).Replace("&nbsp", " ")
            If InStr(Collector.Textes(Liste_Textes.SelectedIndex + 1, 3), "G") Then cbGras.Checked = True Else cbGras.Checked = False
            If InStr(Collector.Textes(Liste_Textes.SelectedIndex + 1, 3), "I") Then cbItalique.Checked = True Else cbItalique.Checked = False
            If InStr(Collector.Textes(Liste_Textes.SelectedIndex + 1, 3), "S") Then cbSouligné.Checked = True Else cbSouligné.Checked = False
            ' Left is the default; a final C or R in the style string then checks centre or right.
            cbGauche.Checked = True
            If Collector.Textes(Liste_Textes.SelectedIndex + 1, 3).Substring(Collector.Textes(Liste_Textes.SelectedIndex + 1, 3).Length - 1, 1) = "C" Then cbCentre.Checked = True
            If Collector.Textes(Liste_Textes.SelectedIndex + 1, 3).Substring(Collector.Textes(Liste_Textes.SelectedIndex + 1, 3).Length - 1, 1) = "R" Then cbDroite.Checked = True
            ' Size is everything before the first "-", and the colour is the seven characters from
            ' "#". For "12px-GI#123456C" this selects "12px", passes "#123456" to GetCouleur, and
            ' checks bold, italic and centre. Without "-" or "#", the defaults 10px and Noir are
            ' used.
            i = InStr(1, Collector.Textes(Liste_Textes.SelectedIndex + 1, 3), "-")
            If i <> 0 Then ComboBox_Taille.SelectedItem = Mid(Collector.Textes(Liste_Textes.SelectedIndex + 1, 3), 1, i - 1) Else ComboBox_Taille.SelectedItem = "10px"
            i = InStr(1, Collector.Textes(Liste_Textes.SelectedIndex + 1, 3), "#")
            If i <> 0 Then ListBox_Couleur.SelectedItem = Collector.GetCouleur(Collector.Textes(Liste_Textes.SelectedIndex + 1, 3).Substring(i - 1, 7)) Else ListBox_Couleur.SelectedItem = "Noir"
            Label_ErreurTexte.Text = "Modifier, Créer, Supprimer des TEXTE-XX."
        End If

    End Sub
    Private Sub Liste_Timbres_Page_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Liste_Timbres_Page.Enter, Liste_Timbres_Page.MouseEnter
        ' Keeps the current message so it can be restored, as TextBox_XYTexte_Leave does from
        ' TexteAlbum_Temp.
        Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Sélectionner un ou des numéros de timbres."
        PictureAlignCentre.Visible = True
        PictureAlignVertical.Visible = True
    End Sub
    Private Sub Liste_Timbres_Page_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Liste_Timbres_Page.SelectedIndexChanged
        If Liste_Timbres_Page.SelectedIndex = -1 Then Exit Sub

        Label_ErreurTexte.Text = ""
        Collector.TexteAlbum_Temp = ""
        PictureAlignCentre.Visible = True
        PictureAlignVertical.Visible = True
        Bouton_CopieTexte.Enabled = False
        ' Only one list drives the position box at a time; the text list's handler returns at once
        ' on the -1 this causes.
        Liste_Textes.ClearSelected()

        ' Stamps have no text, size, style or colour, so those controls are locked while adding
        ' and step stay usable.
        TextBox_Prochain.Enabled = False
        ComboBox_Pas.Enabled = True
        ComboBox_Taille.Enabled = False
        TextBox_Texte.Enabled = False
        cbGras.Enabled = False
        cbItalique.Enabled = False
        cbSouligné.Enabled = False
        ListBox_Couleur.Enabled = False
        Bouton_ModTexte.Enabled = False
        Bouton_AjoutTexte.Enabled = True
        Bouton_SupTexte.Enabled = False
        PictureAlignDroite.Visible = True
        cbGauche.Enabled = False
        cbCentre.Enabled = False
        cbDroite.Enabled = False

        Label_ErreurTexte.Text = "Déplacer une image de timbre."

        ' Clef_Timbre is also read from row 1: column 1 is the stamp's "XxY" position and column 2
        ' goes to TextBox_LHTexte.
        TextBox_XYTexte.Text = Collector.Clef_Timbre(Liste_Timbres_Page.SelectedIndex + 1, 1)
        TextBox_LHTexte.Text = Collector.Clef_Timbre(Liste_Timbres_Page.SelectedIndex + 1, 2)

    End Sub
    Private Sub PictureAlignHaut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureAlignHaut.Click
        If TextBox_XYTexte.Text = "" Then Exit Sub
        Dim i, j, Nb
        Dim Tableau_Temp() As Integer, Tableau_Y() As Integer
        ' Works on the selected stamps if there are any, otherwise on the selected texts.
        Nb = Liste_Timbres_Page.SelectedItems.Count
        If Liste_Timbres_Page.SelectedItems.Count = 0 Then Nb = Liste_Textes.SelectedItems.Count
        ReDim Tableau_Temp(Nb) : ReDim Tableau_Y(Nb)
        ' Slot 0 holds the running minimum Y; 300 starts above 297, the largest Y the position box
        ' accepts.
        Tableau_Y(0) = 300
        For i = 1 To Nb
            ' The indices are copied first because the loops below replace the selection.
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then Tableau_Temp(i) = Liste_Timbres_Page.SelectedIndices(i - 1) Else Tableau_Temp(i) = Liste_Textes.SelectedIndices(i - 1)
        Next
        For j = 1 To Nb
            Dim ValX
            Dim TextesX, TextesY As String
            ' Selecting one item alone makes its SelectedIndexChanged handler load that item's
            ' position into TextBox_XYTexte, which is then parsed.
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then Liste_Timbres_Page.ClearSelected() : Liste_Timbres_Page.SelectedIndex = Tableau_Temp(j) Else Liste_Textes.ClearSelected() : Liste_Textes.SelectedIndex = Tableau_Temp(j)
            ValX = InStr(1, TextBox_XYTexte.Text, "x")
            ' A non-numeric Y makes CInt throw. Without an "x", the slot gets the largest value,
            ' so it never sets the minimum.
            If ValX > 0 Then TextesX = Mid(TextBox_XYTexte.Text, 1, ValX - 1) : TextesY = Mid(TextBox_XYTexte.Text, ValX + 1, 20) : Tableau_Y(j) = CInt(TextesY) Else Tableau_Y(j) = Integer.MaxValue
        Next
        ' Keeps the smallest Y. For stamps at "20x45" and "80x30", the slots are 300, 45 and 30,
        ' so the minimum is 30.
        For i = 1 To Nb
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then Liste_Timbres_Page.SelectedIndex = Tableau_Temp(i) Else Liste_Textes.SelectedIndex = Tableau_Temp(i)
            If Tableau_Y(i) < Tableau_Y(0) Then Tableau_Y(0) = Tableau_Y(i)
        Next
        For j = 1 To Nb
            Dim Nb_Temp
            Dim ValX, ValY As String
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then Liste_Timbres_Page.ClearSelected() : Liste_Timbres_Page.SelectedIndex = Tableau_Temp(j) Else Liste_Textes.ClearSelected() : Liste_Textes.SelectedIndex = Tableau_Temp(j)
            ' Each item keeps its X, gets the minimum Y and is saved through
            ' Bouton_ModTexte_Click, so the example ends with "20x30" and "80x30". Without an "x",
            ' the X becomes "0".
            Nb_Temp = InStr(1, TextBox_XYTexte.Text, "x") : ValX = "0"
            If Nb_Temp > 0 Then ValX = Mid(TextBox_XYTexte.Text, 1, Nb_Temp - 1) : ValY = Mid(TextBox_XYTexte.Text, Nb_Temp + 1, 20)
            TextBox_XYTexte.Text = ValX & "x" & Tableau_Y(0)
            Bouton_ModTexte_Click(Nothing, Nothing)
        Next
        ' Sets each saved index again so that the items chosen before the alignment are selected
        ' once more.
        For i = 1 To Nb
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then Liste_Timbres_Page.SelectedIndex = Tableau_Temp(i) Else Liste_Textes.SelectedIndex = Tableau_Temp(i)
        Next
        Label_ErreurTexte.Text = ""
        Collector.TexteAlbum_Temp = ""

    End Sub
    Private Sub PictureAlignHaut_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureAlignHaut.MouseEnter
        Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Aligner par le haut."
    End Sub
    Private Sub TextBox_XYTexte_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox_XYTexte.Enter, TextBox_XYTexte.MouseEnter
        ' Saving is skipped when the label already shows this hint, so entering a second time
        ' doesn't replace the kept message with the hint.
        If Label_ErreurTexte.Text <> "Positionner sur la page. Format valide XxY." Then Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Positionner sur la page. Format valide XxY."
    End Sub
    Private Sub TextBox_XYTexte_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox_XYTexte.KeyPress
        ' Only the Enter key triggers validation and saving.
        If e.KeyChar <> Chr(13) Then Exit Sub
        Dim Nb_Temp
        Dim ValX, ValY As String
        ' Lower-casing lets "X" also serve as the separator.
        TextBox_XYTexte.Text = TextBox_XYTexte.Text.ToLower
        Nb_Temp = InStr(1, TextBox_XYTexte.Text, "x") : ValX = "0" : ValY = "0"
        If Nb_Temp > 0 Then ValX = Mid(TextBox_XYTexte.Text, 1, Nb_Temp - 1) : ValY = Mid(TextBox_XYTexte.Text, Nb_Temp + 1, 20)
        ' Val reads a leading number and gives 0 when there is none, so a missing "x" or an empty
        ' part fails this check. X must be above 0 and at most 210, and Y above 0 and at most 297.
        If Val(ValX) <= 0 Or Val(ValY) <= 0 Or Val(ValX) > 210 Or Val(ValY) > 297 Then
            Label_ErreurTexte.Text = "Format invalide : Position maximum 210x297"
            Collector.TexteAlbum_Temp = "" : Exit Sub
        End If

        ' Int drops decimals, so "12.7X30.2" becomes "12x30".
        TextBox_XYTexte.Text = Int(Val(ValX)) & "x" & Int(Val(ValY))
        ' The two blocks pair up: a lone selected stamp or text is saved. With several stamps and
        ' no text selected the first warning shows; with several texts and no stamp selected the
        ' second one does.
        If Liste_Timbres_Page.SelectedItems.Count = 1 Then
            Bouton_ModTexte_Click(Nothing, Nothing)
        ElseIf Liste_Textes.SelectedItems.Count = 0 Then
            Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
            Label_ErreurTexte.Text = "Un seul timbre doit être sélectionné !"
        End If

        If Liste_Textes.SelectedItems.Count = 1 Then
            Bouton_ModTexte_Click(Nothing, Nothing)
        ElseIf Liste_Timbres_Page.SelectedItems.Count = 0 Then
            Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
            Label_ErreurTexte.Text = "Un seul TEXTE-XX doit être sélectionné !"
        End If

    End Sub
    Private Sub TextBox_XYTexte_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TextBox_XYTexte.Leave
        ' Runs the same check as on Enter, but an invalid entry is replaced by "10x10" and the
        ' kept message is dropped. A valid entry is only normalised and the message kept on entry
        ' is restored; nothing is saved through Bouton_ModTexte_Click.
        Dim Nb_Temp
        Dim ValX, ValY As String
        TextBox_XYTexte.Text = TextBox_XYTexte.Text.ToLower
        Nb_Temp = InStr(1, TextBox_XYTexte.Text, "x") : ValX = "0" : ValY = "0"
        If Nb_Temp > 0 Then ValX = Mid(TextBox_XYTexte.Text, 1, Nb_Temp - 1) : ValY = Mid(TextBox_XYTexte.Text, Nb_Temp + 1, 20)
        If Val(ValX) <= 0 Or Val(ValY) <= 0 Or Val(ValX) > 210 Or Val(ValY) > 297 Then
            Label_ErreurTexte.Text = "Format invalide : Position maximum 210x297"
            Collector.TexteAlbum_Temp = "" : TextBox_XYTexte.Text = "10x10" : Exit Sub
        Else : Label_ErreurTexte.Text = ""
        End If
        Label_ErreurTexte.Text = Collector.TexteAlbum_Temp
        TextBox_XYTexte.Text = Int(Val(ValX)) & "x" & Int(Val(ValY))
    End Sub
End Class

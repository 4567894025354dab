' Moves the text or stamp items selected on this form by a millimetre step in four directions, and
' aligns them on their right edges. Each click saves the selected indices of Liste_Timbres_Page,
' or of Liste_Textes when no stamp is selected. It then selects each saved item alone, edits the
' "XxY" position in TextBox_XYTexte and calls Bouton_ModTexte_Click, and finally selects the saved
' indices again. The MouseEnter handlers keep the message label text in Collector.TexteAlbum_Temp
' before showing a hint, and every click empties it. Right alignment reads every item's right edge
' before it writes any new position.
Partial Public Class MiseEnPage
    Inherits System.Windows.Forms.Form


#Region "Evènements liés aux texte de FOND"

#Region "Déplacements"

    ''' <summary>
    ''' Moves each selected item up by lowering Y by the step chosen in ComboBox_Pas. With "50x20"
    ''' and a step of 5 the box becomes "50x15". With "50x3" the result is -2, which fails the
    ''' check, so Y goes back to 3 and the minimum-ordinate message is kept.
    ''' </summary>
    Private Sub PictureHaut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureHaut.Click
        ' An empty position box ends the click before the selection is touched.
        If TextBox_XYTexte.Text = "" Then Exit Sub
        Dim i, j As Object, Erreur As String = ""
        ' The stamps list wins whenever it has a selection. If neither list has one, Nombre is 0,
        ' the loops do not run, and only the label and refresh steps happen.
        Dim Nombre As Object = Liste_Timbres_Page.SelectedItems.Count
        If Liste_Timbres_Page.SelectedItems.Count = 0 Then Nombre = Liste_Textes.SelectedItems.Count
        ' The array holds Nombre + 1 slots and slot 0 is unused, so Indices(i) stores
        ' SelectedIndices item i - 1.
        Dim Indices(Nombre) As Integer
        For i = 1 To Nombre
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Indices(i) = Liste_Timbres_Page.SelectedIndices.Item(i - 1)
            Else
                Indices(i) = Liste_Textes.SelectedIndices.Item(i - 1)
            End If
        Next i
        For j = 1 To Nombre
            ' This test gives the same answer on every pass, because after ClearSelected exactly
            ' one item of the same list is selected again.
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                ' Leaving a single item selected means the box is parsed, and
                ' Bouton_ModTexte_Click is called, while only that item is selected.
                Liste_Timbres_Page.ClearSelected()
                Liste_Timbres_Page.SelectedIndex = Indices(j)
            Else
                Liste_Textes.ClearSelected()
                Liste_Textes.SelectedIndex = Indices(j)
            End If

            ' InStr finds the first "x" (1-based). X is the text before it and Y is up to 20
            ' characters after it. Without an "x" both stay "0", and the range check then rejects
            ' the move.
            Dim k1 As Object = InStr(1, TextBox_XYTexte.Text, "x")
            Dim TexteX As String = "0"
            Dim TexteY As String = "0"
            If k1 > 0 Then
                TexteX = Mid(TextBox_XYTexte.Text, 1, k1 - 1)
                TexteY = Mid(TextBox_XYTexte.Text, k1 + 1, 20)
            End If
            ' The numeric result is stored back into the string variable, so it is written out in
            ' the number format of the current culture.
            TexteY = CDbl(TexteY) - CInt(ComboBox_Pas.SelectedItem)
            ' All four bounds are tested, not only the axis being moved. An item whose X is
            ' already outside 0–210 therefore also has its move undone.
            If Val(TexteX) <= 0 Or Val(TexteY) <= 0 Or Val(TexteX) > 210 Or Val(TexteY) > 297 Then
                ' The step is added back rather than clamping, so a rejected move leaves the item
                ' where it was.
                TexteY = CDbl(TexteY) + CInt(ComboBox_Pas.SelectedItem)
                Erreur = "Format invalide : Ordonnée minimum 5 mm"
                TextBox_XYTexte.Text = TexteX & "x5"
            End If
            TextBox_XYTexte.Text = TexteX & "x" & TexteY

            ' Runs once per item, after the box holds that item's new position.
            Bouton_ModTexte_Click(Nothing, Nothing)

        Next j
        ' Setting SelectedIndex for each saved index brings back the items the user had selected
        ' before the loop.
        For i = 1 To Nombre
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Liste_Timbres_Page.SelectedIndex = Indices(i)
            Else
                Liste_Textes.SelectedIndex = Indices(i)
            End If
        Next i
        ' Erreur keeps only the message of the last rejected item. If every move succeeded the
        ' label is emptied, which also removes the hover hint.
        Label_ErreurTexte.Text = Erreur
        ' Empties the text that MouseEnter stored.
        Collector.TexteAlbum_Temp = ""
        Me.Refresh()
    End Sub

    Private Sub PictureHaut_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureHaut.MouseEnter
        ' Stores the current message before the hint replaces it, and the hint shows the step
        ' currently chosen.
        Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Déplacer vers le haut de " & ComboBox_Pas.Text & "mm."
    End Sub


    ''' <summary>
    ''' Same steps as moving up, but X goes down. "12x40" with a step of 5 gives 7, while "3x40"
    ''' gives -2, which is rejected and stays 3.
    ''' </summary>
    Private Sub PictureGauche_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureGauche.Click
        If TextBox_XYTexte.Text = "" Then Exit Sub
        Dim i, j As Object, Erreur As String = ""
        Dim Nombre As Object = Liste_Timbres_Page.SelectedItems.Count
        If Liste_Timbres_Page.SelectedItems.Count = 0 Then Nombre = Liste_Textes.SelectedItems.Count
        Dim Indices(Nombre) As Integer
        For i = 1 To Nombre
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Indices(i) = Liste_Timbres_Page.SelectedIndices.Item(i - 1)
            Else
                Indices(i) = Liste_Textes.SelectedIndices.Item(i - 1)
            End If
        Next i
        For j = 1 To Nombre
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Liste_Timbres_Page.ClearSelected()
                Liste_Timbres_Page.SelectedIndex = Indices(j)
            Else
                Liste_Textes.ClearSelected()
                Liste_Textes.SelectedIndex = Indices(j)
            End If

            Dim k1 As Object = InStr(1, TextBox_XYTexte.Text, "x")
            Dim TexteX As String = "0"
            Dim TexteY As String = "0"
            If k1 > 0 Then
                TexteX = Mid(TextBox_XYTexte.Text, 1, k1 - 1)
                TexteY = Mid(TextBox_XYTexte.Text, k1 + 1, 20)
            End If
            TexteX = CDbl(TexteX) - CInt(ComboBox_Pas.SelectedItem)
            ' Same bounds as the upward move, so the only limit the leftward step can hit on X is
            ' zero or below.
            If Val(TexteX) <= 0 Or Val(TexteY) <= 0 Or Val(TexteX) > 210 Or Val(TexteY) > 297 Then
                TexteX = CDbl(TexteX) + CInt(ComboBox_Pas.SelectedItem)
                Erreur = "Format invalide : Abscisse minimum 5 mm"
                TextBox_XYTexte.Text = "5x" & TexteY
            End If
            TextBox_XYTexte.Text = TexteX & "x" & TexteY

            Bouton_ModTexte_Click(Nothing, Nothing)

        Next j
        For i = 1 To Nombre
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Liste_Timbres_Page.SelectedIndex = Indices(i)
            Else
                Liste_Textes.SelectedIndex = Indices(i)
            End If
        Next i
        Label_ErreurTexte.Text = Erreur
        Collector.TexteAlbum_Temp = ""
        Me.Refresh()
    End Sub

    Private Sub PictureGauche_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureGauche.MouseEnter
        Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Déplacer vers la gauche de " & ComboBox_Pas.Text & "mm."
    End Sub


    ''' <summary>
    ''' Same steps, with X increasing. The upper bound here is 200, not 210: "198x50" with a step of
    ''' 5 gives 203, which is rejected, so X stays 198.
    ''' </summary>
    Private Sub PictureDroite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureDroite.Click
        If TextBox_XYTexte.Text = "" Then Exit Sub
        Dim i, j As Object, Erreur As String = ""

        Dim Nombre As Object = Liste_Timbres_Page.SelectedItems.Count
        If Liste_Timbres_Page.SelectedItems.Count = 0 Then Nombre = Liste_Textes.SelectedItems.Count
        Dim Indices(Nombre) As Integer
        For i = 1 To Nombre
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Indices(i) = Liste_Timbres_Page.SelectedIndices.Item(i - 1)
            Else
                Indices(i) = Liste_Textes.SelectedIndices.Item(i - 1)
            End If
        Next i
        For j = 1 To Nombre
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Liste_Timbres_Page.ClearSelected()
                Liste_Timbres_Page.SelectedIndex = Indices(j)
            Else
                Liste_Textes.ClearSelected()
                Liste_Textes.SelectedIndex = Indices(j)
            End If

            Dim k1 As Object = InStr(1, TextBox_XYTexte.Text, "x")
            Dim TexteX As String = "0"
            Dim TexteY As String = "0"
            If k1 > 0 Then
                TexteX = Mid(TextBox_XYTexte.Text, 1, k1 - 1)
                TexteY = Mid(TextBox_XYTexte.Text, k1 + 1, 20)
            End If
            TexteX = CDbl(TexteX) + CInt(ComboBox_Pas.SelectedItem)
            ' This check caps X at 200, while the up, left and down handlers accept X up to 210.
            If Val(TexteX) <= 0 Or Val(TexteY) <= 0 Or Val(TexteX) > 200 Or Val(TexteY) > 297 Then
                TexteX = CDbl(TexteX) - CInt(ComboBox_Pas.SelectedItem)
                Erreur = "Format invalide : Abscisse maximum 200 mm"
                TextBox_XYTexte.Text = "200x" & TexteY
            End If
            TextBox_XYTexte.Text = TexteX & "x" & TexteY

            Bouton_ModTexte_Click(Nothing, Nothing)

        Next j
        For i = 1 To Nombre
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Liste_Timbres_Page.SelectedIndex = Indices(i)
            Else
                Liste_Textes.SelectedIndex = Indices(i)
            End If
        Next i
        Label_ErreurTexte.Text = Erreur
        Collector.TexteAlbum_Temp = ""
        Me.Refresh()
    End Sub

    Private Sub PictureDroite_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureDroite.MouseEnter
        Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Déplacer vers la droite de " & ComboBox_Pas.Text & "mm."
    End Sub


    ''' <summary>
    ''' Same steps, with Y increasing and capped at 280 instead of 297. "10x278" with a step of 5
    ''' gives 283, which is rejected, so Y stays 278.
    ''' </summary>
    Private Sub PictureBas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBas.Click
        If TextBox_XYTexte.Text = "" Then Exit Sub
        Dim i, j As Object, Erreur As String = ""

        Dim Nombre As Object = Liste_Timbres_Page.SelectedItems.Count
        If Liste_Timbres_Page.SelectedItems.Count = 0 Then Nombre = Liste_Textes.SelectedItems.Count
        Dim Indices(Nombre) As Integer
        For i = 1 To Nombre
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Indices(i) = Liste_Timbres_Page.SelectedIndices.Item(i - 1)
            Else
                Indices(i) = Liste_Textes.SelectedIndices.Item(i - 1)
            End If
        Next i
        For j = 1 To Nombre
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Liste_Timbres_Page.ClearSelected()
                Liste_Timbres_Page.SelectedIndex = Indices(j)
            Else
                Liste_Textes.ClearSelected()
                Liste_Textes.SelectedIndex = Indices(j)
            End If

            Dim k1 As Object = InStr(1, TextBox_XYTexte.Text, "x")
            Dim TexteX As String = "0"
            Dim TexteY As String = "0"
            If k1 > 0 Then
                TexteX = Mid(TextBox_XYTexte.Text, 1, k1 - 1)
                TexteY = Mid(TextBox_XYTexte.Text, k1 + 1, 20)
            End If
            TexteY = CDbl(TexteY) + CInt(ComboBox_Pas.SelectedItem)
            ' Here Y is capped at 280, while the other moves accept up to 297.
            If Val(TexteX) <= 0 Or Val(TexteY) <= 0 Or Val(TexteX) > 210 Or Val(TexteY) > 280 Then
                TexteY = CDbl(TexteY) - CInt(ComboBox_Pas.SelectedItem)
                Erreur = "Format invalide : Ordonnée maximum 280 mm"
                TextBox_XYTexte.Text = TexteX & "x280"
            End If
            TextBox_XYTexte.Text = TexteX & "x" & TexteY

            Bouton_ModTexte_Click(Nothing, Nothing)

        Next j
        For i = 1 To Nombre
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Liste_Timbres_Page.SelectedIndex = Indices(i)
            Else
                Liste_Textes.SelectedIndex = Indices(i)
            End If
        Next i
        Label_ErreurTexte.Text = Erreur
        Collector.TexteAlbum_Temp = ""
        Me.Refresh()
    End Sub

    Private Sub PictureBas_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBas.MouseEnter
        Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Déplacer vers le bas de " & ComboBox_Pas.Text & "mm."
    End Sub


    ''' <summary>
    ''' Sets each selected item's X so that its right edge (X plus the width in TextBox_LHTexte)
    ''' equals the largest right edge among the selected items. Y is kept and no range check is
    ''' made. Items at X 20 with width 50 and at X 30 with width 30 have right edges 70 and 60, so
    ''' their new X values are 20 and 40.
    ''' </summary>
    Private Sub PictureAlignDroite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureAlignDroite.Click
        If TextBox_XYTexte.Text = "" Then Exit Sub

        Dim i, j As Object

        Dim Nombre As Object = Liste_Timbres_Page.SelectedItems.Count
        If Liste_Timbres_Page.SelectedItems.Count = 0 Then Nombre = Liste_Textes.SelectedItems.Count
        ' All three arrays use slots 1..Nombre for the items, and slot 0 of larg_retrait collects
        ' the maximum.
        Dim Indices(Nombre), larg_retrait(Nombre), Largeur(Nombre) As Integer

        larg_retrait(0) = 0

        '' ENREGISTRE LES INDICES DE SELECTION
        For i = 1 To Nombre
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Indices(i) = Liste_Timbres_Page.SelectedIndices.Item(i - 1)
            Else
                Indices(i) = Liste_Textes.SelectedIndices.Item(i - 1)
            End If
        Next i

        '' ON BOUCLE POUR CHAQUE SELECTION
        For j = 1 To Nombre

            '' ON SELECTIONNE CHACUN DES TEXTES SELECTIONNES.
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Liste_Timbres_Page.ClearSelected()
                Liste_Timbres_Page.SelectedIndex = Indices(j)
            Else
                Liste_Textes.ClearSelected()
                Liste_Textes.SelectedIndex = Indices(j)
            End If

            ''  sert à récuperer les valeurs X.Y et L.H pour les inclure dans les variables
            Dim K_XY, k1, cpt As Object
            Dim TexteX, TexteY, TexteL, TexteH As String
            K_XY = InStr(1, TextBox_XYTexte.Text, "x")
            ' The size box is read as "LxH". If it has no "x", Largeur(j) stays 0 and the item is
            ' aligned as if it had no width.
            k1 = InStr(1, TextBox_LHTexte.Text, "x")
            cpt = My.Forms.Collector.ComboBox_Numero3.Text
            If k1 > 0 Then
                TexteL = Mid(TextBox_LHTexte.Text, 1, k1 - 1)
                TexteH = Mid(TextBox_LHTexte.Text, k1 + 1, 20)
                Largeur(j) = CInt(TexteL)
            End If
            If K_XY > 0 Then
                TexteX = Mid(TextBox_XYTexte.Text, 1, K_XY - 1)
                TexteY = Mid(TextBox_XYTexte.Text, K_XY + 1, 20)
                ' CInt rounds half to even, so X 20.5 with width 50 gives a right edge of 70.5,
                ' which becomes 70.
                larg_retrait(j) = CInt(CDbl(TexteX) + Largeur(j))
            End If

        Next j

        ' This second pass selects the saved items again and keeps the largest right edge. Because
        ' the maximum starts at 0, it stays 0 when no right edge is positive.
        For i = 1 To Nombre
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Liste_Timbres_Page.SelectedIndex = Indices(i)
            Else
                Liste_Textes.SelectedIndex = Indices(i)
            End If
            If larg_retrait(i) > larg_retrait(0) Then
                larg_retrait(0) = larg_retrait(i)
            End If
        Next i


        ' The third pass selects each item alone again, so the new position is written to that
        ' item only.
        For j = 1 To Nombre
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Liste_Timbres_Page.ClearSelected()
                Liste_Timbres_Page.SelectedIndex = Indices(j)
            Else
                Liste_Textes.ClearSelected()
                Liste_Textes.SelectedIndex = Indices(j)
            End If

            Dim k1 As Object = InStr(1, TextBox_XYTexte.Text, "x")
            Dim TexteX As String
            Dim TexteY As String = "0"
            If k1 > 0 Then
                TexteX = Mid(TextBox_XYTexte.Text, 1, k1 - 1)
                TexteY = Mid(TextBox_XYTexte.Text, k1 + 1, 20)
            End If
            ' The new X is the common right edge minus this item's own width, and the Y read from
            ' the box is written back unchanged.
            TextBox_XYTexte.Text = larg_retrait(0) - Largeur(j) & "x" & TexteY

            Bouton_ModTexte_Click(Nothing, Nothing)

        Next j
        For i = 1 To Nombre
            If Liste_Timbres_Page.SelectedItems.Count <> 0 Then
                Liste_Timbres_Page.SelectedIndex = Indices(i)
            Else
                Liste_Textes.SelectedIndex = Indices(i)
            End If
        Next i
        ' The label is emptied whatever the result, and unlike the move handlers no Refresh
        ' follows.
        Label_ErreurTexte.Text = ""
        Collector.TexteAlbum_Temp = ""
    End Sub

    Private Sub PictureAlignDroite_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureAlignDroite.MouseEnter
        ' Stores the label text in Collector.TexteAlbum_Temp before the alignment hint replaces
        ' it, as the other hover handlers do.
        Collector.TexteAlbum_Temp = Label_ErreurTexte.Text
        Label_ErreurTexte.Text = "Aligner sur la droite."
    End Sub

#End Region

#End Region

End Class

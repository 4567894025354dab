' Handles menu commands that act on the stamps selected in one of three lists, chosen by
' Liste_Sélectionnée ("C", "D" or "M"): removing one cancelled copy per stamp, recomputing stored
' values, and inverting a list's selection. Each command first turns the selected list positions
' into Clef keys, then reads and writes the Timbres table inside a transaction on the shared
' BddTimbres connection. Each Using block disposes BddTimbres, so every database method ends by
' creating and opening a new connection for the code that runs later. After the database work, the
' list views are rebuilt and the earlier selection is reapplied by key or by index, with
' SelMultiple held True while indices are set in loops.
Imports System.Data.OleDb
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports System.Text.RegularExpressions
Imports System.Data

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Removes one cancelled copy from each selected stamp of the active list, then rebuilds the
    ''' views and reselects what was selected; any other list code exits without changes.
    ''' ClésConcernés holds the Clef keys passed to Menu_EnleverOblitere, and ListeConcernés holds
    ''' the list positions to reselect.
    ''' </summary>
    Private Sub SoustraireUnTimbreOblitéréOblToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SoustraireUnTimbreOblitéréOblToolStripMenuItem.Click
        EntréeRecherche = True
        AlbumsModif = True

        Dim ClésConcernés() As Object
        Dim ListeConcernés() As Integer
        Dim NbClé As Integer
        Dim Année As Integer

        Select Case Liste_Sélectionnée
            Case "C"
                ' NbClé is the upper bound, not the count: two selected items give 1, and no
                ' selection gives -1, so the loops below run zero times.
                NbClé = Liste_Timbres2.SelectedItems.Count - 1
                ReDim ClésConcernés(NbClé)
                ' Positions are taken from Liste_Timbres while keys come from Liste_Timbres2, so
                ' the two arrays can differ in length.
                ReDim ListeConcernés(Liste_Timbres.SelectedIndices.Count - 1)
                Année = Liste_Années.SelectedIndex
                Liste_Timbres.SelectedIndices.CopyTo(ListeConcernés, 0)
                For i = 0 To NbClé
                    ' Clés_Liste_Timbres2 maps a visible position in Liste_Timbres2 to its Clef
                    ' key.
                    ClésConcernés(i) = Clés_Liste_Timbres2(Liste_Timbres2.SelectedIndices(i))
                Next

                Menu_EnleverOblitere(ClésConcernés, NbClé)

                ' The year is reapplied by index after the update so the stamp list is rebuilt for
                ' the same year.
                Liste_Années.ClearSelected()
                Liste_Années.SelectedIndex = Année

                SelMultiple = True
                ' Selections are replayed from last to first with SelMultiple True, and the change
                ' handler is then called once explicitly.
                For i = UBound(ListeConcernés) To 0 Step -1
                    Liste_Timbres.SelectedIndex = ListeConcernés(i)
                Next
                SelMultiple = False
                Liste_Timbres_SelectedIndexChanged(Nothing, Nothing)
                Bouton_C_Click(Nothing, Nothing)
                ' When the second list is left empty, the year is selected again and the saved
                ' positions are applied once more.
                If Liste_Timbres2.Items.Count = 0 Then
                    Bouton = "Modifier"
                    Select_Année()

                    For i = UBound(ListeConcernés) To 0 Step -1
                        Liste_Timbres.SelectedIndex = ListeConcernés(i)
                    Next
                Else
                End If
            Case "D"
                NbClé = ListBox_Dispoliste.SelectedItems.Count - 1
                ReDim ClésConcernés(NbClé)
                ReDim ListeConcernés(NbClé)
                Année = Liste_Années.SelectedIndex
                ' The year is also saved as text, because Select_Année works from Choix_Année and
                ' the check below compares text.
                Dim Annéestr = Liste_Années.SelectedItem.ToString
                ListBox_Dispoliste.SelectedIndices.CopyTo(ListeConcernés, 0)
                For i = 0 To NbClé
                    ClésConcernés(i) = ListBox_Clés_Dispoliste.Items(ListBox_Dispoliste.SelectedIndices(i))
                Next
                Menu_EnleverOblitere(ClésConcernés, NbClé)
                Maj_Catalogue()
                Bouton = "Confirmer"
                ' MANCOLISTE and DISPOLISTE both contain OLISTE, so either lot leads to
                ' Select_Lot; any other lot, or none, rebuilds the country view.
                If Not Choix_Lot = "" And InStr(Choix_Lot, "OLISTE") > 0 Then
                    Select_Lot()
                Else
                    Select_Pays()
                End If
                Choix_Année = Annéestr
                Select_Année()
                ' Keys are looked up again because Menu_EnleverOblitere deletes list rows whose
                ' total reaches zero; a key that is gone gives -1 and is skipped.
                For i = NbClé To 0 Step -1
                    If ListBox_Clés_Dispoliste.Items.IndexOf(ClésConcernés(i)) <> -1 Then ListBox_Dispoliste.SelectedIndex = ListBox_Clés_Dispoliste.Items.IndexOf(ClésConcernés(i))
                Next
                ' If Choix_Année differs from the saved text after Select_Année, the first entry
                ' is selected instead of reopening the list through Bouton_D_Click.
                If Choix_Année <> Annéestr Then
                    If Choix_Lot = "DISPOLISTE" Then
                        ListBox_Dispoliste.SelectedIndex = 0
                    Else
                        Liste_Timbres.SelectedIndex = 0
                    End If
                Else
                    Bouton_D_Click(Nothing, Nothing)
                    Liste_Timbres.SelectedIndex = 0
                End If
            Case "M"
                ' Same sequence as the D case, applied to the Mancoliste list box and its key
                ' list.
                NbClé = ListBox_Mancoliste.SelectedItems.Count - 1
                ReDim ClésConcernés(NbClé)
                ReDim ListeConcernés(NbClé)
                Année = Liste_Années.SelectedIndex
                Dim Annéestr = Liste_Années.SelectedItem.ToString
                ListBox_Mancoliste.SelectedIndices.CopyTo(ListeConcernés, 0)
                For i = 0 To NbClé
                    ClésConcernés(i) = ListBox_Clés_Mancoliste.Items(ListBox_Mancoliste.SelectedIndices(i))
                Next
                Menu_EnleverOblitere(ClésConcernés, NbClé)
                Maj_Catalogue()
                Bouton = "Confirmer"
                If Not Choix_Lot = "" And InStr(Choix_Lot, "OLISTE") > 0 Then
                    Select_Lot()
                Else
                    Select_Pays()
                End If
                Choix_Année = Annéestr
                Select_Année()
                For i = NbClé To 0 Step -1
                    If ListBox_Clés_Mancoliste.Items.IndexOf(ClésConcernés(i)) <> -1 Then ListBox_Mancoliste.SelectedIndex = ListBox_Clés_Mancoliste.Items.IndexOf(ClésConcernés(i))
                Next
                If Choix_Année <> Annéestr Then
                    If Choix_Lot = "MANCOLISTE" Then
                        ListBox_Mancoliste.SelectedIndex = 0
                    Else
                        Liste_Timbres.SelectedIndex = 0
                    End If
                Else
                    Bouton_M_Click(Nothing, Nothing)
                    Liste_Timbres.SelectedIndex = 0
                End If
            Case Else
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' Works on ClésConcernés(0..NbClé) in two passes: the first reads each row and computes new
    ''' values, and the second writes them all in one transaction, then deletes emptied MANCOLISTE
    ''' and DISPOLISTE rows. Example: NbTbrTotal 3 and NbOblitere 1 become 2 and 0, so the sixth
    ''' character of Utilisateur3 is set to 2; with 1 and 1 both become 0, the sixth character
    ''' becomes 0 and Valeur becomes 0.
    ''' </summary>
    Private Sub Menu_EnleverOblitere(ByRef ClésConcernés As Object, NbClé As Integer)
        Dim i As Integer
        Using BddTimbres
            Try
                ' Rows hold the total, the cancelled count, Utilisateur3 and Valeur, with one
                ' column per stamp; the last dimension grows by one per stamp through ReDim
                ' Preserve, so column i always exists when it is written.
                Dim ValuesToSet(3, 0) As String
                Dim Requête As String
                Dim NbOblitere As Integer
                Dim Requête3 As OleDbCommand = BddTimbres.CreateCommand
                For i = 0 To NbClé
                    Requête3.CommandText = "SELECT NbTbrTotal, NbOblitere, Utilisateur3, Valeur FROM Timbres WHERE Clef = " & Str(ClésConcernés(i))
                    Dim Resultats As OleDbDataReader = Requête3.ExecuteReader
                    Resultats.Read()
                    ValuesToSet(0, i) = Resultats.GetValue(0)
                    ValuesToSet(1, i) = Resultats.GetValue(1)
                    ValuesToSet(2, i) = Resultats.GetValue(2).ToString
                    ValuesToSet(3, i) = Resultats.GetValue(3)

                    NbOblitere = ValuesToSet(1, i)

                    ' A stamp without cancelled copies keeps its counts, but the steps below still
                    ' run for it.
                    If NbOblitere > 0 Then
                        ValuesToSet(0, i) = Resultats.GetValue(0) - 1
                        ValuesToSet(1, i) = Resultats.GetValue(1) - 1
                        NbOblitere -= 1
                    End If

                    ' NbOblitere is the count after removal, so this also runs when the stamp had
                    ' no cancelled copy to begin with.
                    If NbOblitere = 0 Then
                        Requête = ValuesToSet(2, i)
                        ' A Utilisateur3 of five characters or fewer is replaced by the fixed
                        ' seven-character default, so that position 6 exists for Mid.
                        If Requête.Length <= 5 Then
                            Requête = "XXXXQ0X"
                        End If
                        If CInt(ValuesToSet(0, i)) > 0 Then
                            Mid(Requête, 6, 1) = "2"
                        End If
                        If CInt(ValuesToSet(0, i)) = 0 Then
                            Mid(Requête, 6, 1) = "0"
                        End If
                        ValuesToSet(2, i) = Requête
                    End If
                    ' The comparison is on text, because the total is held in a String array, so
                    ' only the exact string "0" clears Valeur.
                    If ValuesToSet(0, i) = "0" Then
                        ValuesToSet(3, i) = "0"
                    End If
                    ReDim Preserve ValuesToSet(3, i + 1)
                    ' The reader is closed before the next ExecuteReader on the same connection;
                    ' all reads finish before the transaction begins.
                    Resultats.Close()
                Next
                ConnectBddTimbres = BddTimbres.BeginTransaction()
                RequeteBddTimbres.Connection = BddTimbres
                RequeteBddTimbres.Transaction = Me.ConnectBddTimbres
                For i = 0 To NbClé
                    ' Counts are built into the SQL text, while Utilisateur3 and Valeur go through
                    ' positional ? placeholders, which OleDb binds in the order the parameters are
                    ' added, so the two AddWithValue calls must stay in this order.
                    RequeteBddTimbres.CommandText = "UPDATE Timbres Set NbTbrTotal = " & ValuesToSet(0, i) &
                            ", NbOblitere = " & ValuesToSet(1, i) &
                            ", Utilisateur3 = ?, Valeur = ? WHERE Clef = " & Str(ClésConcernés(i))
                    RequeteBddTimbres.Parameters.Clear()
                    RequeteBddTimbres.Parameters.AddWithValue("@Utilisateur3", ValuesToSet(2, i))
                    RequeteBddTimbres.Parameters.AddWithValue("@Valeur", ValuesToSet(3, i))

                    RequeteBddTimbres.ExecuteNonQuery()
                Next
                RequeteBddTimbres.Parameters.Clear()
                ' Parameters are cleared first because the DELETE has no placeholders. Only rows
                ' of these two lots are removed at zero copies; rows of other lots stay at zero.
                RequeteBddTimbres.CommandText = "DELETE FROM Timbres WHERE NbTbrTotal = 0 AND (Lot = 'MANCOLISTE' OR Lot = 'DISPOLISTE')"
                RequeteBddTimbres.ExecuteNonQuery()
                Me.ConnectBddTimbres.Commit()
                BddTimbres.Close()
            Catch ex As Exception
                BddTimbres.Close()
                MsgBox("Une erreur est intervenue pendant le retrait des timbres oblitérés. Aucune modification n'a été enregistrée." & vbCrLf & ex.Message, vbExclamation, "Erreur de mise à jour")
            End Try
        End Using
        ' The Using block disposed BddTimbres, so a new connection to the same database is opened
        ' for the rest of the form.
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()
    End Sub

    ''' <summary>
    ''' Inverts the selection of Liste_Timbres, then runs its change handler once so the dependent
    ''' views follow.
    ''' </summary>
    Private Sub ToolStripMenu_Rien_Click(sender As Object, e As EventArgs) Handles ToolStripMenu_Rien.Click
        Inverser_ListBox(Liste_Timbres)
        Liste_Timbres_SelectedIndexChanged(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' Inverts the selection of the active list; when there is no active list code, nothing
    ''' happens.
    ''' </summary>
    Private Sub ToolStripMenu_Inverser_Click(sender As Object, e As EventArgs) Handles ToolStripMenu_Inverser.Click
        Select Case Liste_Sélectionnée
            Case "C"
                Inverser_ListBox(Liste_Timbres2)
                Liste_Timbres2_SelectedIndexChanged(Nothing, Nothing)
            Case "M"
                Inverser_ListBox(ListBox_Mancoliste)
                ListBox_Mancoliste_SelectedIndexChanged(Nothing, Nothing)
            Case "D"
                Inverser_ListBox(ListBox_Dispoliste)
                ListBox_Dispoliste_SelectedIndexChanged(Nothing, Nothing)
        End Select
    End Sub

    ''' <summary>
    ''' Recomputes Valeur for each stamp selected in the active list, either from its two catalogue
    ''' prices times a fraction chosen in ToolStripComboBox2 or, for the first entry, from the face
    ''' value written in its ValeurCouleur text, and then redisplays the lists.
    ''' </summary>
    Private Sub ConfirmerToolStripMenuItem10_Click(sender As Object, e As EventArgs) Handles ConfirmerToolStripMenuItem10.Click
        'Sur listes de timbres
        If ToolStripComboBox2.Text = "" Then ToolStripComboBox2.Text = ToolStripComboBox2.Items(0)
        Me.Cursor = Cursors.WaitCursor
        GridMofif = True
        AlbumsModif = True
        Dim NbClé As Integer
        Dim Valeur_Neuf As Double
        Dim SelIndex As Integer = ToolStripComboBox2.SelectedIndex
        ' Indices 0 and 1 both give 1.0, but index 0 is handled below by parsing the face value.
        ' Index 9 gives 0, and any other index, including -1 when no item is selected, falls back
        ' to index 0.
        Select Case SelIndex
            Case 0
                Valeur_Neuf = 1.0#
            Case 1
                Valeur_Neuf = 1.0#
            Case 2
                Valeur_Neuf = 0.9
            Case 3
                Valeur_Neuf = 0.75
            Case 4
                Valeur_Neuf = 0.6666666666666666
            Case 5
                Valeur_Neuf = 0.5
            Case 6
                Valeur_Neuf = 0.3333333333333333
            Case 7
                Valeur_Neuf = 0.25
            Case 8
                Valeur_Neuf = 0.1
            Case 9
                Valeur_Neuf = 0
            Case Else
                SelIndex = 0
                Valeur_Neuf = 0
        End Select
        EntréeRecherche = True
        AlbumsModif = True
        Dim i As Integer
        ' NbClé is still 0 here, so this starts as a one-element array; each list case then
        ' resizes it to the selection.
        Dim ClésConcernés(NbClé) As Object
        Select Case Liste_Sélectionnée
            Case "C"
                NbClé = Liste_Timbres2.SelectedItems.Count - 1
                ReDim ClésConcernés(NbClé)
                For i = 0 To NbClé
                    ClésConcernés(i) = Clés_Liste_Timbres2(Liste_Timbres2.SelectedIndices(i))
                Next
            Case "M"
                NbClé = ListBox_Mancoliste.SelectedItems.Count - 1
                ReDim ClésConcernés(NbClé)
                For i = 0 To NbClé
                    ClésConcernés(i) = Clés_Liste_Mancoliste(ListBox_Mancoliste.SelectedIndices(i))
                Next
            Case "D"
                NbClé = ListBox_Dispoliste.SelectedItems.Count - 1
                ReDim ClésConcernés(NbClé)
                For i = 0 To NbClé
                    ClésConcernés(i) = Clés_Liste_Dispoliste(ListBox_Dispoliste.SelectedIndices(i))
                Next
        End Select

        Using BddTimbres
            ConnectBddTimbres = BddTimbres.BeginTransaction()
            Dim requete As OleDbCommand = BddTimbres.CreateCommand
            requete.Connection = BddTimbres
            requete.Transaction = Me.ConnectBddTimbres

            ' Rows: 0 is the ValeurCouleur text, 1 and 2 are the two catalogue prices, 3 is the
            ' copies not cancelled (total minus cancelled) and 4 is the cancelled copies; one
            ' column is added per key.
            Dim DValeurTimbre(5, ClésConcernés.Length - 1)
            For i = 0 To ClésConcernés.Length - 1
                requete.CommandText = "SELECT ValeurCouleur, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere FROM Timbres WHERE Clef = " & ClésConcernés(i)
                Dim Resultats As OleDbDataReader = requete.ExecuteReader

                Resultats.Read()
                DValeurTimbre(0, i) = Resultats.GetValue(0).ToString
                DValeurTimbre(1, i) = Resultats.GetValue(1)
                DValeurTimbre(2, i) = Resultats.GetValue(2)
                DValeurTimbre(3, i) = Resultats.GetValue(3) - Resultats.GetValue(4)
                DValeurTimbre(4, i) = Resultats.GetValue(4)

                ReDim Preserve DValeurTimbre(5, i + 1)
                Resultats.Close()
            Next
            Dim s As String = "(\s?\d+[.,]?\d*\s*\€)"

            For i = 0 To ClésConcernés.Length - 1
                Dim DTempValeur(0) As Double
                Dim DCoteN As Double = DValeurTimbre(1, i)
                Dim DCoteO As Double = DValeurTimbre(2, i)
                Dim NbNeuf As Integer = DValeurTimbre(3, i)
                Dim NbOblit As Integer = DValeurTimbre(4, i)
                Dim NumClé As Integer = ClésConcernés(i)
                ' Example: CoteNeuf 2, CoteOblitere 1, 3 uncancelled and 1 cancelled copies, with
                ' index 3 (0.75), give 2*3*0.75 + 1*1*0.75 = 5.25.
                Dim ValeurTimbre As Double = DCoteN * NbNeuf * Valeur_Neuf + DCoteO * NbOblit * Valeur_Neuf

                ' Index 0 discards that product and uses the face value found in the text. Three
                ' patterns are tried in turn, each only when all earlier ones found nothing:
                ' amounts with a euro sign, then a number before c., then numbers around f.
                If SelIndex = 0 Then
                    ValeurTimbre = 0

                    s = "(\s?\d+[.,]?\d*\s*\€)"
                    Dim Str As String = DValeurTimbre(0, i)
                    Dim evt As Object = Regex.Matches(Str, s)
                    Dim d As Integer = 0
                    Dim x As Integer = 0

                    ' Each match is stored and the array grows by one, so the last slot is always
                    ' unused; the loop below stops before it and keeps the largest amount. With no
                    ' match, UBound is 0 and the loop does not run.
                    For Each Occurrence As System.Text.RegularExpressions.Match In evt

                        ' Dots become commas before the match text is converted to Double.
                        DTempValeur(d) = Occurrence.Value.Replace(".", ",")
                        d += 1
                        x += 1
                        ReDim Preserve DTempValeur(d)
                    Next
                    For j = 0 To UBound(DTempValeur) - 1
                        If DTempValeur(j) > ValeurTimbre Then ValeurTimbre = DTempValeur(j)
                    Next

                    If x = 0 Then
                        s = "\s*\d*\s*(c.)"
                        Str = Str.ToLower
                        evt = Regex.Matches(Str, s)
                        For Each Occurrence As Match In evt
                            If IsNumeric(Occurrence.Value.ToString.Replace("c.", "")) Then
                                ' A number before c. is divided by 100, so "50 c." gives 0.5; a
                                ' match that is not numeric once c. is removed is skipped.
                                DTempValeur(d) = CDbl(Occurrence.Value.ToString.Replace("c.", "")) / 100
                                d += 1
                                x += 1
                                ReDim Preserve DTempValeur(d)
                            End If
                        Next

                        If x > 0 Then
                            ' Unlike the euro case, the first valid match is used, not the
                            ' largest.
                            ValeurTimbre = DTempValeur(0)
                        End If
                    End If

                    If x = 0 Then
                        s = "\s*\d*\s*(f.)\s*\d*"
                        Str = Str.ToLower
                        evt = Regex.Matches(Str, s)
                        For Each Occurrence As Match In evt
                            If IsNumeric(Occurrence.Value.ToString.Replace(" ", "").Replace("f.", ",")) Then
                                ' Spaces are removed and f. becomes a decimal comma, so "1 f. 50"
                                ' gives "1,50", that is 1.5.
                                DTempValeur(d) = CDbl(Occurrence.Value.ToString.Replace(" ", "").Replace("f.", ","))
                                d += 1
                                x += 1
                                ReDim Preserve DTempValeur(d)
                            End If
                        Next

                        If x > 0 Then ValeurTimbre = DTempValeur(0)
                    End If

                    ' The face value found by whichever pattern matched is multiplied by all
                    ' copies, cancelled or not; when nothing is found it stays 0.
                    ValeurTimbre *= NbNeuf + NbOblit

                End If

                ' The value is stored as text with a comma as the decimal separator, so 5.25 is
                ' written as 5,25.
                requete.CommandText = "UPDATE Timbres SET Valeur = '" & ValeurTimbre.
                        ToString.Replace(".", ",") & "' WHERE Clef = " & Str(NumClé)

                requete.ExecuteNonQuery()
            Next

            Me.ConnectBddTimbres.Commit()
            BddTimbres.Close()
        End Using
        ' A new connection replaces the one disposed by the Using block.
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()
        SelMultiple = False
        Afficher_Listes_Timbres(Liste_Sélectionnée)
        AModifier = False
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Applies the same valuation as ConfirmerToolStripMenuItem10_Click to every row of
    ''' DataGrid_Listes, using the fraction from ToolStripComboBox1, and writes each result both to
    ''' the grid's column 7 and to Valeur.
    ''' </summary>
    Private Sub ConfirmerToolStripMenuItem9_Click(sender As Object, e As EventArgs) Handles ConfirmerToolStripMenuItem9.Click
        ' There is nothing to value when the lot list or the grid is empty.
        If ListBox_Pays_Lots.Items.Count = 0 Then Exit Sub
        If DataGrid_Listes.Rows.Count = 0 Then Exit Sub

        If ToolStripComboBox1.Text = "" Then ToolStripComboBox1.Text = ToolStripComboBox1.Items(0)
        Me.Cursor = Cursors.WaitCursor
        ' The command is created before the Using block and then bound to the transaction that the
        ' block opens.
        Dim requete As OleDbCommand = BddTimbres.CreateCommand
        GridMofif = True
        AlbumsModif = True
        Dim Valeur_Neuf As Double
        Dim SelIndex As Integer = ToolStripComboBox1.SelectedIndex
        Select Case SelIndex
            Case 0
                Valeur_Neuf = 1.0#
            Case 1
                Valeur_Neuf = 1.0#
            Case 2
                Valeur_Neuf = 0.9
            Case 3
                Valeur_Neuf = 0.75
            Case 4
                Valeur_Neuf = 0.6666666666666666
            Case 5
                Valeur_Neuf = 0.5
            Case 6
                Valeur_Neuf = 0.3333333333333333
            Case 7
                Valeur_Neuf = 0.25
            Case 8
                Valeur_Neuf = 0.1
            Case 9
                Valeur_Neuf = 0
            Case Else
                SelIndex = 0
                Valeur_Neuf = 0
        End Select

        Dim NbRow As Integer = DataGrid_Listes.Rows.Count - 1

        Using BddTimbres
            ConnectBddTimbres = BddTimbres.BeginTransaction()
            requete.Connection = BddTimbres
            requete.Transaction = Me.ConnectBddTimbres

            Dim s As String = "(\s?\d+[.,]?\d*\s*\€)"
            For i = 0 To NbRow
                Dim DTempValeur(0) As Double
                ' Column positions: 5 and 6 hold the two catalogue prices, 11 and 12 the
                ' uncancelled and cancelled counts, 0 the Clef key, and 3 the text searched for a
                ' face value.
                Dim DCoteN As Double = DataGrid_Listes.Rows(i).Cells(5).Value
                Dim DCoteO As Double = DataGrid_Listes.Rows(i).Cells(6).Value
                Dim NbNeuf As Integer = DataGrid_Listes.Rows(i).Cells(11).Value
                Dim NbOblit As Integer = DataGrid_Listes.Rows(i).Cells(12).Value
                Dim NumClé As Integer = DataGrid_Listes.Rows(i).Cells(0).Value
                Dim ValeurTimbre As Double = DCoteN * NbNeuf * Valeur_Neuf + DCoteO * NbOblit * Valeur_Neuf

                If SelIndex = 0 Then
                    ValeurTimbre = 0

                    s = "(\s?\d+[.,]?\d*\s*\€)"
                    Dim Str As String = DataGrid_Listes.Rows(i).Cells(3).Value
                    Dim evt As Object = Regex.Matches(Str, s)
                    Dim d As Integer = 0
                    Dim x As Integer = 0

                    For Each Occurrence As System.Text.RegularExpressions.Match In evt

                        DTempValeur(d) = Occurrence.Value.Replace(".", ",")
                        d += 1
                        x += 1
                        ReDim Preserve DTempValeur(d)
                    Next
                    For j = 0 To UBound(DTempValeur) - 1
                        ' Each amount is multiplied by the copy count during the comparison, which
                        ' gives the same result as multiplying the maximum afterwards.
                        If DTempValeur(j) * (NbNeuf + NbOblit) > ValeurTimbre Then ValeurTimbre = DTempValeur(j) * (NbNeuf + NbOblit)
                    Next

                    If x = 0 Then
                        s = "\s*\d*\s*(c.)"
                        Str = Str.ToLower
                        evt = Regex.Matches(Str, s)
                        For Each Occurrence As Match In evt
                            If IsNumeric(Occurrence.Value.ToString.Replace("c.", "")) Then
                                DTempValeur(d) = CDbl(Occurrence.Value.ToString.Replace("c.", "")) / 100
                                d += 1
                                x += 1
                                ReDim Preserve DTempValeur(d)
                            End If
                        Next

                        If x > 0 Then
                            ValeurTimbre = DTempValeur(0) * (NbNeuf + NbOblit)
                        End If
                    End If

                    If x = 0 Then
                        s = "\s*\d*\s*(f.)\s*\d*"
                        Str = Str.ToLower
                        evt = Regex.Matches(Str, s)
                        For Each Occurrence As Match In evt
                            If IsNumeric(Occurrence.Value.ToString.Replace(" ", "").Replace("f.", ",")) Then
                                DTempValeur(d) = CDbl(Occurrence.Value.ToString.Replace(" ", "").Replace("f.", ","))
                                d += 1
                                x += 1
                                ReDim Preserve DTempValeur(d)
                            End If
                        Next

                        If x > 0 Then ValeurTimbre = DTempValeur(0) * (NbNeuf + NbOblit)
                    End If
                End If
                ' The grid cell is updated before the database row, so both hold the same number
                ' once the commit succeeds.
                DataGrid_Listes.Rows(i).Cells(7).Value = ValeurTimbre

                requete.CommandText = "UPDATE Timbres SET Valeur = '" & ValeurTimbre.
                        ToString.Replace(".", ",") & "' WHERE Clef = " & Str(NumClé)

                requete.ExecuteNonQuery()
            Next

            Me.ConnectBddTimbres.Commit()
            BddTimbres.Close()
        End Using
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()
        ' Refreshes the result text after the grid values have changed.
        Mise_A_Jour_Texte_Resultat_Recherche()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Toggles each item's selection by position with SelMultiple True during the loop; callers run
    ''' the list's change handler afterwards.
    ''' </summary>
    Private Sub Inverser_ListBox(ByRef ListBox_Inverser As ListBox)
        Dim NbListBox As Integer = ListBox_Inverser.Items.Count - 1
        SelMultiple = True
        For j = 0 To NbListBox
            ' Membership is tested by position, so equal entries are toggled independently.
            If ListBox_Inverser.SelectedIndices.Contains(j) Then
                ListBox_Inverser.SetSelected(j, False)
            Else
                ListBox_Inverser.SetSelected(j, True)
            End If
        Next
        SelMultiple = False
    End Sub
End Class

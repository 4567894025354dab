' Grid menu handlers that change stamp counts in the Timbres table and mirror each change in
' DataGrid_Listes, plus a handler that enlarges the stamp picture and a helper that pads an image.
' Three bulk handlers walk every visible grid row inside one transaction on the shared connection
' BddTimbres. The single-row handler edits only the current row and then rebuilds the summary in
' TextBox_Résultat. Each database handler wraps BddTimbres in Using, which disposes it, so each
' one builds and opens a fresh connection into the same field afterwards. Grid columns are used by
' index: 0 is the key, the counts in 11 and 12 are multiplied by the unit values in 5 and 6, 13
' holds that cote, and 7 holds Valeur.
Imports System.Data.OleDb
Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds one to column 12 of every visible row, writes NbTbrTotal (column 11 plus the new column
    ''' 12) and NbOblitere for the row's key, and recomputes column 13. Example: columns 11=2, 12=3,
    ''' 5=1.5 and 6=0.5 give column 12=4, NbTbrTotal=6, NbOblitere=4 and column 13 = 1.5*2 + 0.5*4 =
    ''' 5.
    ''' </summary>
    Private Sub ToolStripGrille_OblitTous_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripGrille_OblitTous.Click
        Dim i, Nb As Integer
        Dim MaxiTbrTot, MaxiObl As Decimal

        Onglets.Enabled = False
        Cursor = Cursors.WaitCursor
        Dim CommandeSql As OleDbCommand = BddTimbres.CreateCommand
        ' Nb is the last row index, not the row count, so the progress label appears only for more
        ' than 301 rows.
        Nb = DataGrid_Listes.Rows.Count - 1
        If Nb > 300 Then Label_ExportMC.Visible = True
        GridMofif = True
        AlbumsModif = True

        Try
        ' End Using disposes BddTimbres, so the Finally block has to replace it. All UPDATEs below
        ' share one transaction and become permanent together at Commit.
        Using BddTimbres
            ConnectBddTimbres = BddTimbres.BeginTransaction
            CommandeSql.Connection = BddTimbres
            CommandeSql.Transaction = ConnectBddTimbres

            For i = 0 To Nb
                If DataGrid_Listes.Rows(i).Visible = True Then
                    ' The cell is incremented first, so the values read next are already the new
                    ' ones.
                    DataGrid_Listes.Item(12, i).Value += 1
                    MaxiTbrTot = CType(DataGrid_Listes.Item(11, i).Value, Decimal)
                    MaxiObl = CType(DataGrid_Listes.Item(12, i).Value, Decimal)
                    Dim SommeTTbr As Decimal = MaxiTbrTot + MaxiObl
                    DataGrid_Listes.Item(13, i).Value = DataGrid_Listes.Item(5, i).Value * MaxiTbrTot + DataGrid_Listes.Item(6, i).Value * MaxiObl
                    Clef_Lue = DataGrid_Listes.Item(0, i).Value
                    CommandeSql.CommandText = "UPDATE Timbres SET NbTbrTotal = " + SommeTTbr.ToString + ", NbOblitere = " + MaxiObl.ToString + " WHERE Clef = " & Str(Clef_Lue)
                    CommandeSql.ExecuteNonQuery()
                End If


                ' This runs at i = 1, 51, 101 and so on, hidden rows included. DoEvents lets
                ' pending input be processed, so CancelPressed can change while the loop runs.
                If i Mod 50 = 1 Then
                    Application.DoEvents()
                    Label_ExportMC.Text = vbCrLf + "Traitement de l'enregistrement " + CStr(i) + " sur " + CStr(Nb + 1) + vbCrLf + "(Touche « Échap » pour arrêter)"
                    Label_ExportMC.Refresh()

                    If CancelPressed Then
                        CancelPressed = False
                        Dim Msg = MsgBox("Interrompre le traitement en cours ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Ajouter un timbre neuf N**")

                        ' Leaving the loop still reaches Commit, so the rows processed so far stay
                        ' changed in both the grid and the database.
                        If Msg = MsgBoxResult.Yes Then Exit For
                    End If
                End If

            Next
            ' Commit is reached only if no UPDATE threw. An exception skips it, passes through
            ' Finally and leaves the handler.
            ConnectBddTimbres.Commit()
            BddTimbres.Close()
        End Using
        Finally

        ' Recreates and reopens the shared connection disposed by End Using. This runs whether the
        ' loop finished, was cancelled or threw, so later code finds BddTimbres open.
        BddTimbres = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()
        Mise_A_Jour_Texte_Resultat_Recherche()

        Label_ExportMC.Visible = False
        Cursor = Cursors.Default
        Onglets.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Same pass as the handler above, but it takes one from column 11 on visible rows where that
    ''' count is above zero. It updates only NbTbrTotal and leaves NbOblitere as stored.
    ''' </summary>
    Private Sub ToolStripGrille_SoustraireNeufTous_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripGrille_SoustraireNeufTous.Click

        Dim i, Nb As Integer
        Dim MaxiTbrTot, MaxiObl As Decimal

        Onglets.Enabled = False
        Cursor = Cursors.WaitCursor
        Dim CommandeSql As OleDbCommand = BddTimbres.CreateCommand
        Nb = DataGrid_Listes.Rows.Count - 1
        If Nb > 300 Then Label_ExportMC.Visible = True
        GridMofif = True
        AlbumsModif = True

        Try
        Using BddTimbres
            ConnectBddTimbres = BddTimbres.BeginTransaction
            CommandeSql.Connection = BddTimbres
            CommandeSql.Transaction = ConnectBddTimbres

            For i = 0 To Nb
                If DataGrid_Listes.Rows(i).Visible = True Then
                    MaxiTbrTot = CType(DataGrid_Listes.Item(11, i).Value, Decimal)
                    ' Rows already at zero are left untouched. Continue For also skips this row's
                    ' progress and cancel check, so if row 51 is such a row, the next check comes
                    ' at row 101.
                    If MaxiTbrTot > 0 Then
                        DataGrid_Listes.Item(11, i).Value -= 1
                        MaxiTbrTot -= 1
                    Else
                        Continue For
                    End If
                    MaxiObl = CType(DataGrid_Listes.Item(12, i).Value, Decimal)
                    Dim SommeTTbr As Decimal = MaxiTbrTot + MaxiObl
                    DataGrid_Listes.Item(13, i).Value = DataGrid_Listes.Item(5, i).Value * MaxiTbrTot + DataGrid_Listes.Item(6, i).Value * MaxiObl
                    Clef_Lue = DataGrid_Listes.Item(0, i).Value
                    ' Only the total changes in the database, since this statement writes no field
                    ' for column 11 on its own.
                    CommandeSql.CommandText = "UPDATE Timbres SET NbTbrTotal = " + SommeTTbr.ToString + " WHERE Clef = " & Str(Clef_Lue)
                    CommandeSql.ExecuteNonQuery()
                End If

                If i Mod 50 = 1 Then
                    Application.DoEvents()
                    Label_ExportMC.Text = vbCrLf + "Traitement de l'enregistrement " + CStr(i) + " sur " + CStr(Nb + 1) + vbCrLf + "(Touche « Échap » pour arrêter)"
                    Label_ExportMC.Refresh()

                    If CancelPressed Then
                        CancelPressed = False
                        Dim Msg = MsgBox("Interrompre le traitement en cours ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Ajouter un timbre neuf N**")

                        If Msg = MsgBoxResult.Yes Then Exit For
                    End If
                End If

            Next
            ConnectBddTimbres.Commit()
            BddTimbres.Close()
        End Using
        Finally

        BddTimbres = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()
        Mise_A_Jour_Texte_Resultat_Recherche()

        Label_ExportMC.Visible = False
        Cursor = Cursors.Default
        Onglets.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Counterpart of the previous handler for column 12: it decrements that count where it is
    ''' above zero, then writes both NbTbrTotal and NbOblitere.
    ''' </summary>
    Private Sub ToolStripGrille_SoustraireOblitTous_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripGrille_SoustraireOblitTous.Click
        Dim i, Nb As Integer
        Dim MaxiTbrTot, MaxiObl As Decimal

        Onglets.Enabled = False
        Cursor = Cursors.WaitCursor
        Dim CommandeSql As OleDbCommand = BddTimbres.CreateCommand
        Nb = DataGrid_Listes.Rows.Count - 1
        If Nb > 300 Then Label_ExportMC.Visible = True
        GridMofif = True
        AlbumsModif = True

        Try
        Using BddTimbres
            ConnectBddTimbres = BddTimbres.BeginTransaction
            CommandeSql.Connection = BddTimbres
            CommandeSql.Transaction = ConnectBddTimbres

            For i = 0 To Nb
                If DataGrid_Listes.Rows(i).Visible = True Then
                    MaxiTbrTot = CType(DataGrid_Listes.Item(11, i).Value, Decimal)
                    MaxiObl = CType(DataGrid_Listes.Item(12, i).Value, Decimal)
                    ' A zero count is never pushed below zero. The row is skipped, and so is its
                    ' progress check.
                    If MaxiObl > 0 Then
                        DataGrid_Listes.Item(12, i).Value -= 1
                        MaxiObl -= 1
                    Else
                        Continue For
                    End If
                    Dim SommeTTbr As Decimal = MaxiTbrTot + MaxiObl
                    DataGrid_Listes.Item(13, i).Value = DataGrid_Listes.Item(5, i).Value * MaxiTbrTot + DataGrid_Listes.Item(6, i).Value * MaxiObl
                    Clef_Lue = DataGrid_Listes.Item(0, i).Value
                    CommandeSql.CommandText = "UPDATE Timbres SET NbTbrTotal = " + SommeTTbr.ToString + ", NbOblitere = " + MaxiObl.ToString + " WHERE Clef = " & Str(Clef_Lue)
                    CommandeSql.ExecuteNonQuery()
                End If

                If i Mod 50 = 1 Then
                    Application.DoEvents()
                    Label_ExportMC.Text = vbCrLf + "Traitement de l'enregistrement " + CStr(i) + " sur " + CStr(Nb + 1) + vbCrLf + "(Touche « Échap » pour arrêter)"
                    Label_ExportMC.Refresh()

                    If CancelPressed Then
                        CancelPressed = False
                        Dim Msg = MsgBox("Interrompre le traitement en cours ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Ajouter un timbre neuf N**")

                        If Msg = MsgBoxResult.Yes Then Exit For
                    End If
                End If
            Next
            ConnectBddTimbres.Commit()
            BddTimbres.Close()
        End Using
        Finally

        BddTimbres = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()
        Mise_A_Jour_Texte_Resultat_Recherche()

        Label_ExportMC.Visible = False
        Cursor = Cursors.Default
        Onglets.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Adds one obliterated stamp to the current row only and puts the grid back if the database
    ''' update fails. It then recomputes column 13 and the whole summary text from all rows.
    ''' </summary>
    Private Sub ToolStripGrille_AjoutOblit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripGrille_AjoutOblit.Click
        If DataGrid_Listes.SelectedCells.Count = 0 Then Exit Sub

        ' Champ(2) carries the new count. It is truncated with Int before it goes into the SQL.
        Champ(2) = DataGrid_Listes.Item(12, DataGrid_Listes.CurrentCell.RowIndex).Value + 1
        Clef_Lue = DataGrid_Listes.Item(0, DataGrid_Listes.CurrentCell.RowIndex).Value
        Dim PrixViergeDoub As Object = Val(GetDoubleSQL(DataGrid_Listes.Item(5, DataGrid_Listes.CurrentCell.RowIndex).Value))
        Dim PrixOblitDoub As Object = Val(GetDoubleSQL(DataGrid_Listes.Item(6, DataGrid_Listes.CurrentCell.RowIndex).Value))
        ' The original values of columns 12 and 7 are kept so the Catch can restore the grid.
        Dim MaxiTbrTotgrid As Object = DataGrid_Listes.Item(11, DataGrid_Listes.CurrentCell.RowIndex).Value
        Dim NbOblitGrid As Object = DataGrid_Listes.Item(12, DataGrid_Listes.CurrentCell.RowIndex).Value
        Dim ValeurGrid As Object = DataGrid_Listes.Item(7, DataGrid_Listes.CurrentCell.RowIndex).Value

        Dim CommandeSql As OleDbCommand = BddTimbres.CreateCommand
        GridMofif = False

        Using BddTimbres
            ConnectBddTimbres = BddTimbres.BeginTransaction
            CommandeSql.Connection = BddTimbres
            CommandeSql.Transaction = ConnectBddTimbres
            Try
                GridMofif = True
                AlbumsModif = True
                Champ(2) = Int(GetDoubleSQL(Champ(2)))
                ' Uses the new count. For example, 2 in column 11 at 1.5 and 4 obliterated at 0.5
                ' give 5. It is stored only for search index 10.
                Dim CoteEncours As Double = MaxiTbrTotgrid * PrixViergeDoub + Champ(2) * PrixOblitDoub
                DataGrid_Listes.Item(12, DataGrid_Listes.CurrentCell.RowIndex).Value = CDec(Champ(2))
                Dim SommeTTbr As Object = MaxiTbrTotgrid + Champ(2)
                CommandeSql.CommandText = "UPDATE Timbres Set NbTbrTotal = " & SommeTTbr & ", NbOblitere = " & Champ(2) & " WHERE Clef = " & Str(Clef_Lue)
                CommandeSql.ExecuteNonQuery()

                ' With search index 10, Valeur follows the cote, so the database field and column
                ' 7 are both updated inside the same transaction.
                If ListBox_Recherches.SelectedIndex = 10 Then
                    CommandeSql.CommandText = "UPDATE Timbres Set Valeur = " + GetDoubleSQL(CStr(CoteEncours)) + " WHERE Clef = " + Str(Clef_Lue)
                    CommandeSql.ExecuteNonQuery()
                    DataGrid_Listes.Item(7, DataGrid_Listes.CurrentCell.RowIndex).Value = CDec(CoteEncours)
                End If

                ConnectBddTimbres.Commit()
                BddTimbres.Close()
            Catch ex As Exception
                ' Closing without Commit discards the pending updates. The grid cells are restored
                ' so they match the database again.
                BddTimbres.Close()
                DataGrid_Listes.Item(12, DataGrid_Listes.CurrentCell.RowIndex).Value = NbOblitGrid
                DataGrid_Listes.Item(7, DataGrid_Listes.CurrentCell.RowIndex).Value = ValeurGrid
                MsgBox("L'ajout n'a pas été enregistré." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Ajouter un timbre oblitéré")
            End Try
        End Using

        ' Runs after both success and failure, because End Using has disposed the shared
        ' connection. The column 13 recomputation that follows also runs on failure, using the
        ' restored values.
        BddTimbres = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()


        'Calculer la nouvelle donnée de la colonne 13 :
        DataGrid_Listes.Item(13, DataGrid_Listes.CurrentCell.RowIndex).Value = CDec(DataGrid_Listes.Item(11, DataGrid_Listes.CurrentCell.RowIndex).Value * DataGrid_Listes.Item(5, DataGrid_Listes.CurrentCell.RowIndex).Value + DataGrid_Listes.Item(12, DataGrid_Listes.CurrentCell.RowIndex).Value * DataGrid_Listes.Item(6, DataGrid_Listes.CurrentCell.RowIndex).Value)

        ' The totals cover every row, visible or not, unlike the bulk handlers. The integer
        ' reference counters start at zero, as VB locals do.
        Dim TotalCote, SommeCoteNeuf, SommeCoteOblit As Double
        Dim TotMontant, SommeTbrTot, SommeMontantTot As Double
        Dim NbrTbrNeufReferences, NbrTbrOblitReferences As Integer
        Dim MontantSurOblit As Double
        SommeCoteNeuf = 0.0
        SommeCoteOblit = 0.0
        TotalCote = 0.0
        TotMontant = 0.0
        SommeTbrTot = 0.0
        SommeMontantTot = 0.0
        MontantSurOblit = 0.0

        Dim x As DataGridViewRow
        For Each x In Me.DataGrid_Listes.Rows
            SommeCoteNeuf += DataGrid_Listes.Rows(x.Index).Cells(5).Value
            SommeCoteOblit += DataGrid_Listes.Rows(x.Index).Cells(6).Value
            SommeTbrTot += DataGrid_Listes.Rows(x.Index).Cells(11).Value
            SommeTbrTot += DataGrid_Listes.Rows(x.Index).Cells(12).Value
            ' Despite its name, TotMontant sums column 12 alone, so SommeTbrTot - TotMontant below
            ' is the column 11 total. Example: rows with (11,12) = (2,4) and (1,0) give
            ' SommeTbrTot 7, TotMontant 4 and 3 N**.
            TotMontant += DataGrid_Listes.Rows(x.Index).Cells(12).Value
            If DataGrid_Listes.Rows(x.Index).Cells(11).Value > 0 Then NbrTbrNeufReferences += 1
            If DataGrid_Listes.Rows(x.Index).Cells(12).Value > 0 Then NbrTbrOblitReferences += 1
            TotalCote += DataGrid_Listes.Rows(x.Index).Cells(13).Value
            ' Column 12 times column 6 is the obliterated part of column 13, so TotalCote -
            ' MontantSurOblit gives the N** part when column 13 is consistent.
            MontantSurOblit += DataGrid_Listes.Rows(x.Index).Cells(12).Value * DataGrid_Listes.Rows(x.Index).Cells(6).Value
            SommeMontantTot += DataGrid_Listes.Rows(x.Index).Cells(7).Value
        Next x

        Dim s As Object = ""
        TextBox_Résultat.Text = vbCrLf + ListBox_Pays_Lots.SelectedItem
        Dim IdxAnneeFin As String
        ' If exactly one year is selected, or the first entry is selected, a single year is shown.
        ' Otherwise the latest selected year is found by string comparison starting from "1800",
        ' which orders four-digit years correctly.
        If ListBox_Années.SelectedItems.Count = 1 Or ListBox_Années.SelectedIndex = 0 Then
            ' Right keeps all but the first five characters of the selected search name.
            TextBox_Résultat.Text = TextBox_Résultat.Text & " / " & ListBox_Années.SelectedItem & " / " & Microsoft.VisualBasic.Right(ListBox_Recherches.SelectedItem, CInt(ListBox_Recherches.SelectedItem.ToString.Length - 5))
        Else
            IdxAnneeFin = "1800"
            Dim TimbreAnneeSelect As String
            For Each TimbreAnneeSelect In ListBox_Années.SelectedItems
                If TimbreAnneeSelect > IdxAnneeFin Then IdxAnneeFin = TimbreAnneeSelect
            Next
            TextBox_Résultat.Text = TextBox_Résultat.Text & " / " & ListBox_Années.SelectedItem & " à " & IdxAnneeFin & " / " & Microsoft.VisualBasic.Right(ListBox_Recherches.SelectedItem, CInt(ListBox_Recherches.SelectedItem.ToString.Length - 5))
        End If
        ' Search 15 replaces the whole header and discards the country and year text built above.
        If ListBox_Recherches.SelectedIndex = 15 Then
            TextBox_Résultat.Text = vbCrLf + "Liste des timbres de l'album « " + ComboBox_Album2.Text + " »"
        End If
        ' For searches 17 to 30, the quoted typed text replaces the "..." placeholder. Otherwise s
        ' stays empty and "..." is simply removed.
        If ListBox_Recherches.SelectedIndex > 16 And ListBox_Recherches.SelectedIndex < 31 Then s = "« " + ComboBox_Texte_Saisi.Text + " »"

        TextBox_Résultat.Text = TextBox_Résultat.Text.Replace("...", s) & vbCrLf & "Nb de références extraites : " & DataGrid_Listes.RowCount
        TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Cote à l'unité N** : " + FormatCurrency(SommeCoteNeuf, 2, , TriState.True, TriState.True)
        TextBox_Résultat.Text = TextBox_Résultat.Text + ", Obl. : " + FormatCurrency(SommeCoteOblit, 2, , TriState.True, TriState.True)
        ' Search 9 and search 10 each get their own wording. Every other search reports owned
        ' counts plus the N** and Obl. split of the cote.
        If ListBox_Recherches.SelectedIndex = 9 Then
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Nombre de timbres à vendre : " & SommeTbrTot & " dont " & SommeTbrTot - TotMontant & " N** et " & TotMontant & " Obl."
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Nb de références à vendre : " & NbrTbrNeufReferences & " N** et " & NbrTbrOblitReferences & " Obl."
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Cote totale des timbres à vendre : " + FormatCurrency(TotalCote, 2, , TriState.True, TriState.True)
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Montant total des timbres à vendre : " + FormatCurrency(SommeMontantTot, 2, , TriState.True, TriState.True)
        End If

        'Affichage spécifique à la recherche de timbres manquants

        If ListBox_Recherches.SelectedIndex = 10 Then
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Nombre de timbres recherchés : " & SommeTbrTot & " dont " & SommeTbrTot - TotMontant & " N** et " & TotMontant & " Obl."
            TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Nb de références recherchées : " & NbrTbrNeufReferences & " N** et " & NbrTbrOblitReferences & " Obl."
            TextBox_Résultat.Text = TextBox_Résultat.Text + vbCrLf + "Cote totale des timbres recherchés : " + FormatCurrency(TotalCote, 2, , TriState.True, TriState.True)
            TextBox_Résultat.Text = TextBox_Résultat.Text + vbCrLf + "Montant total des timbres recherchés : " + FormatCurrency(SommeMontantTot, 2, , TriState.True, TriState.True)
        Else
            If ListBox_Recherches.SelectedIndex <> 9 And ListBox_Recherches.SelectedIndex <> 10 Then
                TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Nb de timbres possédés : " & SommeTbrTot & " dont " & SommeTbrTot - TotMontant & " N** et " & TotMontant & " Obl."
                TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "Nb de références possédées : " & NbrTbrNeufReferences & " N** et " & NbrTbrOblitReferences & " Obl."
                TextBox_Résultat.Text = TextBox_Résultat.Text + vbCrLf + "Cote totale des timbres possédés : " + FormatCurrency(TotalCote, 2, , TriState.True, TriState.True)
                TextBox_Résultat.Text = TextBox_Résultat.Text & vbCrLf & "dont " + FormatCurrency(TotalCote - MontantSurOblit, 2, , TriState.True, TriState.True) + " en N** et " + FormatCurrency(MontantSurOblit, 2, , TriState.True, TriState.True) + " en Obl."
                TextBox_Résultat.Text = TextBox_Résultat.Text + vbCrLf + "Montant total des achats : " + FormatCurrency(SommeMontantTot, 2, , TriState.True, TriState.True)
            End If
        End If

        Texte_Temp2 = TextBox_Résultat.Text

    End Sub

    Private Sub LinkLabel2_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        ' LinkData is handed to the shell, which opens it with whatever program is registered for
        ' it. A Nothing LinkData would throw on ToString.
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString())
    End Sub

    ''' <summary>
    ''' Toggles the picture between an enlarged view and a fixed size, and does nothing while
    ''' CheckBox_Loupe is checked.
    ''' </summary>
    Private Sub PictureBox_Timbre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox_Timbre.Click
        If CheckBox_Loupe.Checked Then Exit Sub
        CptAgrandir += 1
        LgDébut = PictureBox_Timbre.Width
        HtDébut = PictureBox_Timbre.Height
        ' On the first click the picture grows toward the tab page size minus 25 in 14 steps. CInt
        ' rounds each step, so fractions are lost: going from width 300 to 975 the step is 48.21,
        ' and the final width is 300 + 14*48 = 972.
        If CptAgrandir = 1 Then
            PictureBox_Timbre.Location = New Point(15, 15)
            Dim LgArriv As Object = TabPage_Fiche.Width - 25
            Dim HtArriv As Object = TabPage_Fiche.Height - 25
            Dim Incr1, Incr2 As Object
            Incr1 = (LgArriv - LgDébut) / 14
            Incr2 = (HtArriv - HtDébut) / 14
            Dim k As Integer
            For k = 1 To 14
                PictureBox_Timbre.Size = New Size(CInt(PictureBox_Timbre.Width + Incr1), CInt(PictureBox_Timbre.Height + Incr2))
            Next
        Else
            ' Any later click resets the counter, so the next click enlarges again. The restored
            ' size depends on the tab width and on where Panel_Zoom2 sits.
            PictureBox_Timbre.Location = New Point(15, 15)
            PictureBox_Timbre.Size = New Size(CInt(TabPage_Fiche.Width - 337), CInt(Panel_Zoom2.Location.Y - 50))
            CptAgrandir = 0
        End If
    End Sub

    ''' <summary>
    ''' Returns a new bitmap that adds LZoneCopie and HZoneCopie pixels of black border, with the
    ''' original centred. Example: a 100x80 image with 20 and 10 gives a 120x90 bitmap with the
    ''' image drawn at (10,5). Odd margins give half-pixel offsets.
    ''' </summary>
    Private Function RecadrerImage(ByVal image As Image, ByVal LZoneCopie As Integer, ByVal HZoneCopie As Integer) As Image
        Dim Decal As Single = CSng(LZoneCopie / 2)
        Dim Dec As Single = CSng(HZoneCopie / 2)
        Dim f As New Bitmap(image.Width + LZoneCopie, image.Height + HZoneCopie)
        ' DirectCast requires the image to be a Bitmap, otherwise it throws InvalidCastException.
        ' The clone and the Graphics are disposed here, while the caller owns the returned f.
        Dim g As Bitmap = DirectCast(image.Clone(), Bitmap)
        Dim h As Graphics = Graphics.FromImage(f)
        h.FillRectangle(System.Drawing.Brushes.Black, 0, 0, g.Width + LZoneCopie, g.Height + HZoneCopie)
        h.DrawImage(g, Decal, Dec, g.Width, g.Height)
        h.Dispose()
        g.Dispose()

        Return f
    End Function
End Class

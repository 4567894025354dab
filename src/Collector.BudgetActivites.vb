' Manages budget activities stored as rows of the Timbres table marked with Annee = 1002, through
' the shared BddTimbres connection to the Access file. Maj_ListeActivités loads these rows into a
' seven-column grid and rebuilds four running totals. The grid edit handlers then adjust those
' totals in place, using the old cell value that CellBeginEdit saves in Champ(1). Column 2 holds
' the activity type, and the words "Revenu", "Dépense" or "Depense" in it decide which totals the
' row's price (column 5) and cote (column 6) feed. Handlers that write inside a transaction
' dispose the shared connection through Using, so they must open a new one before anything else
' queries it.
Imports System
Imports System.IO.Directory
Imports System.IO.Path
Imports System.IO.StreamWriter
Imports System.IO.File
Imports System.IO.FileStream
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports Microsoft.Win32
Imports System.Net.Mail
Imports System.IO.Compression
Imports ICSharpCode.SharpZipLib.Zip


Partial Public Class Collector
    Inherits System.Windows.Forms.Form


#Region "Partie Activités"

''' <summary>
''' Rebuilds the grid from scratch and recomputes every total from the loaded rows, so callers can
''' use it to resynchronise the grid and totals after any database change.
''' </summary>
Private Sub Maj_ListeActivités()

        Dim Cde As OleDbCommand = BddTimbres.CreateCommand
        ' Reader columns 0 to 8 follow this SELECT order, and the grid uses them as 0 key, 8 date,
        ' 3 type, 4 description, 7 observation, 5 price and 6 cote.
        Cde.CommandText = "SELECT Clef, Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, Observation, DateEmission " &
                          "FROM Timbres WHERE (Annee = 1002) ORDER BY DateEmission"

        Dim Reader As OleDbDataReader = Cde.ExecuteReader

        DataGrid_Activités.Rows.Clear()
        Dim Compte As Integer = 0
        ' All seven accumulators start at zero. Only the four revenue, expense and cote totals are
        ' summed in the loop below.
        Valeur_Totale = 0
        Nb_Total_Réf = 0
        Nb_Total_Oblitérés = 0
        Revenus_Totaux = 0
        Dépenses_Totales = 0
        Cote_Achats = 0
        Cote_Ventes = 0
        DataGrid_Activités.ColumnCount = 7

        ' Read returns a Boolean, and True converts to -1, so the loop runs while rows remain.
        While Reader.Read <> 0

            ' The grid grows one row at a time, so row Compte exists before its cells are written.
            DataGrid_Activités.RowCount = Compte + 1

            DataGrid_Activités.Item(0, Compte).Value = Reader.GetValue(0)
            ' Keeps only the first ten characters of the stored date, which drops any time part.
            DataGrid_Activités.Item(1, Compte).Value = Microsoft.VisualBasic.Left(Reader.GetValue(8), 10)
            DataGrid_Activités.Item(1, Compte).ReadOnly = False

            DataGrid_Activités.Item(2, Compte).Value = Reader.GetValue(3)
            If IsDBNull(DataGrid_Activités.Item(2, Compte).Value) Then DataGrid_Activités.Item(2, Compte).Value = ""

            DataGrid_Activités.Item(2, Compte).ReadOnly = False

            DataGrid_Activités.Item(3, Compte).Value = Reader.GetValue(4)
            If IsDBNull(DataGrid_Activités.Item(3, Compte).Value) Then DataGrid_Activités.Item(3, Compte).Value = ""
            DataGrid_Activités.Item(3, Compte).ReadOnly = False

            DataGrid_Activités.Item(4, Compte).Value = Reader.GetValue(7)
            If IsDBNull(DataGrid_Activités.Item(4, Compte).Value) Then DataGrid_Activités.Item(4, Compte).Value = ""
            DataGrid_Activités.Item(4, Compte).ReadOnly = False

            ' A null price is shown as 0 formatted as currency, so the totals below always get a
            ' number to add.
            DataGrid_Activités.Item(5, Compte).Value = FormatCurrency(If(IsDBNull(Reader.GetValue(5)), 0, Reader.GetValue(5)), 2, , True, True)
            DataGrid_Activités.Item(5, Compte).ReadOnly = False

            ' The formatted currency text is converted back to a number when it is added, so the
            ' totals follow exactly what the grid shows.
            If InStr(DataGrid_Activités.Item(2, Compte).Value, "Revenu") Then Revenus_Totaux += DataGrid_Activités.Item(5, Compte).Value

            ' InStr returns a position or 0, and the bitwise Or of two positions is nonzero
            ' exactly when either spelling is found. A type containing both "Revenu" and "Dépense"
            ' counts in both totals.
            If InStr(DataGrid_Activités.Item(2, Compte).Value, "Dépense") Or InStr(DataGrid_Activités.Item(2, Compte).Value, "Depense") Then _
                   Dépenses_Totales += DataGrid_Activités.Item(5, Compte).Value

            DataGrid_Activités.Item(6, Compte).Value = FormatCurrency(If(IsDBNull(Reader.GetValue(6)), 0, Reader.GetValue(6)), 2, , True, True)
            DataGrid_Activités.Item(6, Compte).ReadOnly = False

            If InStr(DataGrid_Activités.Item(2, Compte).Value, "Dépense") Or InStr(DataGrid_Activités.Item(2, Compte).Value, "Depense") Then Cote_Achats += DataGrid_Activités.Item(6, Compte).Value
            If InStr(DataGrid_Activités.Item(2, Compte).Value, "Revenu") Then Cote_Ventes += DataGrid_Activités.Item(6, Compte).Value

            Compte += 1
        End While
        Reader.Close()
        DataGrid_Activités.Focus()

    End Sub

''' <summary>
''' When focus leaves the combo, the typed type is added if it is new and not empty, then every
''' distinct non-empty type already stored is merged in. Items are only ever added, never removed.
''' </summary>
Private Sub ComboBox_Activités_Leave(sender As Object, e As System.EventArgs) Handles ComboBox_Activités.Leave

        Dim Cde As OleDbCommand = BddTimbres.CreateCommand
        Cde.CommandText = "SELECT DISTINCT ValeurCouleur " &
                            "FROM Timbres " &
                            "WHERE (Clef > 0) AND (Annee = 1002) AND (ValeurCouleur IS NOT NULL) AND (ValeurCouleur <> '') " &
                            "ORDER BY ValeurCouleur"
        Dim Reader As OleDbDataReader = Cde.ExecuteReader

        If ComboBox_Activités.Items.IndexOf(ComboBox_Activités.Text) = -1 And ComboBox_Activités.Text <> "" Then ComboBox_Activités.Items.Add(ComboBox_Activités.Text)
        While Reader.Read <> 0
            If IsDBNull(Reader.GetValue(0)) = False And ComboBox_Activités.Items.IndexOf(Reader.GetValue(0)) = -1 Then ComboBox_Activités.Items.Add(Reader.GetValue(0))
        End While
        Reader.Close()

    End Sub

''' <summary>
''' Same merge as the activity combo, applied to stored descriptions.
''' </summary>
Private Sub ComboBox_Produits_Leave(sender As Object, e As System.EventArgs) Handles ComboBox_Produits.Leave

        Dim Cde As OleDbCommand = BddTimbres.CreateCommand
        Cde.CommandText = "SELECT DISTINCT Description " &
                            "FROM Timbres " &
                            "WHERE (Clef > 0) AND (Annee = 1002) AND (Description IS NOT NULL) AND (Description <> '') " &
                            "ORDER BY Description"
        Dim Reader As OleDbDataReader = Cde.ExecuteReader

        If ComboBox_Produits.Items.IndexOf(ComboBox_Produits.Text) = -1 And ComboBox_Produits.Text <> "" Then ComboBox_Produits.Items.Add(ComboBox_Produits.Text)
        While Reader.Read <> 0
            If IsDBNull(Reader.GetValue(0)) = False And ComboBox_Produits.Items.IndexOf(Reader.GetValue(0)) = -1 Then ComboBox_Produits.Items.Add(Reader.GetValue(0))
        End While
        Reader.Close()

    End Sub


''' <summary>
''' Saves the cell's value before editing, with null turned into "", along with the row key and the
''' column. CellEndEdit needs these to build the UPDATE, compute total deltas and restore the cell
''' on failure.
''' </summary>
Private Sub DataGrid_Activités_CellBeginEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGrid_Activités.CellBeginEdit

    If IsDBNull(DataGrid_Activités.CurrentCell.Value) Then DataGrid_Activités.CurrentCell.Value = ""
    Champ(1) = DataGrid_Activités.CurrentCell.Value
    Clef_Lue = DataGrid_Activités.Item(0, DataGrid_Activités.CurrentCell.RowIndex).Value
    CptChamp = DataGrid_Activités.CurrentCell.ColumnIndex
    ColonneEditionGrid = DataGrid_Activités.CurrentCell.ColumnIndex

End Sub

''' <summary>
''' Also records the column on a plain click or cell entry, so CptChamp matches the cell that
''' CellEndEdit will save.
''' </summary>
Private Sub DataGrid_Activités_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid_Activités.CellEnter, DataGrid_Activités.CellClick
    If DataGrid_Activités.Rows.Count = 0 Then Exit Sub
    With DataGrid_Activités.CurrentRow.DefaultCellStyle
        .Font = New Font(DataGrid_Activités.Font.FontFamily, 9, FontStyle.Bold)
    End With

    CptChamp = DataGrid_Activités.CurrentCell.ColumnIndex

End Sub

''' <summary>
''' Writes the one edited cell back to its column of the record and keeps the totals consistent
''' without reloading the grid.
''' </summary>
Private Sub DataGrid_Activités_CellEndEdit(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid_Activités.CellEndEdit

        Dim RequeteBddTimbres As OleDbCommand = BddTimbres.CreateCommand
        Dim rw, cl

        rw = DataGrid_Activités.CurrentCell.RowIndex
        cl = DataGrid_Activités.CurrentCell.ColumnIndex

        ' Using disposes BddTimbres at End Using, which is why a new connection is created after
        ' the block.
        Using (BddTimbres)

            ConnectBddTimbres = BddTimbres.BeginTransaction

            RequeteBddTimbres.Connection = BddTimbres
            RequeteBddTimbres.Transaction = ConnectBddTimbres
            ' The totals as they were, put back if the database refuses the change.
            Dim Totaux_Avant() As Double = {Revenus_Totaux, Dépenses_Totales, Cote_Achats, Cote_Ventes}

        Try

            ' The branch is chosen by the column saved when editing began. Columns 1 to 6 map to
            ' DateEmission, ValeurCouleur, Description, Observation, CoteNeuf and CoteOblitere.
            If CptChamp = 1 Then
                Champ(2) = DataGrid_Activités.CurrentCell.Value
                ' Text that is not a date is replaced by today's date rather than rejected.
                If Not IsDate(Champ(2)) Then
                    Champ(2) = Today
                    Champ(2) = CDate(Champ(2))
                Else
                    Champ(2) = CDate(DataGrid_Activités.CurrentCell.Value)
                End If
                RequeteBddTimbres.CommandText = "UPDATE Timbres SET DateEmission = '" & Champ(2) & "' WHERE Clef =" & Str(Clef_Lue)
            End If

            If CptChamp = 2 Then
                Champ(2) = GetStringSQL(DataGrid_Activités.CurrentCell.Value)
                RequeteBddTimbres.CommandText = "UPDATE Timbres SET ValeurCouleur = " & Champ(2) & " WHERE Clef = " & Str(Clef_Lue)

                ' The row's price and cote leave the totals of the old type, kept in Champ(1), for
                ' those of the new type.
                Dim Prix = GetEuro(DataGrid_Activités.Item(5, rw).Value), Cote = GetEuro(DataGrid_Activités.Item(6, rw).Value)
                ' Example: a row priced 10 with cote 15 whose type changes from "Dépense achat" to
                ' "Revenu vente" loses 10 from Dépenses_Totales and 15 from Cote_Achats, then adds
                ' 10 to Revenus_Totaux and 15 to Cote_Ventes.
                If InStr(Champ(1), "Dépense") Or InStr(Champ(1), "Depense") Then Dépenses_Totales -= Prix : Cote_Achats -= Cote
                If InStr(Champ(1), "Revenu") Then Revenus_Totaux -= Prix : Cote_Ventes -= Cote
                If InStr(DataGrid_Activités.CurrentCell.Value, "Dépense") Or InStr(DataGrid_Activités.CurrentCell.Value, "Depense") Then Dépenses_Totales += Prix : Cote_Achats += Cote
                If InStr(DataGrid_Activités.CurrentCell.Value, "Revenu") Then Revenus_Totaux += Prix : Cote_Ventes += Cote
            End If

            If CptChamp = 3 Then
                Champ(2) = GetStringSQL(DataGrid_Activités.CurrentCell.Value)
                RequeteBddTimbres.CommandText = "UPDATE Timbres SET Description = " & Champ(2) & " WHERE Clef = " & Str(Clef_Lue)
            End If

            If CptChamp = 4 Then
                Champ(2) = GetStringSQL(DataGrid_Activités.CurrentCell.Value)
                RequeteBddTimbres.CommandText = "UPDATE Timbres SET Observation = " & Champ(2) & " WHERE Clef = " & Str(Clef_Lue)
            End If

            If CptChamp = 5 Then
                Dim Res
                Res = DataGrid_Activités.CurrentCell.Value
                ' A dot becomes a comma, so "12.5" is read as 12,5. Text that is not numeric
                ' becomes 0, and so does a negative value, so the stored price is never below
                ' zero.
                Res = Res.ToString.Replace(".", ",")
                If IsNumeric(Res) = False Then Res = 0
                If Res < 0 Then Res = 0
                Champ(2) = GetDoubleSQL(Res)
                DataGrid_Activités.CurrentCell.Value = GetEuro(Res)
                RequeteBddTimbres.CommandText = "UPDATE Timbres SET CoteNeuf = " & Champ(2) & " WHERE Clef = " & Str(Clef_Lue)

                Dim rc, rr
                ' Price is column 5, so column 5 - 3 = 2 is the type cell of the same row.
                rc = DataGrid_Activités.CurrentCell.ColumnIndex - 3
                rr = DataGrid_Activités.CurrentCell.RowIndex
                ' Only the difference is applied. A price raised from 10 to 25 on an expense row
                ' adds 15 to Dépenses_Totales.
                If InStr(DataGrid_Activités.Item(rc, rr).Value, "Dépense") Or InStr(DataGrid_Activités.Item(rc, rr).Value, "Depense") Then Dépenses_Totales = Dépenses_Totales + GetEuro(Champ(2)) - GetEuro(Champ(1))
                If InStr(DataGrid_Activités.Item(rc, rr).Value, "Revenu") Then Revenus_Totaux = Revenus_Totaux + GetEuro(Champ(2)) - GetEuro(Champ(1))
            End If

            If CptChamp = 6 Then
                Dim Res
                Res = DataGrid_Activités.CurrentCell.Value
                Res = Res.ToString.Replace(".", ",")
                If IsNumeric(Res) = False Then Res = 0
                If Res < 0 Then Res = 0
                Champ(2) = GetDoubleSQL(Res)
                DataGrid_Activités.CurrentCell.Value = GetEuro(Res)
                RequeteBddTimbres.CommandText = "UPDATE Timbres SET CoteOblitere = " & Champ(2) & " WHERE Clef = " & Str(Clef_Lue)

                Dim rc, rr
                ' Cote is column 6, so 6 - 4 again points to the type column 2.
                rc = DataGrid_Activités.CurrentCell.ColumnIndex - 4
                rr = DataGrid_Activités.CurrentCell.RowIndex
                ' Cote changes move Cote_Achats or Cote_Ventes by new minus old, and the revenue
                ' and expense totals stay as they are.
                If InStr(DataGrid_Activités.Item(rc, rr).Value, "Dépense") Or InStr(DataGrid_Activités.Item(rc, rr).Value, "Depense") Then Cote_Achats = Cote_Achats + GetEuro(Champ(2)) - GetEuro(Champ(1))
                If InStr(DataGrid_Activités.Item(rc, rr).Value, "Revenu") Then Cote_Ventes = Cote_Ventes + GetEuro(Champ(2)) - GetEuro(Champ(1))
            End If

            ' For a column outside 1 to 6 no command text is set, so this call throws and the
            ' catch path runs.
            RequeteBddTimbres.ExecuteNonQuery()

            ConnectBddTimbres.Commit()
            BddTimbres.Close()

        Catch ex As Exception
            BddTimbres.Close()
            ' Puts back the value saved at CellBeginEdit, and the next line restores the totals,
            ' so the grid and the totals again match the unchanged record.
            DataGrid_Activités.Item(cl, rw).Value = Champ(1)
            Revenus_Totaux = Totaux_Avant(0) : Dépenses_Totales = Totaux_Avant(1) : Cote_Achats = Totaux_Avant(2) : Cote_Ventes = Totaux_Avant(3)
            MsgBox("La modification de l'activité n'a pas été enregistrée." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Modifier une activité")
        End Try

        End Using

        ' Replaces the connection disposed by Using, so later queries through BddTimbres find it
        ' open.
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()

        ' Runs only after the reopen, whether or not the update succeeded.
        Maj_Activité()
        Maj_BilanActivité()
        AModifier = False

    End Sub

''' <summary>
''' Deletes the current row's record directly, without a transaction, then reloads the grid so the
''' totals are recomputed without the deleted row.
''' </summary>
Private Sub SupprActivité()

    If DataGrid_Activités.RowCount = 0 Then Exit Sub

    Clef_Lue = DataGrid_Activités.Item(0, DataGrid_Activités.CurrentCell.RowIndex).Value
    Dim RequeteBddTimbres As OleDbCommand = BddTimbres.CreateCommand
    RequeteBddTimbres.CommandText = "DELETE FROM Timbres WHERE Clef = " & Str(Clef_Lue)
    RequeteBddTimbres.ExecuteNonQuery()

    Maj_ListeActivités()
    Maj_BilanActivité()
    Maj_Activité()

    AModifier = False

    End Sub

''' <summary>
''' Overwrites every activity field of the selected record with the form controls' values in one
''' transactional UPDATE. Numero and Annee are rewritten so the record stays marked as an activity.
''' </summary>
Private Sub Bouton_ModActivité_Click(sender As System.Object, e As System.EventArgs) Handles Bouton_ModActivité.Click

        If DataGrid_Activités.Rows.Count = 0 Then Exit Sub

        Dim rw
        ' The row position is kept because Maj_ListeActivités clears and refills the grid below.
        rw = DataGrid_Activités.CurrentCell.RowIndex

        Champ(1) = "ACTIVITE"
        Champ(2) = "1002"
        Champ(3) = GetStringSQL(ComboBox_Activités.Text)                    ' ValeurCouleur
        Champ(4) = GetStringSQL(ComboBox_Produits.Text)                     ' Description
        Champ(5) = GetDoubleSQL(TextBox_Prix.Text)                          ' CoteNeuf
        Champ(6) = GetDoubleSQL(TextBox_CoteActivité.Text)                  ' CoteOblitere
        Champ(10) = GetStringSQL(TextBox_ObsActivité.Text)                  ' Observation
        Champ(11) = GetStringPays("France")                                 ' Pays
        ' The start of the calendar selection becomes the activity date.
        Champ(12) = GetStringSQL(Calendrier.SelectionRange.Start)           ' DateEmission

        Clef_Lue = DataGrid_Activités.Item(0, DataGrid_Activités.CurrentCell.RowIndex).Value

        Using (BddTimbres)

            Try

                ConnectBddTimbres = BddTimbres.BeginTransaction

                RequeteBddTimbres.Connection = BddTimbres
                RequeteBddTimbres.Transaction = ConnectBddTimbres

                RequeteBddTimbres.CommandText = "UPDATE Timbres " &
                    "SET Numero = '" & Champ(1) & "',Annee = 1002, " &
                    "ValeurCouleur = " & Champ(3) & ", " &
                    "Description = " & Champ(4) & ", " &
                    "Observation = " & Champ(10) & ", " &
                    "CoteNeuf = " & Champ(5) & ", " &
                    "CoteOblitere = " & Champ(6) & ", " &
                    "Pays = " & Champ(11) & ", " &
                    "DateEmission = " & Champ(12) & " " &
                    "WHERE Clef = " & Str(Clef_Lue)

                RequeteBddTimbres.ExecuteNonQuery()
                ConnectBddTimbres.Commit()
                BddTimbres.Close()

            Catch ex As Exception
                BddTimbres.Close()
                MsgBox("La modification de l'activité n'a pas pu être enregistrée." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Erreur d'enregistrement")
            End Try

        End Using

        ' Opens a new connection, since the Using block disposed the previous one.
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()

        ' These cell writes are overwritten by the reload below, which also shows database values
        ' again if the UPDATE failed.
        DataGrid_Activités.Item(2, DataGrid_Activités.CurrentCell.RowIndex).Value = ComboBox_Activités.Text
        DataGrid_Activités.Item(3, DataGrid_Activités.CurrentCell.RowIndex).Value = ComboBox_Produits.Text
        DataGrid_Activités.Item(4, DataGrid_Activités.CurrentCell.RowIndex).Value = TextBox_ObsActivité.Text
        If IsNumeric(TextBox_Prix.Text) Then
            DataGrid_Activités.Item(5, DataGrid_Activités.CurrentCell.RowIndex).Value = GetEuro(TextBox_Prix.Text)
        Else
            DataGrid_Activités.Item(5, DataGrid_Activités.CurrentCell.RowIndex).Value = ""
        End If
        If IsNumeric(TextBox_CoteActivité.Text) Then
            DataGrid_Activités.Item(6, DataGrid_Activités.CurrentCell.RowIndex).Value = GetEuro(TextBox_CoteActivité.Text)
        Else
            DataGrid_Activités.Item(6, DataGrid_Activités.CurrentCell.RowIndex).Value = ""
        End If
        ' The first ten characters of the date shown in the grid.
        DataGrid_Activités.Item(1, DataGrid_Activités.CurrentCell.RowIndex).Value = Microsoft.VisualBasic.Left(Calendrier.SelectionRange.Start, 10)

        ' A full reload recomputes the totals from the saved values.
        Maj_ListeActivités()
        ' Reselects the same row position. Because rows are ordered by date, this may now be a
        ' different record.
        DataGrid_Activités.Item(1, rw).Selected() = True

        Maj_Activité()
        Maj_BilanActivité()

        AModifier = False

    End Sub

''' <summary>
''' After an edit, undoes the grid's automatic move to the next row, then refreshes the activity
''' views on every selection change.
''' </summary>
Private Sub DataGrid_Activités_SelectionChanged(sender As Object, e As System.EventArgs) Handles DataGrid_Activités.SelectionChanged

    If ModeEditionGrid = True Then
        Dim rw, cl
        rw = DataGrid_Activités.CurrentCell.RowIndex
        cl = DataGrid_Activités.CurrentCell.ColumnIndex
        ' Example: after editing column 3 at row 4, Enter moves to row 5 column 3, so the same
        ' column gives 5 - 1 = 4, back on the edited row. Tab moves to column 4 row 4, so the
        ' changed column gives 4 + 1 - 1 = 4, and the selection stays there. On row 0, -1 is
        ' clamped to 0.
        If cl <> ColonneEditionGrid And rw <> 0 Then rw += 1
        rw -= 1
        If rw = -1 Then rw = 0
        ' The flag is cleared before setting CurrentCell, which raises SelectionChanged again, so
        ' the adjustment is not applied twice.
        ModeEditionGrid = False
        DataGrid_Activités.CurrentCell = DataGrid_Activités.Rows(rw).Cells(cl)
    End If

    Maj_Activité()
    Maj_BilanActivité()

    AModifier = False

End Sub
#End Region

End Class

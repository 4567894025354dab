' Saves inline edits made in the DataGrid_Listes grid to the Timbres table, one column at a time.
' Entering a cell makes its row bold and stores the old value, the row key from column 0 and the
' column index in the shared fields Champ(1), Clef_Lue and CptChamp. Starting an edit turns
' numeric values into text. Ending the edit relies on those fields: CptChamp selects a branch that
' cleans the typed value, writes it back to the cell and builds one UPDATE keyed by Clef_Lue
' inside a transaction. It then commits, opens a fresh connection, recomputes column 13 and
' refreshes the result text, so CellEnter must have run on the same cell first.
Imports Microsoft
Imports System.Data.OleDb
Imports Outils.Strings
Imports Outils.Fichiers
Imports Outils.Utile
Imports System.Net.Mail
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports ADOX
Imports DAO
Imports System.DirectoryServices

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "
#End Region

    ''' <summary>
    ''' Despite its name, this handler runs on CellEnter, so the key and column index are already
    ''' stored before any edit starts.
    ''' </summary>
    Private Sub DataGrid_Listes_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid_Listes.CellEnter
        If DataGrid_Listes.SelectedCells.Count = 0 Then Exit Sub
        With DataGrid_Listes.CurrentRow.DefaultCellStyle 'rend la ligne en gras
            ' The row keeps this 8-point bold style; this handler never resets it when the row is
            ' left.
            .Font = New Font(DataGrid_Listes.Font.FontFamily, 8, FontStyle.Bold)
        End With
        ' On a read-only cell only the bold style is applied, and Champ(1), Clef_Lue and CptChamp
        ' keep the values from the last editable cell.
        If DataGrid_Listes.CurrentCell.ReadOnly = True Then Exit Sub

        Champ(1) = DataGrid_Listes.CurrentCell.Value
        Clef_Lue = DataGrid_Listes.Item(0, DataGrid_Listes.CurrentCell.RowIndex).Value
        CptChamp = DataGrid_Listes.CurrentCell.ColumnIndex
    End Sub
    ''' <summary>
    ''' Sous Mono, le texte tapé est converti dans le type de la valeur de la cellule (Double ou
    ''' Decimal pour les cotes et les nombres) : « 2.75 » ou « abc » y est refusé avant CellEndEdit.
    ''' Comme sous .NET, où une colonne texte sans type prend le texte tel quel, la valeur passe en
    ''' texte au début de la saisie ; CellEndEdit la convertit.
    ''' </summary>
    Private Sub DataGrid_Listes_Début_Saisie(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGrid_Listes.CellBeginEdit
        If IsNumeric(DataGrid_Listes.CurrentCell.Value) Then DataGrid_Listes.CurrentCell.Value = CStr(DataGrid_Listes.CurrentCell.Value)
    End Sub
    ''' <summary>
    ''' Only columns 3 to 12, 14 and 18 have branches. Every branch reads the cell as the user left
    ''' it, rewrites the cell in its normalised form and sets Requete.CommandText, which the single
    ''' ExecuteNonQuery below then runs.
    ''' </summary>
    Private Sub DataGrid_Listes_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGrid_Listes.CellEndEdit
        Dim Requete As OleDb.OleDbCommand = BddTimbres.CreateCommand
        ' Both prices are read before any branch changes the row, so the quantity branches value
        ' the stock at the prices already shown in columns 5 and 6.
        Dim CoteNeuf As Object = Val(GetDoubleSQL(DataGrid_Listes.Item(5, DataGrid_Listes.CurrentCell.RowIndex).Value))
        Dim CoteOblitere As Object = Val(GetDoubleSQL(DataGrid_Listes.Item(6, DataGrid_Listes.CurrentCell.RowIndex).Value))
        ' GridMofif and AlbumsModif become True only in the branches below, so other code can tell
        ' that this edit changed data.
        GridMofif = False
        Dim Valeur As Double

        Using BddTimbres
            ' Every statement below runs in this one transaction, so the optional second UPDATE of
            ' Valeur is committed together with the first one.
            ConnectBddTimbres = BddTimbres.BeginTransaction
            Requete.Connection = BddTimbres
            Requete.Transaction = ConnectBddTimbres

            Try
                ' Free-text columns are passed through GetStringSQL and put straight into the
                ' statement, with no change to the cell.
                If CptChamp = 3 Then 'ValeurCouleur
                    GridMofif = True
                    AlbumsModif = True
                    Champ(2) = GetStringSQL(DataGrid_Listes.CurrentCell.Value)
                    Requete.CommandText = "UPDATE Timbres SET ValeurCouleur = " & Champ(2) & " WHERE Clef = " & Str(Clef_Lue)
                End If
                If CptChamp = 4 Then 'Description
                    GridMofif = True
                    AlbumsModif = True
                    Champ(2) = GetStringSQL(DataGrid_Listes.CurrentCell.Value)
                    Requete.CommandText = "UPDATE Timbres SET Description = " & Champ(2) & " WHERE Clef = " & Str(Clef_Lue)
                End If
                ' Prices (columns 5, 6 and 7) share the same cleanup. A dot becomes a comma, so
                ' "2.75" is tested as "2,75". A value that is not numeric, such as "abc", and a
                ' negative value, such as "-3", both become 0. The cell then gets the Decimal
                ' value back.
                If CptChamp = 5 Then 'CoteNeuf
                    GridMofif = True
                    AlbumsModif = True
                    Dim Saisie = DataGrid_Listes.CurrentCell.Value
                    Saisie = Saisie.ToString.Replace(".", ",")
                    If Not IsNumeric(Saisie) Then Saisie = 0
                    If Saisie < 0 Then Saisie = 0
                    Champ(2) = GetDoubleSQL(Saisie)
                    DataGrid_Listes.CurrentCell.Value = CDec(Saisie)
                    Requete.CommandText = "UPDATE Timbres SET CoteNeuf = " & Champ(2) & " WHERE Clef = " & Str(Clef_Lue)
                End If
                If CptChamp = 6 Then 'CoteOblitere
                    GridMofif = True
                    AlbumsModif = True
                    Dim Saisie = DataGrid_Listes.CurrentCell.Value
                    Saisie = Saisie.ToString.Replace(".", ",")
                    If Not IsNumeric(Saisie) Then Saisie = 0
                    If Saisie < 0 Then Saisie = 0
                    Champ(2) = GetDoubleSQL(Saisie)
                    DataGrid_Listes.CurrentCell.Value = CDec(Saisie)
                    Requete.CommandText = "UPDATE Timbres SET CoteOblitere = " & Champ(2) & " WHERE Clef = " & Str(Clef_Lue)
                End If
                If CptChamp = 7 Then 'Valeur
                    GridMofif = True
                    AlbumsModif = True
                    Dim Saisie = DataGrid_Listes.CurrentCell.Value
                    Saisie = Saisie.ToString.Replace(".", ",")
                    If Not IsNumeric(Saisie) Then Saisie = 0
                    If Saisie < 0 Then Saisie = 0
                    Champ(2) = GetDoubleSQL(Saisie)
                    DataGrid_Listes.CurrentCell.Value = CDec(Saisie)
                    Requete.CommandText = "UPDATE Timbres SET Valeur = " & Champ(2) & " WHERE Clef = " & Str(Clef_Lue)
                End If
                ' Apostrophes are removed and the result is trimmed, so "12'" is stored as "12".
                ' The text "NULL" and empty input both leave the cell empty.
                If CptChamp = 8 Then 'Page
                    GridMofif = True
                    AlbumsModif = True
                    Champ(2) = DataGrid_Listes.CurrentCell.Value
                    If Champ(2) <> Nothing Then Champ(2) = Trim(Champ(2).Replace("'", ""))
                    DataGrid_Listes.CurrentCell.Value = Champ(2)
                    If Champ(2) = "NULL" Or Champ(2) = "" Then DataGrid_Listes.CurrentCell.Value = ""
                    Requete.CommandText = "UPDATE Timbres SET Page = " + GetStringSQL(Champ(2)) + " WHERE Clef = " + Str(Clef_Lue)
                End If
                ' The format is width x height, separated by a lowercase "x" (InStr is binary, so
                ' "25X30" is not split and is cleared). "25.5x30" gives Val values 25.5 and 30 and
                ' is stored as "25x30". "0x30", "350x30" and input with no "x" all give an empty
                ' value, because either side is then 0 or above 300.
                If CptChamp = 9 Then 'Dim2
                    GridMofif = True
                    AlbumsModif = True
                    Champ(2) = DataGrid_Listes.CurrentCell.Value
                    If Champ(2) <> Nothing Then Champ(2) = Trim(DataGrid_Listes.CurrentCell.Value.replace("&", ""))
                    ' dim1 and dim2 default to "0", so input without a separator fails the range
                    ' test below and is cleared.
                    Dim SF As Object = InStr(1, Champ(2), "x", CompareMethod.Binary), dim1 = "0", dim2 = "0"
                    If SF > 0 Then
                        dim1 = Mid(Champ(2), 1, SF - 1)
                        dim2 = Mid(Champ(2), SF + 1, 20)
                    End If
                    If (Val(dim1) <= 0 Or Val(dim2) <= 0 Or Val(dim1) > 300 Or Val(dim2) > 300) Then
                        Champ(2) = ""
                    Else
                        Champ(2) = Int(Val(dim1)) & "x" & Int(Val(dim2))
                    End If
                    Requete.CommandText = "UPDATE Timbres SET Numero2 = " + GetStringSQL(Champ(2).ToLower) + " WHERE Clef = " + Str(Clef_Lue)
                    DataGrid_Listes.CurrentCell.Value = Champ(2).Replace("'", "").Replace("NULL", "").ToLower
                End If
                ' This branch works like the previous one, but the limits are 225 for the first
                ' number and 297 for the second, so "230x100" is cleared while "200x290" is kept.
                If CptChamp = 10 Then 'Dim3
                    GridMofif = True
                    AlbumsModif = True
                    Champ(2) = DataGrid_Listes.CurrentCell.Value
                    If Champ(2) <> Nothing Then Champ(2) = Trim(DataGrid_Listes.CurrentCell.Value.replace("&", ""))
                    Dim SF As Object = InStr(1, Champ(2), "x", CompareMethod.Binary), dim1 = "0", dim2 = "0"
                    If SF > 0 Then
                        dim1 = Mid(Champ(2), 1, SF - 1)
                        dim2 = Mid(Champ(2), SF + 1, 20)
                    End If
                    If (Val(dim1) <= 0 Or Val(dim2) <= 0 Or Val(dim1) > 225 Or Val(dim2) > 297) Then
                        Champ(2) = ""
                    Else
                        Champ(2) = Int(Val(dim1)) & "x" & Int(Val(dim2))
                    End If
                    Requete.CommandText = "UPDATE Timbres SET Numero3 = " + GetStringSQL(Champ(2).ToLower) + " WHERE Clef = " + Str(Clef_Lue)
                    DataGrid_Listes.CurrentCell.Value = Champ(2).Replace("'", "").Replace("NULL", "").ToLower
                End If
                ' Val reads only a dot as the decimal sign, so after the dot-to-comma swap
                ' Val("2,5") is 2. Fix then drops any fraction, and zero or negative input is
                ' stored as 0 and shown in red.
                If CptChamp = 11 Then 'NbNeuf
                    GridMofif = True
                    AlbumsModif = True
                    ' Col_Autre holds the column index of the other quantity column and Ligne_Cour
                    ' the row index.
                    Dim Col_Autre = DataGrid_Listes.CurrentCell.ColumnIndex + 1
                    Dim Ligne_Cour = DataGrid_Listes.CurrentCell.RowIndex
                    Dim Saisie = DataGrid_Listes.CurrentCell.Value.ToString.Replace(".", ",").Replace("&", "")
                    If Val(Saisie) <= 0 Then Champ(2) = "0" : DataGrid_Listes.CurrentCell.Value = 0 Else Champ(2) = Fix(Val(DataGrid_Listes.CurrentCell.Value.ToString.Replace(".", ",")))
                    Champ(3) = Fix(Val(DataGrid_Listes(Col_Autre, Ligne_Cour).Value.ToString.Replace(".", ",")))
                    DataGrid_Listes.CurrentCell.Value = CDec(Champ(2)) 'NbNeuf
                    DataGrid_Listes(Col_Autre, Ligne_Cour).Value = CDec(Champ(3)) 'NbOblitere
                    If Champ(2) = "0" Then DataGrid_Listes(11, Ligne_Cour).Style.ForeColor = Color.Red Else DataGrid_Listes(11, Ligne_Cour).Style.ForeColor = Color.Green
                    ' Example: with 2 in NbNeuf at a CoteNeuf of 1.5 and 1 in NbOblitere at a
                    ' CoteOblitere of 0.5, Total is 3 and Valeur is 2×1.5 + 1×0.5 = 3.5. Valeur is
                    ' saved only in the DISPO case below.
                    Dim Total As Object = Val(Champ(3)) + Val(Champ(2))
                    Valeur = Val(Champ(2)) * CoteNeuf + Val(Champ(3)) * CoteOblitere
                    Requete.CommandText = "UPDATE Timbres SET NbOblitere = " & Champ(3) & ", NbTbrTotal = " & CStr(Total) & " WHERE Clef = " & Str(Clef_Lue)
                End If
                ' This branch mirrors column 11, with Champ(2) now holding NbOblitere and Champ(3)
                ' the NbNeuf read from the column to its left.
                If CptChamp = 12 Then 'NbOblitere
                    GridMofif = True
                    AlbumsModif = True
                    Dim Col_Autre = DataGrid_Listes.CurrentCell.ColumnIndex - 1
                    Dim Ligne_Cour = DataGrid_Listes.CurrentCell.RowIndex
                    Dim Saisie = DataGrid_Listes.CurrentCell.Value.ToString.Replace(".", ",").Replace("&", "")
                    If Val(Saisie) <= 0 Then Champ(2) = "0" : DataGrid_Listes.CurrentCell.Value = 0 Else Champ(2) = Fix(Val(DataGrid_Listes.CurrentCell.Value.ToString.Replace(".", ",")))
                    Champ(3) = Fix(Val(DataGrid_Listes(Col_Autre, Ligne_Cour).Value.ToString.Replace(".", ",")))
                    DataGrid_Listes.CurrentCell.Value = CDec(Champ(2)) 'NbOblitere
                    DataGrid_Listes(Col_Autre, Ligne_Cour).Value = CDec(Champ(3)) 'NbNeuf
                    If Champ(2) = "0" Then DataGrid_Listes(12, Ligne_Cour).Style.ForeColor = Color.Red Else DataGrid_Listes(12, Ligne_Cour).Style.ForeColor = Color.Green
                    Dim Total As Object = Val(Champ(3)) + Val(Champ(2))
                    Valeur = Val(Champ(3)) * CoteNeuf + Val(Champ(2)) * CoteOblitere
                    Requete.CommandText = "UPDATE Timbres SET NbOblitere = " & Champ(2) & ", NbTbrTotal = " & CStr(Total) & " WHERE Clef = " & Str(Clef_Lue)
                End If
                ' Any non-blank input becomes "X" and blank input becomes empty, so column 14 only
                ' ever holds "X" or "".
                If CptChamp = 14 Then 'Acheté
                    GridMofif = True
                    AlbumsModif = True
                    If Trim(DataGrid_Listes.CurrentCell.Value) <> "" Then DataGrid_Listes.CurrentCell.Value = "X" Else DataGrid_Listes.CurrentCell.Value = ""
                End If
                ' Utilisateur3 is rebuilt from the flags. The first letter is S if column 14 is
                ' marked, then a fixed X, then V for column 16 and A for column 15, each X when
                ' the column is not marked. For example, with columns 14 and 15 marked and an old
                ' value "XXXXab", the result is "SXXA" plus "ab", giving "SXXAab".
                If CptChamp = 14 Then 'Acheté, Voeage, suggéré  Utilisateur3
                    Dim NewValeur As String
                    If DataGrid_Listes.Item(14, DataGrid_Listes.CurrentCell.RowIndex).Value = "X" Then NewValeur = "S" Else NewValeur = "X"
                    NewValeur = NewValeur & "X"
                    If DataGrid_Listes.Item(16, DataGrid_Listes.CurrentCell.RowIndex).Value = "X" Then NewValeur = NewValeur & "V" Else NewValeur = NewValeur & "X"
                    If DataGrid_Listes.Item(15, DataGrid_Listes.CurrentCell.RowIndex).Value = "X" Then NewValeur = NewValeur & "A" Else NewValeur = NewValeur & "X"
                    ' The same command object first reads the current Utilisateur3, and the reader
                    ' must be closed before CommandText is replaced by the UPDATE.
                    Requete.CommandText = "SELECT Utilisateur3 FROM Timbres WHERE Clef = " & Str(Clef_Lue)
                    Dim Rec_Timbres = Requete.ExecuteReader()
                    Rec_Timbres.Read()
                    If IsDBNull(Rec_Timbres.GetValue(0)) = False Then
                        Dim Chaine = Rec_Timbres.GetValue(0)
                        ' Only a stored value exactly six characters long keeps its last two
                        ' characters. Any other length, or NULL, leaves a four-character result.
                        If Chaine.ToString.Length = 6 Then NewValeur = NewValeur & Chaine.ToString.Substring(4, 2)
                    End If
                    Rec_Timbres.Close()
                    Champ(2) = GetStringSQL(Trim(NewValeur))
                    Requete.CommandText = "UPDATE Timbres SET Utilisateur3 = " & Champ(2) & " WHERE Clef = " & Str(Clef_Lue)
                End If
                If CptChamp = 18 Then 'Observation
                    GridMofif = True
                    AlbumsModif = True
                    Champ(2) = GetStringSQL(DataGrid_Listes.CurrentCell.Value)
                    Requete.CommandText = "UPDATE Timbres SET Observation = " & Champ(2) & " WHERE Clef = " & Str(Clef_Lue)
                End If
                Requete.ExecuteNonQuery()

                ' When the selected list item contains "DISPO", an edit of a quantity column also
                ' writes the computed Valeur in the same transaction.
                If InStr(ListBox_Pays_Lots.SelectedItem, "DISPO") And (CptChamp = 11 Or CptChamp = 12) Then 'c'est pour les dispo on fait le second enregistrement: la valeur
                    Requete.CommandText = "UPDATE Timbres SET Valeur = " + GetDoubleSQL(CStr(Valeur)) + " WHERE Clef = " + Str(Clef_Lue)
                    Requete.ExecuteNonQuery()
                    DataGrid_Listes.Item(7, DataGrid_Listes.CurrentCell.RowIndex).Value = CDec(Valeur)
                End If

                ' The commit comes after both writes. Closing the connection straight away means
                ' the Using block below disposes a connection that is already closed.
                ConnectBddTimbres.Commit()
                BddTimbres.Close()
            Catch ex1 As Exception
                BddTimbres.Close()
            End Try
            ' A Using statement evaluates its expression once at entry, so End Using disposes the
            ' connection captured there, not this new one. The new connection is left open for the
            ' form's next database call.
            BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            BddTimbres.Open()
        End Using
        ' Column 13 is recomputed after every edit, even on failure: NbNeuf × CoteNeuf +
        ' NbOblitere × CoteOblitere from the current cells, so 2 and 1 at prices 1.5 and 0.5 show
        ' 3.5.
        DataGrid_Listes.Item(13, DataGrid_Listes.CurrentCell.RowIndex).Value = CDec(DataGrid_Listes.Item(11, DataGrid_Listes.CurrentCell.RowIndex).Value * DataGrid_Listes.Item(5, DataGrid_Listes.CurrentCell.RowIndex).Value + DataGrid_Listes.Item(12, DataGrid_Listes.CurrentCell.RowIndex).Value * DataGrid_Listes.Item(6, DataGrid_Listes.CurrentCell.RowIndex).Value)
        ' The summary text is refreshed last, so it reflects the values just written to the grid.
        Mise_A_Jour_Texte_Resultat_Recherche()
    End Sub
End Class

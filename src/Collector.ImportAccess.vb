Imports System.Data.OleDb
Imports System.Globalization

Partial Public Class Collector

    Inherits System.Windows.Forms.Form

    '                 ACCES AUX BASES DE DONNEES ACCESS
    '                 =================================

    Private Sub Bouton_ImportAccess_Click(sender As Object, e As EventArgs) Handles Bouton_ImportAccess.Click
        ' Racine takes the Name of the control that raised the event, so it stays empty when the
        ' handler is called with Nothing. It then picks the wording of the confirmation, decides
        ' whether existing observations may be overwritten, and decides whether a tab is switched
        ' at the end. IndexTimbre walks the destination keys matched for one source row.
        Dim IndexTimbre As Integer, Racine As String = ""
        ' Both flags start False. Only a "Yes" answer to a question, or accepting an activity
        ' import, sets them. Action_Catalogue allows new rows to be inserted. Action_Album carries
        ' Numero2, Numero3, Page and Utilisateur2 and allows album text rows.
        Dim Action_Catalogue As Boolean, Action_Album As Boolean
        If Not IsNothing(sender) Then Racine = sender.name
        ' The import buttons stay disabled until the cleanup at Test. There Bouton_Actualiser2 and
        ' Bouton_ImportAccess are re-enabled, but Bouton_ImportBdd is not.
        Bouton_Actualiser2.Enabled = False
        Bouton_ImportAccess.Enabled = False
        Bouton_ImportBdd.Enabled = False

        ProgressBar_Import.Maximum = 100
        ProgressBar_Import.Value = 0

        ' Importés counts stamp rows inserted or updated. TotalImport counts rows whose Numero
        ' starts with "TEXTE". The summary at the end adds the two together.
        Dim Importés As Integer = 0, TotalImport As Integer = 0
        ' The first value read comes from the first record and holds its raw Numero, with no
        ' quotes. Inside the loop it is recomputed for every row from the quoted Champ(1).
        Dim Type_Catalogue_Télécharge As String = ""

        ProgressBar_Partage.Maximum = 100
        ProgressBar_Partage.Value = 1

        ' A caller may set Bdd_Access beforehand, and then no dialog is shown. A cancelled dialog
        ' leaves an empty name, which the test below rejects.
        If Bdd_Access = "" Then
            OpenFileDialog1.InitialDirectory = Dossier_Appli & "\Archives\"
            OpenFileDialog1.FileName = ""
            OpenFileDialog1.Filter = "Base de données MS Access (*.mdb)|*.mdb"
            OpenFileDialog1.Title = "Importer une base de timbres PHILA-Collector"
            OpenFileDialog1.FilterIndex = 1
            OpenFileDialog1.ShowDialog()
            Bdd_Access = OpenFileDialog1.FileName
        End If
        Dim TimbresAccess_Base As String = ""
        ' The backslash position is searched in a copy where "/" became "\". The copy has the same
        ' length, so the position still fits the original string. Example:
        ' "C:\Archives\ExporterA.mdb" gives "\ExporterA.mdb".
        If Bdd_Access <> "" Then TimbresAccess_Base = Mid(Bdd_Access, InStrRev(Bdd_Access.Replace("/", "\"), "\"))
        ' InStr compares case-sensitively here. Names holding "Export", "Vide" or "Timbre" are
        ' refused, and so is an empty path. Table_Access is set to "Timbre" so that the test at
        ' Pas_Compatible shows the refusal message.
        If Bdd_Access = "" Or InStr(TimbresAccess_Base, "Export") <> 0 Or InStr(TimbresAccess_Base, "Vide") <> 0 Or InStr(TimbresAccess_Base, "Timbre") <> 0 Then
            Table_Access = "Timbre"
            GoTo Pas_Compatible
        End If

        ' If anything in the block throws, the Catch closes the main connection and reopens it,
        ' closes the import base and warns the user. Execution then continues at Pas_Compatible.
        Try
            TextBox_Sauve.Text = ""
            Me.Cursor = Cursors.WaitCursor
            ' Disabling the tabs and forcing repaints here keeps the form drawn before the long
            ' import loop starts.
            Onglets.Enabled = False
            Me.Refresh()
            TabControl_Bdd.Refresh()
            TabControl_Configuration.Refresh()
            ' ReponseActiv is a new local on each call, so it is still Nothing when the activity
            ' test below runs.
            Dim ReponseActiv As System.Object, ActivActu As Object
            ' Only paths ending in "mdb", in any case, are processed. Any other path jumps
            ' straight to Test with nothing changed.
            If Strings.Right(Bdd_Access, 3).ToUpper = "MDB" Then
                Me.Cursor = Cursors.WaitCursor
                ' The source table must carry the file's own name. Example: "D:\France.mdb"
                ' becomes Table_Access "France.mdb", and the queries below read table [France]
                ' once ".mdb" is removed without regard to case.
                Table_Access = Mid(Bdd_Access, InStrRev(Bdd_Access.Replace("/", "\"), "\") + 1)
                BddImport = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Bdd_Access)
                BddImport.Open()
                ' RequeteExportMC searches the destination Timbres. Requete1 and RequeteActiv are
                ' created on the import base but are moved onto BddTimbres further down. The
                ' counting and reading commands stay on the import base.
                Dim RequeteExportMC As OleDb.OleDbCommand = BddTimbres.CreateCommand()
                Dim RequeteImportMC As OleDb.OleDbCommand = BddImport.CreateCommand()
                Dim RequeteComptMC As OleDb.OleDbCommand = BddImport.CreateCommand()
                Dim Requete1 As OleDb.OleDbCommand = BddImport.CreateCommand()
                Dim RequeteActiv As OleDb.OleDbCommand = BddImport.CreateCommand()
                RequeteComptMC.CommandText = "Select COUNT(Clef) FROM [" & Strings.Replace(Table_Access, ".mdb", "", 1, -1, CompareMethod.Text) & "]"
                ' Column 0 is Clef, so in Champ() every field sits one place higher than in a
                ' Timbres row. Champ(1) is Numero, Champ(2) Annee, Champ(11) Pays, Champ(20) Lot,
                ' Champ(21) Page and Champ(24) Utilisateur3.
                RequeteImportMC.CommandText = "Select Clef, Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3 FROM [" & Strings.Replace(Table_Access, ".mdb", "", 1, -1, CompareMethod.Text) & "]"
                Dim ReaderImportMC As OleDb.OleDbDataReader = RequeteImportMC.ExecuteReader()
                ' The first record is peeked only to learn the base type. The query is then run
                ' again so that the import loop starts from that same first record.
                If ReaderImportMC.Read() AndAlso Not IsDBNull(ReaderImportMC.GetValue(0)) Then
                    Type_Catalogue_Télécharge = Mid(ReaderImportMC.GetValue(1), 1, 5)
                End If
                ReaderImportMC.Close()
                Dim Importer As OleDb.OleDbDataReader = RequeteImportMC.ExecuteReader()
                ' The record count sizes both progress bars. A count of zero abandons the import
                ' before any transaction opens. The maximum is set to 1 so that the progress bars
                ' can be reset at Test.
                Dim NbEnreg As Object = RequeteComptMC.ExecuteScalar()
                ProgressBar_Import.Minimum = 0
                ProgressBar_Partage.Minimum = 0
                ProgressBar_Import.Maximum = NbEnreg
                ProgressBar_Partage.Maximum = NbEnreg
                If ProgressBar_Import.Maximum = 0 Then
                    TextBox_Sauve.Text = "La base de données Timbres.mdb est VIDE. Import abandonné."
                    ProgressBar_Import.Maximum = 1
                    Importer.Close() : BddImport.Close()
                    GoTo Test
                End If
                ProgressBar_Import.Step = 1
                ProgressBar_Partage.Step = 1
                ' A non-zero position means "COTES" appears in the path, in capitals. Such a base
                ' asks no questions and never inserts, because the tests at the two insert points
                ' require zero. It only updates matching rows, and it produces its own summary
                ' message.
                Dim Présence_Cotes As Object = InStr(Bdd_Access, "COTES")
                ActivActu = ""
                ' Every change made by the import happens inside this one transaction. Any command
                ' run on BddTimbres while the transaction is pending must have its Transaction
                ' set, which is why RequeteActiv and later the other commands are enlisted.
                ConnectBddTimbres = BddTimbres.BeginTransaction
                RequeteActiv.Connection = BddTimbres : RequeteActiv.Transaction = ConnectBddTimbres
                If Type_Catalogue_Télécharge = "ACTIV" Then
                    ' An activity base asks only one question. "No" commits the still-empty
                    ' transaction, closes and reopens the connections, and jumps to Test. "Yes"
                    ' deletes every row whose Numero is 'ACTIVITE' inside the transaction and
                    ' turns on inserts only. With Action_Album False, new activity rows use the
                    ' shorter INSERT that leaves out the album columns.
                    If IsNothing(ReponseActiv) Then
                        ReponseActiv = MsgBox("Poursuivre l'import et remplacer les Activités déjà présentes en base de données ?" & vbCrLf &
                                              vbCrLf &
                                              "Si vous souhaitez arrêter l'import des Activités" & vbCrLf &
                                              "dans PHILA-Collector répondre « Non »" & vbCrLf &
                                              vbCrLf &
                                              "Si vous souhaitez remplacer les Activités présentes" & vbCrLf &
                                              "dans PHILA-Collector répondre « Oui » ?", vbQuestion + vbYesNo, "Importer une base de données d'Activités")
                        If ReponseActiv = vbNo Then
                            TextBox_Erreur.Text = "1"
                            MsgBox("Import annulé, une base hors standard, vide ou une sauvegarde ExporterX.mdb / TimbresX.mdb ne peut pas être importée.", MsgBoxStyle.Exclamation + vbOKOnly, "Importer une base de données téléchargée ou locale")
                            TextBox_Sauve.Text = "Import annulé, une base hors standard, vide ou une sauvegarde ExporterX.mdb / TimbresX.mdb ne peut pas être importée."
                            ' Nothing has been written at this point, so the commit only ends the
                            ' transaction before the connection closes.
                            ConnectBddTimbres.Commit()
                            BddTimbres.Close()
                            Importer.Close()
                            BddImport.Close()
                            BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
                            BddTimbres.Open()
                            GoTo Test
                        Else
                            RequeteActiv.CommandText = "DELETE FROM Timbres WHERE Numero = 'ACTIVITE'"
                            RequeteActiv.ExecuteNonQuery()
                            DataGrid_Activités.Rows.Clear()
                            Action_Album = False
                            Action_Catalogue = True
                        End If
                    End If
                End If
                ' Other bases whose path holds no "COTES" get three questions: add new numbers,
                ' carry the album pages, and confirm. The confirmation text depends on whether
                ' Racine is empty.
                If Type_Catalogue_Télécharge <> "ACTIV" Then
                    If InStr(Bdd_Access, "COTES") = 0 Then
                        ReponseActiv = MsgBox("Le Catalogue peut être importé COMPLET ou SANS AJOUTER les nouveaux numéros de timbres." & vbCrLf &
                                              vbCrLf &
                                              "Si vous souhaitez seulement mettre à jour les timbres du catalogue existant," & vbCrLf &
                                              "répondre « Non »" & vbCrLf &
                                              vbCrLf &
                                              "Si vous souhaitez actualiser et ajouter tous les timbres," & vbCrLf &
                                              "répondre « Oui »", vbQuestion + vbYesNo, "Importer le Catalogue COMPLET ou seulement actualiser ?")
                        If ReponseActiv = vbYes Then Action_Catalogue = True
                    End If
                    If InStr(Bdd_Access, "COTES") = 0 Then
                        ReponseActiv = MsgBox("Le Catalogue peut être importé AVEC ou SANS les pages de l'Album virtuel éventuellement disponible." & vbCrLf &
                                              vbCrLf &
                                              "Si vous souhaitez conserver vos pages personnalisées," & vbCrLf &
                                              "répondre « Non »" & vbCrLf &
                                              vbCrLf &
                                              "Si vous souhaitez importer ou actualiser les pages de l'Album," & vbCrLf &
                                              "répondre « Oui »", vbQuestion + vbYesNo, "Importer le Catalogue AVEC ses pages d'Album virtuel ?")
                        If ReponseActiv = vbYes Then Action_Album = True
                    End If
                    If InStr(Bdd_Access, "COTES") = 0 Then
                        If Racine = "" Then
                            ReponseActiv = MsgBox("Poursuivre l'import de la base de données téléchargée ?" & vbCrLf &
                                           vbCrLf &
                                           "Si vous souhaitez arrêter l'import du Catalogue," & vbCrLf &
                                           "répondre « Non »" & vbCrLf &
                                           vbCrLf &
                                           "Si vous souhaitez importer le Catalogue ou actualiser" & vbCrLf &
                                           "PHILA-Collector répondre « Oui » ?", vbQuestion + vbYesNo, "Importer une base de données téléchargée")
                        Else
                            ReponseActiv = MsgBox("Poursuivre l'import de la base de données sélectionnée sur le PC ?" & vbCrLf &
                                           vbCrLf &
                                           "Si vous souhaitez arrêter l'import du Catalogue," & vbCrLf &
                                           "répondre « Non »" & vbCrLf &
                                           vbCrLf &
                                           "Si vous souhaitez importer le Catalogue ou actualiser" & vbCrLf &
                                           "PHILA-Collector répondre « Oui » ?", vbQuestion + vbYesNo, "Importer une base de données sélectionnée sur le PC")
                        End If
                        If ReponseActiv = vbNo Then
                            TextBox_Erreur.Text = "1"
                            MsgBox("Import annulé, une base hors standard, vide ou une sauvegarde ExporterX.mdb / TimbresX.mdb ne peut pas être importée.", MsgBoxStyle.Exclamation + vbOKOnly, "Importer une base de données téléchargée ou locale")
                            TextBox_Sauve.Text = "Import annulé, une base hors standard, vide ou une sauvegarde ExporterX.mdb / TimbresX.mdb ne peut pas être importée."
                            ' The transaction is not committed on this path. Closing the
                            ' connection with a pending transaction rolls it back, and nothing had
                            ' been written yet anyway.
                            BddTimbres.Close()
                            Importer.Close()
                            BddImport.Close()
                            BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
                            BddTimbres.Open()
                            GoTo Test
                        End If
                    End If
                End If
                ' End Using disposes the shared BddTimbres connection, which is why a new
                ' connection is opened after the block. The commit has to come before End Using.
                Using BddTimbres
                    RequeteBddTimbres.Connection = BddTimbres : RequeteExportMC.Connection = BddTimbres : Requete1.Connection = BddTimbres
                    RequeteBddTimbres.Transaction = ConnectBddTimbres : RequeteExportMC.Transaction = ConnectBddTimbres : Requete1.Transaction = ConnectBddTimbres
                    Dim ReaderExportMC As OleDb.OleDbDataReader, ReaderExportMC1 As OleDb.OleDbDataReader
                    ' Observation_Existante keeps the Observation of the last destination row that
                    ' matched. With a base where Racine is empty, an existing observation is
                    ' therefore not replaced. Réponse receives the answer to the interruption
                    ' prompt.
                    Dim Observation_Existante As String = "", Modèle As Integer = 0, Réponse
                    ' TimbreTrouvé becomes True only when the first row's Pays appears inside an
                    ' item of ComboBox_Filtrer_Import_Bourse. While it is False, each new row gets
                    ' Utilisateur3 replaced by 'XXXXQ0P'.
                    Dim Debut As DateTime = Date.Now, Duree As TimeSpan, Compteur As Integer = 0, TimbreTrouvé As Boolean
                    PaysImport = ""
                    LotImport = ""
                    Label_ExportMC.Visible = True
                    While Importer.Read
                        ' DoEvents lets pending interface messages run between rows. Without it
                        ' the form would freeze and CancelPressed could not change during the
                        ' loop.
                        Application.DoEvents()
                        Me.Cursor = Cursors.WaitCursor
                        Compteur = Compteur + 1
                        ' Every field becomes an SQL literal, and DBNull becomes the text "NULL".
                        ' Annee (column 2) goes through NombreSQL and comes out unquoted. The
                        ' other fields are treated as quoted literals later: Mid(x, 2, Length - 2)
                        ' removes the quotes, and values are compared with "'0'".
                        For Colonne As Integer = 0 To 24
                            Champ(Colonne) = "NULL"
                            If Not IsDBNull(Importer.GetValue(Colonne)) Then
                                If Colonne <> 2 Then
                                    Champ(Colonne) = GetStringSQL(CStr(Importer.GetValue(Colonne)))
                                Else
                                    Champ(Colonne) = NombreSQL(CStr(Importer.GetValue(Colonne)))
                                End If
                            End If
                        Next
                        ' A row with no Numero, Annee or Pays is skipped, but it still advances
                        ' the progress bars at Tb_Suivant.
                        If Champ(1) = "NULL" Or Champ(2) = "NULL" Or Champ(11) = "NULL" Then
                            GoTo Tb_Suivant
                        End If
                        ' The text starts at position 2 to skip the opening quote. Example:
                        ' "'TEXTE12'" gives "TEXTE".
                        Type_Catalogue_Télécharge = Mid(Champ(1), 2, 5)
                        Observation_Existante = ""
                        ' Only the first row that gets this far sets the country and lot. After
                        ' the import they become Choix_Pays and Choix_Lot. The lot has "UL"
                        ' removed and doubled quotes undone.
                        If ActivActu = "" Then
                            ActivActu = Mid(Champ(11), 2, Champ(11).Length - 2).Replace("''", "'")
                            PaysImport = ActivActu
                            LotImport = Mid(Champ(20), 2, Champ(20).Length - 2).Replace("UL", "").Replace("''", "'")
                            For Each NomBourseActiv As Object In ComboBox_Filtrer_Import_Bourse.Items
                                If InStr(NomBourseActiv, ActivActu) > 0 Then TimbreTrouvé = True : Exit For
                            Next
                        End If
                        Dim NbEnregOK As Integer = 0, Occupé As Integer = 0, IndexExistant As Integer = 0, CleExporté(0) As Integer, IndexCleExporté As Integer = 0
                        CleExporté(0) = 0
                        ' Album text rows are matched on Numero, Annee, Pays and Page, and the key
                        ' of the last match is kept. NbEnregOK becomes 1 even when nothing
                        ' matches. CleExporté(0) then stays 0 and the row goes to the insert
                        ' branch.
                        If Type_Catalogue_Télécharge = "TEXTE" And Action_Album Then
                            CleExporté(0) = 0
                            RequeteExportMC.CommandText = "Select Clef, Numero, Observation FROM Timbres WHERE (Numero = " & Champ(1) & ") And (Annee = " & Champ(2) & ") And (Pays = " & Champ(11) & ") And (Page= " & Champ(21) & ")"
                            ReaderExportMC = RequeteExportMC.ExecuteReader() : While ReaderExportMC.Read()
                                CleExporté(0) = ReaderExportMC.GetValue(0) : Observation_Existante = ReaderExportMC.GetValue(2).ToString
                            End While
                            ReaderExportMC.Close()
                            NbEnregOK = NbEnregOK + 1
                        Else
                            ' Activity rows never match, because the old activities were deleted,
                            ' so each one goes to the insert branch.
                            If Type_Catalogue_Télécharge = "ACTIV" Then
                                CleExporté(0) = 0
                            Else
                                ' A source row with no Lot updates every destination row with the
                                ' same Numero and Pays, whatever their lot. Requete1 looks for a
                                ' destination row with a NULL Lot; if none exists, Occupé = 1.
                                ' Example: the destination holds France #100 only in lot "A". That
                                ' row is updated, and with Action_Catalogue a lot-less copy is
                                ' also inserted.
                                If Champ(20) = "NULL" Then
                                    CleExporté(0) = 0
                                    RequeteExportMC.CommandText = "SELECT Clef, Numero, Observation, Pays, Lot FROM Timbres WHERE (Numero = " & Champ(1) & ") AND (Numero NOT LIKE 'TEXTE%') AND (Pays = " & Champ(11) & ") ORDER BY Pays, Lot"
                                    Requete1.CommandText = "SELECT Clef, Numero, Observation FROM Timbres WHERE (Numero = " & Champ(1) & ") AND (Numero NOT LIKE 'TEXTE%') AND (Pays = " & Champ(11) & ") AND (Lot IS NULL)"
                                    ReaderExportMC = RequeteExportMC.ExecuteReader()
                                    While ReaderExportMC.Read
                                        ' IndexExistant changes only when the stored Numero equals
                                        ' the unquoted source Numero. Otherwise the previous key
                                        ' is stored again, and the update loop skips a key of 0.
                                        If ReaderExportMC.GetValue(1) = Champ(1).Replace("'", "") Then IndexExistant = ReaderExportMC.GetValue(0)
                                        Observation_Existante = ReaderExportMC.GetValue(2).ToString
                                        ReDim Preserve CleExporté(NbEnregOK)
                                        CleExporté(NbEnregOK) = IndexExistant
                                        NbEnregOK = NbEnregOK + 1
                                    End While
                                    ReaderExportMC.Close()
                                    ReaderExportMC1 = Requete1.ExecuteReader() : ReaderExportMC1.Read() : If Not ReaderExportMC1.HasRows Then Occupé = 1
                                    ReaderExportMC1.Close()
                                Else
                                    CleExporté(0) = 0
                                    ' When the source row has a Lot, only the row with the exact
                                    ' Numero, Pays and Lot is updated. Occupé stays 0, so no extra
                                    ' insert follows.
                                    RequeteExportMC.CommandText = "SELECT Clef, Numero, Observation FROM Timbres WHERE (Numero = " & Champ(1) & ") AND (Numero NOT LIKE 'TEXTE%') AND (Pays = " & Champ(11) & ") AND (Lot = " & Champ(20) & ")"
                                    ReaderExportMC = RequeteExportMC.ExecuteReader()
                                    While ReaderExportMC.Read
                                        If ReaderExportMC.GetValue(1) = Champ(1).Replace("'", "") Then IndexExistant = ReaderExportMC.GetValue(0)
                                        Observation_Existante = ReaderExportMC.GetValue(2).ToString
                                        ReDim Preserve CleExporté(NbEnregOK)
                                        CleExporté(NbEnregOK) = IndexExistant
                                        NbEnregOK = NbEnregOK + 1
                                    End While
                                    ReaderExportMC.Close()
                                End If
                            End If
                        End If
                        ' A row with no match, in a base that is not a "COTES" base, gets the next
                        ' key from Clef_Max. Album text rows reach this branch only if they were
                        ' not matched. Without Action_Album they are never inserted.
                        If CleExporté(0) = 0 And Présence_Cotes = 0 Then
                            CleExporté(0) = Clef_Max + 1 : Clef_Max += 1
                            If Not TimbreTrouvé Then Champ(24) = "'XXXXQ0P'"
                            If Action_Catalogue Then
                                If Action_Album Then
                                    ' Prices are unquoted, parsed with CDbl in the current
                                    ' culture, fixed to four decimals, and given a decimal point.
                                    ' Example: '12,5' gives 12,5000 and then 12.5000. A missing
                                    ' CoteNeuf or CoteOblitere becomes 0; a missing Valeur stays
                                    ' NULL.
                                    Dim VCN As String = If(Champ(5) = "NULL", "0", CDbl(Champ(5).Replace("'", "")).ToString("F4").Replace(",", ".")), VCO As String = If(Champ(6) = "NULL", "0", CDbl(Champ(6).Replace("'", "")).ToString("F4").Replace(",", ".")), V As String = If(Champ(9) = "NULL", "NULL", CDbl(Champ(9).Replace("'", "")).ToString("F4").Replace(",", "."))
                                    RequeteBddTimbres.CommandText = "INSERT INTO Timbres (Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3) VALUES (" & Champ(1) & "," & Champ(2) & "," & Champ(3) & "," & Champ(4) & "," & VCN & "," & VCO & "," & Champ(7) & "," & Champ(8) & "," & V & "," & Champ(10) & "," & Champ(11) & "," & Champ(12) & "," & Champ(13) & "," & Champ(14) & "," & Champ(15) & "," & Champ(16) & "," & Champ(17) & "," & Champ(18) & "," & Champ(19) & "," & Champ(20) & "," & Champ(21) & "," & Champ(22) & "," & Champ(23) & "," & Champ(24) & ")"
                                    RequeteBddTimbres.ExecuteNonQuery()
                                    If Type_Catalogue_Télécharge <> "TEXTE" Then
                                        Importés += 1
                                    Else
                                        TotalImport += 1
                                    End If
                                Else
                                    ' Without the album option only stamp rows are inserted. This
                                    ' column list leaves out Numero2, Numero3, Page and
                                    ' Utilisateur2.
                                    If Type_Catalogue_Télécharge <> "TEXTE" Then
                                        Dim VCN As String = If(Champ(5) = "NULL", "0", CDbl(Champ(5).Replace("'", "")).ToString("F4").Replace(",", ".")), VCO As String = If(Champ(6) = "NULL", "0", CDbl(Champ(6).Replace("'", "")).ToString("F4").Replace(",", ".")), V As String = If(Champ(9) = "NULL", "NULL", CDbl(Champ(9).Replace("'", "")).ToString("F4").Replace(",", "."))
                                        RequeteBddTimbres.CommandText = "INSERT INTO Timbres (Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Lot, Utilisateur1, Utilisateur3) VALUES (" + Champ(1) + "," + Champ(2) + "," + Champ(3) + "," + Champ(4) + "," + GetDoubleSQL(Champ(5).Replace("'", "")) + "," + GetDoubleSQL(Champ(6).Replace("'", "")) + "," + Champ(7) + "," + Champ(8) + "," + V + "," + Champ(10) + "," + Champ(11) + "," + Champ(12) + "," + Champ(13) + "," + Champ(14) + "," + Champ(15) + "," + Champ(16) + "," + Champ(17) + "," + Champ(20) + "," + Champ(22) + "," + Champ(24) + ")"
                                        RequeteBddTimbres.ExecuteNonQuery()
                                        Importés += 1
                                    End If
                                End If
                            End If
                        Else
                            ' Each matched key is updated in turn. Only source fields that are not
                            ' NULL are written, so blanks in the source keep the destination's
                            ' data.
                            For IndexTimbre = 0 To NbEnregOK - 1
                                If CleExporté(IndexTimbre) <> 0 Then
                                    RequeteSQL = "UPDATE Timbres SET Numero = " + Champ(1) + ", Annee = " + GetDoubleSQL(Champ(2).Replace("'", ""))
                                    If Champ(3) <> "NULL" Then RequeteSQL &= ",ValeurCouleur = " & Champ(3)
                                    If Champ(4) <> "NULL" Then RequeteSQL &= ",Description = " & Champ(4)
                                    If Champ(5) <> "NULL" Then RequeteSQL += ",CoteNeuf = " + GetDoubleSQL(Champ(5).Replace("'", ""))
                                    If Champ(6) <> "NULL" Then RequeteSQL += ",CoteOblitere = " + GetDoubleSQL(Champ(6).Replace("'", ""))
                                    ' Copy counts are written only to the first matched key and
                                    ' only when they are not '0'. The counts are therefore not
                                    ' spread over every lot, and a base without copies does not
                                    ' clear them.
                                    If Champ(7) <> "'0'" And IndexTimbre = 0 Then RequeteSQL &= ",NbTbrTotal = " & NombreSQL(Champ(7))
                                    If Champ(8) <> "'0'" And IndexTimbre = 0 Then RequeteSQL &= ",NbOblitere = " & NombreSQL(Champ(8))
                                    ' Valeur is copied only when the source has copies and a
                                    ' non-zero value. Otherwise Champ(9) becomes '0', and the
                                    ' extra INSERT below uses that value.
                                    If Champ(9) <> "'0.0000'" And Champ(7) <> "'0'" Then
                                        RequeteSQL += ",Valeur = " + GetDoubleSQL(Champ(9).Replace("'", ""))
                                    Else
                                        Champ(9) = "'0'"
                                    End If
                                    ' An empty Racine only fills an empty observation. A named
                                    ' sender overwrites the observation whenever the source has
                                    ' one. Album text rows take an observation only with
                                    ' Action_Album.
                                    If Racine = "" Then
                                        If Observation_Existante = "" And Champ(10) <> "NULL" And Type_Catalogue_Télécharge <> "TEXTE" Then RequeteSQL &= ",Observation = " & Champ(10)
                                        If Action_Album And Champ(10) <> "NULL" And Type_Catalogue_Télécharge = "TEXTE" Then RequeteSQL &= ",Observation = " & Champ(10)
                                    Else
                                        If Champ(10) <> "NULL" And Type_Catalogue_Télécharge <> "TEXTE" Then RequeteSQL &= ",Observation = " & Champ(10)
                                        If Action_Album And Champ(10) <> "NULL" And Type_Catalogue_Télécharge = "TEXTE" Then RequeteSQL &= ",Observation = " & Champ(10)
                                    End If
                                    If Champ(12) <> "NULL" Then RequeteSQL &= ",DateEmission = " & Champ(12)
                                    If Champ(13) <> "NULL" Then RequeteSQL &= ",DateRetrait = " & Champ(13)
                                    If Champ(14) <> "'0'" Then RequeteSQL &= ",Tirage = " & NombreSQL(Champ(14))
                                    If Champ(15) <> "NULL" Then RequeteSQL &= ",Impression = " & Champ(15)
                                    If Champ(16) <> "NULL" Then RequeteSQL &= ",Graveur = " & Champ(16)
                                    If Champ(17) <> "NULL" Then RequeteSQL &= ",Dentelure = " & Champ(17)
                                    ' These album columns change only when the user agreed to
                                    ' import the album pages.
                                    If Action_Album Then
                                        If Champ(18) <> "NULL" Then RequeteSQL &= ",Numero2 = " & Champ(18)
                                        If Champ(19) <> "NULL" Then RequeteSQL &= ",Numero3 = " & Champ(19)
                                        If Champ(21) <> "NULL" Then RequeteSQL &= ",Page = " & Champ(21)
                                        If Champ(23) <> "NULL" Then RequeteSQL &= ",Utilisateur2 = " & Champ(23)
                                    End If
                                    If Champ(22) <> "NULL" Then RequeteSQL &= ",Utilisateur1 = " & Champ(22)
                                    ' Utilisateur3 is copied only when the source row has copies.
                                    If Champ(24) <> "NULL" And Champ(7) <> "'0'" Then RequeteSQL &= ",Utilisateur3 = " & Champ(24)
                                    ' Str puts a leading space before a positive key, for example
                                    ' " 42", which SQL accepts.
                                    RequeteBddTimbres.CommandText = RequeteSQL & " WHERE Clef = " & Str(CleExporté(IndexTimbre))
                                    RequeteBddTimbres.ExecuteNonQuery()
                                    If Type_Catalogue_Télécharge <> "TEXTE" Then
                                        Importés += 1
                                    Else
                                        TotalImport += 1
                                    End If
                                End If
                            Next
                            ' The extra row is added only when Numero and Pays already existed in
                            ' lots but no lot-less row did. It is never added for a "COTES" base.
                            ' This INSERT always includes the album columns.
                            If Action_Catalogue Then
                                If Occupé = 1 And Présence_Cotes = 0 Then
                                    If Not TimbreTrouvé Then Champ(24) = "'XXXXQ0P'"
                                    CleExporté(0) = Clef_Max + 1 : Clef_Max += 1
                                    RequeteBddTimbres.CommandText = "INSERT INTO Timbres (Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3) VALUES (" + Champ(1) + "," + Champ(2) + "," + Champ(3) + "," + Champ(4) + "," + GetDoubleSQL(Champ(5).Replace("'", "")) + "," + GetDoubleSQL(Champ(6).Replace("'", "")) + "," + Champ(7) + "," + Champ(8) + "," + Champ(9) + "," + Champ(10) + "," + Champ(11) + "," + Champ(12) + "," + Champ(13) + "," + Champ(14) + "," + Champ(15) + "," + Champ(16) + "," + Champ(17) + "," + Champ(18) + "," + Champ(19) + "," + Champ(20) + "," + Champ(21) + "," + Champ(22) + "," + Champ(23) + "," + Champ(24) + ")"
                                    RequeteBddTimbres.ExecuteNonQuery()
                                    If Type_Catalogue_Télécharge <> "TEXTE" Then
                                        Importés += 1
                                    Else
                                        TotalImport += 1
                                    End If
                                End If
                            End If
                        End If
' Skipped rows come here too, so the progress bars step once for each source record.
Tb_Suivant:
                        ProgressBar_Import.PerformStep()
                        ProgressBar_Partage.PerformStep()
                        Label_Compteur.Text = Str(ProgressBar_Partage.Value)
                        Label_Compteur2.Text = Label_Compteur.Text
                        ' Labels and the cancel flag are checked on rows 1, 8, 15 and so on. A
                        ' cancel request waits up to seven rows before it is noticed.
                        If Compteur Mod 7 = 1 Then
                            Label_ExportMC.Text = vbCrLf & "Import de la référence " & Compteur & " sur " & NbEnreg & vbCrLf & Mid(Champ(11), 2, Champ(11).Length - 2) & " / " & Champ(2).Replace("1001", "TEXTE D'ALBUM").Replace("1000", "TEXTE D'ALBUM") & vbCrLf & "(Touche « Échap » pour arrêter)"
                            Duree = Date.Now.Subtract(Debut)
                            ' The seconds are total seconds minus 60 times the whole minutes.
                            ' Example: 135 s gives "2 mn 15 sec".
                            Label_Téléchargement.Text = "Import depuis " & Int(Duree.TotalMinutes) & " mn " & Int(Duree.TotalSeconds) - 60 * Int(Duree.TotalMinutes) & " sec"
                            If CancelPressed Then
                                CancelPressed = False
                                Réponse = MsgBox("Interrompre l'import des données en cours ?", vbQuestion + vbYesNo, "Import d'un Catalogue ou d'une Thématique")
                                ' Leaving the loop early still reaches the Commit below, so the
                                ' rows already processed are kept.
                                If Réponse = vbYes Then Exit While
                            End If
                        End If
                    End While
                    ConnectBddTimbres.Commit()
                    BddTimbres.Close()
                End Using
                Importer.Close()
                BddImport.Close()
                ' The shared connection must be reopened because End Using disposed it.
                BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
                BddTimbres.Open()
                TextBox_Sauve.Text = "Traitement de" & Str(TotalImport + Importés) & " enregistrement(s)."
                If Importés <> 0 Then TextBox_Sauve.Text = TextBox_Sauve.Text & vbCrLf & Str(Importés) & " timbre(s) ajouté(s) ou mis à jour."
                If TotalImport <> 0 Then TextBox_Sauve.Text &= vbCrLf & Str(TotalImport) & " TEXTE(s) d'Album ajouté(s) ou mis à jour."
                ' For a "COTES" base this message replaces the whole summary above.
                If Importés <> 0 And Présence_Cotes <> 0 Then TextBox_Sauve.Text = "Les cotes de" & Str(Importés) & " timbres ont été mises à jour."
                Choix_Pays = PaysImport : Choix_Lot = LotImport
                Effacer_Albums()
                Label_ExportMC.Visible = False
                Me.Cursor = Cursors.Default
            End If
            ' A successful import, or a path not ending in "mdb", skips the refusal message at
            ' Pas_Compatible.
            GoTo Test
        Catch ex As System.Exception
            ' Closing the connection rolls back any transaction still pending, so a failure
            ' part-way leaves Timbres unchanged.
            BddTimbres.Close()
            BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            BddTimbres.Open()
            If BddImport IsNot Nothing Then BddImport.Close()
            MsgBox("Import arrêté, une erreur est intervenue pendant le traitement de la base MS Access sélectionnée.", MsgBoxStyle.Exclamation + vbOKOnly, "Importer une base au format PHILA-Collector")
        End Try

Pas_Compatible:
        ' After an early refusal Table_Access is "Timbre", so the message is always shown. After a
        ' caught error, the message appears only if the file name holds one of these words.
        If InStr(Table_Access, "Timbre") Or InStr(Table_Access, "Export") <> 0 Then
            MsgBox("Import annulé, une base hors standard, vide ou une sauvegarde ExporterX.mdb / TimbresX.mdb ne peut pas être importée.", MsgBoxStyle.Exclamation + vbOKOnly, "Importer une base au format PHILA-Collector")
            TextBox_Sauve.Text = "Import annulé, une base hors standard, vide ou une sauvegarde ExporterX.mdb / TimbresX.mdb ne peut pas être importée."
        End If
        Label_Compteur.Text = ""
        Label_Compteur2.Text = ""
' Every path ends here. Bdd_Access is cleared so that the next import asks for a file again. Only
' a click on Bouton_ImportAccess switches the tab: tab 3 for an activity base, tab 1 otherwise.
Test:
        ProgressBar_Import.Value = 0
        ProgressBar_Partage.Value = 0
        Bouton_Actualiser2.Enabled = True
        Bouton_ImportBdd.Enabled = False
        Bdd_Access = ""
        Label_Compteur.Text = ""
        Label_Compteur2.Text = ""
        Label_Téléchargement.Text = "Terminé"
        Onglets.Enabled = True
        Label_ExportMC.Visible = False
        Me.Cursor = Cursors.Default
        Onglets.Refresh()
        Timer_025.Start()
        Bouton_ImportAccess.Enabled = True
        Bouton_ImportAccess.Focus()
        EntréeRecherche = True
        AlbumsModif = True : GridMofif = True
        If Racine = "Bouton_ImportAccess" Then
            If Type_Catalogue_Télécharge <> "ACTIV" Then Onglets.SelectedIndex = 1 Else Onglets.SelectedIndex = 3
        End If
        Ecrire_Ini()
    End Sub

    ''' <summary>
    ''' NombreSQL turns a quoted number written in the current culture into an invariant SQL
    ''' literal. "NULL" is returned unchanged. Example under a comma-decimal culture: "'12,5'"
    ''' becomes 12.5, and the round-trip format gives "12.5". It is also applied to values that CStr
    ''' has already formatted in the current culture, which keeps the two sides consistent.
    ''' </summary>
    Private Shared Function NombreSQL(Valeur As String) As String
        If Valeur = "NULL" Then Return Valeur
        Return Double.Parse(Valeur.Replace("'", ""), NumberStyles.Float, CultureInfo.CurrentCulture).ToString("R", CultureInfo.InvariantCulture)
    End Function

End Class

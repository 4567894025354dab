Imports System.Data.OleDb
Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    '------ Définition des objets ------

#Region " Windows Form Designer generated code "

#End Region

#Region " DEBUT TRI tout ascenseur et envois dans BDT "

#Region " Inclusion d'un timbre dans LOT  "

    '---------- Routine d'ajout du timbre dans LOT dans la BDD ----------
    Private Sub Ajout_Dans_Lot()

        ' The orange-red bold style is set before any check, so whichever validation message is
        ' written below appears in that style.
        Label_Photo.ForeColor = Color.OrangeRed
        Label_Photo.Font = New Font(Label_Photo.Font, FontStyle.Bold)
        ' Erreur starts at 0 and is set to 1 by each failed field check and by a database error,
        ' so after the call it tells whether the record was refused.
        Erreur = 0

        ' --- On détermine la valeur de CLEF_MAX ---
        Dim REQX As OleDbCommand
        ' The new key is one above the largest Clef already in Timbres. It is read before the
        ' field checks so that both INSERT statements below can use it. Example: a largest key of
        ' 41 gives 42.
        REQX = BddTimbres.CreateCommand
        REQX.CommandText = "SELECT MAX(Clef) FROM Timbres"
        Dim RST1 As OleDbDataReader = REQX.ExecuteReader
        RST1.Read()
        ' On an empty table MAX returns NULL, so the first record gets key 1.
        If IsDBNull(RST1.GetValue(0)) Then
            Clef_Max = 1
        Else
            Clef_Max = RST1.GetValue(0) + 1
        End If
        ' The reader is closed here because the same connection is used again further down.
        RST1.Close()

        ' --- Vérification : Pays
        Champ(11) = GetStringPays(Trim(ComboBox_Pays.Text))
        ' A country value made of two single quotes counts as no country. The checks are nested,
        ' so only the first failing field gets a message and the focus.
        If Champ(11) = "''" Then
            En_Rouge = True
            Label_Photo.Text = "Saisir ou sélectionner un nom de pays valide."
            ComboBox_Pays.Focus()
            ComboBox_Pays.Select()
            Erreur = 1
        Else
            ' --- Vérification : ANNEE
            If Not (IsNumeric(Trim(TextBox_Année.Text))) Then
                Champ(2) = "" ' année incorrecte
            Else
                Champ(2) = CDbl(Trim(TextBox_Année.Text)) 'Année correcte
            End If
            ' This test sets the final value of Champ(2). A numeric year below 1801 becomes empty,
            ' and any other entry goes through GetDoubleSQL. Example: 1799 gives "" and 1850 gives
            ' 1850.
            If IsNumeric(Trim(TextBox_Année.Text)) And CDbl(GetDoubleSQL(Trim(TextBox_Année.Text))) < 1801 Then
                Champ(2) = ""  ' année < 1801
            Else
                Champ(2) = CDbl(GetDoubleSQL(Trim(TextBox_Année.Text)))  'Année correcte > 1800
            End If
            ' An empty value and zero are both refused, and the focus goes back to the year box.
            If Champ(2) = "" Or Champ(2) = "0" Then
                En_Rouge = True
                Label_Photo.Text = "Saisir une année valide. (Valeur numérique, supérieure à 1800)"
                TextBox_Année.Focus()
                TextBox_Année.Select()
                Erreur = 1
            Else
                ' --- Récupération du Numero ---
                Champ(1) = Trim(TextBox_Numero_Timbre.Text.Replace("'", ""))
                If Champ(1) = "" Then
                    En_Rouge = True
                    Label_Photo.Text = "Saisir un numéro de timbre valide."
                    TextBox_Numero_Timbre.Focus()
                    TextBox_Numero_Timbre.Select()
                    Erreur = 1
                Else
                    ' --- Récupération des autres chaines
                    Champ(3) = GetStringSQL(TextBox_ValeurCouleur.Text.Replace(vbCrLf, ""))
                    Champ(4) = GetStringSQL(TextBox_Description.Text) ' Description
                    Champ(5) = GetDoubleSQL(TextBox_CoteNeuf.Text) ' Cote neuf
                    Champ(6) = GetDoubleSQL(TextBox_CoteOblitere.Text) ' Cote occasion
                    ' A new record starts with no stamps counted: the total and the cancelled
                    ' count are both zero, and the value is 0.
                    Champ(7) = 0   ' Nombre total de timbres
                    Champ(8) = 0   ' Nombre de timbres oblitérés
                    Champ(9) = GetDoubleSQL("0")  ' Valeur en franc
                    Champ(10) = GetStringSQL(RichTextBox_Observation.Text)  ' Valeur pour observation
                    ' --- Date d'émission et Date limite de retrait
                    If IsDate(TextBox_DateEmission.Text) Then
                        Champ(12) = GetStringSQL(TextBox_DateEmission.Text)
                    Else
                        Champ(12) = "NULL"
                    End If
                    If IsDate(TextBox_DateRetrait.Text) Then
                        Champ(13) = GetStringSQL(TextBox_DateRetrait.Text)
                    Else
                        Champ(13) = "NULL"
                    End If
                    ' Val keeps only the leading number of the print-run text. Example: "12000
                    ' ex." gives 12000, and text with no leading digits gives 0.
                    Champ(14) = GetDoubleSQL(CStr(Val(TextBox_Tirage.Text))) ' Tirage
                    Champ(15) = GetStringSQL(ComboBox_Impression.Text) ' Impression
                    Champ(16) = GetStringSQL(ComboBox_Graveur.Text) ' Graveur
                    Champ(17) = GetStringSQL(ComboBox_Dentelure.Text) ' Dentelure
                    Champ(18) = GetStringSQL(TextBox_Numero2.Text) 'numero2
                    Champ(19) = GetStringSQL(ComboBox_Numero3.Text) ' numero3 = origine du timbre
                    ' The lot goes through the same helper as the country. An empty lot, read as
                    ' two single quotes, becomes SQL NULL, so the record is filed under a country
                    ' rather than a theme.
                    Champ(20) = GetStringPays(Trim(ComboBox_Lots.Text))  ' Lot
                    If Champ(20) = "''" Then
                        Champ(20) = "NULL"
                    End If
                    Champ(21) = "NULL"  ' Page
                    ' The Champ indices follow the INSERT column order, so the designer is stored
                    ' in Utilisateur1, Champ(23) in Utilisateur2 and the status string in
                    ' Utilisateur3.
                    Champ(22) = GetStringSQL(ComboBox_Dessinateur.Text) ' Dessinateur
                    Champ(23) = "NULL" ' anciennement valeur numérique
                    ' Every record added by this routine carries this fixed status string.
                    Champ(24) = GetStringSQL("XXXXQ0X")  ' Statut et Présence Lot

                    ' Using disposes the shared connection when the block ends. That is why a new
                    ' connection is opened just after it, whether the block succeeded or failed.
                    Using BddTimbres

                        Try
                            ' The duplicate check and the insert run inside one transaction. The
                            ' transaction is committed only if neither of them throws.
                            ConnectBddTimbres = BddTimbres.BeginTransaction()

                            RequeteBddTimbres.Connection = BddTimbres

                            RequeteBddTimbres.Transaction = ConnectBddTimbres

                            ' --- On vérifie que l'enregistrement n'existe pas déjà
                            If Liste_Pays.SelectedIndex <> -1 Then

                                ' The duplicate test matches on country, lot, year and number. For
                                ' a record with no lot the test becomes IS NULL, because = NULL
                                ' never matches in SQL. Example: no lot gives (Lot IS NULL).
                                RequeteBddTimbres.CommandText = "SELECT Clef FROM Timbres WHERE (Pays = " & Champ(11) & ") AND (Lot " & If(Champ(20) = "NULL", "IS NULL", "= " & Champ(20)) & ") AND (Annee = " & Champ(2) & ") AND (Numero = '" & Champ(1) & "')"
                                Dim RSTSearch As OleDbDataReader = RequeteBddTimbres.ExecuteReader()
                                ' Read is called here only so that HasRows can be tested. When a
                                ' match is found, nothing is inserted, no message is shown and
                                ' Erreur stays 0.
                                RSTSearch.Read() ' dès qu'il y a une ligne, on récupère le numéro de timbre
                                If Not RSTSearch.HasRows Then
                                    ' --- Pas trouvé, donc insertion
                                    RSTSearch.Close()

                                    '--- INSERTION de valeurs ---
                                    RequeteBddTimbres.CommandText = "INSERT INTO Timbres (Clef, Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3) VALUES ('" & Str(Clef_Max) & "','" & Champ(1) & "'," & Champ(2) & "," & Champ(3) & "," & Champ(4) & "," & Champ(5) & "," & Champ(6) & "," & Champ(7) & "," & Champ(8) & "," & Champ(9) & "," & Champ(10) & "," & Champ(11) & "," & Champ(12) & "," & Champ(13) & "," & Champ(14) & "," & Champ(15) & "," & Champ(16) & "," & Champ(17) & "," & Champ(18) & "," & Champ(19) & "," & Champ(20) & "," & Champ(21) & "," & Champ(22) & "," & Champ(23) & "," & Champ(24) & ")"
                                    RequeteBddTimbres.ExecuteNonQuery()
                                End If
                                RSTSearch.Close()
                            Else
                                'Si aucun pays n'est sélectionné, on doit ajouter
                                RequeteBddTimbres.CommandText = "INSERT INTO Timbres (Clef, Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3) VALUES ('" & Str(Clef_Max) & "','" & Champ(1) & "'," & Champ(2) & "," & Champ(3) & "," & Champ(4) & "," & Champ(5) & "," & Champ(6) & "," & Champ(7) & "," & Champ(8) & "," & Champ(9) & "," & Champ(10) & "," & Champ(11) & "," & Champ(12) & "," & Champ(13) & "," & Champ(14) & "," & Champ(15) & "," & Champ(16) & "," & Champ(17) & "," & Champ(18) & "," & Champ(19) & "," & Champ(20) & "," & Champ(21) & "," & Champ(22) & "," & Champ(23) & "," & Champ(24) & ")"
                                RequeteBddTimbres.ExecuteNonQuery()
                            End If

                            '--- Finalisation des modifications ---
                            ConnectBddTimbres.Commit()

                            ' Close the connection.
                            BddTimbres.Close()

                        Catch ex As Exception

                            ' Close the connection.
                            BddTimbres.Close()
                            ' On an error Commit is never reached. The user sees the database
                            ' message, and Erreur 1 marks the failure.
                            Erreur = 1
                            MsgBox("Le timbre n'a pas été enregistré." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Erreur d'accès à la base de données")
                        End Try
                    End Using
                    ' A fresh connection to the same file replaces the disposed one, so later code
                    ' can keep using BddTimbres. This point is reached only when all field checks
                    ' have passed.
                    BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
                    BddTimbres.Open()
                End If
            End If
        End If
    End Sub

    '---------- Mise à jour du catalogue ----------
    Private Sub Maj_Catalogue()

        ' --- trier liste_timbres_2 ---
        Liste_Timbres2.Items.Clear()

        ' --- Effacement et Remplissage de LISTE_PAYS ---
        ListBox_Mancoliste.Items.Clear()
        ListBox_Dispoliste.Items.Clear()

        Dim REQ1, REQL As OleDbCommand
        Dim NbPays As Object
        Dim NbLots As Object

        REQ1 = BddTimbres.CreateCommand
        ' Countries come only from records with no lot and a year above 1800, so themed records
        ' never add a country to the lists.
        REQ1.CommandText = "SELECT DISTINCT Pays FROM Timbres WHERE (Lot IS NULL) AND (Annee > 1800) ORDER BY Pays"

        REQL = BddTimbres.CreateCommand
        ' Lots are read from all records with a year above 1800. The NULL lot of country records
        ' comes back too, and the loop below skips it.
        REQL.CommandText = "SELECT DISTINCT Lot FROM Timbres WHERE (Annee > 1800) ORDER BY Lot"

        Dim RST As OleDbDataReader = REQ1.ExecuteReader
        Liste_Pays.Items.Clear()
        Liste_Années.Items.Clear()
        Liste_Timbres.Items.Clear()
        Liste_Lots_Thèmes.Items.Clear()
        ComboBox_Pays.Items.Clear()
        ComboBox_Lots.Items.Clear()
        ComboBox_Filtrer_Exporter_MC.Items.Clear()
        ListBox_Clés_Timbres.Items.Clear()
        ' Index 0 of the export filter is always the all-countries entry, and the countries follow
        ' it in alphabetical order.
        ComboBox_Filtrer_Exporter_MC.Items.Add("Les collections de tous les pays")

        While RST.Read
            If Not IsDBNull(RST.GetValue(0)) Then
                Liste_Pays.Items.Add(RST.GetString(0))
                ComboBox_Pays.Items.Add(RST.GetString(0))
                ComboBox_Filtrer_Exporter_MC.Items.Add(RST.GetString(0))
            End If
        End While

        ' When there is no country, the year and stamp headings are reset as well as the country
        ' heading.
        If Liste_Pays.Items.Count <> 0 Then
            Label_Pays.Text = CStr(Liste_Pays.Items.Count) & " pays"
        Else
            Label_Pays.Text = "Pays"
            Label_Années.Text = "Années"
            Label_Timbres.Text = "Timbres"
        End If

        RST.Close()

        ' --- Remplissage de LISTE_LOTS_THEMES 
        Dim RSL As OleDbDataReader = REQL.ExecuteReader
        NbPays = ListBox_PaysAlbum.Items.Count
        Dim ilyalesmancos As Boolean = False
        Dim ilyaladispo As Boolean = False

        While RSL.Read
            If Not IsDBNull(RSL.GetValue(0)) Then
                ComboBox_Lots.Items.Add(RSL.GetString(0))
                ' The want-list and for-trade lots stay in ComboBox_Lots but are kept out of the
                ' alphabetical theme list. They are added at its top after the loop.
                If RSL.GetString(0) = "DISPOLISTE" Then
                    ilyaladispo = True
                Else
                    If RSL.GetString(0) = "MANCOLISTE" Then
                        ilyalesmancos = True
                    Else
                        Liste_Lots_Thèmes.Items.Add(RSL.GetString(0))
                    End If
                End If
            End If
        End While

        RSL.Close()

        ' Each Insert at 0 pushes the earlier entry down, so DISPOLISTE ends up first and
        ' MANCOLISTE second. Example: lots A and B plus both special lots give DISPOLISTE,
        ' MANCOLISTE, A, B.
        If ilyalesmancos Then Liste_Lots_Thèmes.Items.Insert(0, "MANCOLISTE")
        If ilyaladispo Then Liste_Lots_Thèmes.Items.Insert(0, "DISPOLISTE")

        ' The heading uses the singular for one theme and the plural with the count for more than
        ' one.
        If Liste_Lots_Thèmes.Items.Count <> 0 Then
            If Liste_Lots_Thèmes.Items.Count = 1 Then Label_Thématiques.Text = "1 thématique"
            If Liste_Lots_Thèmes.Items.Count > 1 Then Label_Thématiques.Text = CStr(Liste_Lots_Thèmes.Items.Count) & " thématiques"

        Else
            Label_Thématiques.Text = "Thématiques"
            Label_Années.Text = "Années"
            Label_Timbres.Text = "Timbres"
        End If

        NbPays = Liste_Pays.Items.Count
        TextBox_Nb_Pays.Text = CStr(NbPays)
        NbLots = Liste_Lots_Thèmes.Items.Count
        TextBox_Nb_Lots.Text = CStr(NbLots)
        TextBox_Nb_Années.Text = ""
        TextBox_Nb_Timbres.Text = ""
        ' The statistics button is enabled only when at least one country or one theme remains.
        If NbPays = 0 And NbLots = 0 Then
            Bouton_Statistiques.Enabled = False
        Else
            Bouton_Statistiques.Enabled = True
        End If
    End Sub

    '---------- Mise à jour des THEMATIQUES ----------
    Private Sub Maj_Thématiques()

        Dim REQL As OleDbCommand
        Dim NbLots As Object

        ' This runs the same lot query as Maj_Catalogue but refreshes only the theme list, the lot
        ' combo and their counters. The country lists are left as they are.
        REQL = BddTimbres.CreateCommand
        REQL.CommandText = "SELECT DISTINCT Lot FROM Timbres WHERE (Annee > 1800) ORDER BY Lot"

        ' --- Remplissage de LISTE_LOTS_THEMES 
        Dim RSL As OleDbDataReader = REQL.ExecuteReader

        Liste_Lots_Thèmes.Items.Clear()
        ComboBox_Lots.Items.Clear()

        Dim NbPays As Object = ListBox_PaysAlbum.Items.Count
        Dim ilyalesmancos As Boolean = False
        Dim ilyaladispo As Boolean = False

        While RSL.Read
            If Not IsDBNull(RSL.GetValue(0)) Then
                ComboBox_Lots.Items.Add(RSL.GetString(0))

                If RSL.GetString(0) = "DISPOLISTE" Then
                    ilyaladispo = True
                Else
                    If RSL.GetString(0) = "MANCOLISTE" Then
                        ilyalesmancos = True
                    Else
                        Liste_Lots_Thèmes.Items.Add(RSL.GetString(0))
                    End If
                End If
            End If
        End While

        ' The inserts here run in the opposite order to Maj_Catalogue, so MANCOLISTE ends up first
        ' and DISPOLISTE second. Example: lots A plus both special lots give MANCOLISTE,
        ' DISPOLISTE, A.
        If ilyaladispo Then Liste_Lots_Thèmes.Items.Insert(0, "DISPOLISTE")
        If ilyalesmancos Then Liste_Lots_Thèmes.Items.Insert(0, "MANCOLISTE")

        If Liste_Lots_Thèmes.Items.Count <> 0 Then
            If Liste_Lots_Thèmes.Items.Count = 1 Then Label_Thématiques.Text = "1 thématique"
            If Liste_Lots_Thèmes.Items.Count > 1 Then Label_Thématiques.Text = CStr(Liste_Lots_Thèmes.Items.Count) & " thématiques"
        Else
            Label_Thématiques.Text = "Thématiques"
            Label_Années.Text = "Années"
            Label_Timbres.Text = "Timbres"

        End If
        NbLots = Liste_Lots_Thèmes.Items.Count
        TextBox_Nb_Lots.Text = CStr(NbLots)
        TextBox_Nb_Années.Text = ""
        TextBox_Nb_Timbres.Text = ""
        ' The reader stays open while the lists and labels are updated and is closed only at the
        ' end of the routine.
        RSL.Close()
    End Sub

#End Region

#End Region

End Class

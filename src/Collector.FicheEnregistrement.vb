Imports System.Data.OleDb

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks the form fields into Champ, stopping at the first invalid one with Erreur = 1 and a
    ''' message in Label_Photo, then writes them to the row whose Clef is Clef_Select in one
    ''' transaction. Only a successful write reaches Modifier_Recherche and clears AModifier.
    ''' </summary>
    Private Sub Modifier(ByVal Clef_Select As Object)
        Erreur = 0
        ' Apostrophes are removed because this value is placed between single quotes in the UPDATE
        ' text.
        Champ(1) = Trim(TextBox_Numero_Timbre.Text.Replace("'", "")) 'Trim() supprime les espaces au début et à la fin
        If Champ(1) = "" Then
            Label_Photo.Text = "Saisir un numéro de timbre valide. (10 caractères max)."
            TextBox_Numero_Timbre.Focus()
            TextBox_Numero_Timbre.Select()
            Erreur = 1
            Exit Sub
        End If
        If IsNumeric(TextBox_Année.Text) Then
            Champ(2) = CDbl(TextBox_Année.Text)
        Else
            Champ(2) = ""
        End If
        If IsNumeric(TextBox_Année.Text) And CDbl(GetDoubleSQL(TextBox_Année.Text)) < 1801 Then Champ(2) = "" Else Champ(2) = CDbl(GetDoubleSQL(TextBox_Année.Text))
        If Champ(2) = "" Or Champ(2) = "0" Then
            Label_Photo.Text = "Saisir une année valide. (Numérique, supérieur à 1800)."
            TextBox_Année.Focus()
            TextBox_Année.Select()
            Erreur = 1
            Exit Sub
        End If

        Champ(3) = GetStringSQL(TextBox_ValeurCouleur.Text.Replace(vbCrLf, ""))
        Champ(4) = GetStringSQL(TextBox_Description.Text)
        Champ(5) = GetDoubleSQL(TextBox_CoteNeuf.Text)
        Champ(6) = GetDoubleSQL(TextBox_CoteOblitere.Text)
        Champ(9) = GetStringSQL(RichTextBox_Observation.Text)
        ' A valid date has its slashes turned into dashes before quoting. Anything else becomes
        ' the unquoted SQL keyword NULL.
        If IsDate(TextBox_DateEmission.Text) Then Champ(11) = GetStringSQL(FormatDateTime(TextBox_DateEmission.Text, DateFormat.ShortDate).Replace("/", "-")) Else Champ(11) = "NULL"
        If IsDate(TextBox_DateRetrait.Text) Then Champ(12) = GetStringSQL(FormatDateTime(TextBox_DateRetrait.Text, DateFormat.ShortDate).Replace("/", "-")) Else Champ(12) = "NULL"
        ' Val reads only the leading number, so "1500abc" gives 1500 and text with no leading
        ' digits gives 0.
        Champ(13) = GetDoubleSQL(Val(TextBox_Tirage.Text))
        Champ(14) = GetStringSQL(ComboBox_Dentelure.Text)
        Champ(15) = GetStringSQL(ComboBox_Impression.Text)
        Champ(16) = GetStringSQL(ComboBox_Graveur.Text)

        Champ(19) = GetStringPays(ComboBox_Pays.Text)
        ' A result of two single quotes is taken to mean that no country was given.
        If Champ(19) = "''" Then
            Label_Photo.Text = "Saisir ou sélectionner un nom de pays valide."
            ComboBox_Pays.Focus()
            ComboBox_Pays.Select()
            Erreur = 1
            Exit Sub
        End If
        Champ(20) = GetStringLot(ComboBox_Lots.Text)
        ' An empty lot is stored as NULL. Otherwise the typed lot is also kept in Choix_Lot.
        If ComboBox_Lots.Text = "" Then Champ(20) = "NULL" Else Champ(20) = GetStringLot(ComboBox_Lots.Text) : Choix_Lot = ComboBox_Lots.Text
        Champ(21) = GetStringSQL(ComboBox_Dessinateur.Text)

        ' The Using block disposes BddTimbres when it ends, which is why a new connection is built
        ' and opened afterwards.
        Using BddTimbres
            Try
                ConnectBddTimbres = BddTimbres.BeginTransaction()
                RequeteBddTimbres.Connection = BddTimbres
                RequeteBddTimbres.Transaction = ConnectBddTimbres
                RequeteBddTimbres.CommandText = "UPDATE Timbres SET Numero = '" & Champ(1) & "', Annee = " & Champ(2) & ", ValeurCouleur = " & Champ(3) & ", Description = " & Champ(4) & ", CoteNeuf = " & Champ(5) & ", CoteOblitere = " & Champ(6) & ", Observation = " & Champ(9) & ", DateEmission = " & Champ(11) & ", DateRetrait = " & Champ(12) & ", Tirage = " & Champ(13) & ", Dentelure = " & Champ(14) & ", Impression = " & Champ(15) & ", Graveur = " & Champ(16) & ", Pays = " & Champ(19) & ", Lot = " & Champ(20) & ", Utilisateur1 = " & Champ(21) & " WHERE Clef = " & Str(Clef_Select)
                RequeteBddTimbres.ExecuteNonQuery()
                ConnectBddTimbres.Commit()
                BddTimbres.Close()
            Catch ex As Exception
                ' When an error occurs, Commit is never reached, so the update is not applied.
                BddTimbres.Close()
                Label_Photo.Text = "Modification non enregistrée : " & ex.Message
                Erreur = 1
            End Try
        End Using

        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()
        ' The connection is reopened before this check, so it is open again even after a failed
        ' update.
        If Erreur = 1 Then Exit Sub
        Modifier_Recherche(Clef_Select, RequeteBddTimbres.CommandText, "", 0, 0)
        AModifier = False

    End Sub

    ''' <summary>
    ''' Each pass collapses pairs of spaces, cuts the text to Longueur_Champ characters and trims
    ''' it. Example: "a   b" becomes "a  b", then "a b". Text without a double space comes back
    ''' unchanged, even when it is longer than Longueur_Champ.
    ''' </summary>
    Private Function Corriger_Champ(ByVal Texte_Champ As String, ByVal Longueur_Champ As Integer)
        If Texte_Champ = "" Then Return Texte_Champ
        Do Until InStr(Texte_Champ, "  ") = 0
            Texte_Champ = Trim(Mid(Texte_Champ.Replace("  ", " "), 1, Longueur_Champ))
        Loop
        Return Texte_Champ
    End Function

End Class

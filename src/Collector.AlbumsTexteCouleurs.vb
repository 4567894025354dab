' Supports album page layout and activity records in the Timbres table through the shared
' BddTimbres connection. The text button toggles the MiseEnPage layout window. On alternate clicks
' it reloads the selected page's text entries and numbered stamps into that window and into the
' Textes and Clef_Timbre arrays; on the others it only remembers the chosen text. WriteCouleur and
' GetCouleur translate between French colour names and hex codes in both directions. Two Leave
' handlers fill combo box suggestions from distinct column values. The activity button inserts a
' row keyed one above the current maximum, then reopens the connection and refreshes the activity
' views.
Imports System.Data.OleDb
Imports System.DirectoryServices
Imports System.Text
Imports System.Math
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Security.Cryptography


Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Both branches end by showing MiseEnPage at PointAlbum. Only the loading branch queries the
    ''' database, so the window's lists reflect the page that was selected at the time of that
    ''' click.
    ''' </summary>
    Private Sub Bouton_Texte_Click(sender As Object, e As EventArgs) Handles Bouton_Texte.Click
        Dim i As Integer
        Dim Ind_Timbre
        Dim i_Couleur As Integer
        Dim Req_Pays_Texte As OleDbCommand, Lecteur_Pays_Texte As OleDbDataReader
        Dim Req_Timbre_Texte As OleDbCommand, Lecteur_Timbre_Texte As OleDbDataReader

        ' Layout works on a single page, so a multi-page selection is reduced to its first
        ' selected index before the page text is used in the queries below.
        If ListBox_PagesAlbum.SelectedItems.Count > 1 Then
            i = ListBox_PagesAlbum.SelectedIndices.Item(0)
            ListBox_PagesAlbum.ClearSelected()
            ListBox_PagesAlbum.SelectedIndex = i
        End If
        TabControl_Albums.SelectedIndex = 0

        ' CptTextes alternates 0, 1, 0 and so on. A click that brings it to 1 loads the page. The
        ' next click brings it back to 0 and stores the text currently chosen in MiseEnPage, so
        ' the following load can reselect it.
        CptTextes += 1
        If CptTextes = 2 Then CptTextes = 0

        If CptTextes = 0 Then
            TEXTE_Album = MiseEnPage.Liste_Textes.SelectedItem
            MiseEnPage.Label_ErreurTexte.Text = ""
        Else
            'On purge la liste des textes
            SauvePaysLotAlbum = ListBox_PaysAlbum.SelectedItem
            ' Text entries are rows with Annee 1000 for a country page, where Lot must be empty,
            ' or Annee 1001 for a lot, theme, MANCOLISTE or DISPOLISTE page. A later If block
            ' overrides an earlier one when the name matches several lists.
            Req_Pays_Texte = BddTimbres.CreateCommand
            If Liste_Pays.Items.IndexOf(SauvePaysLotAlbum) <> -1 Then
                Req_Pays_Texte.CommandText = "SELECT Clef, Numero, Numero2, ValeurCouleur, Observation FROM Timbres WHERE (Pays = " _
                    + GetStringSQL(ListBox_PaysAlbum.Text) + ") AND (Annee = 1000) AND (Lot IS NULL) AND (Page=" _
                    + GetStringSQL(Trim(ListBox_PagesAlbum.Text)) + ") ORDER BY Numero"
            End If
            If Liste_Lots_Thèmes.Items.IndexOf(SauvePaysLotAlbum) <> -1 Then
                Req_Pays_Texte.CommandText = "SELECT Clef, Numero, Numero2, ValeurCouleur, Observation FROM Timbres WHERE (Lot = " _
                    + GetStringSQL(ListBox_PaysAlbum.Text) + ") AND (Annee = 1001) AND (Page=" _
                    + GetStringSQL(Trim(ListBox_PagesAlbum.Text)) + ") ORDER BY Numero"
            End If
            If _
              ListBox_PaysAlbum.SelectedItem = "MANCOLISTE" Or _
              ListBox_PaysAlbum.SelectedItem = "DISPOLISTE" Then
                Req_Pays_Texte.CommandText = "SELECT Clef, Numero, Numero2, ValeurCouleur, Observation FROM Timbres WHERE (Lot = " _
                    + GetStringSQL(ListBox_PaysAlbum.Text) + ") AND (Annee = 1001) AND (Page=" _
                    + GetStringSQL(Trim(ListBox_PagesAlbum.Text)) + ") ORDER BY Numero"
            End If
            Lecteur_Pays_Texte = Req_Pays_Texte.ExecuteReader()

            MiseEnPage.Liste_Textes.Items.Clear()
            While Lecteur_Pays_Texte.Read()
                ' i_Couleur starts at 0 and is raised before use, so Textes is filled from index
                ' 1. List row n-1 therefore matches Textes(n, ...). Column 3 holds ValeurCouleur,
                ' whose style letters are read at the end.
                i_Couleur += 1
                MiseEnPage.Liste_Textes.Items.Add(Lecteur_Pays_Texte.GetString(1))
                Textes(i_Couleur, 0) = Lecteur_Pays_Texte.GetValue(0)
                Textes(i_Couleur, 1) = Lecteur_Pays_Texte.GetString(1)
                Textes(i_Couleur, 2) = Lecteur_Pays_Texte.GetValue(2).ToString
                Textes(i_Couleur, 3) = Lecteur_Pays_Texte.GetValue(3).ToString
                Textes(i_Couleur, 4) = Lecteur_Pays_Texte.GetValue(4).ToString
            End While
            Lecteur_Pays_Texte.Close()

            'On purge la liste des timbres et pour lesquels on trouve numéros de Dallay et de Yvert
            Req_Timbre_Texte = BddTimbres.CreateCommand
            ' Only stamps with a year above 1800 and both Numero2 and Numero3 set are listed. Each
            ' Clef_Timbre row keeps Clef, Numero2 and Numero3 in the same order as
            ' Liste_Timbres_Page, starting at index 1.
            If Liste_Pays.Items.IndexOf(SauvePaysLotAlbum) <> -1 Then
                Req_Timbre_Texte.CommandText = "SELECT Numero, Clef, Numero2, Numero3 FROM Timbres WHERE (Pays = " _
                    + GetStringSQL(ListBox_PaysAlbum.Text) + ") AND (Annee > 1800) AND (Lot IS NULL) AND (Numero2 IS NOT NULL) AND (Numero3 IS NOT NULL) AND (Page=" _
                    + GetStringSQL(Trim(ListBox_PagesAlbum.Text)) + ") ORDER BY Numero"
            End If
            If Liste_Lots_Thèmes.Items.IndexOf(SauvePaysLotAlbum) <> -1 Then
                Req_Timbre_Texte.CommandText = "SELECT Numero, Clef, Numero2, Numero3 FROM Timbres WHERE (Lot = " _
                    + GetStringSQL(ListBox_PaysAlbum.Text) + ") AND (Annee > 1800) AND (Numero2 IS NOT NULL) AND (Numero3 IS NOT NULL) AND (Page=" _
                    + GetStringSQL(Trim(ListBox_PagesAlbum.Text)) + ") ORDER BY Numero"
            End If
            If _
              ListBox_PaysAlbum.SelectedItem = "MANCOLISTE" Or _
              ListBox_PaysAlbum.SelectedItem = "DISPOLISTE" Then
                Req_Timbre_Texte.CommandText = "SELECT Numero, Clef, Numero2, Numero3 FROM Timbres WHERE (Lot = " _
                    + GetStringSQL(ListBox_PaysAlbum.Text) + ") AND (Annee > 1800) AND (Numero2 IS NOT NULL) AND (Numero3 IS NOT NULL) AND (Page=" _
                    + GetStringSQL(Trim(ListBox_PagesAlbum.Text)) + ") ORDER BY Numero"
            End If
            Lecteur_Timbre_Texte = Req_Timbre_Texte.ExecuteReader()
            MiseEnPage.Liste_Timbres_Page.Items.Clear()

            Ind_Timbre = 1
            While Lecteur_Timbre_Texte.Read()
                MiseEnPage.Liste_Timbres_Page.Items.Add(Lecteur_Timbre_Texte.GetString(0))
                Clef_Timbre(Ind_Timbre, 0) = Lecteur_Timbre_Texte.GetValue(1)
                Clef_Timbre(Ind_Timbre, 1) = Lecteur_Timbre_Texte.GetValue(2)
                Clef_Timbre(Ind_Timbre, 2) = Lecteur_Timbre_Texte.GetValue(3)
                Ind_Timbre += 1
                ' The index stops at 100. On a page with more than 100 such stamps, every row
                ' after the hundredth overwrites Clef_Timbre(100, ...), while the list box still
                ' receives every number.
                If Ind_Timbre > 100 Then Ind_Timbre = 100
            End While
            Lecteur_Timbre_Texte.Close()

            If MiseEnPage.Liste_Textes.Items.Count <> 0 Then
                ' The next text name takes the last two characters of the last listed entry, read
                ' as a number, and adds one. After TEXTE-07 the box proposes TEXTE-08; a page
                ' without texts starts at TEXTE-01.
                MiseEnPage.TextBox_Prochain.Text = "TEXTE-" & Format(CInt(Strings.Right(MiseEnPage.Liste_Textes.Items(MiseEnPage.Liste_Textes.Items.Count - 1), 2)) + 1, "00")
            Else
                MiseEnPage.TextBox_Prochain.Text = "TEXTE-01"
            End If
            MiseEnPage.TextBox_XYTexte.Text = ""
            MiseEnPage.TextBox_Texte.Text = ""

            i_Couleur = 0
            ' The text remembered on the previous click is reselected, otherwise the first text.
            ' i_Couleur becomes that 1-based position in Textes. If the remembered name is not on
            ' this page, SelectedIndex stays -1, i_Couleur ends at 0 and the style flags below are
            ' skipped.
            If MiseEnPage.Liste_Textes.SelectedIndex = -1 And MiseEnPage.Liste_Textes.Items.Count > 0 Then
                If TEXTE_Album <> "" Then
                    MiseEnPage.Liste_Textes.SelectedItem = TEXTE_Album
                    i_Couleur = MiseEnPage.Liste_Textes.SelectedIndex + 1
                Else
                    MiseEnPage.Liste_Textes.SelectedIndex = 0
                    i_Couleur = 1
                End If
            Else
                ' The text list was just cleared, so this branch is reached when the page has no
                ' texts, and the first stamp is preselected instead.
                If MiseEnPage.Liste_Timbres_Page.SelectedIndex = -1 Then
                    If MiseEnPage.Liste_Timbres_Page.Items.Count <> 0 Then
                        MiseEnPage.Liste_Timbres_Page.SelectedIndex = 0
                    End If
                End If
            End If

            If StatusMEP <> "" Then
                ' StatusMEP is read as Pas-Taille-Couleur. For 5-12-Rouge, the part before the
                ' first dash gives Pas 5 and the part after the last dash gives Rouge. Taille
                ' starts at position 3 with length 10 - 5 - 1 - 2 = 2, giving 12. That length
                ' relies on both controls' Text now matching those parts.
                MiseEnPage.ComboBox_Pas.SelectedItem = Strings.Left(StatusMEP, InStr(StatusMEP, "-") - 1)
                MiseEnPage.ListBox_Couleur.SelectedItem = Strings.Right(StatusMEP, StatusMEP.Length - InStrRev(StatusMEP, "-"))
                MiseEnPage.ComboBox_Taille.SelectedItem = Mid(StatusMEP, InStr(StatusMEP, "-") + 1, StatusMEP.Length - MiseEnPage.ListBox_Couleur.Text.Length - MiseEnPage.ComboBox_Pas.Text.Length - 2)
            End If
            If i_Couleur <> 0 Then
                If InStr(Textes(i_Couleur, 3), "G") <> 0 Then
                    MiseEnPage.cbGras.Checked = True
                End If
                If InStr(Textes(i_Couleur, 3), "I") <> 0 Then
                    MiseEnPage.cbItalique.Checked = True
                End If
                If InStr(Textes(i_Couleur, 3), "S") <> 0 Then
                    MiseEnPage.cbSouligné.Checked = True
                End If
            End If
        End If

        MiseEnPage.Location = PointAlbum
        MiseEnPage.Opacity = 100
        MiseEnPage.Show()

    End Sub

    ''' <summary>
    ''' Maps a French colour name to its hex code, and any name not in the table yields black
    ''' #000000. Each code must match the reverse entry in GetCouleur for a colour to survive a
    ''' round trip.
    ''' </summary>
    Public Function WriteCouleur(ByVal Texte As String)
        'Cette fonction traduit les couleurs pour l'utilisation dans les espaces

        WriteCouleur = "#000000"
        If Texte = "Noir" Then WriteCouleur = "#000000"
        If Texte = "Rouge" Then WriteCouleur = "#FF0000"
        If Texte = "Brun" Then WriteCouleur = "#993300"
        If Texte = "Bleu" Then WriteCouleur = "#3399FF"
        If Texte = "Jaune" Then WriteCouleur = "#FFFF00"
        If Texte = "Vert" Then WriteCouleur = "#008000"
        If Texte = "Gris" Then WriteCouleur = "#999999"
        If Texte = "Orange" Then WriteCouleur = "#FF6600"
        If Texte = "Azur" Then WriteCouleur = "#00FFFF"
        If Texte = "Bleu foncé" Then WriteCouleur = "#000099"
        If Texte = "Vert clair" Then WriteCouleur = "#00FF00"
        If Texte = "Mauve" Then WriteCouleur = "#FF66FF"
        If Texte = "Violet" Then WriteCouleur = "#CC33FF"
        If Texte = "Vert foncé" Then WriteCouleur = "#006600"
        If Texte = "Or" Then WriteCouleur = "#FF9900"

    End Function

    ''' <summary>
    ''' Reverse of WriteCouleur: a hex code is turned back into its colour name, and any code not
    ''' listed falls back to Noir.
    ''' </summary>
    Public Function GetCouleur(ByVal Texte As String)
        'Cette fonction traduit les couleurs pour l'affichage du code couleur sur le site

        GetCouleur = "Noir"
        If Texte = "#000000" Then GetCouleur = "Noir"
        If Texte = "#FF0000" Then GetCouleur = "Rouge"
        If Texte = "#993300" Then GetCouleur = "Brun"
        If Texte = "#3399FF" Then GetCouleur = "Bleu"
        If Texte = "#FFFF00" Then GetCouleur = "Jaune"
        If Texte = "#008000" Then GetCouleur = "Vert"
        If Texte = "#999999" Then GetCouleur = "Gris"
        If Texte = "#FF6600" Then GetCouleur = "Orange"
        If Texte = "#00FFFF" Then GetCouleur = "Azur"
        If Texte = "#000099" Then GetCouleur = "Bleu foncé"
        If Texte = "#00FF00" Then GetCouleur = "Vert clair"
        If Texte = "#FF66FF" Then GetCouleur = "Mauve"
        If Texte = "#CC33FF" Then GetCouleur = "Violet"
        If Texte = "#006600" Then GetCouleur = "Vert foncé"
        If Texte = "#FF9900" Then GetCouleur = "Or"

    End Function

    Private Sub ComboBox_Impression_Leave(sender As Object, e As EventArgs) Handles ComboBox_Impression.Leave
        'Mise à jour des imrpessions existantes lorsqu'une modification est réalisée
        Dim Req_Imp As OleDbCommand, Lecteur_Imp As OleDbDataReader

        ' Without a chosen country or lot there is nothing to filter on, so the list is left as it
        ' is.
        If Choix_Pays = "" And Choix_Lot = "" Then Exit Sub

        ' The list is rebuilt only when the typed value is new. The typed value is added first so
        ' it survives the Clear. The lot query replaces the country one when both choices are set.
        ' Country impressions exclude rows that belong to a lot, and Clef > 0 keeps only positive
        ' keys.
        If ComboBox_Impression.Items.IndexOf(ComboBox_Impression.Text) = -1 And ComboBox_Impression.Text <> "" Then
            Req_Imp = BddTimbres.CreateCommand
            If Choix_Pays <> "" Then
                Req_Imp.CommandText = "SELECT DISTINCT Impression FROM Timbres WHERE (Pays = " + GetStringSQL(Choix_Pays) _
                      + ") AND (Clef > 0) AND (Impression IS NOT NULL) AND (Impression <> '') AND (Lot IS NULL) ORDER BY Impression"
            End If
            If Choix_Lot <> "" Then
                Req_Imp.CommandText = "SELECT DISTINCT Impression FROM Timbres WHERE (Lot = " + GetStringSQL(Choix_Lot) _
                      + ") AND (Clef > 0) AND (Impression IS NOT NULL) AND (Impression <> '') ORDER BY Impression"
            End If

            Lecteur_Imp = Req_Imp.ExecuteReader()
            ComboBox_Impression.Items.Clear()
            ComboBox_Impression.Items.Add(ComboBox_Impression.Text)
            While Lecteur_Imp.Read()
                ' IndexOf stops the typed value from appearing twice when the database already
                ' holds it.
                If IsDBNull(Lecteur_Imp.GetValue(0)) = False And ComboBox_Impression.Items.IndexOf(Lecteur_Imp.GetValue(0)) = -1 Then
                    ComboBox_Impression.Items.Add(Lecteur_Imp.GetValue(0))
                End If
            End While
            Lecteur_Imp.Close()
        End If
    End Sub

    ''' <summary>
    ''' This list is never cleared, so items only accumulate. The typed album name is added if new,
    ''' then every distinct non-empty Utilisateur2 value not yet listed.
    ''' </summary>
    Private Sub ComboBox_Album_Leave(sender As Object, e As EventArgs)
        Dim Req_Alb As OleDbCommand, Lecteur_Alb As OleDbDataReader

        Req_Alb = BddTimbres.CreateCommand
        Req_Alb.CommandText = "SELECT DISTINCT Utilisateur2 FROM Timbres WHERE (Utilisateur2 IS NOT NULL) AND (Utilisateur2 <> '') ORDER BY Utilisateur2"
        Lecteur_Alb = Req_Alb.ExecuteReader()
        If ComboBox_Album.Items.IndexOf(ComboBox_Album.Text) = -1 And ComboBox_Album.Text <> "" Then
            ComboBox_Album.Items.Add(ComboBox_Album.Text)
        End If
        While Lecteur_Alb.Read()
            If IsDBNull(Lecteur_Alb.GetValue(0)) = False And ComboBox_Album.Items.IndexOf(Lecteur_Alb.GetValue(0)) = -1 Then
                ComboBox_Album.Items.Add(Lecteur_Alb.GetValue(0))
            End If
        End While
        Lecteur_Alb.Close()

    End Sub

    Private Sub Bouton_AjoutActivité_Click(sender As Object, e As EventArgs) Handles Bouton_AjoutActivité.Click
        Dim Req As OleDbCommand, Lecteur As OleDbDataReader
        Dim Ajout_OK As Boolean = False

        ' Activities are Timbres rows marked by Numero ACTIVITE and Annee 1002. Activity and
        ' product go to ValeurCouleur and Description, price and cote to CoteNeuf and
        ' CoteOblitere, and the observation, country and selected calendar date to Observation,
        ' Pays and DateEmission. Champ values are placed into the statement without added quotes,
        ' exactly as the helpers return them.
        Champ(1) = "ACTIVITE"
        Champ(2) = "1002"
        Champ(3) = GetStringSQL(ComboBox_Activités.Text)
        Champ(4) = GetStringSQL(ComboBox_Produits.Text)
        Champ(5) = GetDoubleSQL(TextBox_Prix.Text)
        Champ(6) = GetDoubleSQL(TextBox_CoteActivité.Text)
        Champ(10) = GetStringSQL(TextBox_ObsActivité.Text)
        Champ(11) = GetStringPays("France")
        Champ(12) = GetStringSQL(CStr(Calendrier.SelectionRange.Start))

        Req = BddTimbres.CreateCommand
        ' The new key is one above the largest Clef, or 1 on an empty table, where MAX returns
        ' NULL. It is read before the transaction begins.
        Req.CommandText = "SELECT MAX(Clef) FROM Timbres"
        Lecteur = Req.ExecuteReader()
        Lecteur.Read()
        If IsDBNull(Lecteur.GetValue(0)) Then
            Clef_Max = 1
        Else
            Clef_Max = Lecteur.GetValue(0) + 1
        End If
        Lecteur.Close()

        ' Ending this block disposes the shared connection whether the insert succeeds or fails.
        ' On failure the error is shown, nothing is committed, and the refresh below is
        ' skipped.
        Using BddTimbres
            Try
                ConnectBddTimbres = BddTimbres.BeginTransaction()
                RequeteBddTimbres.Connection = BddTimbres
                RequeteBddTimbres.Transaction = ConnectBddTimbres
                ' Values follow the column list: Clef and the six Champ values, then zeros for
                ' NbTbrTotal, NbOblitere and Valeur. Then come Observation, Pays and DateEmission,
                ' NULL for DateRetrait, 0 for Tirage, and NULL for the remaining ten columns.
                RequeteBddTimbres.CommandText = "INSERT INTO Timbres (Clef, Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere," _
                      & " NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression," _
                      & " Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3) VALUES ('" _
                      & Str(Clef_Max) & "','" _
                      & Champ(1) & "'," _
                      & Champ(2) & "," _
                      & Champ(3) & "," _
                      & Champ(4) & "," _
                      & Champ(5) & "," _
                      & Champ(6) & "," _
                      & "0,0,0," _
                      & Champ(10) & "," _
                      & Champ(11) & "," _
                      & Champ(12) & "," _
                      & "NULL,0,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL,NULL)"
                RequeteBddTimbres.ExecuteNonQuery()
                ConnectBddTimbres.Commit()
                Ajout_OK = True
                BddTimbres.Close()
            Catch ex As Exception
                BddTimbres.Close()
                MsgBox("L'activité n'a pas pu être enregistrée." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Erreur d'enregistrement")
            End Try
        End Using

        ' The Using block disposed the shared connection, so a new one is opened on the same
        ' database before BddTimbres is used again, on failure too. Only a committed insert runs
        ' the three Maj_ refreshes and clears AModifier.
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()
        If Not Ajout_OK Then Exit Sub
        Maj_ListeActivités()
        Maj_BilanActivité()
        Maj_Activité()
        AModifier = False

    End Sub

End Class

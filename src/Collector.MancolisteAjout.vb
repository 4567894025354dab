' Adds stamps to the MANCOLISTE lot of the Timbres table, either from the current selection in
' Liste_Timbres or for every stamp of each selected year, and copies selected stamps into the lot
' named in ComboBox_Lots. Each batch runs in a transaction on the shared BddTimbres connection,
' which its Using block disposes, so every writer opens a new connection on the same Jet file
' afterwards for later calls. After writing, the lists are refreshed by calling the form's own
' event handlers, and the previous selection is restored with SelMultiple set around the selection
' changes. The rest tracks FtpClient download progress, waits with a progress bar, and pastes a
' clipboard image as the stamp's photo file.
Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Net
Imports System.Threading

Partial Public Class Collector
    Inherits Form

#Region "Déclaration des variables et objets"

#End Region

#Region "Procédures Mancoliste"

    ''' <summary>
    ''' Adds each selected stamp to the MANCOLISTE lot with NbNeuf mint and NbOblit used copies,
    ''' creating the row or adding to an existing one. Example: NbNeuf=1, NbOblit=0 on a new stamp
    ''' gives NbTbrTotal 1, NbOblitere 0, sixth character of Utilisateur3 "2".
    ''' </summary>
    Private Sub Ajout_Timbre_Mancoliste(ByVal NbNeuf As Integer, ByVal NbOblit As Integer)

        Label_Photo.Text = "Veuillez patienter pendant le traitement de cette opération ..."
        Cursor = Cursors.WaitCursor

        ' This is an upper bound, so the arrays hold Count items; with no selection it is -1, the
        ' arrays are empty and the loops do not run.
        Dim NbIndexTimbres As Object = Liste_Timbres.SelectedItems.Count - 1
        Dim IndexTimbres(NbIndexTimbres) As Object
        Dim LISTMIndexTimbres(Liste_Timbres.SelectedItems.Count - 1) As Object
        Dim IDTimbres(NbIndexTimbres) As Integer
        Dim PaysImp As String = Choix_Pays
        Dim AnneeImp As String = Choix_Année

        ' The selected texts serve as Numero in the queries, while the selected indices locate
        ' each stamp's key in the parallel key list at the same position.
        Liste_Timbres.SelectedItems.CopyTo(LISTMIndexTimbres, 0)
        Liste_Timbres.SelectedIndices.CopyTo(IDTimbres, 0)

        For ii As Integer = 0 To NbIndexTimbres
            ' With a country chosen, keys come from ListBox_Clés_Timbres; otherwise from
            ' ListBox_Clés_Mancoliste.
            If PaysImp <> "" Then
                IndexTimbres(ii) = ListBox_Clés_Timbres.Items.Item(IDTimbres(ii))
            Else
                IndexTimbres(ii) = ListBox_Clés_Mancoliste.Items.Item(IDTimbres(ii))
            End If
        Next

        ' End Using disposes BddTimbres, which is why a new connection is created after this
        ' block.
        Using BddTimbres
            Try

                ' The shared command must carry both connection and transaction before any query
                ' runs on it.
                ConnectBddTimbres = BddTimbres.BeginTransaction
                RequeteBddTimbres.Connection = BddTimbres
                RequeteBddTimbres.Transaction = ConnectBddTimbres

                Dim ChaineMAJ As String = ""

                For ii As Integer = 0 To NbIndexTimbres

                    If PaysImp <> "" Then
                        ' Looks for an existing MANCOLISTE row with the same year and Numero, and
                        ' the same country when one is chosen; AnneeImp is inserted unquoted, so
                        ' it must be numeric text.
                        RequeteBddTimbres.CommandText = "SELECT Clef FROM Timbres WHERE (Pays = " + GetStringSQL(PaysImp) + ") AND (Annee = " + AnneeImp + ") AND (Lot = 'MANCOLISTE') AND (Numero = " + GetStringSQL(LISTMIndexTimbres(ii)) + ")"
                    Else
                        RequeteBddTimbres.CommandText = "SELECT Clef FROM Timbres WHERE (Annee = " + AnneeImp + ") AND (Lot = 'MANCOLISTE') AND (Numero = " + GetStringSQL(LISTMIndexTimbres(ii)) + ")"
                    End If
                    Dim ResultatClef As OleDbDataReader = RequeteBddTimbres.ExecuteReader

                    Dim EnrExist As Boolean = False
                    Dim ExistantClef As Integer
                    ' Only the first matching Clef is used; HasRows tells whether the query
                    ' returned any row at all.
                    ResultatClef.Read()
                    If ResultatClef.HasRows Then
                        EnrExist = True
                        ExistantClef = ResultatClef.GetValue(0)
                    End If
                    ResultatClef.Close()

                    ' No MANCOLISTE row yet: the source row is copied as a new one.
                    If EnrExist = False Then

                        RequeteBddTimbres.CommandText = "SELECT Utilisateur3 FROM Timbres WHERE Clef = " & IndexTimbres(ii)
                        RequeteBddTimbres.ExecuteNonQuery()
                        Dim ResultatChaineMAJ As OleDbDataReader = RequeteBddTimbres.ExecuteReader
                        ResultatChaineMAJ.Read()
                        ChaineMAJ = ResultatChaineMAJ.GetValue(0).ToString
                        ' Utilisateur3 values of five characters or fewer are replaced by the
                        ' default string so that position 6 exists for Mid. If both counts are 1,
                        ' the second assignment runs last and "5" wins.
                        If ChaineMAJ.Length <= 5 Then ChaineMAJ = "XXXXQ0X"
                        If NbNeuf = 1 Then Mid(ChaineMAJ, 6, 1) = "2"
                        If NbOblit = 1 Then Mid(ChaineMAJ, 6, 1) = "5"
                        ResultatChaineMAJ.Close()

                        ' INSERT ... SELECT copies the source row but sets NbTbrTotal to
                        ' NbNeuf+NbOblit, NbOblitere to NbOblit, Valeur to 0, Lot to MANCOLISTE,
                        ' Numero2, Page and Utilisateur2 to NULL, and Utilisateur3 to the adjusted
                        ' string.
                        RequeteBddTimbres.CommandText = "INSERT INTO Timbres (Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3) SELECT Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, " & (NbNeuf + NbOblit) & ", " + NbOblit.ToString + ", 0, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, NULL, Numero3, 'MANCOLISTE', NULL, Utilisateur1, NULL, '" + ChaineMAJ + "' FROM Timbres WHERE Clef = " & (IndexTimbres(ii))
                        RequeteBddTimbres.ExecuteNonQuery()

                    Else

                        If EnrExist = True Then

                            RequeteBddTimbres.CommandText = "SELECT NbTbrTotal, NbOblitere, Utilisateur3 FROM Timbres WHERE Clef = " + ExistantClef.ToString
                            Dim ResultatNbTbr As OleDbDataReader = RequeteBddTimbres.ExecuteReader

                            ResultatNbTbr.Read()
                            ' Existing row: the new copies are added to the stored counts.
                            ' Example: stored 2 total and 1 used, adding NbOblit=1 gives 3 and 2,
                            ' so position 6 becomes "5".
                            Dim NbTbrTotal As Integer = ResultatNbTbr.GetValue(0) + NbNeuf + NbOblit
                            Dim NbOblitere As Integer = ResultatNbTbr.GetValue(1) + NbOblit

                            ChaineMAJ = ResultatNbTbr.GetValue(2).ToString
                            If ChaineMAJ.Length <= 5 Then ChaineMAJ = "XXXXQ0X"
                            ' Position 6 follows the resulting used count: "2" when it is 0, "5"
                            ' when it is positive.
                            If NbOblitere = 0 Then Mid(ChaineMAJ, 6, 1) = "2"
                            If NbOblitere > 0 Then Mid(ChaineMAJ, 6, 1) = "5"

                            ResultatNbTbr.Close()

                            RequeteBddTimbres.CommandText = "UPDATE Timbres SET NbTbrTotal = " + NbTbrTotal.ToString + ", NbOblitere = " + NbOblitere.ToString + ", Utilisateur3 = '" + ChaineMAJ + "' WHERE Clef = " + ExistantClef.ToString
                            RequeteBddTimbres.ExecuteNonQuery()

                        End If

                    End If
                Next

                ' The commit runs only after every selected stamp has been written; on any
                ' exception the Catch closes the connection without committing and shows the
                ' message.
                ConnectBddTimbres.Commit()
                BddTimbres.Close()

            Catch ex As Exception

                BddTimbres.Close()
                MsgBox("L'ajout à la Mancoliste n'a pas pu être enregistré." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Erreur d'enregistrement")
            End Try
        End Using

        ' Reopens the database because the previous connection object was disposed by the Using
        ' block.
        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()

        ' Maj_Thématiques is called only when MANCOLISTE is not yet listed in Liste_Lots_Thèmes.
        If Liste_Lots_Thèmes.Items.IndexOf("MANCOLISTE") = -1 Then
            Maj_Thématiques()
        End If
        Liste_Années_SelectedIndexChanged(Nothing, Nothing)
        Bouton_M_Click(Nothing, Nothing)

        SelMultiple = True
        ' Reselects the processed stamps by looking up their keys in the refreshed
        ' ListBox_Clés_Timbres, walking the array from its last element to its first.
        For ii As Integer = NbIndexTimbres To 0 Step -1
            Liste_Timbres.SelectedIndex = ListBox_Clés_Timbres.Items.IndexOf(IndexTimbres(ii))
        Next
        SelMultiple = False

        ' Called once after SelMultiple is cleared, instead of once per reselected stamp.
        Liste_Timbres_SelectedIndexChanged(Nothing, Nothing)
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Sets the three form flags before adding the selected years to the MANCOLISTE lot.
    ''' </summary>
    Private Sub ToolStripMenuItem20_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ToolStripMenuItem20.Click

        EntréeRecherche = True
        AlbumsModif = True
        GenMANCO = True
        Ajout_Annee_Mancoliste()

    End Sub

    ''' <summary>
    ''' For each selected year, selects it alone, then handles every stamp listed. A stamp without a
    ''' MANCOLISTE row is added with 1 total and 0 used only when all its copies are used; an
    ''' existing row is reset to 1 and 0. Example: 3 total, 3 used gives difference 0 and an insert;
    ''' 2 total, 1 used is skipped.
    ''' </summary>
    Private Sub Ajout_Annee_Mancoliste()

        Label_Photo.Text = "Veuillez patienter pendant le traitement de cette opération ..."
        Cursor = Cursors.WaitCursor

        Dim PaysImp As String = Choix_Pays
        Dim NbIndexSelAnnee As Object = Liste_Années.SelectedItems.Count - 1
        Dim IndexSelAnnee(NbIndexSelAnnee) As Integer

        ' The indices are copied first because the loop clears and changes the year selection.
        Liste_Années.SelectedIndices.CopyTo(IndexSelAnnee, 0)
        For i As Integer = 0 To NbIndexSelAnnee
            SelMultipleAnnées = True
            Liste_Années.ClearSelected()
            SelMultipleAnnées = False
            ' The lines below read Liste_Timbres and ListBox_Clés_Timbres right after this
            ' assignment, so they rely on this selection change having filled both lists for this
            ' year.
            Liste_Années.SelectedIndex = IndexSelAnnee(i)
            Dim NbTimbresAnnee As Object = Liste_Timbres.Items.Count - 1
            Dim CléTimbresAnnee(NbTimbresAnnee) As Object
            Dim DescTimbresAnnee(NbTimbresAnnee) As Object
            ' IndexTimbresAnnee is just 0..n, so CléTimbresAnnee(j) is the key at the same
            ' position as the text in DescTimbresAnnee(j).
            Dim IndexTimbresAnnee(NbTimbresAnnee) As Integer
            Liste_Timbres.Items.CopyTo(DescTimbresAnnee, 0)
            For j As Integer = 0 To NbTimbresAnnee
                IndexTimbresAnnee(j) = j
            Next
            For j As Integer = 0 To NbTimbresAnnee
                CléTimbresAnnee(j) = ListBox_Clés_Timbres.Items.Item(IndexTimbresAnnee(j))
            Next
            ' One transaction per year: an exception skips the commit for that year only, and the
            ' loop continues with the next year on a new connection.
            Using BddTimbres
                Try

                    ConnectBddTimbres = BddTimbres.BeginTransaction
                    RequeteBddTimbres.Connection = BddTimbres
                    RequeteBddTimbres.Transaction = ConnectBddTimbres

                    For j As Integer = 0 To NbTimbresAnnee

                        RequeteBddTimbres.CommandText = "SELECT NbTbrTotal, NbOblitere FROM Timbres WHERE Clef = " & CléTimbresAnnee(j)
                        Dim ResultatNbOblit As OleDbDataReader = RequeteBddTimbres.ExecuteReader()
                        ResultatNbOblit.Read()
                        Dim NbTbrTotal As Integer = ResultatNbOblit.GetValue(0)
                        Dim NbOblitere As Integer = ResultatNbOblit.GetValue(1)
                        ResultatNbOblit.Close()

                        ' Unlike the single-stamp add, this always filters by country, with the
                        ' year taken as text from the currently selected item.
                        RequeteBddTimbres.CommandText = "SELECT Clef FROM Timbres WHERE (Pays = " + GetStringSQL(PaysImp) + ") AND (Annee = " + CStr(Liste_Années.SelectedItem) + ") AND (Lot = 'MANCOLISTE') AND (Numero = " + GetStringSQL(DescTimbresAnnee(j)) + ")"
                        Dim ResultatClef As OleDbDataReader = RequeteBddTimbres.ExecuteReader()
                        Dim CléExist As Integer
                        Dim EnrExist As Boolean
                        Dim ChaineMAJ2 As String
                        Dim ChaineMAJ3 As String

                        EnrExist = False
                        ResultatClef.Read()
                        If ResultatClef.HasRows Then
                            EnrExist = True
                            CléExist = ResultatClef.GetValue(0)
                        End If
                        ResultatClef.Close()

                        If EnrExist = False Then

                            ' Only stamps whose total equals their used count get a new row;
                            ' otherwise nothing is written for them.
                            Dim DifNbTbr As Integer = NbTbrTotal - NbOblitere
                            If DifNbTbr = 0 Then
                                RequeteBddTimbres.CommandText = "SELECT Utilisateur3 FROM Timbres WHERE Clef=" & CléTimbresAnnee(j)
                                Dim ResultatChaineMAJ1 As OleDbDataReader = RequeteBddTimbres.ExecuteReader()
                                ResultatChaineMAJ1.Read()
                                ChaineMAJ2 = ResultatChaineMAJ1.GetValue(0).ToString
                                ResultatChaineMAJ1.Close()
                                If ChaineMAJ2.Length <= 5 Then ChaineMAJ2 = "XXXXQ0X"
                                Mid(ChaineMAJ2, 6, 1) = "2"
                                RequeteBddTimbres.CommandText = "INSERT INTO Timbres (Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3) SELECT Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, 1, 0, 0, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, NULL, Numero3, 'MANCOLISTE', NULL, Utilisateur1, NULL, '" + ChaineMAJ2 + "' FROM Timbres WHERE Clef = " & (CléTimbresAnnee(j))
                                RequeteBddTimbres.ExecuteNonQuery()
                            End If

                        Else

                            ' An existing MANCOLISTE row is overwritten to 1 total and 0 used,
                            ' whatever its previous counts were.
                            RequeteBddTimbres.CommandText = "SELECT Utilisateur3 FROM Timbres WHERE Clef = " + CléExist.ToString
                            Dim ResultatChaineMAJ2 As OleDbDataReader = RequeteBddTimbres.ExecuteReader
                            ResultatChaineMAJ2.Read()
                            ChaineMAJ3 = ResultatChaineMAJ2.GetValue(0).ToString
                            ResultatChaineMAJ2.Close()
                            If ChaineMAJ3.Length <= 5 Then ChaineMAJ3 = "XXXXQ0X"
                            Mid(ChaineMAJ3, 6, 1) = "2"

                            RequeteBddTimbres.CommandText = "UPDATE Timbres SET NbTbrTotal = 1, NbOblitere = 0, Utilisateur3 = '" + ChaineMAJ3 + "' WHERE Clef = " + CléExist.ToString
                            RequeteBddTimbres.ExecuteNonQuery()

                        End If
                    Next

                    ConnectBddTimbres.Commit()
                    BddTimbres.Close()

                Catch ex As Exception

                    BddTimbres.Close()
                    MsgBox("Une erreur est intervenue lors de l'enregistrement de l'année sélectionnée. Les modifications de cette année n'ont pas été enregistrées." & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "Erreur d'accès à la base de données")
                End Try
            End Using
            BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            BddTimbres.Open()
        Next

        If Liste_Lots_Thèmes.Items.IndexOf("MANCOLISTE") = -1 Then
            Maj_Thématiques()
        End If

        ' Restores the original year selection, walking the saved indices from last to first with
        ' SelMultiple set.
        Liste_Années.ClearSelected()
        SelMultiple = True
        For i As Integer = NbIndexSelAnnee To 0 Step -1
            Liste_Années.SelectedIndex = IndexSelAnnee(i)
        Next
        SelMultiple = False
        Bouton_M_Click(Nothing, Nothing)
        Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Copies each selected stamp into the lot typed in ComboBox_Lots with zero counts and the
    ''' default Utilisateur3 string, keeping Utilisateur2. Errors only close the connection, with no
    ''' message.
    ''' </summary>
    Private Sub Ajout_Dans_Thématique()

        Dim NbIndexTimbres As Object = Liste_Timbres.SelectedItems.Count - 1
        Dim ID(NbIndexTimbres) As Object
        Dim LISTIDX(Liste_Timbres.SelectedItems.Count - 1) As Object
        Dim IDTimbres(NbIndexTimbres) As Integer
        Liste_Timbres.SelectedItems.CopyTo(LISTIDX, 0)
        Liste_Timbres.SelectedIndices.CopyTo(IDTimbres, 0)
        For ii As Integer = 0 To NbIndexTimbres
            ID(ii) = ListBox_Clés_Timbres.Items.Item(IDTimbres(ii))
        Next
        Dim ImpressionTimbre As String = GetStringPays(Trim(ComboBox_Lots.Text))
        ' An empty quoted literal is turned into NULL so the Lot column gets no empty string.
        If ImpressionTimbre = "''" Then
            ImpressionTimbre = "NULL"
        End If

        Using BddTimbres
            Try

                ConnectBddTimbres = BddTimbres.BeginTransaction
                RequeteBddTimbres.Connection = BddTimbres
                RequeteBddTimbres.Transaction = ConnectBddTimbres

                For i As Integer = 0 To NbIndexTimbres

                    ' Stamps whose text already appears in ListBox_Mancoliste are skipped.
                    If ListBox_Mancoliste.Items.IndexOf(LISTIDX(i)) = -1 Then

                        RequeteBddTimbres.CommandText = "INSERT INTO Timbres (Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere, Valeur, Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, Numero2, Numero3, Lot, Page, Utilisateur1, Utilisateur2, Utilisateur3) SELECT Numero, Annee, ValeurCouleur, Description, CoteNeuf, CoteOblitere, '0', '0', '0', Observation, Pays, DateEmission, DateRetrait, Tirage, Impression, Graveur, Dentelure, NULL, Numero3, " + ImpressionTimbre + ", NULL, Utilisateur1, Utilisateur2, 'XXXXQ0X' FROM Timbres WHERE Clef = " & ID(i)
                        RequeteBddTimbres.ExecuteNonQuery()
                    End If
                Next

                ConnectBddTimbres.Commit()
                BddTimbres.Close()

            Catch ex As Exception

                BddTimbres.Close()

            End Try
        End Using

        BddTimbres = New OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()

    End Sub

#End Region

    ''' <summary>
    ''' Does nothing but reset the cursor while Start is 0. Index 0 selects search 18 when
    ''' ListBox_Recherches has items; any other index selects search 27; the search then runs.
    ''' </summary>
    Private Sub ComboBox_Texte_Saisi_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBox_Texte_Saisi.SelectedIndexChanged

        If Start = 0 Then
            Cursor = Cursors.Default
            Exit Sub
        End If
        If ComboBox_Texte_Saisi.SelectedIndex <> 0 Then
            ListBox_Recherches.SelectedIndex = 27
        Else
            If ListBox_Recherches.Items.Count <> 0 Then
                ListBox_Recherches.SelectedIndex = 18
            End If
        End If
        Bouton_Rechercher_Click(Nothing, Nothing)
        Cursor = Cursors.Default

    End Sub

#Region "Procédure de mise à jour de la base de données de timbres"

    Public Sub FtpClient_DownloadProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs) Handles FtpClient.DownloadProgressChanged
        ' Pourcentage et affichage

        Try
            ' Bytes are converted to megabytes and the bar gets tenths of a megabyte: 2.5 MB sets
            ' the value to 25. A value beyond the bar's Maximum throws and is ignored by the empty
            ' Catch.
            Dim ValeurMo As Object = (e.BytesReceived / 1024) / 1024
            Label_Compteur.Text = FormatNumber(ValeurMo, 1, TriState.True) & " Mo"
            Label_Téléchargement.Text = Label_Compteur.Text
            Dim TailleFichierMo As Object = (e.TotalBytesToReceive)
            ProgressBar_Partage.Value = ValeurMo * 10
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Shows "Terminé" and empties the bar when the download finishes; errors are ignored.
    ''' </summary>
    Private Sub FtpClient_FinDownloadProgress(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles FtpClient.DownloadFileCompleted

        Try
            Label_Compteur.Text = "Terminé"
            Label_Téléchargement.Text = Label_Compteur.Text
            ProgressBar_Partage.Value = 0
        Catch

        End Try

    End Sub

    ''' <summary>
    ''' Waits about DuréeSec seconds by sleeping 10 ms DuréeSec*100 times while DoEvents keeps the
    ''' window processing messages. Each step adds 20 to a bar whose Maximum is DuréeSec*100, so for
    ''' 2 seconds the bar (max 200) is full after 10 of the 200 steps, and Increment stops at
    ''' Maximum.
    ''' </summary>
    Private Sub Attente_Secondes(ByVal DuréeSec As Double)

        Cursor = Cursors.WaitCursor
        ProgressBar_Import.Minimum = 0
        ProgressBar_Import.Maximum = DuréeSec * 100
        ProgressBar_Import.Step = 1
        ProgressBar_Import.Value = 0
        For i As Object = 1 To (DuréeSec * 100) Step 1
            ProgressBar_Import.Increment(20)
            Thread.Sleep(10)
            Application.DoEvents()
            ' Reset each pass because messages handled by DoEvents can change the cursor.
            Cursor = Cursors.WaitCursor
        Next
        Cursor = Cursors.Default

    End Sub

#End Region

#Region "Ajouter fichier JPG"

    ''' <summary>
    ''' Saves the clipboard image as the current stamp's photo. The target path turns "\n" into "\N"
    ''' and "-d." into "-D."; when CptDos is 1 the extension gets "-D" too. Example: ...\n12-d.jpg
    ''' becomes ...\N12-D-D.jpg, then "-D-D" collapses to ...\N12-D.jpg.
    ''' </summary>
    Private Sub Picture_ContextMenuStrip2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Picture_ContextMenuStrip2.Click

        Dim FichierPhoto As String = Fichier_Photo
        Dim FichierPhotoCopy As String = Fichier_Photo.Replace("\n", "\N").Replace("-d.", "-D.")
        If CptDos = 1 Then
            FichierPhotoCopy = FichierPhotoCopy.ToString.Replace(".JPG", "-D.jpg").
                Replace(".jpg", "-D.jpg").
                Replace("-d.", "-D.").
                Replace("\n", "\N").
                Replace("-D-D", "-D")
        End If
        ' A copied file is accepted when its lowercased path contains .jpg, .gif, .png or .bmp
        ' anywhere; only the first file of the list is used.
        If Clipboard.GetDataObject().GetDataPresent(DataFormats.FileDrop) Then
            Dim MyFiles As Object = Clipboard.GetFileDropList()
            Dim FichierJPG As String = MyFiles(0).ToString.ToLower
            If InStr(FichierJPG, ".jpg") = 0 And InStr(FichierJPG, ".gif") = 0 And
            InStr(FichierJPG, ".png") = 0 And InStr(FichierJPG, ".bmp") = 0 Then
                MsgBox("L'image du presse papier n'est pas au format JPG, GIF, PNG ou BMP." + vbCrLf +
                "Opération abandonnée.", MsgBoxStyle.Exclamation, "Coller une image")
                Exit Sub
            End If
            If File.Exists(FichierPhotoCopy) Then
                Dim réponse As Object = MsgBox("Remplacer l'image du timbre par celle copiée dans le presse papier ?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Coller une image")
                If réponse = MsgBoxResult.No Then Exit Sub
            End If
            ' The thumbnail path is the lowercased photo path with "photos" replaced by
            ' "miniatures"; it is deleted so no thumbnail of the previous image remains.
            Dim Miniature As String = FichierPhotoCopy.ToLower.Replace("photos", "miniatures")
            If File.Exists(Miniature) Then
                File.Delete(Miniature)
            End If
            Try
                ' Creates the folder of the target path before copying, overwriting any existing
                ' file.
                Dim PositionAntiSlash As Object = InStrRev(FichierPhotoCopy, "\")
                Dim Rep As Object = Strings.Left(FichierPhotoCopy, PositionAntiSlash - 1)
                If Not Directory.Exists(Rep) Then
                    Directory.CreateDirectory(Rep)
                End If
                File.Copy(MyFiles(0).ToString, FichierPhotoCopy, True)
                Mise_A_Jour_Image_Perso("P")
                ImagePerso = "P"
            Catch ex As Exception
            End Try
            ' These fields are updated even when the copy failed, since the Catch above is empty.
            Fichier_JPG = FichierPhotoCopy
            Fichier_Photo = FichierPhoto
            If CptDos = 1 Then
                Fichier_PhotoDos = FichierPhotoCopy
            End If
            Afficher_Timbre("P")
            RésolutionImageCopy = 0
            AlbumsModif = True
        ElseIf Clipboard.GetDataObject().GetDataPresent(DataFormats.Bitmap) Then
            If File.Exists(FichierPhotoCopy) Then
                Dim réponse As Object = MsgBox("Remplacer l'image du timbre par celle copiée dans le presse papier ?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Coller une image")
                If réponse = MsgBoxResult.No Then Exit Sub
            End If
            Dim Miniature As String = FichierPhotoCopy.ToLower.Replace("photos", "miniatures")
            If File.Exists(Miniature) Then
                File.Delete(Miniature)
            End If
            Try
                PictureBox_Timbre.Image = Clipboard.GetDataObject().GetData(DataFormats.Bitmap)
                Dim BmpImage As Bitmap = PictureBox_Timbre.Image
                ' RésolutionImageCopy is reset to 0 after each paste, so SetResolution applies
                ' only when it was nonzero on entry; otherwise the image's own resolution is
                ' recorded.
                If RésolutionImageCopy <> 0 Then
                    BmpImage.SetResolution(RésolutionImageCopy, RésolutionImageCopy)
                Else
                    RésolutionImageCopy = PictureBox_Timbre.Image.HorizontalResolution
                End If
                PictureBox_Timbre.Image = BmpImage
                PictureBox_Timbre.ImageLocation = FichierPhotoCopy.Replace(".JPG", ".jpg").Replace("\", "/")
                ' The folder checked here comes from the original photo path, not from the
                ' adjusted target path.
                Dim PositionAntiSlash As Object = InStrRev(FichierPhoto, "\")
                Dim Rep As Object = Strings.Left(FichierPhoto, PositionAntiSlash - 1)
                If Not Directory.Exists(Rep) Then
                    Directory.CreateDirectory(Rep)
                End If
                BmpImage.Save(FichierPhotoCopy.Replace(".JPG", ".jpg").Replace("\", "/"), ImageFormat.Jpeg)
                Mise_A_Jour_Image_Perso("P")
                ImagePerso = "P"
            Catch ex As Exception
            End Try
            Fichier_JPG = FichierPhotoCopy
            Fichier_Photo = FichierPhoto
            If CptDos = 1 Then
                Fichier_PhotoDos = FichierPhotoCopy
            End If
            Afficher_Timbre("P")
            RésolutionImageCopy = 0
            AlbumsModif = True
        Else
            ' Neither a file list nor a bitmap: nothing is changed.
            MsgBox("Le presse papier ne contient pas d'image." + vbCrLf +
                    "Opération abandonnée.", MsgBoxStyle.Exclamation, "Coller une image")
        End If

    End Sub

#End Region

End Class

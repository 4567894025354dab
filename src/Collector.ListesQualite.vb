Imports System.Data.OleDb 'Pour la base de données timbres.
Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Zip


Partial Public Class Collector
    Inherits Form

    'Espace réservé à la base de données Timbres :

    Private Sub Appliquer_Qualité(ByVal ClésConcernés() As Object, ByVal Qualité As Integer)
        'Cette procédure permet d'appliquer à plusieurs timbres leur qualité sur base de leur clef.
        Dim DernièreClé As Object = ClésConcernés.Length - 1 'Indice de la dernière clef concernée.
        Dim NbTbr(0) As String 'Titres de Propriété dans la partie Utilisateur3
        Dim r As Integer 'Indice pour la boucle des timbres.
        Dim NombreTbr As Integer = 0 'Nombre de trimbres pour savoir si le timbre est vierge ou pas.

        ' All rows are read first, then every update runs in one transaction. Either all keys
        ' change, or the connection closes without Commit and none of them does.
        Using BddTimbres
            Try
                'Les données actuelles doivent être chargées en mémoire avant d'être à nouveau inscrites dans la basse.
                Dim Lecture = BddTimbres.CreateCommand() 'Permet de lire sur les châmps utilisateurs.
                For r = 0 To DernièreClé
                    ' A key with no row makes GetValue throw, so the batch ends in the Catch
                    ' before anything is written.
                    Lecture.CommandText = "SELECT Utilisateur3, NbTbrTotal FROM Timbres WHERE Clef = " & ClésConcernés(r)
                    Dim Lecteur = Lecture.ExecuteReader() 'Lecture des données.
                    Lecteur.Read()
                    NbTbr(r) = Lecteur.GetValue(0).ToString
                    ' Position 6 must exist for the Mid below, so a value of five characters or
                    ' fewer is replaced by the seven-character default.
                    If NbTbr(r).Length <= 5 Then 'Cette étape permet de corriger d'éventuelle erreur 
                        NbTbr(r) = "XXXXQ0X"
                    End If
                    ' Mid replaces one character and never lengthens the string, so only the first
                    ' digit of Qualité lands at position 6. With "XXXXQ0X" and 3 the value becomes
                    ' "XXXXQ3X", so qualities must be single digits.
                    Mid(NbTbr(r), 6, 1) = Qualité 'Entre la qualité du timbre dans la variable NbTbr.
                    ' A stamp whose NbTbrTotal is 0 always keeps quality "0", whatever was chosen.
                    ' An empty NbTbrTotal makes CInt throw, which ends in the Catch before any
                    ' update is written.
                    If CInt(Lecteur.GetValue(1).ToString) = 0 Then Mid(NbTbr(r), 6, 1) = "0" 'Cette ligne permet de corriger d'éventuelles erreurs
                    ' The array is kept one slot ahead of r. With 3 keys it ends with indices 0 to
                    ' 3, and the last slot is never written.
                    ReDim Preserve NbTbr(r + 1)
                    ' Only the first key's total is kept. It decides at the end whether the
                    ' quality boxes fall back to index 0.
                    If r = 0 Then NombreTbr = Val(Lecteur.GetValue(1).ToString)
                    ' The reader is closed before the next ExecuteReader on the same command.
                    Lecteur.Close()
                Next
                ConnectBddTimbres = BddTimbres.BeginTransaction()
                RequeteBddTimbres.Connection = BddTimbres
                RequeteBddTimbres.Transaction = ConnectBddTimbres
                For r = 0 To DernièreClé
                    ' Str puts a leading space before positive numbers, e.g. " 42", which the SQL
                    ' ignores. The key must be numeric.
                    RequeteBddTimbres.CommandText = "UPDATE Timbres SET Utilisateur3 = ? WHERE Clef = " & Str(ClésConcernés(r))
                    RequeteBddTimbres.Parameters.Clear()
                    ' OLE DB binds "?" by position, so the name given here is not used. Clear
                    ' keeps exactly one parameter per statement.
                    RequeteBddTimbres.Parameters.AddWithValue("@Utilisateur3", NbTbr(r))
                    RequeteBddTimbres.ExecuteNonQuery() 'Finalise la mise à jour de la base de données et l'inscription des données.
                Next
                ' Clearing after the loop leaves no parameter on the shared command for later
                ' statements, such as those in Appliquer_Valeurs, which add none.
                RequeteBddTimbres.Parameters.Clear()
                ConnectBddTimbres.Commit()
                BddTimbres.Close()
            Catch ex As Exception
                BddTimbres.Close()
                MessageBox.Show("La qualité n'a pas pu être enregistrée : " & ex.Message, "Qualité", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
        ' Leaving the Using block disposes the shared connection, so a new one is opened here for
        ' the rest of the form.
        BddTimbres = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()

        ' These three checks run whatever list is selected. With an empty selection NombreTbr
        ' stays 0, so a box just set by a menu item can fall back to index 0 when its counters are
        ' 0.
        If NombreTbr = 0 And Val(ComboBox_NbNeuf.Text) = 0 And Val(ComboBox_NbOblitere.Text) = 0 Then ComboBox_Qualité.SelectedIndex = 0
        If NombreTbr = 0 And Val(ComboBox_NbNeuf1.Text) = 0 And Val(ComboBox_NbOblitere1.Text) = 0 Then ComboBox_QualitéDispo.SelectedIndex = 0
        If NombreTbr = 0 And Val(ComboBox_NbNeuf2.Text) = 0 And Val(ComboBox_NbOblitere2.Text) = 0 Then ComboBox_QualitéManco.SelectedIndex = 0

    End Sub

    Private Sub Appliquer_Série(ByVal ClésConcernés() As Object)
        'Cette procédure permet d'inscrire l'option de série à tous les timbres concernés.
        Dim DernièreClé As Object = ClésConcernés.Length - 1 'Indice de la dernière clef concernée.
        Dim NbTbr(0) As String 'Titres de Propriété dans la partie Utilisateur3
        Dim r As Integer 'Indice pour la boucle des timbres.

        Using BddTimbres
            Try
                'Les données actuelles doivent être chargées en mémoire avant d'être à nouveau inscrites dans la basse.
                Dim Lecture = BddTimbres.CreateCommand() 'Permet de lire sur les châmps utilisateurs.
                For r = 0 To DernièreClé
                    Lecture.CommandText = "SELECT Utilisateur3 FROM Timbres WHERE Clef = " & ClésConcernés(r)
                    Dim Lecteur = Lecture.ExecuteReader() 'Lecture des données.
                    Lecteur.Read()
                    NbTbr(r) = Lecteur.GetValue(0).ToString
                    If NbTbr(r).Length <= 5 Then 'Cette étape permet de corriger d'éventuelle erreur 
                        NbTbr(r) = "XXXXQ0X"
                    End If
                    ' The focused checkbox decides which list's flag is written to position 1.
                    ' When none has focus, each value is written back unchanged apart from the
                    ' default repair above.
                    If CheckBox_Série.Focused Then 'Teste si le focus correspond au bon timbre.
                        If CheckBox_Série.Checked Then
                            Mid(NbTbr(r), 1, 1) = "S" 'Entre la série dans la variable NbTbr.
                        Else
                            Mid(NbTbr(r), 1, 1) = "X" 'Entre la série dans la variable NbTbr.
                        End If
                    End If
                    If CheckBox_SérieDispo.Focused Then 'Teste si le focus correspond au bon timbre.
                        If CheckBox_SérieDispo.Checked Then
                            Mid(NbTbr(r), 1, 1) = "S" 'Entre la série dans la variable NbTbr.
                        Else
                            Mid(NbTbr(r), 1, 1) = "X" 'Entre la série dans la variable NbTbr.
                        End If
                    End If
                    If CheckBox_SérieManco.Focused Then 'Teste si le focus correspond au bon timbre.
                        If CheckBox_SérieManco.Checked Then
                            Mid(NbTbr(r), 1, 1) = "S" 'Entre la série dans la variable NbTbr.
                        Else
                            Mid(NbTbr(r), 1, 1) = "X" 'Entre la série dans la variable NbTbr.
                        End If
                    End If
                    ReDim Preserve NbTbr(r + 1)
                    Lecteur.Close()
                Next
                ConnectBddTimbres = BddTimbres.BeginTransaction()
                RequeteBddTimbres.Connection = BddTimbres
                RequeteBddTimbres.Transaction = ConnectBddTimbres
                For r = 0 To DernièreClé
                    RequeteBddTimbres.CommandText = "UPDATE Timbres SET Utilisateur3 = ? WHERE Clef = " & Str(ClésConcernés(r))
                    RequeteBddTimbres.Parameters.Clear()
                    RequeteBddTimbres.Parameters.AddWithValue("@Utilisateur3", NbTbr(r))
                    RequeteBddTimbres.ExecuteNonQuery() 'Finalise la mise à jour de la base de données et l'inscription des données.
                Next
                RequeteBddTimbres.Parameters.Clear()
                ConnectBddTimbres.Commit()
                BddTimbres.Close()
            Catch ex As Exception
                BddTimbres.Close()
                MessageBox.Show("La série n'a pas pu être enregistrée : " & ex.Message, "Série", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
        BddTimbres = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()

    End Sub

    Private Sub Appliquer_Valeurs(ByVal ClésConcernés() As Object, ByVal Evaluation_Taux As Integer)
        'Cette procédure permet d'éditer la valeur totale d'un lot de timbres.
        Dim DernièreClé As Object = ClésConcernés.Length - 1 'Indice de la dernière clef concernée.
        Dim r As Integer 'Renseigne la ligne pour les clefs
        Dim NeufConsidéré As Double
        Dim OblitéréConsidéré As Double
        Dim Valeurs(0) As Double 'Valeur totale de chaque timbre.

        ' Rates come from the boxes of the selected list. "à 80" gives 80 / 100 = 0.8. With any
        ' other Liste_Sélectionnée both rates stay 0 and every value becomes 0.
        Select Case Liste_Sélectionnée
            Case "C" 'Collection
                NeufConsidéré = Val(ComboBox_TauxNeufCollec.Text.Replace("à ", "")) / 100
                OblitéréConsidéré = Val(ComboBox_TauxOblitCollec.Text.Replace("à ", "")) / 100

            Case "M" 'Mancoliste
                NeufConsidéré = Val(ComboBox_TauxNeufManco.Text.Replace("à ", "")) / 100
                OblitéréConsidéré = Val(ComboBox_TauxOblitManco.Text.Replace("à ", "")) / 100

            Case "D" 'Dispoliste
                NeufConsidéré = Val(ComboBox_TauxNeufDispo.Text.Replace("à ", "")) / 100
                OblitéréConsidéré = Val(ComboBox_TauxOblitDispo.Text.Replace("à ", "")) / 100
        End Select

        Using BddTimbres
            Try
                Dim Lecture = BddTimbres.CreateCommand() 'Permet de lire sur les cases Nb neuf, Nb oblitéré et Nb total.
                For r = 0 To DernièreClé
                    Lecture.CommandText = "SELECT CoteNeuf, CoteOblitere, NbTbrTotal, NbOblitere FROM Timbres WHERE Clef = " & ClésConcernés(r)
                    Dim Lecteur = Lecture.ExecuteReader() 'Lecture des données.
                    Lecteur.Read()
                    ' Mint copies are the total minus the used ones. With CoteNeuf 10, NbTbrTotal
                    ' 5, NbOblitere 2, CoteOblitere 4 and rates 0.8 and 0.5, the result is 10 × 3
                    ' × 0.8 + 4 × 2 × 0.5 = 28. A null column makes this throw, and the batch ends
                    ' in the Catch.
                    Valeurs(r) = Lecteur(0) * (Lecteur(2) - Lecteur(3)) * NeufConsidéré + Lecteur(1) * Lecteur(3) * OblitéréConsidéré
                    ReDim Preserve Valeurs(r + 1)
                    Lecteur.Close()
                Next
                ConnectBddTimbres = BddTimbres.BeginTransaction()
                RequeteBddTimbres.Connection = BddTimbres
                RequeteBddTimbres.Transaction = ConnectBddTimbres
                For r = 0 To DernièreClé
                    RequeteBddTimbres.CommandText = "UPDATE Timbres SET Valeur = " + GetDoubleSQL(Valeurs(r).ToString) + " WHERE Clef = " + Str(ClésConcernés(r))
                    RequeteBddTimbres.ExecuteNonQuery() 'Finalise la mise à jour de la base de données et l'inscription des données.
                Next
                ConnectBddTimbres.Commit()
                BddTimbres.Close()
            Catch ex As Exception
                BddTimbres.Close()
                MessageBox.Show("Les valeurs n'ont pas pu être mises à jour : " & ex.Message, "Valeurs", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Using
        BddTimbres = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
        BddTimbres.Open()
    End Sub

    ''' <summary>
    ''' The index set in the box and the quality digit passed are the same number, so box positions
    ''' must match the stored digits.
    ''' </summary>
    Private Sub ToolStripMenuItem13_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem13.Click
        '****************************************Changement de la qualité********************
        Dim Ensemble As Object
        Dim i As Integer
        Dim ClésConcernés() As Object

        Select Case Liste_Sélectionnée

            Case "C"
                ComboBox_Qualité.SelectedIndex = 2

                Ensemble = Liste_Timbres2.SelectedItems.Count - 1
                ReDim ClésConcernés(Ensemble)
                ' With no selection Ensemble is -1, the array is empty and Appliquer_Qualité
                ' writes nothing.
                For i = 0 To Ensemble
                    ClésConcernés(i) = Clés_Liste_Timbres2(Liste_Timbres2.SelectedIndices(i))
                Next
                Appliquer_Qualité(ClésConcernés, 2)

            Case "M"
                ComboBox_QualitéManco.SelectedIndex = 2

                Ensemble = ListBox_Mancoliste.SelectedItems.Count - 1
                ReDim ClésConcernés(Ensemble)
                For i = 0 To Ensemble
                    ClésConcernés(i) = Clés_Liste_Mancoliste(ListBox_Mancoliste.SelectedIndices(i))
                Next
                Appliquer_Qualité(ClésConcernés, 2)

            Case "D"
                ComboBox_QualitéDispo.SelectedIndex = 2

                Ensemble = ListBox_Dispoliste.SelectedItems.Count - 1
                ReDim ClésConcernés(Ensemble)
                For i = 0 To Ensemble
                    ClésConcernés(i) = Clés_Liste_Dispoliste(ListBox_Dispoliste.SelectedIndices(i))
                Next
                Appliquer_Qualité(ClésConcernés, 2)

        End Select
    End Sub

    Private Sub ToolStripMenuItem14_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem14.Click
        '****************************************Changement de la qualité********************
        Dim Ensemble As Object
        Dim i As Integer
        Dim ClésConcernés() As Object

        Select Case Liste_Sélectionnée

            Case "C"
                ComboBox_Qualité.SelectedIndex = 3

                Ensemble = Liste_Timbres2.SelectedItems.Count - 1
                ReDim ClésConcernés(Ensemble)
                For i = 0 To Ensemble
                    ClésConcernés(i) = Clés_Liste_Timbres2(Liste_Timbres2.SelectedIndices(i))
                Next
                Appliquer_Qualité(ClésConcernés, 3)

            Case "M"
                ComboBox_QualitéManco.SelectedIndex = 3

                Ensemble = ListBox_Mancoliste.SelectedItems.Count - 1
                ReDim ClésConcernés(Ensemble)
                For i = 0 To Ensemble
                    ClésConcernés(i) = Clés_Liste_Mancoliste(ListBox_Mancoliste.SelectedIndices(i))
                Next
                Appliquer_Qualité(ClésConcernés, 3)

            Case "D"
                ComboBox_QualitéDispo.SelectedIndex = 3

                Ensemble = ListBox_Dispoliste.SelectedItems.Count - 1
                ReDim ClésConcernés(Ensemble)
                For i = 0 To Ensemble
                    ClésConcernés(i) = Clés_Liste_Dispoliste(ListBox_Dispoliste.SelectedIndices(i))
                Next
                Appliquer_Qualité(ClésConcernés, 3)

        End Select
    End Sub

    Private Sub ToolStripMenuItem15_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem15.Click
        '****************************************Changement de la qualité********************
        Dim Ensemble As Object
        Dim i As Integer
        Dim ClésConcernés() As Object

        Select Case Liste_Sélectionnée

            Case "C"
                ComboBox_Qualité.SelectedIndex = 5

                Ensemble = Liste_Timbres2.SelectedItems.Count - 1
                ReDim ClésConcernés(Ensemble)
                For i = 0 To Ensemble
                    ClésConcernés(i) = Clés_Liste_Timbres2(Liste_Timbres2.SelectedIndices(i))
                Next
                Appliquer_Qualité(ClésConcernés, 5)

            Case "M"
                ComboBox_QualitéManco.SelectedIndex = 5

                Ensemble = ListBox_Mancoliste.SelectedItems.Count - 1
                ReDim ClésConcernés(Ensemble)
                For i = 0 To Ensemble
                    ClésConcernés(i) = Clés_Liste_Mancoliste(ListBox_Mancoliste.SelectedIndices(i))
                Next
                Appliquer_Qualité(ClésConcernés, 5)

            Case "D"
                ComboBox_QualitéDispo.SelectedIndex = 5

                Ensemble = ListBox_Dispoliste.SelectedItems.Count - 1
                ReDim ClésConcernés(Ensemble)
                For i = 0 To Ensemble
                    ClésConcernés(i) = Clés_Liste_Dispoliste(ListBox_Dispoliste.SelectedIndices(i))
                Next
                Appliquer_Qualité(ClésConcernés, 5)

        End Select
    End Sub

    Private Sub ToolStripMenuItem16_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem16.Click
        '****************************************Changement de la qualité********************
        Dim Ensemble As Object
        Dim i As Integer
        Dim ClésConcernés() As Object

        Select Case Liste_Sélectionnée

            Case "C"
                ' SelectedIndex 8 needs at least nine items in each quality box, or it throws
                ' before anything is written.
                ComboBox_Qualité.SelectedIndex = 8

                Ensemble = Liste_Timbres2.SelectedItems.Count - 1
                ReDim ClésConcernés(Ensemble)
                For i = 0 To Ensemble
                    ClésConcernés(i) = Clés_Liste_Timbres2(Liste_Timbres2.SelectedIndices(i))
                Next
                Appliquer_Qualité(ClésConcernés, 8)

            Case "M"
                ComboBox_QualitéManco.SelectedIndex = 8

                Ensemble = ListBox_Mancoliste.SelectedItems.Count - 1
                ReDim ClésConcernés(Ensemble)
                For i = 0 To Ensemble
                    ClésConcernés(i) = Clés_Liste_Mancoliste(ListBox_Mancoliste.SelectedIndices(i))
                Next
                Appliquer_Qualité(ClésConcernés, 8)

            Case "D"
                ComboBox_QualitéDispo.SelectedIndex = 8

                Ensemble = ListBox_Dispoliste.SelectedItems.Count - 1
                ReDim ClésConcernés(Ensemble)
                For i = 0 To Ensemble
                    ClésConcernés(i) = Clés_Liste_Dispoliste(ListBox_Dispoliste.SelectedIndices(i))
                Next
                Appliquer_Qualité(ClésConcernés, 8)

        End Select
    End Sub

End Class

' Restores the stamp database from the archived export numbered by Ancien_Bdd, then reopens the
' shared connection and refreshes the form. The click handler closes BddTimbres and overwrites
' Timbres.mdb with the archive. If the Numero column is not 16 wide, it widens columns through
' DAO. It then reopens the OLE DB connection, restores the downloads list and reruns the catalogue
' and album routines.
Imports System
Imports System.IO
Imports System.Data.OleDb
Imports System.Drawing
Imports System.Net       ' pour téléchargement de fichiers et WebClient
Imports System.Math
Imports System.DirectoryServices
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip
Imports System.Net.Mail

Partial Public Class Collector
    Inherits System.Windows.Forms.Form

    Private Sub Bouton_Restaurer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles Bouton_Restaurer.Click

        ' fonction de restauration de la base de données
        Dim Nom As String = ""
        ' Nom stays empty when the handler is called with a Nothing sender, so the tab switch at
        ' the end is skipped.
        If Not IsNothing(sender) Then : Nom = sender.name : End If

        TextBox_Sauve.Text = "" : Bouton_Restaurer.Enabled = False
        ' Closing BddTimbres releases the file before it is overwritten; the check skips this when
        ' no database exists yet.
        If File.Exists(Fichier_Bdd) Then    ' car cela peut aussi venir du démarrage
            BddTimbres.Close()
        End If
        If File.Exists(Dossier_Appli + "\Archives\Exporter" + Trim(Str(Ancien_Bdd)) + ".mdb") Then
            File.Copy(Dossier_Appli + "\Archives\Exporter" + Trim(Str(Ancien_Bdd)) + ".mdb",
                      Dossier_Appli + "\Timbres.mdb", _
                      True)
            TextBox_Sauve.Text = Fichier_Bdd + " a été restaurée avec succès."
            ' on affecte les tailles de champs adéquates
            Dim db As DAO.DBEngine = New DAO.DBEngineClass
            Dim MyDb As DAO.Database = db.Workspaces(0).OpenDatabase(Application.StartupPath + "\Timbres.mdb")
            Try
                ' Raising the lock limit lets ALTER TABLE on a large table stay within Jet's
                ' per-file lock count.
                db.SetOption(DAO.SetOptionEnum.dbMaxLocksPerFile, 100000)
                Dim MyTable As DAO.TableDef = MyDb.TableDefs("Timbres")
                Dim i As Integer = MyTable.Fields("Numero").Size
                ' A width of 16 marks an already upgraded schema; any other width runs all three
                ' ALTER statements.
                If i <> 16 Then
                    MyDb.Execute("ALTER TABLE Timbres ALTER COLUMN Numero TEXT(16)")
                    MyDb.Execute("ALTER TABLE Timbres ALTER COLUMN Observation MEMO")
                    MyDb.Execute("ALTER TABLE Timbres ALTER COLUMN Description MEMO")
                End If
                MyDb.Close()
            Catch ex As Exception
                ' The copy has already succeeded at this point, so the message reports the restore
                ' and appends the error.
                TextBox_Sauve.Text = Fichier_Bdd + " a été restaurée, mais la mise à jour des tailles de champs a échoué : " + ex.Message
                MyDb.Close()
            End Try

            BddTimbres = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb")
            BddTimbres.Open()
            ' For selected index 2, TELECHARGEMENTS-2.old replaces TELECHARGEMENTS-2.txt and is
            ' then deleted.
            Dim Texte As Object = Dossier_Appli + "\Archives\TELECHARGEMENTS-" + CStr(CheckedList_Collections.SelectedIndex) + ".txt", Copia As Object = Dossier_Appli + "\Archives\TELECHARGEMENTS-" + CStr(CheckedList_Collections.SelectedIndex) + ".old"
            If File.Exists(Copia) Then
                File.Copy(Copia, Texte, True)
                File.Delete(Copia)
            End If
            Bouton = "Premier" : Maj_Catalogue() : Sélection_Auto() : Effacer_Albums() : Ecrire_Ini() : Nettoyer_Téléchargements()
        Else
            ' The database file is left untouched, but the connection is reopened.
            TextBox_Sauve.Text = "La base de données Exporter" + Trim(Str(Ancien_Bdd)) + ".mdb est ABSENTE. Restauration abandonnée." _
             : BddTimbres = New OleDb.OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Timbres.mdb") : BddTimbres.Open()
        End If

        ' on met les 1/4 de seconde car à 0.1 cela ne donne pas toujours le temps à la base de se mettre à jour
        Attente_Secondes(0.2) : Timer_025.Start()

        Bouton_Vider.Enabled = False : Bouton_Restaurer.Enabled = True : EntréeRecherche = True
        AlbumsModif = True : GridMofif = True

        ' Only a click on Bouton_Restaurer moves to the second tab.
        If Nom = "Bouton_Restaurer" Then : Onglets.SelectedIndex = 1 : End If


    End Sub

End Class

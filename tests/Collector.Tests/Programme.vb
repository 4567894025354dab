Imports System.Threading

''' <summary>
''' Aide des tests : un fil d'interface (STA) qui fait tourner les formulaires du programme, une
''' installation neuve dans le dossier du test (celui de l'exe, comme Application.StartupPath), et
''' les réponses données aux boîtes de message et de saisie quand elles s'ouvrent.
''' </summary>
Public Module Programme
    Public ReadOnly Dossier As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c)
    Private Pilote As Control
    Private ReadOnly Réponses As New Queue(Of Object)
    ''' <summary>Textes des boîtes de message et de saisie vues, dans l'ordre.</summary>
    Public ReadOnly Vues As New List(Of String)
    ''' <summary>Adresse de HOSTFTP.txt que lit le programme : cette machine.</summary>
    Public AdresseServeur As String = "http://127.0.0.1:1/HOSTFTP.txt"

    Private Sub Démarrer()
        If Pilote IsNot Nothing Then Return
        Dim Prêt As New ManualResetEvent(False)
        Dim Fil As New Thread(Sub()
                                  Pilote = New Control
                                  Pilote.CreateControl()
                                  Dim Veille As New Windows.Forms.Timer With {.Interval = 100}
                                  AddHandler Veille.Tick, AddressOf Répondre
                                  Veille.Start()
                                  Prêt.Set()
                                  Application.Run()
                              End Sub)
        Fil.SetApartmentState(ApartmentState.STA)
        Fil.IsBackground = True
        Fil.Start()
        Prêt.WaitOne()
    End Sub

    ''' <summary>Exécute Action sur le fil d'interface et relance son exception éventuelle.</summary>
    Public Sub SurUI(Action As Action)
        Démarrer()
        Dim Erreur As Exception = Nothing
        Pilote.Invoke(Sub()
                          Try
                              Action()
                          Catch ex As Exception
                              Erreur = ex
                          End Try
                      End Sub)
        If Erreur IsNot Nothing Then Throw New Exception(Erreur.Message, Erreur)
    End Sub

    Public Function SurUI(Of T)(Fonction As Func(Of T)) As T
        Dim Résultat As T
        SurUI(Sub() Résultat = Fonction())
        Return Résultat
    End Function

    ''' <summary>Les prochaines boîtes reçoivent ces réponses : un MsgBoxResult pour une boîte de message, un texte pour une boîte de saisie.</summary>
    Public Sub Répondre(ParamArray Valeurs() As Object)
        SyncLock Réponses
            For Each v In Valeurs
                Réponses.Enqueue(v)
            Next
        End SyncLock
    End Sub

    Private Sub Répondre(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList
            If Not f.Modal OrElse f.GetType.Assembly Is GetType(Global.Collector.Collector).Assembly Then Continue For
            Dim Textes = Tous(f).Where(Function(c) TypeOf c Is Label OrElse TypeOf c Is TextBox).Select(Function(c) c.Text)
            Vues.Add(f.Text & " : " & String.Join(" ", Textes))
            Dim Réponse As Object = MsgBoxResult.Ok
            SyncLock Réponses
                If Réponses.Count > 0 Then Réponse = Réponses.Dequeue()
            End SyncLock
            If TypeOf Réponse Is String AndAlso Not Tous(f).OfType(Of TextBox).Any Then
                ' Boîte de fichier de Mono : le chemin dans la zone du nom, puis son bouton Enregistrer ou Ouvrir.
                Tous(f).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = Réponse
                CType(f.AcceptButton, Button).PerformClick()
            ElseIf TypeOf Réponse Is String Then
                Dim Saisie = Tous(f).OfType(Of TextBox).First
                Saisie.Text = Réponse
                f.DialogResult = DialogResult.OK
            Else
                f.DialogResult = CType(CInt(Réponse), DialogResult)
            End If
        Next
    End Sub

    ''' <summary>Valeur d'un champ privé du formulaire.</summary>
    Public Function Champ(Objet As Object, Nom As String) As Object
        Return Objet.GetType.GetField(Nom, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(Objet)
    End Function

    Private Function Tous(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Tous(x)))
    End Function

    ''' <summary>
    ''' Installation neuve : la base vide à la place de Timbres.mdb, le fichier d'initialisation
    ''' d'origine, sans archives ni notes ; puis le formulaire principal du programme, chargé.
    ''' </summary>
    Public Function Démarrer_Programme() As Global.Collector.Collector
        SurUI(Sub()
                  For Each f In Application.OpenForms.Cast(Of Form).ToList
                      If f IsNot Pilote Then f.Dispose()
                  Next
              End Sub)
        File.Copy(Path.Combine(Dossier, "Archives", "Vide.mdb"), Path.Combine(Dossier, "Timbres.mdb"), True)
        File.Copy(Path.Combine(Dossier, "Archives", "Origine.ini"), Path.Combine(Dossier, "Archives", "Timbres.ini"), True)
        For Each Archive In Directory.GetFiles(Path.Combine(Dossier, "Archives"), "*.mdb")
            If Path.GetFileName(Archive) <> "Vide.mdb" Then File.Delete(Archive)
        Next
        If File.Exists(Path.Combine(Dossier, "Aide", "Notes.rtf")) Then File.Delete(Path.Combine(Dossier, "Aide", "Notes.rtf"))
        Vues.Clear()
        ' Le serveur de l'éditeur est remplacé par cette machine (aucun serveur sur le port 1).
        Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\Software\PHILA-Collector", "AdresseHOSTFTP", AdresseServeur)
        Return SurUI(Function()
                         Dim Fiche = Global.Collector.My.MyProject.Forms.Collector
                         Fiche.Show()
                         Return Fiche
                     End Function)
    End Function
End Module

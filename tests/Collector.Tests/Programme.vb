Imports System.Threading

''' <summary>
''' Aide des tests : un fil d'interface (STA) qui fait tourner les formulaires du programme, une
''' installation neuve dans le dossier du test (celui de l'exe, comme Application.StartupPath), et
''' les réponses données aux boîtes de message et de saisie quand elles s'ouvrent.
''' </summary>
Public Module Programme
    Public ReadOnly Dossier As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c)
    Private Pilote As Control
    Private Fil As Thread
    Private ReadOnly Réponses As New Queue(Of Object)
    ''' <summary>Textes des boîtes de message et de saisie vues, dans l'ordre.</summary>
    Public ReadOnly Vues As New List(Of String)
    ''' <summary>Adresse de HOSTFTP.txt que lit le programme : cette machine.</summary>
    Public AdresseServeur As String = "http://127.0.0.1:1/HOSTFTP.txt"

    Private Sub Démarrer()
        If Pilote IsNot Nothing Then Return
        AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf Arrêter
        Dim Prêt As New ManualResetEvent(False)
        Fil = New Thread(Sub()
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

    ''' <summary>
    ''' À la fin des tests, le fil d'interface ferme ses fenêtres et sort de sa boucle : sinon Mono,
    ''' en quittant, l'interrompt parfois au milieu d'un dessin, et le Graphics resté à moitié fait
    ''' fait tomber le processus quand il est finalisé. Inscrit avant le premier usage de System.Drawing,
    ''' il passe avant le GC.Collect de sortie de celui-ci, qui sinon finalisait des polices pendant que
    ''' le fil dessinait encore (double libération dans fontconfig, une fois sur sept).
    ''' </summary>
    Private Sub Arrêter(sender As Object, e As EventArgs)
        Pilote.BeginInvoke(Sub()
                               Fermer_Fenêtres()
                               Application.ExitThread()
                           End Sub)
        Fil.Join(10000)
    End Sub

    ''' <summary>Sur le fil d'interface : les fenêtres ouvertes par le programme sont détruites.</summary>
    Private Sub Fermer_Fenêtres()
        For Each f In Application.OpenForms.Cast(Of Form).ToList
            If f IsNot Pilote Then f.Dispose()
        Next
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
            ' Le message d'une boîte de Mono est dans son champ msgbox_text ; celui d'une saisie, dans un Label.
            Dim Message = f.GetType.GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)?.GetValue(f)
            Dim Textes = Tous(f).Where(Function(c) TypeOf c Is Label OrElse TypeOf c Is TextBox).Select(Function(c) c.Text).Concat({Message})
            Vues.Add(f.Text & " : " & String.Join(" ", Textes))
            Dim Réponse As Object = MsgBoxResult.Ok
            SyncLock Réponses
                If Réponses.Count > 0 Then Réponse = Réponses.Dequeue()
            End SyncLock
            If TypeOf Réponse Is String Then
                ' Boîte de saisie : sa zone de texte ; boîte de fichier : sa liste des noms.
                Dim Saisie = If(Tous(f).OfType(Of ComboBox).FirstOrDefault(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown), Tous(f).OfType(Of TextBox).First)
                Saisie.Text = Réponse
                If f.AcceptButton IsNot Nothing Then f.AcceptButton.PerformClick() Else f.DialogResult = DialogResult.OK
            Else
                f.DialogResult = CType(CInt(Réponse), DialogResult)
            End If
        Next
    End Sub

    ''' <summary>Valeur d'un champ privé du formulaire.</summary>
    Public Function Champ(Objet As Object, Nom As String) As Object
        Return Objet.GetType.GetField(Nom, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(Objet)
    End Function

    ''' <summary>Clic sur un contrôle qui n'a pas de PerformClick : son événement Click, joint par le programme.</summary>
    Public Sub Cliquer(Contrôle As Control)
        Lever(Contrôle, "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>Lève un événement d'un contrôle par sa méthode On... (OnMouseUp, OnClick...), comme un geste de l'utilisateur.</summary>
    Public Sub Lever(Contrôle As Control, Méthode As String, Argument As EventArgs)
        Contrôle.GetType.GetMethod(Méthode, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Contrôle, {Argument})
    End Sub

    ''' <summary>Appelle une méthode privée du programme ; sans arguments, un gestionnaire reçoit (Nothing, EventArgs.Empty).</summary>
    Public Sub Appeler(Objet As Object, Nom As String, ParamArray Arguments() As Object)
        Objet.GetType.GetMethod(Nom, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).Invoke(Objet, If(Arguments.Length = 0, New Object() {Nothing, EventArgs.Empty}, Arguments))
    End Sub

    ''' <summary>Lignes rendues par Sql sur une base du dossier d'installation, les colonnes jointes par « | ».</summary>
    Public Function Lignes(Sql As String, Optional Base As String = "Timbres.mdb") As List(Of String)
        Dim Résultat As New List(Of String)
        Using Connexion As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(Dossier, Base))
            Connexion.Open()
            Using Commande As New Mono.Data.Sqlite.SqliteCommand(Sql, Connexion), Lecteur = Commande.ExecuteReader()
                While Lecteur.Read()
                    Résultat.Add(String.Join("|", Enumerable.Range(0, Lecteur.FieldCount).Select(Function(i) Convert.ToString(Lecteur.GetValue(i)))))
                End While
            End Using
        End Using
        Return Résultat
    End Function

    ''' <summary>Sur le fil d'interface : laisse passer les messages jusqu'à ce que Condition soit vraie (10 s au plus).</summary>
    Public Function Attendre(Condition As Func(Of Boolean)) As Boolean
        Dim Fin = Now.AddSeconds(10)
        While Not Condition() AndAlso Now < Fin
            Application.DoEvents()
            Thread.Sleep(20)
        End While
        Return Condition()
    End Function

    Private Function Tous(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Tous(x)))
    End Function

    ''' <summary>
    ''' Installation neuve : la base vide à la place de Timbres.mdb, le fichier d'initialisation
    ''' d'origine, sans archives, notes ni photos ; puis le formulaire principal du programme, chargé.
    ''' Sql, s'il est donné, est exécuté sur la base neuve avant le démarrage (des timbres déjà saisis).
    ''' </summary>
    Public Function Démarrer_Programme(Optional Sql As String = Nothing) As Global.Collector.Collector
        SurUI(AddressOf Fermer_Fenêtres)
        File.Copy(Path.Combine(Dossier, "Archives", "Vide.mdb"), Path.Combine(Dossier, "Timbres.mdb"), True)
        If Sql IsNot Nothing Then
            Using Base As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(Dossier, "Timbres.mdb"))
                Base.Open()
                Using Commande As New Mono.Data.Sqlite.SqliteCommand(Sql, Base)
                    Commande.ExecuteNonQuery()
                End Using
            End Using
        End If
        File.Copy(Path.Combine(Dossier, "Archives", "Origine.ini"), Path.Combine(Dossier, "Archives", "Timbres.ini"), True)
        For Each Archive In Directory.GetFiles(Path.Combine(Dossier, "Archives"), "*.mdb")
            If Path.GetFileName(Archive) <> "Vide.mdb" Then File.Delete(Archive)
        Next
        If File.Exists(Path.Combine(Dossier, "Aide", "Notes.rtf")) Then File.Delete(Path.Combine(Dossier, "Aide", "Notes.rtf"))
        ' Photos\ comme à l'installation : ses seuls fichiers livrés, sans dossiers de pays.
        For Each Dossier_Photos In Directory.GetDirectories(Path.Combine(Dossier, "Photos"))
            Directory.Delete(Dossier_Photos, True)
        Next
        For Each Photo In Directory.GetFiles(Path.Combine(Dossier, "Photos"))
            If Not {"MANQUANT.JPG", "MANQUANT-D.JPG", "WHITE.JPG", "Timbre.gif"}.Contains(Path.GetFileName(Photo)) Then File.Delete(Photo)
        Next
        Vues.Clear()
        ' Le serveur de l'éditeur est remplacé par cette machine (aucun serveur sur le port 1).
        Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\Software\PHILA-Collector", "AdresseHOSTFTP", AdresseServeur)
        Return SurUI(Function()
                         Dim Fiche = Global.Collector.My.MyProject.Forms.Collector
                         Fiche.Show()
                         Fiche.Activate()
                         ' Le pointeur de Xvfb, au centre de l'écran, passerait sur les boutons et leurs info-bulles :
                         ' il va juste hors de la fenêtre, que Mono place en cascade à partir de (22, 22).
                         Cursor.Position = New Point(Fiche.Left - 1, Fiche.Top - 1)
                         Return Fiche
                     End Function)
    End Function
End Module

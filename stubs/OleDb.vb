' Tient lieu du fournisseur OLE DB Microsoft.Jet.OLEDB.4.0 (System.Data.OleDb et le moteur Jet),
' absent sous Linux. Les fichiers .mdb sont des bases SQLite, atteintes par Mono.Data.Sqlite.
' Seuls les membres appelés par le programme existent. Le SQL Jet reçu est traduit pour SQLite :
'  - DELETE * FROM t                     -> DELETE FROM t
'  - SELECT * INTO t FROM s ...          -> création de t sur le modèle de s, puis INSERT INTO t SELECT * FROM s ...
'  - LEFT(x, n)                          -> fonction GAUCHE(x, n), comparée sans égard à la casse
'  - LIKE                                -> fonction like() de Jet : %, _, [liste], [!liste], sans égard à la casse
'  - texte comparé (=, ORDER BY, DISTINCT) sans égard à la casse, accents compris (É = é) : collation NOCASE remplacée
'  - nombres ou dates écrits en texte ('18,5', ' 58', '12/05/1990') dans une colonne numérique ou date d'un
'    UPDATE ou d'un INSERT, en littéral ou en paramètre ? : convertis selon la culture courante, comme Jet
' Valeurs lues : entiers en Integer (Int32), réels en Double, dates en Date, comme Jet.
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Class OleDbConnection
        Implements IDisposable

        Private ReadOnly ChaîneConnexion As String
        Friend Sqlite As SqliteConnection
        Friend TransactionEnCours As OleDbTransaction

        Public Sub New(ConnectionString As String)
            ChaîneConnexion = ConnectionString
        End Sub

        Public Sub Open()
            If Sqlite IsNot Nothing Then Throw New InvalidOperationException("La connexion n'est pas fermée.")
            Sqlite = MoteurJet.Ouvrir(MoteurJet.SourceDonnées(ChaîneConnexion))
        End Sub

        ' Une transaction encore en cours est annulée, comme sous Jet.
        Public Sub Close()
            If Sqlite Is Nothing Then Return
            Sqlite.Dispose()
            Sqlite = Nothing
            TransactionEnCours = Nothing
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

        Public Function CreateCommand() As OleDbCommand
            Return New OleDbCommand("", Me)
        End Function

        ' Comme OLE DB, refuse une deuxième transaction tant que la première n'est pas validée
        ' (Mono.Data.Sqlite les imbriquerait, et la validation de la seconde ne validerait rien).
        Public Function BeginTransaction() As OleDbTransaction
            If TransactionEnCours IsNot Nothing Then Throw New InvalidOperationException("OleDbConnection ne prend pas en charge les transactions parallèles.")
            TransactionEnCours = New OleDbTransaction(Me, Sqlite.BeginTransaction())
            Return TransactionEnCours
        End Function

    End Class

    Public Class OleDbTransaction

        Private ReadOnly Connexion As OleDbConnection
        Private ReadOnly Transaction As SqliteTransaction

        Friend Sub New(Connexion As OleDbConnection, Transaction As SqliteTransaction)
            Me.Connexion = Connexion
            Me.Transaction = Transaction
        End Sub

        Public Sub Commit()
            Transaction.Commit()
            If Connexion.TransactionEnCours Is Me Then Connexion.TransactionEnCours = Nothing
        End Sub

    End Class

    Public Class OleDbParameter
        Public Property ParameterName As String
        Public Property Value As Object
    End Class

    ' Les paramètres sont liés aux ? dans l'ordre, leur nom ne compte pas.
    Public Class OleDbParameterCollection
        Inherits List(Of OleDbParameter)

        Public Function AddWithValue(ParameterName As String, Value As Object) As OleDbParameter
            Dim Paramètre As New OleDbParameter With {.ParameterName = ParameterName, .Value = Value}
            Add(Paramètre)
            Return Paramètre
        End Function

    End Class

    Public Class OleDbCommand
        Implements IDisposable

        Public Property CommandText As String = ""
        Public Property Connection As OleDbConnection
        ' Sous SQLite la transaction couvre toute la connexion : la propriété est seulement gardée.
        Public Property Transaction As OleDbTransaction
        Public ReadOnly Property Parameters As New OleDbParameterCollection

        Public Sub New()
        End Sub

        Public Sub New(CommandText As String, Connection As OleDbConnection, Optional Transaction As OleDbTransaction = Nothing)
            Me.CommandText = CommandText
            Me.Connection = Connection
            Me.Transaction = Transaction
        End Sub

        Private Function Préparer() As SqliteCommand
            Dim Valeurs As List(Of Object) = Parameters.Select(Function(P) P.Value).ToList()
            Dim Commande As New SqliteCommand(MoteurJet.Traduire(CommandText, Connection.Sqlite, Valeurs), Connection.Sqlite)
            For Each Valeur In Valeurs
                Commande.Parameters.Add(New SqliteParameter With {.Value = If(Valeur, DBNull.Value)})
            Next
            Return Commande
        End Function

        Public Function ExecuteNonQuery() As Integer
            Using Commande = Préparer()
                Return Commande.ExecuteNonQuery()
            End Using
        End Function

        Public Function ExecuteReader() As OleDbDataReader
            Dim Commande = Préparer()
            Return New OleDbDataReader(Commande, Commande.ExecuteReader())
        End Function

        ' Première colonne de la première ligne, Nothing s'il n'y a aucune ligne.
        Public Function ExecuteScalar() As Object
            Using Lecteur = ExecuteReader()
                Return If(Lecteur.Read(), Lecteur.GetValue(0), Nothing)
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

    Public Class OleDbDataReader
        Implements IDisposable

        Private ReadOnly Commande As SqliteCommand
        Private ReadOnly Lecteur As SqliteDataReader
        ' Comme sous OLE DB, HasRows reste vrai une fois toutes les lignes lues.
        Public ReadOnly Property HasRows As Boolean

        Friend Sub New(Commande As SqliteCommand, Lecteur As SqliteDataReader)
            Me.Commande = Commande
            Me.Lecteur = Lecteur
            HasRows = Lecteur.HasRows
        End Sub

        Public Function Read() As Boolean
            Return Lecteur.Read()
        End Function

        ' SQLite rend les entiers en Int64, Jet en Integer (Int32).
        Public Function GetValue(Index As Integer) As Object
            Dim Valeur As Object = Lecteur.GetValue(Index)
            If TypeOf Valeur Is Long AndAlso CLng(Valeur) >= Integer.MinValue AndAlso CLng(Valeur) <= Integer.MaxValue Then Return CInt(Valeur)
            Return Valeur
        End Function

        Default Public ReadOnly Property Item(Index As Integer) As Object
            Get
                Return GetValue(Index)
            End Get
        End Property

        Public Function GetString(Index As Integer) As String
            Return DirectCast(GetValue(Index), String)
        End Function

        Public Sub Close()
            Lecteur.Close()
            Commande.Dispose()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub

    End Class

    ' Ouverture des fichiers et traduction du SQL Jet pour SQLite (sert aussi au DAO de stubs/DAO.vb).
    Friend NotInheritable Class MoteurJet

        ' Jetons du SQL : texte entre apostrophes, nom entre crochets, mot, nombre, opérateur double, blancs, autre caractère.
        Private Shared ReadOnly Jetons As New Regex("'(?:[^']|'')*'|\[[^\]]*\]|[\p{L}_]\w*|\d+(?:\.\d+)?|<>|<=|>=|\s+|.", RegexOptions.Singleline)
        Private Shared ReadOnly DateIso As New Regex("^\d{4}-\d\d-\d\d \d\d:\d\d:\d\d$")
        Private Const FormatIso As String = "yyyy-MM-dd HH:mm:ss"

        Shared Sub New()
            SqliteFunction.RegisterFunction(GetType(ComparaisonJet))
            SqliteFunction.RegisterFunction(GetType(LikeJet))
            SqliteFunction.RegisterFunction(GetType(GaucheJet))
        End Sub

        ' Data Source de la chaîne de connexion, |DataDirectory| remplacé par le dossier des données
        ' (donnée "DataDirectory" du domaine d'application, sinon le dossier du programme).
        Friend Shared Function SourceDonnées(ChaîneConnexion As String) As String
            For Each Partie In ChaîneConnexion.Split(";"c)
                Dim Egal = Partie.IndexOf("="c)
                If Egal > 0 AndAlso Partie.Substring(0, Egal).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then
                    Dim Dossier = TryCast(AppDomain.CurrentDomain.GetData("DataDirectory"), String)
                    If String.IsNullOrEmpty(Dossier) Then Dossier = Global.System.Windows.Forms.Application.StartupPath
                    Return Regex.Replace(Partie.Substring(Egal + 1).Trim(), "\|DataDirectory\|", Dossier.Replace("$", "$$"), RegexOptions.IgnoreCase)
                End If
            Next
            Throw New ArgumentException("Data Source absent de la chaîne de connexion.")
        End Function

        ' SQLite ne comprend pas "\" dans les chemins. Comme Jet, refuse un fichier absent au lieu de le créer.
        Friend Shared Function Ouvrir(Chemin As String) As SqliteConnection
            Chemin = Chemin.Replace("\", "/")
            If Not File.Exists(Chemin) Then Throw New FileNotFoundException("Fichier '" & Chemin & "' introuvable.", Chemin)
            Dim Connexion As New SqliteConnection("Data Source=" & Chemin)
            Connexion.Open()
            Return Connexion
        End Function

        Friend Shared Function Traduire(Sql As String, Connexion As SqliteConnection, Valeurs As List(Of Object)) As String
            Dim T As List(Of String) = Jetons.Matches(Sql).Cast(Of Match)().Select(Function(M) M.Value).ToList()
            ' Rangs des jetons significatifs (hors blancs) dans T.
            Dim S As List(Of Integer) = Enumerable.Range(0, T.Count).Where(Function(i) T(i).Trim() <> "").ToList()
            Dim Mot = Function(k As Integer) If(k >= 0 AndAlso k < S.Count, T(S(k)).ToUpperInvariant(), "")

            If Mot(0) = "DELETE" AndAlso Mot(1) = "*" Then T(S(1)) = ""

            For k = 0 To S.Count - 2
                If Mot(k) = "LEFT" AndAlso Mot(k + 1) = "(" Then
                    T(S(k)) = "GAUCHE"
                    Dim Niveau = 0
                    For j = k + 1 To S.Count - 1
                        If Mot(j) = "(" Then Niveau += 1
                        If Mot(j) = ")" Then Niveau -= 1
                        If Niveau = 0 Then T(S(j)) &= " COLLATE NOCASE" : Exit For
                    Next
                End If
            Next

            If Mot(0) = "UPDATE" OrElse Mot(0) = "INSERT" Then
                Dim Genres = GenresColonnes(Connexion, T(S(If(Mot(0) = "UPDATE", 1, 2))))
                ' INSERT INTO t (c1, c2, ...) VALUES (v1, v2, ...) : chaque valeur va dans la colonne de même rang.
                Dim Colonnes As New List(Of String)
                If Mot(0) = "INSERT" AndAlso Mot(3) = "(" Then
                    Dim k = 4
                    While k < S.Count AndAlso Mot(k) <> ")"
                        If Mot(k) <> "," Then Colonnes.Add(T(S(k)))
                        k += 1
                    End While
                End If
                Dim Rang = -1, Niveau = 0, NumParamètre = -1
                For k = 1 To S.Count - 1
                    Dim Jeton = T(S(k)), Colonne As String = Nothing
                    If Mot(k) = "VALUES" Then Rang = 0
                    If Rang >= 0 AndAlso Jeton = "(" Then Niveau += 1
                    If Rang >= 0 AndAlso Jeton = ")" Then Niveau -= 1
                    If Rang >= 0 AndAlso Niveau = 1 AndAlso Jeton = "," Then Rang += 1
                    If Jeton = "?" Then NumParamètre += 1
                    If Jeton <> "?" AndAlso Not Jeton.StartsWith("'") Then Continue For
                    ' Colonne visée : "colonne = valeur", ou rang dans la liste VALUES.
                    If Mot(k - 1) = "=" Then
                        Colonne = T(S(k - 2))
                    ElseIf Niveau = 1 AndAlso Rang < Colonnes.Count AndAlso {"(", ","}.Contains(Mot(k - 1)) AndAlso {")", ","}.Contains(Mot(k + 1)) Then
                        Colonne = Colonnes(Rang)
                    End If
                    Dim Genre As Char
                    If Colonne Is Nothing OrElse Not Genres.TryGetValue(Colonne.Trim("["c, "]"c), Genre) Then Continue For
                    If Jeton = "?" Then
                        Valeurs(NumParamètre) = ValeurJet(Valeurs(NumParamètre), Genre)
                    Else
                        Dim Valeur = ValeurJet(Jeton.Substring(1, Jeton.Length - 2).Replace("''", "'"), Genre)
                        T(S(k)) = If(TypeOf Valeur Is Double, CDbl(Valeur).ToString("R", CultureInfo.InvariantCulture), "'" & CStr(Valeur) & "'")
                    End If
                Next
            End If

            ' SELECT * INTO t FROM s ... : t est créée comme s (types et collations), puis remplie.
            Dim RangInto = Enumerable.Range(0, S.Count).FirstOrDefault(Function(k) Mot(k) = "INTO")
            If Mot(0) = "SELECT" AndAlso RangInto > 0 Then
                Dim Source = T(S(Enumerable.Range(RangInto, S.Count - RangInto).First(Function(k) Mot(k) = "FROM") + 1)).Trim("["c, "]"c)
                Dim Cible = T(S(RangInto + 1))
                Dim Création As String
                Using Commande As New SqliteCommand("SELECT sql FROM sqlite_master WHERE type = 'table' AND name = ? COLLATE NOCASE", Connexion)
                    Commande.Parameters.Add(New SqliteParameter With {.Value = Source})
                    Création = CStr(Commande.ExecuteScalar())
                End Using
                Création = Regex.Replace(Création, "^CREATE\s+TABLE\s+(\[[^\]]*\]|""[^""]*""|[^\s(]+)", "CREATE TABLE " & Cible.Replace("$", "$$"), RegexOptions.IgnoreCase)
                T(S(RangInto)) = "" : T(S(RangInto + 1)) = ""
                Return Création & ";" & vbLf & "INSERT INTO " & Cible & " " & String.Concat(T)
            End If

            Return String.Concat(T)
        End Function

        ' Genre des colonnes d'une table : "N" numérique, "D" date ; les colonnes de texte n'y sont pas.
        Private Shared Function GenresColonnes(Connexion As SqliteConnection, Table As String) As Dictionary(Of String, Char)
            Dim Genres As New Dictionary(Of String, Char)(StringComparer.OrdinalIgnoreCase)
            Using Commande As New SqliteCommand("SELECT name, type FROM pragma_table_info(?)", Connexion)
                Commande.Parameters.Add(New SqliteParameter With {.Value = Table.Trim("["c, "]"c)})
                Using Lecteur = Commande.ExecuteReader()
                    While Lecteur.Read()
                        Dim Type = Lecteur.GetString(1).ToUpperInvariant()
                        If Type.Contains("DATE") Then
                            Genres(Lecteur.GetString(0)) = "D"c
                        ElseIf Type.Contains("INT") OrElse Type.Contains("DOUBLE") OrElse Type.Contains("REAL") Then
                            Genres(Lecteur.GetString(0)) = "N"c
                        End If
                    End While
                End Using
            End Using
            Return Genres
        End Function

        ' Conversion d'un texte écrit dans une colonne numérique ou date, selon la culture courante comme Jet.
        ' Les dates sont rangées en texte ISO, qui se trie dans l'ordre des dates.
        Private Shared Function ValeurJet(Valeur As Object, Genre As Char) As Object
            If Genre = "N"c AndAlso TypeOf Valeur Is String Then
                Dim Nombre As Double
                If Double.TryParse(CStr(Valeur), NumberStyles.Any, CultureInfo.CurrentCulture, Nombre) OrElse
                   Double.TryParse(CStr(Valeur), NumberStyles.Any, CultureInfo.InvariantCulture, Nombre) Then Return Nombre
                Throw New InvalidCastException("Type de données incompatible dans l'expression du critère.")
            End If
            If Genre = "D"c AndAlso TypeOf Valeur Is String Then
                Dim Jour As Date
                If Not Date.TryParse(CStr(Valeur), CultureInfo.CurrentCulture, DateTimeStyles.None, Jour) Then Throw New InvalidCastException("Type de données incompatible dans l'expression du critère.")
                Valeur = Jour
            End If
            If TypeOf Valeur Is Date Then Return CDate(Valeur).ToString(FormatIso, CultureInfo.InvariantCulture)
            Return Valeur
        End Function

        ' Valeur vue comme texte par Jet : date au format de la culture courante, nombre avec sa virgule.
        Friend Shared Function TexteJet(Valeur As Object) As String
            If TypeOf Valeur Is String AndAlso DateIso.IsMatch(CStr(Valeur)) Then
                Return CStr(Date.ParseExact(CStr(Valeur), FormatIso, CultureInfo.InvariantCulture))
            End If
            Return Convert.ToString(Valeur, CultureInfo.CurrentCulture)
        End Function

    End Class

    ' Remplace la collation NOCASE du schéma : texte comparé sans égard à la casse, accents compris (É = é), comme Jet.
    <SqliteFunction(Name:="NOCASE", FuncType:=FunctionType.Collation)>
    Friend Class ComparaisonJet
        Inherits SqliteFunction

        Public Overrides Function Compare(x As String, y As String) As Integer
            Return CultureInfo.CurrentCulture.CompareInfo.Compare(x, y, CompareOptions.IgnoreCase)
        End Function

    End Class

    ' Opérateur LIKE de Jet (mode ANSI-92) : % (suite quelconque), _ (un caractère), [liste] et [!liste],
    ' sans égard à la casse. SQLite appelle like(motif, valeur).
    <SqliteFunction(Name:="LIKE", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class LikeJet
        Inherits SqliteFunction

        Private ReadOnly Motifs As New Dictionary(Of String, Regex)

        Public Overrides Function Invoke(Args() As Object) As Object
            If TypeOf Args(0) Is DBNull OrElse TypeOf Args(1) Is DBNull Then Return DBNull.Value
            Dim Motif = MoteurJet.TexteJet(Args(0))
            Dim Expression As Regex = Nothing
            If Not Motifs.TryGetValue(Motif, Expression) Then
                Dim Traduction = Regex.Replace(Motif, "\[!?[^\]]*\]|[%_]|[^\[%_]+|\[",
                    Function(M)
                        If M.Value = "%" Then Return ".*"
                        If M.Value = "_" Then Return "."
                        If M.Value.Length > 1 AndAlso M.Value.StartsWith("[") Then
                            Dim Liste = Regex.Replace(M.Value.Substring(1, M.Value.Length - 2), "[\\\[\]^]", "\$0")
                            Return If(Liste.StartsWith("!"), "[^" & Liste.Substring(1), "[" & Liste) & "]"
                        End If
                        Return Regex.Escape(M.Value)
                    End Function)
                Expression = New Regex("^" & Traduction & "$", RegexOptions.IgnoreCase Or RegexOptions.Singleline Or RegexOptions.CultureInvariant)
                Motifs(Motif) = Expression
            End If
            Return Expression.IsMatch(MoteurJet.TexteJet(Args(1)))
        End Function

    End Class

    ' LEFT(texte, n) de Jet (LEFT est un mot réservé de SQLite).
    <SqliteFunction(Name:="GAUCHE", Arguments:=2, FuncType:=FunctionType.Scalar)>
    Friend Class GaucheJet
        Inherits SqliteFunction

        Public Overrides Function Invoke(Args() As Object) As Object
            If TypeOf Args(0) Is DBNull Then Return DBNull.Value
            Return Microsoft.VisualBasic.Left(MoteurJet.TexteJet(Args(0)), CInt(Args(1)))
        End Function

    End Class

End Namespace

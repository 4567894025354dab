' Tient lieu de DAO (Microsoft DAO 3.6, objets COM du moteur Jet), absent sous Linux : DBEngine,
' Workspaces(0).OpenDatabase, Database.TableDefs/Execute/Close, TableDef.Fields(...).Size, SetOption et
' CompactDatabase, sur les mêmes fichiers SQLite que System.Data.OleDb (stubs/OleDb.vb).
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Namespace Global.DAO

    Public Enum SetOptionEnum
        dbMaxLocksPerFile = 62
    End Enum

    Public Class DBEngine

        ' Seul l'espace de travail par défaut existe.
        Public ReadOnly Property Workspaces(Index As Object) As Workspace
            Get
                Return New Workspace()
            End Get
        End Property

        ' Réglage des verrous de Jet : sans objet pour SQLite.
        Public Sub SetOption(Optn As SetOptionEnum, Value As Object)
        End Sub

        ' Copie compactée de la base source ; comme sous Jet, la destination ne doit pas exister.
        Public Sub CompactDatabase(SrcName As String, DstName As String, Optional DstLocale As Object = Nothing,
                                   Optional Options As Object = Nothing, Optional SrcLocale As Object = Nothing)
            Using Connexion = MoteurJet.Ouvrir(SrcName), Commande As New SqliteCommand("VACUUM INTO ?", Connexion)
                Commande.Parameters.Add(New SqliteParameter With {.Value = DstName.Replace("\", "/")})
                Commande.ExecuteNonQuery()
            End Using
        End Sub

    End Class

    Public Class DBEngineClass
        Inherits DBEngine
    End Class

    Public Class Workspace

        Public Function OpenDatabase(Name As String, Optional Options As Object = Nothing,
                                     Optional [ReadOnly] As Object = Nothing, Optional Connect As Object = Nothing) As Database
            Return New Database(MoteurJet.Ouvrir(Name))
        End Function

    End Class

    Public Class Database

        Private ReadOnly Connexion As SqliteConnection

        Friend Sub New(Connexion As SqliteConnection)
            Me.Connexion = Connexion
        End Sub

        Public ReadOnly Property TableDefs(Nom As Object) As TableDef
            Get
                Return New TableDef(Connexion, CStr(Nom))
            End Get
        End Property

        ' SQLite n'a pas ALTER COLUMN : la table est refaite avec le nouveau type déclaré de la colonne,
        ' le reste de sa définition (COLLATE...) gardé. MEMO devient LONGTEXT, son synonyme Jet,
        ' que SQLite range en texte (MEMO y serait numérique). Les autres requêtes passent par la traduction OleDb.
        Public Sub Execute(Query As String, Optional Options As Object = Nothing)
            Dim Alter = Regex.Match(Query, "^\s*ALTER\s+TABLE\s+(\w+)\s+ALTER\s+COLUMN\s+(\w+)\s+(.+?)\s*$", RegexOptions.IgnoreCase)
            If Not Alter.Success Then
                Using Commande As New SqliteCommand(MoteurJet.Traduire(Query, Connexion, New List(Of Object)), Connexion)
                    Commande.ExecuteNonQuery()
                End Using
                Return
            End If
            Dim Table = Alter.Groups(1).Value
            Dim Type = If(Alter.Groups(3).Value.ToUpperInvariant() = "MEMO", "LONGTEXT", Alter.Groups(3).Value)
            Dim Création As String
            Using Commande As New SqliteCommand("SELECT sql FROM sqlite_master WHERE type = 'table' AND name = ? COLLATE NOCASE", Connexion)
                Commande.Parameters.Add(New SqliteParameter With {.Value = Table})
                Création = CStr(Commande.ExecuteScalar())
            End Using
            Création = Regex.Replace(Création, "([(,]\s*\[?" & Alter.Groups(2).Value & "\]?\s+)\w+(\s*\(\s*\d+\s*\))?", "${1}" & Type, RegexOptions.IgnoreCase)
            Création = Regex.Replace(Création, "^CREATE\s+TABLE\s+(\[[^\]]*\]|""[^""]*""|[^\s(]+)", "CREATE TABLE Modification_Colonne", RegexOptions.IgnoreCase)
            ' Le compteur du NuméroAuto (sqlite_sequence) est repris de l'ancienne table.
            Using Commande As New SqliteCommand("BEGIN; " & Création & "; INSERT INTO Modification_Colonne SELECT * FROM " & Table &
                                                "; UPDATE sqlite_sequence SET seq = (SELECT seq FROM sqlite_sequence WHERE name = @Table) WHERE name = 'Modification_Colonne'" &
                                                "; DROP TABLE " & Table & "; ALTER TABLE Modification_Colonne RENAME TO " & Table & "; COMMIT;", Connexion)
                Commande.Parameters.Add(New SqliteParameter("@Table", Table))
                Commande.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub Close()
            Connexion.Dispose()
        End Sub

    End Class

    Public Class TableDef

        Private ReadOnly Connexion As SqliteConnection
        Private ReadOnly Nom As String

        Friend Sub New(Connexion As SqliteConnection, Nom As String)
            Me.Connexion = Connexion
            Me.Nom = Nom
        End Sub

        Public ReadOnly Property Fields(Champ As Object) As Field
            Get
                Using Commande As New SqliteCommand("SELECT type FROM pragma_table_info(?) WHERE name = ? COLLATE NOCASE", Connexion)
                    Commande.Parameters.Add(New SqliteParameter With {.Value = Nom})
                    Commande.Parameters.Add(New SqliteParameter With {.Value = CStr(Champ)})
                    Dim Type = Commande.ExecuteScalar()
                    If Type Is Nothing Then Throw New ArgumentException("Élément non trouvé dans cette collection.")
                    Return New Field(CStr(Type))
                End Using
            End Get
        End Property

    End Class

    Public Class Field

        Private ReadOnly Type As String

        Friend Sub New(Type As String)
            Me.Type = Type
        End Sub

        ' Taille déclarée : n pour TEXT(n), 255 pour TEXT sans taille (défaut de Jet), 0 pour les autres (MEMO...).
        Public ReadOnly Property Size As Integer
            Get
                Dim Taille = Regex.Match(Type, "\((\d+)\)")
                If Taille.Success Then Return CInt(Taille.Groups(1).Value)
                Return If(Type.ToUpperInvariant().StartsWith("TEXT"), 255, 0)
            End Get
        End Property

    End Class

End Namespace

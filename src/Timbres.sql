-- Schéma des bases du programme (Timbres.mdb, Archives/Vide.mdb) : fichiers SQLite qui tiennent lieu des
-- bases Access, lus par les stand-ins de stubs/OleDb.vb et stubs/DAO.vb. La construction les crée avec sqlite3.
-- Types, d'après l'usage dans le code (les stand-ins rendent les valeurs dans les types .NET de Jet) :
--   Clef : NuméroAuto (Integer) ; des INSERT le donnent aussi (MAX(Clef) + 1).
--   Annee, CoteNeuf, CoteOblitere, Valeur : Double (Liste_Années.Items.IndexOf(CDbl(...)), GetDoubleSQL, SUM).
--   NbTbrTotal, NbOblitere : entiers longs ; Tirage aussi (borné à 2147483647 dans Collector.31.vb).
--   DateEmission, DateRetrait : dates (ORDER BY DateEmission), rangées en texte ISO par les stand-ins.
--   Numero : TEXT(16), taille vérifiée au démarrage par DAO (Fields("Numero").Size) ; Description, Observation :
--   mémo, écrit LONGTEXT (synonyme Jet de MEMO, que SQLite range en texte).
-- Le texte est en COLLATE NOCASE : le stand-in y met la comparaison de Jet, sans égard à la casse (É = é).
-- L'ordre des colonnes est celui des 25 champs que le code énumère (INSERT INTO Timbres (Clef, Numero, ...)).
CREATE TABLE Timbres (
    Clef INTEGER PRIMARY KEY AUTOINCREMENT,
    Numero TEXT(16) COLLATE NOCASE,
    Annee DOUBLE,
    ValeurCouleur TEXT COLLATE NOCASE,
    Description LONGTEXT COLLATE NOCASE,
    CoteNeuf DOUBLE,
    CoteOblitere DOUBLE,
    NbTbrTotal INTEGER,
    NbOblitere INTEGER,
    Valeur DOUBLE,
    Observation LONGTEXT COLLATE NOCASE,
    Pays TEXT COLLATE NOCASE,
    DateEmission DATETIME,
    DateRetrait DATETIME,
    Tirage INTEGER,
    Impression TEXT COLLATE NOCASE,
    Graveur TEXT COLLATE NOCASE,
    Dentelure TEXT COLLATE NOCASE,
    Numero2 TEXT COLLATE NOCASE,
    Numero3 TEXT COLLATE NOCASE,
    Lot TEXT COLLATE NOCASE,
    Page TEXT COLLATE NOCASE,
    Utilisateur1 TEXT COLLATE NOCASE,
    Utilisateur2 TEXT COLLATE NOCASE,
    Utilisateur3 TEXT COLLATE NOCASE
);

-- Le code ne fait que supprimer cette table des copies exportées (DROP TABLE Bourse) : ses colonnes ne sont pas connues.
CREATE TABLE Bourse (
    Clef INTEGER PRIMARY KEY
);

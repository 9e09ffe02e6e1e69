-- Database van versie 0 in SQLite, dat hier voor SQL Server instaat.
CREATE TABLE TblBasis (
    Id INTEGER PRIMARY KEY,
    Naam TEXT NOT NULL,
    Titel TEXT NOT NULL,
    Versie INTEGER NOT NULL,
    Email TEXT NOT NULL,
    Url TEXT NOT NULL,
    nummer INTEGER NULL
);
INSERT INTO TblBasis (Id, Naam, Titel, Versie, Email, Url, nummer)
VALUES (1, 'CydaRen', 'CydaRen', 0, 'info@cydaren.nl', 'http://www.cydaren.nl', 0);

CREATE TABLE TblGebruiker (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Email TEXT NOT NULL,
    WachtwoordOrigineel TEXT NOT NULL,
    WachtwoordNieuw TEXT NULL,
    Naam TEXT NOT NULL,
    Actief INTEGER NOT NULL
);

CREATE TABLE TblAfleveradres (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Adres TEXT NOT NULL,
    Postcode TEXT NOT NULL,
    Woonplaats TEXT NOT NULL,
    Land TEXT NOT NULL
);

CREATE TABLE TblMachtiging (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    GebruikerId INTEGER NOT NULL REFERENCES TblGebruiker(Id) ON DELETE CASCADE,
    AfleveradresId INTEGER NOT NULL REFERENCES TblAfleveradres(Id) ON DELETE CASCADE
);

CREATE TABLE TblArtikel (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Code TEXT NOT NULL,
    OmschrijvingKort TEXT NOT NULL,
    Omschrijving TEXT NULL,
    VerpNaam TEXT NOT NULL,
    VerpHoeveelheid INTEGER NULL,
    VerpEenheid TEXT NOT NULL
);

CREATE TABLE TblAfleveradresProfiel (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    StdSilo TEXT NOT NULL,
    StdHoeveelheid INTEGER NOT NULL,
    AfleveradresId INTEGER NOT NULL REFERENCES TblAfleveradres(Id) ON DELETE CASCADE,
    ArtikelId INTEGER NOT NULL REFERENCES TblArtikel(Id)
);

CREATE TABLE TblAflevermoment (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Omschrijving TEXT NOT NULL,
    Volgnummer INTEGER NOT NULL,
    Actief INTEGER NOT NULL
);

CREATE TABLE TblBestelling (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Afleverdatum DATETIME NOT NULL,
    Besteldatum DATETIME NOT NULL,
    Opmerking TEXT NULL,
    Status INTEGER NOT NULL,
    AfleveradresId INTEGER NOT NULL REFERENCES TblAfleveradres(Id),
    GebruikerId INTEGER NOT NULL REFERENCES TblGebruiker(Id),
    AflevermomentId INTEGER NOT NULL REFERENCES TblAflevermoment(Id)
);

CREATE TABLE TblBestellingRegel (
    Id INTEGER PRIMARY KEY AUTOINCREMENT,
    Silo VARCHAR(5) NULL,
    Aantal INTEGER NOT NULL,
    BestellingId INTEGER NOT NULL REFERENCES TblBestelling(Id) ON DELETE CASCADE,
    ArtikelId INTEGER NOT NULL REFERENCES TblArtikel(Id)
);

-- Baza zastępcza (stand-in) bazy Optimy (MS SQL Server) na PostgreSQL: tylko tabele i kolumny,
-- które czyta lub pisze JK_WZ_PWP i zastępnik API Optimy (stubs/CDN), oraz mała próbka danych.
-- Ładuje ją od nowa stubs/baza.sh. Nazwy w SQL Form1 (CDN.TraElem, Tre_TreID) trafiają tu przez
-- zamianę na małe litery; schemat cdn jest w search_path połączenia (App.config).
set client_min_messages = warning;
drop schema if exists cdn cascade;
create schema cdn;
set search_path = cdn, public;

-- odpowiedniki T-SQL: typ image i łączenie tekstu przez + (NULL, gdy któraś strona to NULL)
create domain image as bytea;
create function tekst_plus(text, text) returns text language sql immutable strict as 'select $1 || $2';
create operator + (leftarg = text, rightarg = text, function = tekst_plus);

-- jedna sekwencja dla wszystkich ID; próbka używa ID poniżej 1000
create sequence id start 1000;

create table Towary (Twr_TwrID int primary key, Twr_Kod text, Twr_Nazwa text, Twr_JM text);
create table Kontrahenci (Knt_KntID int primary key, Knt_Kod text, Knt_Nazwa1 text);
create table ProdReceptury (PdR_PdRId int primary key, PdR_TwrId int, PdR_Kod text, PdR_Nazwa text, PdR_Domyslna int);

-- dokumenty magazynowe: 307 PZ, 306 WZ, 317 PWP
create table TraNag (TrN_TrNID int primary key, TrN_TypDokumentu int, TrN_Bufor int default 0,
  TrN_NumerPelny text, TrN_DataDok date, TrN_DataWys date, TrN_DataSprzedazy date, TrN_MagZrdId int,
  TrN_PodID int, TrN_PodNazwa1 text);
-- pozycje; TrE_ProdTrEId: pozycja produktu PWP, której składnikiem jest ta pozycja
create table TraElem (TrE_TrEID int primary key, TrE_TrNId int, TrE_ProdTrEId int, TrE_TwrId int,
  TrE_TwrKod text, TrE_TwrNazwa text, TrE_Jm text, TrE_IloscJM numeric(15,4), TrE_CenaWWD numeric(15,2));
-- dostawy pozycji; wiersz z TrS_TrSIdDost = TrS_TrSID to sama dostawa (przyjęcie), inny z niej pobiera
create table TraSElem (TrS_TrSID int primary key, TrS_TrEId int, TrS_TrSIdDost int,
  TrS_Ilosc numeric(15,4), TrS_Wartosc numeric(15,2), TrS_WyborDostaw int);
create table TraSElemCechy (TsC_TrSID int primary key,
  TsC_Cecha1_Kod text, TsC_Cecha1_Wartosc text, TsC_Cecha1_DeAId int,
  TsC_Cecha2_Kod text, TsC_Cecha2_Wartosc text, TsC_Cecha2_DeAId int,
  TsC_Cecha3_Kod text, TsC_Cecha3_Wartosc text, TsC_Cecha3_DeAId int,
  TsC_Cecha4_Kod text, TsC_Cecha4_Wartosc text, TsC_Cecha4_DeAId int,
  TsC_Cecha5_Kod text, TsC_Cecha5_Wartosc text, TsC_Cecha5_DeAId int,
  TsC_Cecha6_Kod text, TsC_Cecha6_Wartosc text, TsC_Cecha6_DeAId int,
  TsC_Cecha7_Kod text, TsC_Cecha7_Wartosc text, TsC_Cecha7_DeAId int,
  TsC_Cecha8_Kod text, TsC_Cecha8_Wartosc text, TsC_Cecha8_DeAId int,
  TsC_Cecha9_Kod text, TsC_Cecha9_Wartosc text, TsC_Cecha9_DeAId int,
  TsC_Cecha10_Kod text, TsC_Cecha10_Wartosc text, TsC_Cecha10_DeAId int);

insert into Towary values (1, 'KRZ-01', 'Krzesło dębowe', 'szt'), (2, 'NOGA', 'Noga krzesła', 'szt'),
  (3, 'SIEDZ', 'Siedzisko', 'szt'), (4, 'OPARCIE', 'Oparcie', 'szt'), (5, 'STOL', 'Stół', 'szt'), (6, 'BLAT', 'Blat', 'szt');
insert into Kontrahenci values (1, 'FIRMA', 'Produkcja własna'), (2, 'KOWALSKI', 'Meble Kowalski Sp. z o.o.'),
  (3, 'DOM', 'Dom i Ogród S.A.');
-- STOL ma recepturę domyślną, KRZ-01 nie ma żadnej
insert into ProdReceptury values (1, 5, 'STD', 'Stół standard', 1);

insert into TraNag values (1, 307, 0, 'PZ/1/2026', '2026-12-01', '2026-12-01', '2026-12-01', 1, 2, 'Meble Kowalski Sp. z o.o.'),
  (2, 306, 0, 'WZ/1/2026', '2026-12-10', '2026-12-10', '2026-12-10', 1, 2, 'Meble Kowalski Sp. z o.o.'),
  (3, 306, 0, 'WZ/2/2026', '2026-12-11', '2026-12-11', '2026-12-11', 1, 3, 'Dom i Ogród S.A.');
insert into TraElem values
  (11, 1, null, 1, 'KRZ-01', 'Krzesło dębowe', 'szt', 10, 150), (12, 1, null, 2, 'NOGA', 'Noga krzesła', 'szt', 40, 20),
  (13, 1, null, 3, 'SIEDZ', 'Siedzisko', 'szt', 10, 50), (14, 1, null, 2, 'NOGA', 'Noga krzesła', 'szt', 20, 22),
  (15, 1, null, 5, 'STOL', 'Stół', 'szt', 2, 800), (16, 1, null, 4, 'OPARCIE', 'Oparcie', 'szt', 10, 30),
  (17, 1, null, 6, 'BLAT', 'Blat', 'szt', 5, 200),
  (21, 2, null, 1, 'KRZ-01', 'Krzesło dębowe', 'szt', 1, 250), (22, 2, null, 2, 'NOGA', 'Noga krzesła', 'szt', 6, 35),
  (23, 2, null, 3, 'SIEDZ', 'Siedzisko', 'szt', 1, 90), (24, 2, null, 4, 'OPARCIE', 'Oparcie', 'szt', 1, 60),
  (31, 3, null, 5, 'STOL', 'Stół', 'szt', 1, 1200), (32, 3, null, 6, 'BLAT', 'Blat', 'szt', 1, 350),
  (33, 3, null, 2, 'NOGA', 'Noga krzesła', 'szt', 4, 35);
-- dostawy PZ, potem pobrania z nich na WZ; NOGA na WZ/1 z dwóch dostaw
insert into TraSElem values (101, 11, 101, 10, 1500, 0), (102, 12, 102, 40, 800, 0), (103, 13, 103, 10, 500, 0),
  (104, 14, 104, 20, 440, 0), (105, 15, 105, 2, 1600, 0), (106, 16, 106, 10, 300, 0), (107, 17, 107, 5, 1000, 0),
  (201, 21, 101, 1, 150, 0), (202, 22, 102, 4, 80, 0), (203, 22, 104, 2, 44, 0), (204, 23, 103, 1, 50, 0),
  (205, 24, 106, 1, 30, 0), (301, 31, 105, 1, 800, 0), (302, 32, 107, 1, 200, 0), (303, 33, 102, 4, 80, 0);
insert into TraSElemCechy (TsC_TrSID, TsC_Cecha1_Kod, TsC_Cecha1_Wartosc) values
  (101, 'KOLOR', 'Dąb'), (102, 'KOLOR', 'Dąb'), (103, 'TKANINA', 'Len'),
  (104, 'KOLOR', 'Orzech'), (105, 'KOLOR', 'Dąb'),
  (201, 'KOLOR', 'Dąb'), (202, 'KOLOR', 'Dąb'), (203, 'KOLOR', 'Orzech'),
  (204, 'TKANINA', 'Len'), (301, 'KOLOR', 'Dąb');
-- dostawa KRZ-01: druga cecha w polu 3, pole 2 puste
update TraSElemCechy set TsC_Cecha3_Kod = 'PARTIA', TsC_Cecha3_Wartosc = 'P1' where TsC_TrSID in (101, 201);

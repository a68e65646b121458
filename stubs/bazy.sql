-- STAND-IN for the SQL Server databases of Comarch ERP Optima, on PostgreSQL: the configuration
-- database and two companies, with only the tables and columns that "Import KB z EPP" reads or
-- writes, and a little data. Run by psql as the server's superuser (see README.md); it makes
-- everything anew. Not Optima's schema.
SET client_min_messages = warning;
DROP DATABASE IF EXISTS "CDN_KNF_Konfiguracja";
DROP DATABASE IF EXISTS "CDN_Firma_Demo";
DROP DATABASE IF EXISTS "CDN_Firma_Druga";
DROP ROLE IF EXISTS optima;
CREATE ROLE optima LOGIN PASSWORD 'optima';
CREATE DATABASE "CDN_KNF_Konfiguracja" OWNER optima;
CREATE DATABASE "CDN_Firma_Demo" OWNER optima;

\c "CDN_KNF_Konfiguracja"
SET ROLE optima;
CREATE SCHEMA cdn;
CREATE TABLE cdn.bazy (baz_bazid serial PRIMARY KEY, baz_nazwa text, baz_nazwabazy text);
CREATE TABLE cdn.operatorzy (ope_opeid serial PRIMARY KEY, ope_kod text, ope_haslo text);
INSERT INTO cdn.bazy (baz_nazwa, baz_nazwabazy) VALUES ('Firma Demo', 'CDN_Firma_Demo'), ('Firma Druga', 'CDN_Firma_Druga');
INSERT INTO cdn.operatorzy (ope_kod, ope_haslo) VALUES ('ADMIN', 'admin');

\c "CDN_Firma_Demo"
SET ROLE optima;
-- Optima's SQL joins text with +, as SQL Server does.
CREATE OPERATOR + (LEFTARG = text, RIGHTARG = text, FUNCTION = textcat);
CREATE SCHEMA cdn;
CREATE TABLE cdn.firma (fir_firid serial PRIMARY KEY, fir_numer int, fir_wartosc text);
CREATE TABLE cdn.bnkrachunki (bra_braid serial PRIMARY KEY, bra_akronim text, bra_nazwa text, bra_typ int, bra_nieaktywny int DEFAULT 0);
CREATE TABLE cdn.bnkraporty (brp_brpid serial PRIMARY KEY, brp_braid int, brp_numerpelny text);
CREATE TABLE cdn.kontrahenci (knt_kntid serial PRIMARY KEY, knt_kod text NOT NULL UNIQUE, knt_nazwa1 text, knt_nazwa2 text,
  knt_nazwa3 text, knt_nip text, knt_nipkraj text, knt_nieaktywny int DEFAULT 0);
CREATE TABLE cdn.kategorie (kat_katid serial PRIMARY KEY, kat_kodogolny text);
CREATE TABLE cdn.dokdefinicje (ddf_ddfid serial PRIMARY KEY, ddf_symbol text);
CREATE TABLE cdn.bnknazwy (bna_bnaid serial PRIMARY KEY, bna_akronim text);
CREATE TABLE cdn.bnkzapisy (bzp_bzpid serial PRIMARY KEY, bzp_braid int, bzp_brpid int, bzp_ddfid int, bzp_numerobcy text,
  bzp_opis text, bzp_podmiotid int REFERENCES cdn.kontrahenci, bzp_nazwa1 text, bzp_nazwa2 text, bzp_nazwa3 text, bzp_katid int,
  bzp_datadok timestamp, bzp_bnaid int, bzp_rachuneknr text, bzp_kwota numeric(15,2), bzp_kwotasys numeric(15,2), bzp_kierunek int);
CREATE TABLE cdn.bnkzdarzenia (bzd_bzdid serial PRIMARY KEY, bzd_podmiotid int, bzd_dokumenttyp int, bzd_numerobcy text,
  bzd_kwotasys numeric(15,2), bzd_kwotarozsys numeric(15,2) DEFAULT 0);
CREATE TABLE cdn.bnkrozkwoty (brk_brkid serial PRIMARY KEY, brk_kwota numeric(15,2), brk_ldoktyp int, brk_ldokid int,
  brk_pdoktyp int, brk_pdokid int);
INSERT INTO cdn.firma (fir_numer, fir_wartosc) VALUES (1101, '5252248481'), (1494, '1');
INSERT INTO cdn.dokdefinicje (ddf_symbol) VALUES ('KP'), ('KW');
INSERT INTO cdn.kontrahenci (knt_kod, knt_nazwa1, knt_nip, knt_nipkraj) VALUES ('!NIEOKREŚLONY!', '!NIEOKREŚLONY!', '', ''),
  ('ALFA', 'Alfa sp. z o.o.', '1234563218', 'PL'), ('BETA', 'Beta S.A.', '7740001454', '');
INSERT INTO cdn.bnknazwy (bna_akronim) VALUES ('10901014');
INSERT INTO cdn.bnkzdarzenia (bzd_podmiotid, bzd_dokumenttyp, bzd_numerobcy, bzd_kwotasys, bzd_kwotarozsys) VALUES
  (3, 2, 'FS 12/2024', 1000, 0), (3, 2, 'FS 13/2024', 300, 0), (3, 2, 'FS 14/2024', 200, 0), (3, 2, 'FS 11/2024', 500, 500),
  (2, 2, 'FS 1/2024', 400, 0);
RESET ROLE;

-- The second company starts as a copy of the first, with other registers.
\c postgres
CREATE DATABASE "CDN_Firma_Druga" OWNER optima TEMPLATE "CDN_Firma_Demo";
\c "CDN_Firma_Demo"
SET ROLE optima;
INSERT INTO cdn.bnkrachunki (bra_akronim, bra_nazwa, bra_typ, bra_nieaktywny) VALUES ('KASA', 'Kasa główna', 1, 0),
  ('BANK', 'Rachunek bieżący', 2, 0), ('STARA', 'Kasa zamknięta', 1, 1);
INSERT INTO cdn.bnkraporty (brp_braid, brp_numerpelny) VALUES (1, 'RKB/1/2024/KASA'), (1, 'RKB/2/2024/KASA'), (2, 'WB/1/2024/BANK');
\c "CDN_Firma_Druga"
SET ROLE optima;
INSERT INTO cdn.bnkrachunki (bra_akronim, bra_nazwa, bra_typ, bra_nieaktywny) VALUES ('KASA2', 'Kasa oddziału', 1, 0),
  ('BANK2', 'Rachunek walutowy', 2, 0);
INSERT INTO cdn.bnkraporty (brp_braid, brp_numerpelny) VALUES (1, 'RKB/1/2024/KASA2'), (2, 'WB/1/2024/BANK2');

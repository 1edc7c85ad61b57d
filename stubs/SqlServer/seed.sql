-- Demo catalog of the SQL Server stand-in: the accounting tables and columns the program reads.
-- Dates are stored as Julian day numbers, set relative to the day the stand-in seeds.
CREATE TABLE FA (ID INTEGER PRIMARY KEY, Sel BIT, RelTPFak INT, Datum DATETIME, Cislo NVARCHAR(20),
  CisloObj NVARCHAR(32), VarSym NVARCHAR(20), Firma2 NVARCHAR(96), Jmeno2 NVARCHAR(64), Ulice2 NVARCHAR(64),
  Obec2 NVARCHAR(45), PSC2 NVARCHAR(15), Utvar2 NVARCHAR(64), RefZeme2 INT, RelForUh INT, KcCelkem MONEY,
  KcZaloha MONEY, KcLikv MONEY, CmCelkem MONEY, Pozn NVARCHAR(240), Pozn2 NVARCHAR(240), Email NVARCHAR(98),
  Email2 NVARCHAR(98), Tel NVARCHAR(40), Tel2 NVARCHAR(40), GSM NVARCHAR(40), RefAD INT, RefCin INT,
  RefDopravci INT, VPrPrefCas NVARCHAR(10), VPrPrepravce NVARCHAR(40), VPrVprUTService INT, VprZasilkovna NVARCHAR(40));
CREATE TABLE AD (ID INTEGER PRIMARY KEY, Tel NVARCHAR(40), Email NVARCHAR(98), GSM NVARCHAR(40));
CREATE TABLE FApol (ID INTEGER PRIMARY KEY, RefAg INT, RefSKz INT, Mnozstvi FLOAT, SText NVARCHAR(90), MJ NVARCHAR(10), KcJedn MONEY);
CREATE TABLE SKz (ID INTEGER PRIMARY KEY, Hmotnost FLOAT);

INSERT INTO FA (ID, Sel, RelTPFak, Datum, Cislo, CisloObj, VarSym, Firma2, Jmeno2, Ulice2, Obec2, PSC2, Utvar2, RefZeme2,
  RelForUh, KcCelkem, KcZaloha, KcLikv, CmCelkem, Pozn, Pozn2, Email, Email2, Tel, Tel2, GSM, RefAD, RefCin, RefDopravci,
  VPrPrefCas, VPrPrepravce, VPrVprUTService, VprZasilkovna) VALUES
 (1, 1, 1, julianday('now', 'localtime', 'start of day', '-5 days'), 'FV2026001', 'OBJ1001', '2026001', 'Alfa s.r.o.', 'Jan Novák',
  'Dlouhá 12', 'Praha', '11000', '', 41, 4, 1200, 300, 1500, 0, '', 'DR123456789CZ', 'info@alfa.example', '',
  '+420 777 123 456', '', '', 1, 0, 0, '', '', 0, ''),
 (2, 1, 1, julianday('now', 'localtime', 'start of day', '-6 days'), 'FV2026002', 'OBJ1002', '2026002', '', 'Petra Svobodová',
  'Krátká 3', 'Brno', '60200', '', 41, 2, 850.5, 0, 0, 0, '', 'RR987654321CZ', '', '', '', '', '603 111 222', 2, 0, 0,
  '', '', 0, ''),
 (3, 1, 1, julianday('now', 'localtime', 'start of day', '-8 days'), 'FV2026003', 'OBJ1003', '2026003', 'Beta a.s.', 'Karel Dvořák',
  'Nádražní 5', 'Ostrava', '70200', '', 41, 4, 2500, 0, 2500, 0, '', '40712345678', '', '', '', '', '', 3, 0, 0, '', '',
  0, ''),
 (4, 1, 1, julianday('now', 'localtime', 'start of day', '-10 days'), 'FV2026004', 'OBJ1004', '2026004', 'Gama s.r.o.', 'Eva Malá',
  'Hlavná 8', 'Bratislava', '81101', '', 189, 4, 1150, 0, 1150, 45.5, '', 'Z 1234567890', '', '', '', '', '', 4, 0, 0,
  '', '', 0, ''),
 (5, 0, 1, julianday('now', 'localtime', 'start of day', '-4 days'), 'FV2026005', 'OBJ1005', '2026005', '', 'Tomáš Černý',
  'Polní 1', 'Plzeň', '30100', '', 41, 4, 640, 0, 640, 0, '', 'NP555555555CZ', '', '', '', '', '', 1, 0, 0, '', '', 0, ''),
 (6, 1, 0, julianday('now', 'localtime', 'start of day', '-3 days'), 'FV2026006', 'OBJ1006', '2026006', 'Delta s.r.o.', 'Ivana Bílá',
  'Lesní 9', 'Liberec', '46001', '', 41, 4, 300, 0, 300, 0, '', '', '', '', '', '', '', 2, 0, 0, '', '', 0, ''),
 (7, 0, 1, julianday('now', 'localtime', 'start of day', '-7 days'), 'FV2026007', 'OBJ1007', '2026007', '', 'Marek Veselý',
  'Zahradní 4', 'Olomouc', '77900', '', 41, 4, 990, 0, 990, 0, '', 'RR111222333CZ', '', '', '', '', '', 4, 0, 0, '', '',
  0, '');

INSERT INTO AD (ID, Tel, Email, GSM) VALUES
 (1, '+420 777 123 456', 'jan.novak@example.com', ''),
 (2, '', '', '603 111 222'),
 (3, '', '', ''),
 (4, '420602111222', 'objednavky@gama.example', '');

INSERT INTO FApol (ID, RefAg, RefSKz, Mnozstvi, SText, MJ, KcJedn) VALUES
 (1, 1, 1, 2, 'Kniha', 'ks', 450),
 (2, 1, NULL, 1, 'Doprava', '', 300),
 (3, 3, 2, 3, 'Hrnek', 'ks', 120),
 (4, 3, 3, 2, 'Konvice', 'ks', 1030),
 (5, 4, 1, 1, 'Kniha', 'ks', 450),
 (6, 4, NULL, 1, 'Pojištění', '', 10000);

INSERT INTO SKz (ID, Hmotnost) VALUES (1, 0.4), (2, NULL), (3, 1.25);

-- The Lao-English dictionary that 002 reads from Dictionary\Lao.mdb. The build makes that file,
-- a SQLite database, from this script with sqlite3. Words compare without regard to case, as in
-- the Access database the program was written for; an empty Type or Pronunciation is NULL.
CREATE TABLE LaoEng (LaoWord TEXT COLLATE NOCASE, English TEXT, Type TEXT, Pronunciation TEXT);
CREATE TABLE EngLao (EngWord TEXT COLLATE NOCASE, Lao TEXT, Type TEXT, Pronunciation TEXT);

INSERT INTO LaoEng VALUES ('ສະບາຍດີ', 'hello', 'interjection', 'sa-baai-dii');
INSERT INTO LaoEng VALUES ('ນ້ຳ', 'water', 'noun', 'naam');
INSERT INTO LaoEng VALUES ('ກິນ', 'eat', 'verb', 'kin');
INSERT INTO LaoEng VALUES ('ເຮືອນ', 'house', NULL, NULL);
INSERT INTO LaoEng VALUES ('ດີ', 'good', 'adjective', NULL);
INSERT INTO LaoEng VALUES ('ດີ', 'well', NULL, 'dii');

INSERT INTO EngLao VALUES ('hello', 'ສະບາຍດີ', 'interjection', 'heh-loh');
INSERT INTO EngLao VALUES ('water', 'ນ້ຳ', 'noun', NULL);
INSERT INTO EngLao VALUES ('eat', 'ກິນ', 'verb', 'eet');
INSERT INTO EngLao VALUES ('house', 'ເຮືອນ', NULL, NULL);
INSERT INTO EngLao VALUES ('good', 'ດີ', 'adjective', NULL);

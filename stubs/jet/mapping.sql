-- Seed of the Jet stand-in: MappingEx1's database C:\Norlator\Mapping\mapping.mdb, a SQLite file.
CREATE TABLE T_AUTORI (ID_AUTORE INTEGER PRIMARY KEY, Nome TEXT, Cognome TEXT);
INSERT INTO T_AUTORI VALUES (1, 'Alessandro', 'Manzoni');
INSERT INTO T_AUTORI VALUES (2, 'Italo', 'Calvino');
INSERT INTO T_AUTORI VALUES (3, 'Grazia', 'Deledda');

-- Seed of the Jet stand-in: WebServiceMapping's database E:\Norlator\VSM\Mapping\ws.mdb, a SQLite file.
CREATE TABLE T_PRODUCTS (ID_PRODUCT INTEGER PRIMARY KEY, NAME TEXT, DESCRIPTION TEXT, PRICE REAL, QUANTITY INTEGER);

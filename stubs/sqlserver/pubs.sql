-- Seed of the SQL Server stand-in: database pubs, as SQLite. au_id is the key.
CREATE TABLE Authors (
    au_id varchar(11) NOT NULL PRIMARY KEY,
    au_lname varchar(40) NOT NULL,
    au_fname varchar(20) NOT NULL,
    phone char(12) NOT NULL DEFAULT 'UNKNOWN',
    address varchar(40) NULL,
    city varchar(20) NULL,
    state char(2) NULL,
    zip char(5) NULL,
    contract bit NOT NULL);
INSERT INTO Authors VALUES ('172-32-1176', 'White', 'Johnson', '408 496-7223', '10932 Bigge Rd.', 'Menlo Park', 'CA', '94025', 1);
INSERT INTO Authors VALUES ('213-46-8915', 'Green', 'Marjorie', '415 986-7020', '309 63rd St. #411', 'Oakland', 'CA', '94618', 1);
INSERT INTO Authors VALUES ('238-95-7766', 'Carson', 'Cheryl', '415 548-7723', '589 Darwin Ln.', 'Berkeley', 'CA', '94705', 1);
INSERT INTO Authors VALUES ('267-41-2394', 'O''Leary', 'Michael', '408 286-2428', '22 Cleveland Av. #14', 'San Jose', 'CA', '95128', 1);
INSERT INTO Authors VALUES ('341-22-1782', 'Smith', 'Meander', '913 843-0462', '10 Mississippi Dr.', 'Lawrence', 'KS', '66044', 0);

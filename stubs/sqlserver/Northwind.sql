-- Seed of the SQL Server stand-in: database Northwind, as SQLite. EmployeeID is an identity key.
CREATE TABLE Employees (
    EmployeeID INTEGER PRIMARY KEY AUTOINCREMENT,
    LastName nvarchar(20) NOT NULL,
    FirstName nvarchar(10) NOT NULL);
INSERT INTO Employees (LastName, FirstName) VALUES ('Davolio', 'Nancy');
INSERT INTO Employees (LastName, FirstName) VALUES ('Fuller', 'Andrew');
INSERT INTO Employees (LastName, FirstName) VALUES ('Leverling', 'Janet');

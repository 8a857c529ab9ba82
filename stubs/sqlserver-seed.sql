-- Seed for the SQL Server stand-in (stubs/SqlServer): the database Northwind, the login sa that sees
-- only it, a second user with table grants, and the five catalog procedures that
-- TableInfoData's GetTableDetails calls, computed from MariaDB's information_schema. Each procedure takes the table as
-- "owner.table" (owner is the database) or "table", and fills a temporary table whose declared
-- column types are the ones the callers read (INT, BOOLEAN as bit, VARCHAR) before returning it.
DROP DATABASE IF EXISTS Northwind;
CREATE DATABASE Northwind;
USE Northwind;

CREATE TABLE Categories (
  CategoryID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  CategoryName VARCHAR(15) NOT NULL,
  Description TEXT NULL,
  CONSTRAINT UQ_Categories_CategoryName UNIQUE (CategoryName)
);
CREATE TABLE Suppliers (
  SupplierID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  CompanyName VARCHAR(40) NOT NULL,
  Country VARCHAR(15) NULL DEFAULT 'USA'
);
CREATE TABLE Products (
  ProductID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  ProductName VARCHAR(40) NOT NULL,
  SupplierID INT NULL,
  CategoryID INT NULL,
  UnitPrice DECIMAL(10,2) NULL DEFAULT 0,
  UnitsInStock SMALLINT NULL DEFAULT 0,
  Discontinued BOOLEAN NOT NULL DEFAULT FALSE,
  CONSTRAINT FK_Products_Categories FOREIGN KEY (CategoryID) REFERENCES Categories (CategoryID),
  CONSTRAINT FK_Products_Suppliers FOREIGN KEY (SupplierID) REFERENCES Suppliers (SupplierID),
  CONSTRAINT CK_Products_UnitPrice CHECK (UnitPrice >= 0),
  INDEX IX_Products_Price (UnitPrice DESC, ProductName)
);
INSERT INTO Categories (CategoryName, Description) VALUES ('Beverages', 'Soft drinks, coffees, teas'), ('Condiments', 'Sauces and spreads');
INSERT INTO Suppliers (CompanyName, Country) VALUES ('Exotic Liquids', 'UK'), ('New Orleans Cajun Delights', DEFAULT);
INSERT INTO Products (ProductName, SupplierID, CategoryID, UnitPrice, UnitsInStock) VALUES
  ('Chai', 1, 1, 18.00, 39), ('Chang', 1, 1, 19.00, 17), ('Aniseed Syrup', 1, 2, 10.00, 13), ('Cajun Seasoning', 2, 2, 22.00, 53);

DROP USER IF EXISTS 'sa'@'%', 'clerk'@'%';
CREATE USER 'sa'@'%' IDENTIFIED BY 'northwind';
GRANT ALL ON Northwind.* TO 'sa'@'%';
CREATE USER 'clerk'@'%' IDENTIFIED BY 'clerk';
GRANT SELECT, INSERT, UPDATE ON Northwind.Products TO 'clerk'@'%';
GRANT SELECT ON Northwind.Categories TO 'clerk'@'%' WITH GRANT OPTION;
GRANT REFERENCES ON Northwind.Products TO 'sa'@'%';

DELIMITER //

CREATE FUNCTION TableOwner(TableName VARCHAR(200)) RETURNS VARCHAR(64)
  RETURN IF(LOCATE('.', TableName) > 0, SUBSTRING_INDEX(TableName, '.', 1), DATABASE()) //

CREATE FUNCTION TableShortName(TableName VARCHAR(200)) RETURNS VARCHAR(64)
  RETURN SUBSTRING_INDEX(TableName, '.', -1) //

CREATE PROCEDURE sp_MShelpcolumns(IN TableName VARCHAR(200), IN ColumnName VARCHAR(64), IN OrderBy VARCHAR(20), IN Flags INT)
BEGIN
  DROP TEMPORARY TABLE IF EXISTS helpcolumns;
  CREATE TEMPORARY TABLE helpcolumns (
    col_name VARCHAR(64), col_id INT, col_flags INT, col_typename VARCHAR(64), col_prec INT, col_len INT,
    col_basetypename VARCHAR(64), col_scale INT, col_null BOOLEAN, col_identity BOOLEAN, col_seed INT,
    col_increment INT, text VARCHAR(4000), col_rulname VARCHAR(64), col_defname VARCHAR(64));
  INSERT INTO helpcolumns
  SELECT COLUMN_NAME, ORDINAL_POSITION, IF(COLUMN_KEY = 'PRI', 4, 0), DATA_TYPE, NUMERIC_PRECISION,
    CASE DATA_TYPE WHEN 'tinyint' THEN 1 WHEN 'smallint' THEN 2 WHEN 'int' THEN 4 WHEN 'bigint' THEN 8
      WHEN 'decimal' THEN CASE WHEN NUMERIC_PRECISION <= 9 THEN 5 WHEN NUMERIC_PRECISION <= 19 THEN 9
        WHEN NUMERIC_PRECISION <= 28 THEN 13 ELSE 17 END
      WHEN 'date' THEN 3 WHEN 'datetime' THEN 8 ELSE CHARACTER_OCTET_LENGTH END,
    DATA_TYPE, NUMERIC_SCALE, IS_NULLABLE = 'YES', EXTRA LIKE '%auto_increment%',
    IF(EXTRA LIKE '%auto_increment%', @@auto_increment_offset, NULL),
    IF(EXTRA LIKE '%auto_increment%', @@auto_increment_increment, NULL),
    NULLIF(COLUMN_DEFAULT, 'NULL'), NULL, NULL
  FROM information_schema.COLUMNS
  WHERE TABLE_SCHEMA = TableOwner(TableName) AND TABLE_NAME = TableShortName(TableName)
    AND (ColumnName IS NULL OR COLUMN_NAME = ColumnName)
  ORDER BY ORDINAL_POSITION;
  SELECT * FROM helpcolumns ORDER BY col_id;
END //

CREATE PROCEDURE sp_MStablerefs(IN TableName VARCHAR(200), IN RefType VARCHAR(20), IN Direction VARCHAR(20), IN ReferencedTable VARCHAR(200))
BEGIN
  DROP TEMPORARY TABLE IF EXISTS tablerefs;
  CREATE TEMPORARY TABLE tablerefs (
    PK_Table VARCHAR(64), PK_Table_Owner VARCHAR(64), FK_Table VARCHAR(64), FK_Table_Owner VARCHAR(64),
    fk_col1 VARCHAR(64), fk_col2 VARCHAR(64), fk_col3 VARCHAR(64), fk_col4 VARCHAR(64), fk_col5 VARCHAR(64), fk_col6 VARCHAR(64), fk_col7 VARCHAR(64), fk_col8 VARCHAR(64), fk_col9 VARCHAR(64), fk_col10 VARCHAR(64), fk_col11 VARCHAR(64), fk_col12 VARCHAR(64), fk_col13 VARCHAR(64), fk_col14 VARCHAR(64), fk_col15 VARCHAR(64), fk_col16 VARCHAR(64),
    pk_col1 VARCHAR(64), pk_col2 VARCHAR(64), pk_col3 VARCHAR(64), pk_col4 VARCHAR(64), pk_col5 VARCHAR(64), pk_col6 VARCHAR(64), pk_col7 VARCHAR(64), pk_col8 VARCHAR(64), pk_col9 VARCHAR(64), pk_col10 VARCHAR(64), pk_col11 VARCHAR(64), pk_col12 VARCHAR(64), pk_col13 VARCHAR(64), pk_col14 VARCHAR(64), pk_col15 VARCHAR(64), pk_col16 VARCHAR(64),
    `Constraint` VARCHAR(64));
  INSERT INTO tablerefs
  SELECT k.REFERENCED_TABLE_NAME, k.REFERENCED_TABLE_SCHEMA, k.TABLE_NAME, k.TABLE_SCHEMA,
    MAX(IF(k.ORDINAL_POSITION = 1, k.COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 2, k.COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 3, k.COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 4, k.COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 5, k.COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 6, k.COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 7, k.COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 8, k.COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 9, k.COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 10, k.COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 11, k.COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 12, k.COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 13, k.COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 14, k.COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 15, k.COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 16, k.COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 1, k.REFERENCED_COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 2, k.REFERENCED_COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 3, k.REFERENCED_COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 4, k.REFERENCED_COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 5, k.REFERENCED_COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 6, k.REFERENCED_COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 7, k.REFERENCED_COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 8, k.REFERENCED_COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 9, k.REFERENCED_COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 10, k.REFERENCED_COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 11, k.REFERENCED_COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 12, k.REFERENCED_COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 13, k.REFERENCED_COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 14, k.REFERENCED_COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 15, k.REFERENCED_COLUMN_NAME, NULL)),
    MAX(IF(k.ORDINAL_POSITION = 16, k.REFERENCED_COLUMN_NAME, NULL)),
    k.CONSTRAINT_NAME
  FROM information_schema.KEY_COLUMN_USAGE k
  WHERE k.REFERENCED_TABLE_NAME IS NOT NULL
    AND ((k.TABLE_SCHEMA = TableOwner(TableName) AND k.TABLE_NAME = TableShortName(TableName))
      OR (k.REFERENCED_TABLE_SCHEMA = TableOwner(TableName) AND k.REFERENCED_TABLE_NAME = TableShortName(TableName)))
  GROUP BY k.CONSTRAINT_SCHEMA, k.TABLE_NAME, k.CONSTRAINT_NAME, k.REFERENCED_TABLE_SCHEMA, k.REFERENCED_TABLE_NAME, k.TABLE_SCHEMA;
  SELECT * FROM tablerefs ORDER BY `Constraint`;
END //

CREATE PROCEDURE sp_MStablechecks(IN TableName VARCHAR(200))
BEGIN
  DROP TEMPORARY TABLE IF EXISTS tablechecks;
  CREATE TEMPORARY TABLE tablechecks (
    constraint_name VARCHAR(64), text VARCHAR(4000), not_for_replication INT, disabled INT);
  INSERT INTO tablechecks
  SELECT CONSTRAINT_NAME, CHECK_CLAUSE, 0, 0
  FROM information_schema.CHECK_CONSTRAINTS
  WHERE CONSTRAINT_SCHEMA = TableOwner(TableName) AND TABLE_NAME = TableShortName(TableName);
  SELECT * FROM tablechecks ORDER BY constraint_name;
END //

CREATE PROCEDURE sp_MShelpindex(IN TableName VARCHAR(200), IN IndexName VARCHAR(64), IN Flags INT)
BEGIN
  DROP TEMPORARY TABLE IF EXISTS helpindex;
  CREATE TEMPORARY TABLE helpindex (
    name VARCHAR(64), status INT, indid INT, OrigFillFactor INT,
    key1 VARCHAR(64), key2 VARCHAR(64), key3 VARCHAR(64), key4 VARCHAR(64), key5 VARCHAR(64), key6 VARCHAR(64), key7 VARCHAR(64), key8 VARCHAR(64), key9 VARCHAR(64), key10 VARCHAR(64), key11 VARCHAR(64), key12 VARCHAR(64), key13 VARCHAR(64), key14 VARCHAR(64), key15 VARCHAR(64), key16 VARCHAR(64),
    Descending INT, SEGNAME VARCHAR(64));
  INSERT INTO helpindex
  SELECT s.INDEX_NAME,
    IF(MIN(s.NON_UNIQUE) = 0, 2, 0) + IF(s.INDEX_NAME = 'PRIMARY', 16 + 2048, 0)
      + IF(MIN(s.NON_UNIQUE) = 0 AND s.INDEX_NAME <> 'PRIMARY', 4096, 0),
    IF(s.INDEX_NAME = 'PRIMARY', 1, 2), 0,
    MAX(IF(s.SEQ_IN_INDEX = 1, s.COLUMN_NAME, NULL)),
    MAX(IF(s.SEQ_IN_INDEX = 2, s.COLUMN_NAME, NULL)),
    MAX(IF(s.SEQ_IN_INDEX = 3, s.COLUMN_NAME, NULL)),
    MAX(IF(s.SEQ_IN_INDEX = 4, s.COLUMN_NAME, NULL)),
    MAX(IF(s.SEQ_IN_INDEX = 5, s.COLUMN_NAME, NULL)),
    MAX(IF(s.SEQ_IN_INDEX = 6, s.COLUMN_NAME, NULL)),
    MAX(IF(s.SEQ_IN_INDEX = 7, s.COLUMN_NAME, NULL)),
    MAX(IF(s.SEQ_IN_INDEX = 8, s.COLUMN_NAME, NULL)),
    MAX(IF(s.SEQ_IN_INDEX = 9, s.COLUMN_NAME, NULL)),
    MAX(IF(s.SEQ_IN_INDEX = 10, s.COLUMN_NAME, NULL)),
    MAX(IF(s.SEQ_IN_INDEX = 11, s.COLUMN_NAME, NULL)),
    MAX(IF(s.SEQ_IN_INDEX = 12, s.COLUMN_NAME, NULL)),
    MAX(IF(s.SEQ_IN_INDEX = 13, s.COLUMN_NAME, NULL)),
    MAX(IF(s.SEQ_IN_INDEX = 14, s.COLUMN_NAME, NULL)),
    MAX(IF(s.SEQ_IN_INDEX = 15, s.COLUMN_NAME, NULL)),
    MAX(IF(s.SEQ_IN_INDEX = 16, s.COLUMN_NAME, NULL)),
    SUM(IF(s.COLLATION = 'D', POW(2, s.SEQ_IN_INDEX - 1), 0)), t.ENGINE
  FROM information_schema.STATISTICS s
  JOIN information_schema.TABLES t ON t.TABLE_SCHEMA = s.TABLE_SCHEMA AND t.TABLE_NAME = s.TABLE_NAME
  WHERE s.TABLE_SCHEMA = TableOwner(TableName) AND s.TABLE_NAME = TableShortName(TableName)
    AND (IndexName IS NULL OR s.INDEX_NAME = IndexName)
  GROUP BY s.INDEX_NAME, t.ENGINE;
  SELECT * FROM helpindex ORDER BY indid, name;
END //

CREATE PROCEDURE sp_MSobjectprivs(IN TableName VARCHAR(200))
BEGIN
  DROP TEMPORARY TABLE IF EXISTS objectprivs;
  CREATE TEMPORARY TABLE objectprivs (action INT, username VARCHAR(128), ProtectType INT);
  INSERT INTO objectprivs
  SELECT CASE PRIVILEGE_TYPE WHEN 'SELECT' THEN 193 WHEN 'INSERT' THEN 195 WHEN 'UPDATE' THEN 197
      WHEN 'DELETE' THEN 196 ELSE 26 END,
    SUBSTRING_INDEX(SUBSTRING(GRANTEE, 2), '''', 1), IF(IS_GRANTABLE = 'YES', 204, 205)
  FROM information_schema.TABLE_PRIVILEGES
  WHERE TABLE_SCHEMA = TableOwner(TableName) AND TABLE_NAME = TableShortName(TableName)
    AND PRIVILEGE_TYPE IN ('SELECT', 'INSERT', 'UPDATE', 'DELETE', 'REFERENCES');
  SELECT * FROM objectprivs ORDER BY username, action;
END //

DELIMITER ;

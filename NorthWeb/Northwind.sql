-- Northwind's Products table on MariaDB, with a few rows, and the login NorthWeb uses.
CREATE DATABASE IF NOT EXISTS Northwind;
USE Northwind;
CREATE TABLE IF NOT EXISTS Products (
  ProductID INT AUTO_INCREMENT PRIMARY KEY,
  ProductName VARCHAR(40) NOT NULL,
  UnitPrice DECIMAL(10,2),
  UnitsInStock SMALLINT,
  UnitsOnOrder SMALLINT
);
INSERT IGNORE INTO Products VALUES
  (1, 'Chai', 18.00, 39, 0),
  (2, 'Chang', 19.00, 17, 40),
  (3, 'Aniseed Syrup', 10.00, 13, 70),
  (4, 'Chef Anton''s Cajun Seasoning', 22.00, 53, 0),
  (5, 'Pâté chinois', 24.00, 115, 0);
CREATE USER IF NOT EXISTS 'northweb'@'localhost' IDENTIFIED BY 'northweb';
GRANT SELECT, UPDATE ON Northwind.* TO 'northweb'@'localhost';

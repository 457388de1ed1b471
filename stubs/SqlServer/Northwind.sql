-- Seed of the SQL Server stand-in: Northwind's Region table.
CREATE TABLE Region (RegionID INT NOT NULL PRIMARY KEY, RegionDescription NVARCHAR(50) NOT NULL);
INSERT INTO Region (RegionID, RegionDescription) VALUES (1, 'Eastern'), (2, 'Western'), (3, 'Northern'), (4, 'Southern');

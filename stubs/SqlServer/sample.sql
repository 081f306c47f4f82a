-- Sample databases for the SQL Server stand-in (mono SqlServer.exe PORT FOLDER LOGIN PASSWORD sample.sql).
-- Blocks are split by GO lines; SQL inside a block is run on the stand-in's SQLite file of the database,
-- so (max) is written as ntext and image.
CREATE DATABASE Shop_20
GO
USE Shop_20
GO
CREATE TABLE Orders (Ord_Id int PRIMARY KEY, Ord_Customer nvarchar(50), Ord_Note ntext, Ord_Date datetime, Ord_Total decimal(18,2), Ord_Rate float, Ord_Paid bit, Ord_Items bigint, Ord_Scan image);
INSERT INTO Orders VALUES (1, 'Anna', 'first order', '2024-03-05 10:15:00', 120.50, 0.5, 1, 3, X'FFD8FF00');
INSERT INTO Orders VALUES (2, 'Bert', NULL, '2025-07-01 08:00:00', 99.99, 1.25, 0, 1, NULL);
INSERT INTO Orders VALUES (3, 'Carl', 'it''s late', '2026-01-20 17:30:00', 5.00, 2, 1, 12, X'00010203');
GO
CREATE DATABASE MT004_SG
GO
USE MT004_SG
GO
CREATE TABLE DORDANOR_Signature (SG_Id int PRIMARY KEY, SG_AccId int, SG_AcNum nvarchar(20), SG_AgentId int, SG_Active bit, SG_UserId int, SG_Date datetime, SG_Style nvarchar(10), SG_CCY nvarchar(3), SG_Image1 image);
CREATE TABLE DORDANOR_Signature2 (SG_Id int PRIMARY KEY, SG_AccId int, SG_AcNum nvarchar(20), SG_AgentId int, SG_Active bit, SG_UserId int, SG_Date datetime, SG_Style nvarchar(10), SG_CCY nvarchar(3), SG_Image1 image);
INSERT INTO DORDANOR_Signature VALUES (1, 501, '1000-01', 7, 1, 3, '2025-02-10 09:00:00', 'A', 'USD', X'89504E470D0A1A0A01');
INSERT INTO DORDANOR_Signature VALUES (2, 502, '1000-02', 7, 1, 3, '2026-04-22 14:45:00', 'B', 'EUR', X'89504E470D0A1A0A02');
INSERT INTO DORDANOR_Signature VALUES (3, 503, '1000-03', 8, 0, 4, '2019-11-30 11:11:00', 'A', 'IQD', X'89504E470D0A1A0A03');
GO

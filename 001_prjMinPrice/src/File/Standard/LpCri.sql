-- File\Standard\LpCri.mdb: unit prices (gclsDbCri); the price column is "Price" & gUseCriNo.
CREATE TABLE Cri (
	Code TEXT(50) PRIMARY KEY,
	Price1 DOUBLE,
	Price2 DOUBLE
);
-- 機器間接費の技術者（8103050010）と技術員（8103050020）の単価
INSERT INTO Cri (Code, Price1, Price2) VALUES
	('8103050010', 40000, 40000),
	('8103050020', 30000, 30000);

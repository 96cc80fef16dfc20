-- File\Standard\LpCri.mdb: unit prices (gclsDbCri); the price column is "Price" & gUseCriNo.
CREATE TABLE Cri (
	Code TEXT(50) PRIMARY KEY,
	Price1 DOUBLE,
	Price2 DOUBLE
);

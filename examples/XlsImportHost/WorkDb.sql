-- The host's work database that 002 (LpXlsImport) is handed: XlsToMdb and CsvToMdb clear PdfStreamTj and
-- PdfStreamHead, then fill PdfStreamHead. Columns as 003's mirror of these tables (mdlDataBase.vb).
CREATE TABLE PdfStreamHead (
	ReportId LONG,
	ReportNo LONG,
	LineNo LONG,
	PageNo LONG,
	Musi LONG,
	BodyDelimiter LONG,
	Level0 TEXT(255),
	Level1 TEXT(255),
	Level2 TEXT(255),
	Level3 TEXT(255),
	hName TEXT(255),
	hStand TEXT(255),
	hUnit TEXT(255),
	Quantity1 DOUBLE,
	Quantity2 DOUBLE,
	Price1 DOUBLE,
	Price2 DOUBLE,
	Total1 DOUBLE,
	Total2 DOUBLE,
	Outline1 TEXT(255),
	UserCode LONG,
	UserCodeType LONG,
	KanriCode TEXT(255),
	Temp1 MEMO,
	Temp2 MEMO,
	Temp3 MEMO
);
CREATE TABLE PdfStreamTj (
	PageNo LONG,
	ReportId LONG,
	ObjOrder LONG,
	Operator TEXT(64),
	[Text] TEXT(255),
	X1 DOUBLE,
	Y1 DOUBLE,
	X2 DOUBLE,
	Y2 DOUBLE,
	Tfs DOUBLE
);

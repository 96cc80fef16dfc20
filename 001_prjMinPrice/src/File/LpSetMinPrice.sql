-- File\LpSetMinPrice.mdb: the program's settings (gclsDbSet).
CREATE TABLE Setting (
	Type LONG,
	Name TEXT(255),
	StrValue TEXT(255),
	NumValue DOUBLE
);
CREATE TABLE SetOption (
	ID LONG PRIMARY KEY,
	Result DOUBLE,
	Contents TEXT(255),
	Comment TEXT(255)
);
-- ID 7: consumption tax rate (%)
INSERT INTO SetOption (ID, Result, Contents, Comment) VALUES (7, 10, '', '');

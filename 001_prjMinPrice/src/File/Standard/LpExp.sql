-- File\Standard\LpExp.mdb: the expense library (gclsDbExp).
CREATE TABLE Expenses (
	ID LONG,
	Big LONG,
	Mdl LONG,
	Sml LONG,
	経費Name TEXT(255),
	経費ToolTip MEMO,
	式Name TEXT(255),
	Field1 TEXT(255),
	Field2 TEXT(255),
	Field3 TEXT(255),
	Field4 TEXT(255),
	Field5 TEXT(255),
	Field6 TEXT(255)
);
CREATE TABLE ExpOption (
	Big LONG,
	Mdl LONG,
	Kind LONG,
	Result DOUBLE,
	Comment TEXT(255),
	LclStr1 TEXT(255)
);
CREATE TABLE Exp_Ind (
	ID LONG,
	Big LONG,
	Name TEXT(255),
	Visible YESNO
);
CREATE TABLE Exp_Marume (
	ID LONG,
	Mdl LONG,
	Sml LONG,
	Value TEXT(255),
	LclStr1 TEXT(255),
	LclStr2 TEXT(255),
	LclStr3 TEXT(255),
	LclStr4 TEXT(255)
);
CREATE TABLE MinPrice (
	Big LONG,
	Mdl LONG,
	Sml LONG,
	Text1 TEXT(255),
	SortOrder LONG,
	Memo1 MEMO,
	Explain MEMO,
	MakedLand YESNO,
	NewItem YESNO,
	PRIMARY KEY (Big, Mdl, Sml)
);

-- 親アプリの LpSet（環境）。ID 60 = 親アプリの種類（0 造園）。ID 61（年度,版）が無いので 2002 年度版として動く。
CREATE TABLE Environ ([ID] LONG, [SetName] TEXT(255));
INSERT INTO Environ VALUES (60, '0');

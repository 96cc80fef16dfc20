-- 親アプリの LpWork（作業用）。ShowForm に LpWorkPath で渡す。ID 30 = 港湾ランク。
CREATE TABLE _Public ([ID] LONG, [Result] LONG, [LclStr1] TEXT(255));
CREATE TABLE Cri_Base_Ind ([県ID] SHORT, [種別ID] SHORT, [Used] SHORT);
CREATE TABLE SpeHistory ([Special] TEXT(12), [Code] TEXT(120), [History] MEMO, [Vals] MEMO);
INSERT INTO _Public VALUES (30, 1, NULL);

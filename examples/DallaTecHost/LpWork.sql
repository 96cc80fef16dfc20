-- 親アプリの LpWork（作業用）。ShowForm に LpWorkPath で渡す。ID 30 = 港湾ランク。
CREATE TABLE _Public ([ID] LONG, [Result] LONG, [LclStr1] TEXT(255));
CREATE TABLE Cri_Base_Ind ([県ID] SHORT, [種別ID] SHORT, [Used] SHORT);
CREATE TABLE SpeHistory ([Special] TEXT(12), [Code] TEXT(120), [History] MEMO, [Vals] MEMO);
INSERT INTO _Public VALUES (30, 1, NULL);
-- 単価を使う県（県ID 44 の種別 1 は Cri_Base の Price1）
INSERT INTO Cri_Base_Ind VALUES (44, 1, 1);
-- 親アプリが持つ使用単価（例の親アプリが DataTableUsedCri に渡す。単価ウィンドウの「マイ商品」）
CREATE TABLE UsedCri ([Code] TEXT(15), [cName] TEXT(128), [cStand] TEXT(128), [cUnit] TEXT(8), [UsedPrice1] CURRENCY, [CriKind] SHORT);
INSERT INTO UsedCri VALUES
 ('985000000001', 'カラー骨材', '赤', 'kg', 320, 6),
 ('8100000010', '普通作業員', '', '人', 20500, 6);

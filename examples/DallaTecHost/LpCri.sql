-- 親アプリの LpCri（単価）。ShowForm に LpCriPath で渡す。
CREATE TABLE Cri ([Index] LONG, [Code] TEXT(15), [cName] TEXT(128), [cStand] TEXT(128), [cUnit] TEXT(8),
    [Price1] CURRENCY, [Price2] CURRENCY, [Price3] CURRENCY, [Price4] CURRENCY, [Price5] CURRENCY,
    [Price6] CURRENCY, [Price7] CURRENCY, [Price8] CURRENCY, [Price9] CURRENCY, [Price10] CURRENCY, [ChangeCode] TEXT(2));
CREATE TABLE Cri_Ind ([ID] LONG, [StrtCode] TEXT(15), [EndCode] TEXT(15), [BigIndex] TEXT(50), [MdlIndex] TEXT(50), [SmlIndex] TEXT(50));
CREATE TABLE Cri_Base ([Code] TEXT(15), [県ID] SHORT, [種別ID] SHORT, [県Code] TEXT(20),
    [Price1] CURRENCY, [Price2] CURRENCY, [Price3] CURRENCY, [Price4] CURRENCY, [Price5] CURRENCY,
    [Price6] CURRENCY, [Price7] CURRENCY, [Price8] CURRENCY, [Price9] CURRENCY, [Price10] CURRENCY);
CREATE TABLE Cri_Relation ([CodeS] TEXT(15), [CodeK] TEXT(15));

INSERT INTO Cri VALUES
 (1, '0101010010', 'アスファルト混合物', '密粒度 13', 't', 12000, 11800, 0, 0, 0, 0, 0, 0, 0, 0, NULL),
 (2, '0101010020', '再生クラッシャーラン', 'RC-40', 'm3', 3500, 3400, 0, 0, 0, 0, 0, 0, 0, 0, NULL),
 (3, '0101010030', 'アスファルト乳剤', 'PK-3', 'L', 120, 115, 0, 0, 0, 0, 0, 0, 0, 0, NULL),
 (4, '0201000010', '夜間作業割増', '', '式', 5000, 5000, 0, 0, 0, 0, 0, 0, 0, 0, NULL),
 (5, '8100000010', '普通作業員', '', '人', 20000, 19800, 0, 0, 0, 0, 0, 0, 0, 0, NULL),
 (6, '8200000010', 'アスファルトフィニッシャ', '2.4～6.0m', '日', 45000, 44000, 0, 0, 0, 0, 0, 0, 0, 0, NULL);
INSERT INTO Cri_Ind VALUES
 (1010000, '0101000000', '0102000000', '材料', '舗装材料', ''),
 (8100000, '8100000000', '8200000000', '労務', '', '');

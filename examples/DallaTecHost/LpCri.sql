-- 親アプリの LpCri（単価）。ShowForm に LpCriPath で渡す。
CREATE TABLE Cri ([Index] LONG, [Code] TEXT(15), [cName] TEXT(128), [cStand] TEXT(128), [cUnit] TEXT(8),
    [Price1] CURRENCY, [Price2] CURRENCY, [Price3] CURRENCY, [Price4] CURRENCY, [Price5] CURRENCY,
    [Price6] CURRENCY, [Price7] CURRENCY, [Price8] CURRENCY, [Price9] CURRENCY, [Price10] CURRENCY, [ChangeCode] TEXT(2));
CREATE TABLE Cri_Ind ([ID] LONG, [StrtCode] TEXT(15), [EndCode] TEXT(15), [BigIndex] TEXT(50), [MdlIndex] TEXT(50), [SmlIndex] TEXT(50));
CREATE TABLE Cri_Base ([Code] TEXT(15), [県ID] SHORT, [種別ID] SHORT, [県Code] TEXT(20),
    [Price1] CURRENCY, [Price2] CURRENCY, [Price3] CURRENCY, [Price4] CURRENCY, [Price5] CURRENCY,
    [Price6] CURRENCY, [Price7] CURRENCY, [Price8] CURRENCY, [Price9] CURRENCY, [Price10] CURRENCY);
CREATE TABLE Cri_Relation ([CodeS] TEXT(15), [CodeK] TEXT(15));
-- 樹木単価（造園版）: Woody は位置でも読む（0 Code, 1 Index, 2 名称, 3 規格, 4 単位）。Woody_Index.ID は Code の頭。
CREATE TABLE Woody ([Code] TEXT(15), [Index] LONG, [cName] TEXT(128), [cStand] TEXT(128), [cUnit] TEXT(8), [HC] DOUBLE,
    [Price1] CURRENCY, [Price2] CURRENCY, [Price3] CURRENCY, [Price4] CURRENCY, [Price5] CURRENCY,
    [Price6] CURRENCY, [Price7] CURRENCY, [Price8] CURRENCY, [Price9] CURRENCY, [Price10] CURRENCY);
CREATE TABLE Woody_Index ([ID] LONG, [BigIndex] TEXT(50));
-- 施工パッケージ型の標準コード → 単価コード
CREATE TABLE Cri_PackageStand ([PStandCode] TEXT(20), [LandCode] TEXT(15), [Price] CURRENCY);

INSERT INTO Cri VALUES
 (1, '0101010010', 'アスファルト混合物', '密粒度 13', 't', 12000, 11800, 0, 0, 0, 0, 0, 0, 0, 0, NULL),
 (2, '0101010020', '再生クラッシャーラン', 'RC-40', 'm3', 3500, 3400, 0, 0, 0, 0, 0, 0, 0, 0, NULL),
 (3, '0101010030', 'アスファルト乳剤', 'PK-3', 'L', 120, 115, 0, 0, 0, 0, 0, 0, 0, 0, NULL),
 (4, '0201000010', '夜間作業割増', '', '式', 5000, 5000, 0, 0, 0, 0, 0, 0, 0, 0, NULL),
 (5, '8100000010', '普通作業員', '', '人', 20000, 19800, 0, 0, 0, 0, 0, 0, 0, 0, NULL),
 (6, '8200000010', 'アスファルトフィニッシャ', '2.4～6.0m', '日', 45000, 44000, 0, 0, 0, 0, 0, 0, 0, 0, NULL),
 (7, '0103000010', 'ダイヤモンドブレード', '径 300mm', '枚', 9500, 9300, 0, 0, 0, 0, 0, 0, 0, 0, NULL),
 (8, '0103000020', 'ダイヤモンドブレード', '径 400mm', '枚', 14000, 13800, 0, 0, 0, 0, 0, 0, 0, 0, NULL),
 (9, '8200000020', 'コンクリートカッタ', '湿式 30cm', '日', 18000, 17500, 0, 0, 0, 0, 0, 0, 0, 0, NULL),
 (10, '8200000030', 'ワイヤーソーマシン', '', '日', 52000, 51000, 0, 0, 0, 0, 0, 0, 0, 0, NULL),
 (11, '01010100300001', 'アスファルト乳剤', 'PK-3（県単価）', 'L', 0, 0, 0, 0, 0, 0, 0, 0, 0, 0, NULL);
-- 目次: ID の下 4 桁 0001 が大分類, 下 2 桁 01 が中分類、各行が小分類（StrtCode 以上 EndCode 未満）。Index+2 列目が表示名。
INSERT INTO Cri_Ind VALUES
 (1010001, '0101000000', '0101010030', '舗装材料', 'アスファルト・路盤材', '混合物・路盤材'),
 (1010002, '0101010030', '0102000000', NULL, NULL, '乳剤'),
 (1030001, '0103000000', '0104000000', '切断材料', 'ブレード', 'ダイヤモンドブレード'),
 (2010001, '0201000000', '0202000000', '割増', '作業割増', '夜間作業割増'),
 (8100001, '8100000000', '8200000000', '労務', '普通作業員', '普通作業員'),
 (8200001, '8200000000', '8300000000', '機械', '舗装・切断機械', '舗装・切断機械');
-- 県単価（Work の Cri_Base_Ind で使う県 44 の Price1）
INSERT INTO Cri_Base VALUES ('01010100300001', 44, 1, 'OITA-0301', 125, 0, 0, 0, 0, 0, 0, 0, 0, 0);
INSERT INTO Woody VALUES
 ('1405010010', 1, 'ケヤキ', 'H3.0 C0.15 W1.0', '本', 3.0, 15000, 14800, 0, 0, 0, 0, 0, 0, 0, 0),
 ('1405010020', 2, 'ケヤキ', 'H3.5 C0.18 W1.2', '本', 3.5, 21000, 20500, 0, 0, 0, 0, 0, 0, 0, 0),
 ('1405020010', 3, 'ソメイヨシノ', 'H2.5 C0.10 W0.8', '本', 2.5, 9800, 9600, 0, 0, 0, 0, 0, 0, 0, 0),
 ('1410010010', 4, 'ヒラドツツジ', 'H0.5 W0.5', '本', 0.5, 680, 650, 0, 0, 0, 0, 0, 0, 0, 0);
INSERT INTO Woody_Index VALUES (1405, '高木'), (1410, '低木');
INSERT INTO Cri_PackageStand VALUES ('10001', '0103000010', 9500), ('10002', '8200000020', 18000), ('10003', '8100000010', 20000);

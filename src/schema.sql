-- SK0551 品番割引設定確認表: the tables the program reads (PostgreSQL stands in for the suite's database server).
CREATE TABLE SYSTM (KAISYA integer PRIMARY KEY, NM text NOT NULL DEFAULT '', ADDR1 text NOT NULL DEFAULT '',
    ADDR2 text NOT NULL DEFAULT '', TEL text NOT NULL DEFAULT '', HAJIME integer NOT NULL DEFAULT 4, SIME integer NOT NULL DEFAULT 31);
-- その他名: settings by MAIN/SUB (999/28 CYOUAI, 999/34 数量少数桁, 999/40 products by store, 999/73 EOS)
CREATE TABLE SNAME (KAISYA integer, MAIN integer, SUB bigint, NM text NOT NULL DEFAULT '', VALUE1 numeric NOT NULL DEFAULT 0,
    PRIMARY KEY (KAISYA, MAIN, SUB));
CREATE TABLE TENPO (KAISYA integer, CD integer, NM text NOT NULL, PRIMARY KEY (KAISYA, CD));
CREATE TABLE TANTO (KAISYA integer, CD bigint, NM text NOT NULL, LEVEL integer NOT NULL DEFAULT 0, PRIMARY KEY (KAISYA, CD));
CREATE TABLE MAKER (KAISYA integer, CD integer, NM text NOT NULL, PRIMARY KEY (KAISYA, CD));
CREATE TABLE HINBANM (KAISYA integer, MAKER integer, HINBAN text, NM text NOT NULL, PRIMARY KEY (KAISYA, MAKER, HINBAN));
-- 商品: CD is the JAN code; TENPO 0 holds the products shared by every store
CREATE TABLE SYOHN (KAISYA integer, TENPO integer, CD bigint, NM text NOT NULL, MAKER integer NOT NULL, HINBAN text NOT NULL,
    DKIN numeric NOT NULL DEFAULT 0, DKINS numeric NOT NULL DEFAULT 0, UKIN numeric NOT NULL DEFAULT 0, UKINS numeric NOT NULL DEFAULT 0,
    PRIMARY KEY (KAISYA, TENPO, CD));
-- 品番割引: TENPO 99999 is a chain-wide line; WARITU under 100 is a rate in %, else the price after discount
CREATE TABLE HINWARI (KAISYA integer, TENPO integer, CD integer, NM text NOT NULL, STRDATE integer NOT NULL, ENDDATE integer NOT NULL,
    MAKER integer NOT NULL, HINBAN text NOT NULL, WARITU integer NOT NULL, PRIMARY KEY (KAISYA, TENPO, CD, MAKER, HINBAN));
CREATE TABLE MSG (NO integer PRIMARY KEY, MSG text NOT NULL);
INSERT INTO MSG VALUES
 (15, '対象データがありません。'),
 (17, '条件に誤りがあります。範囲を確認してください。'),
 (20, 'CSVファイル書出を中止しました。'),
 (21, 'ファイル名、パスを取得できません。'),
 (22, 'CSVファイル書込みが中止されました。'),
 (23, 'ファイル保存が中止されました。'),
 (24, 'データ取得中...'),
 (25, 'データ表示...'),
 (26, 'CSV書込み画面を表示します。'),
 (27, 'CSVファイル書出を終了しました。'),
 (28, 'ＰＤＦファイルに変換中です....'),
 (29, 'ＰＤＦファイルを書出しました。'),
 (90, '画面定義ファイルを読み込めませんでした。');

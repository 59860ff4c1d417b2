-- SK5018 テンダー種別日報: tables it reads, and the message master's rows (PostgreSQL)
CREATE TABLE SYSTM  (KAISYA INTEGER PRIMARY KEY, HAJIME INTEGER NOT NULL, SIME INTEGER NOT NULL);
CREATE TABLE SNAME  (KAISYA INTEGER, MAIN INTEGER, SUB BIGINT, NM VARCHAR(40) NOT NULL, PRIMARY KEY (KAISYA, MAIN, SUB));
CREATE TABLE TENPO  (KAISYA INTEGER, CD INTEGER, NM VARCHAR(40) NOT NULL, PRIMARY KEY (KAISYA, CD));
CREATE TABLE TANTO  (KAISYA INTEGER, CD BIGINT, NM VARCHAR(40) NOT NULL, TLEVEL INTEGER NOT NULL, PRIMARY KEY (KAISYA, CD));
CREATE TABLE MSG    (MSG_NO INTEGER PRIMARY KEY, MSG VARCHAR(100) NOT NULL);
-- テンダー売上: 日付 yyyymmdd, DKUBN テンダー種別 1-5, DATA3 テンダーコード
CREATE TABLE TENDER (KAISYA INTEGER NOT NULL, TENPO INTEGER NOT NULL, URIDATE INTEGER NOT NULL, DKUBN INTEGER NOT NULL,
                     DATA3 INTEGER NOT NULL, KOSU NUMERIC(12) NOT NULL, URKEI NUMERIC(14) NOT NULL);
CREATE INDEX TENDER_IX ON TENDER (KAISYA, URIDATE, TENPO);

INSERT INTO MSG VALUES
 (11, '入力値が範囲外です。'),
 (12, '日付が正しくありません。'),
 (13, '開始が終了を超えています。'),
 (15, '該当するデータがありません。'),
 (17, '実行条件に誤りがあります。入力内容を確認してください。'),
 (20, 'ファイルの書込みに失敗しました。'),
 (21, '処理を中止しました。'),
 (22, 'ファイル名が正しくありません。拡張子は .CSV です。'),
 (23, 'ファイル名が正しくありません。拡張子は .PDF です。'),
 (26, 'ＣＳＶ書出しを開始します。'),
 (27, 'ＣＳＶ書出しが終了しました。'),
 (28, 'ＰＤＦ書出しを開始します。'),
 (29, 'ＰＤＦファイルを作成しています。'),
 (37, '集計中です。しばらくお待ちください。'),
 (87, '＊＊マスタ未登録＊＊'),
 (90, '画面定義ファイルが読めません。終了します。');

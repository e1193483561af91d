-- H7605DK 品番別売上明細: the tables the program reads. No business rows.

-- Messages shown by FncGET_MSG.
CREATE TABLE msg (
    msgno integer PRIMARY KEY,
    msgnm varchar(200) NOT NULL
);

-- System row of a company: 期首 (first month of the year) and 締日 (closing day, 0 = month end).
CREATE TABLE systm (
    kaisya integer PRIMARY KEY,
    hajime integer NOT NULL DEFAULT 0,
    sime integer NOT NULL DEFAULT 0
);

-- 店舗 master.
CREATE TABLE tenpo (
    tenpo integer PRIMARY KEY,
    tenponm varchar(40) NOT NULL DEFAULT ''
);

-- 部門 master, with its 部門区分２.
CREATE TABLE bumon (
    kaisya integer NOT NULL,
    bumon integer NOT NULL,
    bumonnm varchar(40) NOT NULL DEFAULT '',
    bkubn2 integer NOT NULL DEFAULT 0,
    PRIMARY KEY (kaisya, bumon)
);

-- ブランド master.
CREATE TABLE maker (
    maker integer PRIMARY KEY,
    makernm varchar(40) NOT NULL DEFAULT ''
);

-- 季節 master.
CREATE TABLE kisetu (
    kisetu integer PRIMARY KEY,
    kisetunm varchar(40) NOT NULL DEFAULT ''
);

-- 担当者 master.
CREATE TABLE tanto (
    tanto integer PRIMARY KEY,
    tantonm varchar(40) NOT NULL DEFAULT '',
    tlevel integer NOT NULL DEFAULT 0
);

-- Store × JAN master: the article's 品番, season, colour, size, 部門, brand and first receipt date.
CREATE TABLE tenpojan (
    tenpo integer NOT NULL,
    jan varchar(13) NOT NULL,
    hinban varchar(15) NOT NULL DEFAULT '',
    kisetu integer NOT NULL DEFAULT 0,
    color varchar(10) NOT NULL DEFAULT '',
    ssize varchar(10) NOT NULL DEFAULT '',
    bumon integer NOT NULL DEFAULT 0,
    maker integer NOT NULL DEFAULT 0,
    urkei_s integer NOT NULL DEFAULT 0,
    PRIMARY KEY (tenpo, jan)
);

-- Daily movements per store and JAN: opening stock, received, moved in, returned by customers,
-- adjusted, sold, moved out.
CREATE TABLE urtzm (
    hiduke integer NOT NULL,
    tenpo integer NOT NULL,
    jan varchar(13) NOT NULL,
    zensu numeric(9) NOT NULL DEFAULT 0,
    nyuka numeric(9) NOT NULL DEFAULT 0,
    idoin numeric(9) NOT NULL DEFAULT 0,
    henpin numeric(9) NOT NULL DEFAULT 0,
    chosei numeric(9) NOT NULL DEFAULT 0,
    urisu numeric(9) NOT NULL DEFAULT 0,
    idoout numeric(9) NOT NULL DEFAULT 0
);
CREATE INDEX urtzm_idx_1 ON urtzm (hiduke, tenpo, jan);

-- Sales detail lines (table 34): 上代 ukin, 売単価 urkin, 下代 dkin, and the line's 上代額,
-- 売上額 and 原価額.
CREATE TABLE urmeisai (
    s_date integer NOT NULL,
    tenpo integer NOT NULL,
    kubn integer NOT NULL DEFAULT 0,
    bumon integer NOT NULL DEFAULT 0,
    maker integer NOT NULL DEFAULT 0,
    kisetu integer NOT NULL DEFAULT 0,
    itak integer NOT NULL DEFAULT 0,
    hinban varchar(15) NOT NULL DEFAULT '',
    color varchar(10) NOT NULL DEFAULT '',
    ssize varchar(10) NOT NULL DEFAULT '',
    kosu numeric(9) NOT NULL DEFAULT 0,
    ukin numeric(11) NOT NULL DEFAULT 0,
    urkin numeric(11) NOT NULL DEFAULT 0,
    dkin numeric(11) NOT NULL DEFAULT 0,
    ukei numeric(13) NOT NULL DEFAULT 0,
    urkei numeric(13) NOT NULL DEFAULT 0,
    dkei numeric(13) NOT NULL DEFAULT 0
);

INSERT INTO msg (msgno, msgnm) VALUES
    (15, '該当するデータがありません。'),
    (17, '入力内容に誤りがあります。'),
    (20, 'ファイルに書き出せませんでした。'),
    (21, 'キャンセルしました。'),
    (22, '指定されたフォルダは存在しません。'),
    (23, '指定されたフォルダは存在しません。'),
    (26, 'ＣＳＶ書出し中です。'),
    (27, 'ＣＳＶ書出しが完了しました。'),
    (28, 'ＰＤＦ書出し中です。'),
    (29, 'ＰＤＦ書出しが完了しました。'),
    (30, '担当者が登録されていません。'),
    (37, '集計中です。しばらくお待ちください。'),
    (90, '画面定義ファイルを読み込めませんでした。');

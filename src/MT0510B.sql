-- 特売入力 MT0510B のテーブル（PostgreSQL、Oracle サーバーの代わり）
DROP TABLE IF EXISTS STOKBI, TOKBI, TOKNM, SYOHN, BUMON, TANTO, TENPO;

-- 店舗
CREATE TABLE TENPO (
    KAISYA  integer NOT NULL,
    CD      integer NOT NULL,
    NM      varchar(40) NOT NULL,
    PRIMARY KEY (KAISYA, CD)
);

-- 担当者（PASSWORD 0 はパスワードなし）
CREATE TABLE TANTO (
    KAISYA   integer NOT NULL,
    CD       bigint NOT NULL,
    NM       varchar(40) NOT NULL,
    PASSWORD integer NOT NULL DEFAULT 0,
    LEVEL    integer NOT NULL DEFAULT 0,
    PRIMARY KEY (KAISYA, CD)
);

-- 部門（URITAX 売上税区分 0:外税 1:内税 2:非課税）
CREATE TABLE BUMON (
    KAISYA  integer NOT NULL,
    CD      integer NOT NULL,
    NM      varchar(40) NOT NULL,
    URITAX  integer NOT NULL DEFAULT 0,
    PRIMARY KEY (KAISYA, CD)
);

-- 商品（店舗別、URITAX 9 は部門の税区分、DELDATE 0 以外は削除済み）
CREATE TABLE SYOHN (
    KAISYA  integer NOT NULL,
    TENPO   integer NOT NULL,
    CD      bigint NOT NULL,
    NM      varchar(40) NOT NULL,
    BUMON   integer NOT NULL DEFAULT 0,
    URITAX  integer NOT NULL DEFAULT 9,
    DKIN    numeric(11,2) NOT NULL DEFAULT 0,
    UKIN    numeric(11,2) NOT NULL DEFAULT 0,
    DKINS   numeric(11,2) NOT NULL DEFAULT 0,
    UKINS   numeric(11,2) NOT NULL DEFAULT 0,
    TEIKA   numeric(11,2) NOT NULL DEFAULT 0,
    MIX     integer NOT NULL DEFAULT 0,
    DELDATE integer NOT NULL DEFAULT 0,
    PRIMARY KEY (KAISYA, TENPO, CD)
);

-- 特売名称（日付 yyyymmdd、時刻 hhmmss）
CREATE TABLE TOKNM (
    KAISYA  integer NOT NULL,
    TENPO   integer NOT NULL,
    CD      integer NOT NULL,
    NM      varchar(50) NOT NULL,
    STRDATE integer NOT NULL,
    ENDDATE integer NOT NULL,
    STRTIME integer NOT NULL,
    ENDTIME integer NOT NULL,
    PRIMARY KEY (KAISYA, TENPO, CD)
);

-- 特売明細
CREATE TABLE TOKBI (
    KAISYA  integer NOT NULL,
    TENPO   integer NOT NULL,
    CD      integer NOT NULL,
    GYO     integer NOT NULL,
    JAN     bigint NOT NULL,
    DKIN    numeric(11,2) NOT NULL,
    UKIN    numeric(11,2) NOT NULL,
    TAISYO  integer NOT NULL,
    STRDATE integer NOT NULL,
    ENDDATE integer NOT NULL,
    STRTIME integer NOT NULL,
    ENDTIME integer NOT NULL,
    MIX     integer NOT NULL,
    TNMTNO  integer NOT NULL,
    PGMID   varchar(10) NOT NULL,
    TANTO   bigint NOT NULL,
    PRIMARY KEY (KAISYA, TENPO, CD, JAN)
);

-- 配信用特売明細（配信待ち）
CREATE TABLE STOKBI (LIKE TOKBI INCLUDING ALL);

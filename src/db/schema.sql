-- MT0904 売掛元帳: the tables that the program and its stand-in libraries read (PostgreSQL).
CREATE TABLE msg   (msg_no integer PRIMARY KEY, msg varchar(80) NOT NULL);
CREATE TABLE systm (kaisya integer PRIMARY KEY, hajime integer NOT NULL, sime integer NOT NULL);   -- 期首 (month), 締日
CREATE TABLE tenpo (kaisya integer, tenpo_cd integer, tenpo_nm varchar(40) NOT NULL, PRIMARY KEY (kaisya, tenpo_cd));
CREATE TABLE bumon (kaisya integer, bumon_cd integer, bumon_nm varchar(40) NOT NULL, PRIMARY KEY (kaisya, bumon_cd));
-- Products: tenpo 0 unless the store lock (sname main 999 sub 40) keeps them per store.
CREATE TABLE syohn (kaisya integer, tenpo integer, jan bigint, syohn_nm varchar(40) NOT NULL, PRIMARY KEY (kaisya, tenpo, jan));
CREATE TABLE sname (kaisya integer, main integer, sub bigint, sname_nm varchar(40) NOT NULL, value1 numeric NOT NULL DEFAULT 0,
                    PRIMARY KEY (kaisya, main, sub));
-- Customers with up to four closing days in slot order: 1-31, 99 month end, 0 none.
CREATE TABLE kmf   (kaisya integer, kmf_cd bigint, kmf_nm varchar(40) NOT NULL, sime1 integer NOT NULL DEFAULT 0,
                    sime2 integer NOT NULL DEFAULT 0, sime3 integer NOT NULL DEFAULT 0, sime4 integer NOT NULL DEFAULT 0,
                    PRIMARY KEY (kaisya, kmf_cd));
CREATE TABLE tanto (kaisya integer, tanto_cd bigint, tanto_nm varchar(40) NOT NULL, password varchar(20) NOT NULL,
                    PRIMARY KEY (kaisya, tanto_cd));
-- Slips: gkubn 1 売上, 2 返品, 30 入金 (gdkubn 31-39 the payment kind); amounts are positive.
CREATE TABLE urtzt (tenpo integer, gdate integer, regno integer, denp integer, tokui bigint NOT NULL,
                    gkubn integer NOT NULL, gdkubn integer NOT NULL DEFAULT 0, uri bigint NOT NULL DEFAULT 0,
                    henpin bigint NOT NULL DEFAULT 0, nyukin bigint NOT NULL DEFAULT 0, bikou varchar(40) NOT NULL DEFAULT '',
                    bikou1 varchar(40) NOT NULL DEFAULT '', PRIMARY KEY (tenpo, gdate, regno, denp));
CREATE INDEX urtzt_idx_1 ON urtzt (tokui, gdate);
-- Slip lines: jan 0 for a line sold by department only.
CREATE TABLE urtzm (tenpo integer, gdate integer, regno integer, denp integer, gyo integer, jan bigint NOT NULL DEFAULT 0,
                    bumon integer NOT NULL DEFAULT 0, kosu bigint NOT NULL DEFAULT 0, uri bigint NOT NULL DEFAULT 0,
                    henpin bigint NOT NULL DEFAULT 0, PRIMARY KEY (tenpo, gdate, regno, denp, gyo),
                    FOREIGN KEY (tenpo, gdate, regno, denp) REFERENCES urtzt);

-- Stand-in database: the company database that SK5101 reads (PostgreSQL in place of the Oracle
-- server). Dates are yyyymmdd integers, as the program keeps them.
CREATE TABLE systm  (kaisya int PRIMARY KEY, name text NOT NULL, hajime int NOT NULL, sime int NOT NULL); -- 期首 month, 締日 (0 = month end)
CREATE TABLE tengrp (kaisya int, cd int, name text NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE tenpo  (kaisya int, cd int, name text NOT NULL, bukacd int NOT NULL, grp int NOT NULL, PRIMARY KEY (kaisya, cd)); -- BUKACD 0 = sales floor
CREATE TABLE bumon  (kaisya int, cd int, name text NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE maker  (kaisya int, cd int, name text NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE siire  (kaisya int, cd int, name text NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE kiset  (kaisya int, cd int, name text NOT NULL, PRIMARY KEY (kaisya, cd));
CREATE TABLE sname  (kaisya int, main int, sub bigint, nm text NOT NULL, PRIMARY KEY (kaisya, main, sub));
-- products: 上代 jodai (retail price), 下代 gedai (cost), first purchase date sdate
CREATE TABLE syohn  (kaisya int, maker int, hinban text, bumon int NOT NULL, name text NOT NULL,
                     jodai int NOT NULL, gedai int NOT NULL, kiset int NOT NULL, siire int NOT NULL, sdate int NOT NULL,
                     PRIMARY KEY (kaisya, maker, hinban));
-- sales: urkei is the amount taken, nebik the discount (negative)
CREATE TABLE urtzm  (kaisya int, tenpo int, date int, maker int, hinban text, kosu int NOT NULL, urkei int NOT NULL, nebik int NOT NULL DEFAULT 0);
-- purchases (kbn 1) and returns (kbn 2)
CREATE TABLE sitzm  (kaisya int, tenpo int, date int, maker int, hinban text, kbn int NOT NULL, kosu int NOT NULL);
-- stock per store and date; stock on a day is the last count at or before it plus the movements since
CREATE TABLE zaitz  (kaisya int, tenpo int, date int, maker int, hinban text, kosu int NOT NULL);
CREATE TABLE idotz  (kaisya int, tenpo int, date int, maker int, hinban text, kosu int NOT NULL);
CREATE INDEX syohn_idx_4 ON syohn (kaisya, bumon, maker, hinban);
CREATE INDEX urtzm_idx_4 ON urtzm (kaisya, date, tenpo);
CREATE INDEX sitzm_idx_4 ON sitzm (kaisya, date, tenpo);
CREATE INDEX zaitz_idx_4 ON zaitz (kaisya, tenpo, maker, hinban, date);
CREATE INDEX idotz_idx_4 ON idotz (kaisya, tenpo, maker, hinban, date);
CREATE TABLE msg    (no1 int, no2 int, text text NOT NULL, PRIMARY KEY (no1, no2));
CREATE SEQUENCE print_seq;
-- work rows of the stock-count (TANAKAN) steps: the products of a run, per company, store and terminal
CREATE TABLE tanakan_wk  (kaisya int, tenpo int, tnmtno int, bumon int, maker int, hinban text, name text, jodai int, gedai int, sdate int);

-- One store's point-of-sale database, named by the store's compno (e.g. S01).
CREATE TABLE xxcode (codetype varchar(20) NOT NULL, code varchar(40) NOT NULL, dscp varchar(200) NOT NULL DEFAULT '', PRIMARY KEY (codetype, code));
CREATE TABLE menutype (rno integer, typeno integer PRIMARY KEY, typename varchar(60) NOT NULL DEFAULT '', price1cap varchar(20) NOT NULL DEFAULT '', price2cap varchar(20) NOT NULL DEFAULT '', price3cap varchar(20) NOT NULL DEFAULT '', remark varchar(200) NOT NULL DEFAULT '');
CREATE TABLE menuitem (typeno integer NOT NULL, itemno integer NOT NULL, itemname varchar(60) NOT NULL, price1 numeric(12,2) NOT NULL DEFAULT 0, kptype varchar(20) NOT NULL DEFAULT '', PRIMARY KEY (typeno, itemno));
CREATE TABLE orderi (orderdate date NOT NULL, opdate date NOT NULL, ordertime varchar(8) NOT NULL DEFAULT '', itemname varchar(60) NOT NULL, qty numeric(12,2) NOT NULL DEFAULT 0, amt numeric(12,2) NOT NULL DEFAULT 0, price numeric(12,2) NOT NULL DEFAULT 0, refcheckno varchar(20) NOT NULL DEFAULT '');
CREATE TABLE rpttimeset (listno integer PRIMARY KEY, rpttimename varchar(20) NOT NULL DEFAULT '', timeb varchar(5) NOT NULL, timee varchar(5) NOT NULL);
-- One row per check, one amount column per figure that CalcDailySales returns.
CREATE TABLE m_check (opdate date NOT NULL, checkno varchar(20) NOT NULL, checktime varchar(8) NOT NULL DEFAULT '', custtotal integer NOT NULL DEFAULT 0,
  checkamt numeric(12,2) NOT NULL DEFAULT 0, itemamt numeric(12,2) NOT NULL DEFAULT 0, servamt numeric(12,2) NOT NULL DEFAULT 0, prepaid numeric(12,2) NOT NULL DEFAULT 0,
  offsetamt numeric(12,2) NOT NULL DEFAULT 0, orderamt numeric(12,2) NOT NULL DEFAULT 0, cost numeric(12,2) NOT NULL DEFAULT 0, overpaid numeric(12,2) NOT NULL DEFAULT 0,
  discount numeric(12,2) NOT NULL DEFAULT 0, markdown numeric(12,2) NOT NULL DEFAULT 0, PRIMARY KEY (opdate, checkno));
CREATE TABLE m_pay (opdate date NOT NULL, checkno varchar(20) NOT NULL, paytype varchar(20) NOT NULL DEFAULT '', payamt numeric(12,2) NOT NULL DEFAULT 0);
CREATE TABLE orderh (opdate date NOT NULL, checkno varchar(20) NOT NULL);
CREATE TABLE ocheck (opdate date NOT NULL, checkno varchar(20) NOT NULL, delmark varchar(1) NOT NULL DEFAULT '', custtotal integer NOT NULL DEFAULT 0);
CREATE TABLE invoice (opdate date NOT NULL, delmark varchar(1) NOT NULL DEFAULT '');
CREATE TABLE matlist (matno varchar(20) PRIMARY KEY, matname varchar(60) NOT NULL, matunit varchar(10) NOT NULL DEFAULT '', matprice numeric(12,4) NOT NULL DEFAULT 0);
CREATE TABLE matusage (itemname varchar(60) NOT NULL, matname varchar(60) NOT NULL, uqty1 numeric(12,4) NOT NULL DEFAULT 0);

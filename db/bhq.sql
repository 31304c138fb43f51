-- Headquarters database BHQ: the store list and the store connection template.
CREATE TABLE store (storeid varchar(20) PRIMARY KEY, compno varchar(20) NOT NULL DEFAULT '', zoneno varchar(10) NOT NULL DEFAULT '', listno integer NOT NULL DEFAULT 0);
CREATE TABLE id_apsys (apid varchar(10) PRIMARY KEY, adocntstr varchar(400) NOT NULL DEFAULT '');

-- The AS/400 (DB2) tables the programs' SQL names, for PostgreSQL.
-- Dates are yyyyMMdd integers, times HHmm smallints. Re-running drops and recreates everything.

DROP SCHEMA IF EXISTS galimg, galcrt, galgen, galdef CASCADE;
CREATE SCHEMA galimg;
CREATE SCHEMA galcrt;
CREATE SCHEMA galgen;
CREATE SCHEMA galdef;

-- DB2 IfNull(a, b)
CREATE OR REPLACE FUNCTION public.ifnull(anycompatible, anycompatible) RETURNS anycompatible
  LANGUAGE sql IMMUTABLE AS 'SELECT coalesce($1, $2)';

-- GALIMG: imaging

CREATE TABLE galimg.imgcfg (
  ncicod varchar(10), connectjims varchar(1), dbver smallint, defaultpath varchar(255),
  addon integer, microfilmdate integer);

CREATE TABLE galimg.imgseq (seqid varchar(10), seqnum integer);

CREATE TABLE galimg.imggrp (grpid varchar(20));

CREATE TABLE galimg.imgusrgrp (usrgrpid varchar(20), grpid varchar(20));

CREATE TABLE galimg.imgrul (rulid smallint, ruldesc varchar(50));

CREATE TABLE galimg.imgusrgrprul (usrgrpid varchar(20), rulid smallint, grpid varchar(20));

CREATE TABLE galimg.imgusr (
  usrid varchar(10), grpid varchar(20), usrgrpid varchar(20), usrname varchar(50),
  activeflag varchar(1), bossflg varchar(1));

CREATE TABLE galimg.imgcase (
  imggrpid integer, grpid varchar(20), ncicod varchar(10), caseyear smallint, casetype varchar(4),
  caseseqnum integer, miscname varchar(50), secured varchar(1), moddate integer,
  archived varchar(1) DEFAULT 'N', invid integer, clientno integer);

CREATE TABLE galimg.imgdoc (
  docid integer PRIMARY KEY, docdesc varchar(100), storedtype varchar(10), secured varchar(1),
  encrypted varchar(1), createddate integer, createdtime smallint, createdusrid varchar(10),
  moddate integer, modtime smallint, modusrid varchar(10), grpid varchar(20), batch varchar(20),
  checksum varchar(64), docpages smallint, doctype smallint, filesize bigint, fsmodtime bigint,
  fsfilesize bigint, efiled varchar(1), datefiled integer, exparty varchar(20), exhibit varchar(20),
  txtfile varchar(255), sealed varchar(1), expunged varchar(1), sbmkey integer, filingtype smallint,
  deleted varchar(1) DEFAULT 'N', annot varchar(1) DEFAULT 'N', redact varchar(1) DEFAULT 'N');

CREATE TABLE galimg.imggrpdoc (imggrpid integer, docid integer, litid integer);

CREATE TABLE galimg.imglit (
  imggrpid integer, litid integer, littype varchar(4), litnum smallint, litname varchar(100),
  secured varchar(1), createddate integer, createdtime smallint, createdusrid varchar(10),
  moddate integer, modtime smallint, modusrid varchar(10), expunged varchar(1),
  deleted varchar(1) DEFAULT 'N');

CREATE TABLE galimg.imgfldr (
  fldrid integer, fldrdesc varchar(50), secured varchar(1), createddate integer,
  createdtime smallint, createdusrid varchar(10), moddate integer, modtime smallint,
  modusrid varchar(10));

CREATE TABLE galimg.imggrpfldr (imggrpid integer, fldrid integer, litid integer);

CREATE TABLE galimg.imgque (
  docto varchar(20), docid integer, imggrpid integer, litid integer, docfrom varchar(20),
  createddate integer, createdtime smallint, createdusrid varchar(10));

CREATE TABLE galimg.imgreclock (
  lockkey varchar(50), lockusrid varchar(10), lockcomputer varchar(50), lockgrpid varchar(20),
  lockdate integer, locktime smallint);

CREATE TABLE galimg.imgevntlog (
  grpid varchar(20), usrid varchar(10), logdate integer, logtime smallint, evntdesc varchar(255),
  imggrpid integer, caseyear smallint, casetype varchar(4), caseseqnum integer,
  miscname varchar(50), clientno integer, invid integer, action varchar(30));

CREATE TABLE galimg.imgfilecodes (
  imgfcid integer, evtcod integer, fcdesc varchar(100), efilecode integer, secure varchar(1),
  activeflg varchar(1));

CREATE TABLE galimg.imgfcsec (
  imgfcid integer, evtcod integer, ownergrpid varchar(20), grpid varchar(20), usrgrpid varchar(20));

CREATE TABLE galimg.imgapdist (circuitno integer, districtno integer);

-- GALCRT: court system

CREATE TABLE galcrt.arysft (
  sftclk varchar(50), sftcir smallint, sftco varchar(30), sftwar varchar(1), sftflg1 varchar(1),
  sftflg3 varchar(1));

CREATE TABLE galcrt.aryltp (ltpcod varchar(4), ltplit varchar(30));
CREATE TABLE galcrt.arytyp (typctp varchar(4), typdsc varchar(30));
CREATE TABLE galcrt.arycty (ctynci varchar(10), ctynam varchar(30));
CREATE TABLE galcrt.aryrecltp (recltptyp varchar(4), recltpseq smallint, recltpcod varchar(4));
CREATE TABLE galcrt.arysub (subcod integer, subimp varchar(1));

CREATE TABLE galcrt.recuse (
  rcsyer smallint, rcstyp varchar(4), rcsseq integer, rcsltp varchar(4), rcslit smallint,
  rcsjdg varchar(10));

-- GALDEF: public defender

CREATE TABLE galdef.defatydta (
  defatyyer smallint, defatytyp varchar(4), defatyseq integer, defatyltp varchar(4),
  defatylit smallint, defatyatr varchar(10), defatyclk varchar(10));

-- GALGEN: general

CREATE TABLE galgen.genseal (prgcod varchar(10), sealdesc varchar(50), sealimg bytea);

-- Users of the court system (the imaging users are galimg.imgusr)
CREATE TABLE galgen.genusr (usrid varchar(10), usrname varchar(50));

-- Rows the programs read but never add

INSERT INTO galimg.imgseq VALUES ('DOCID', 0), ('LITID', 0), ('FLDRID', 0);

INSERT INTO galimg.imgcfg VALUES ('', 'N', 1, '', 0, 0);

INSERT INTO galcrt.arysft VALUES ('', 0, '', 'N', 'N', 'N');

-- frmUserGroups lays out exactly these 23 rule columns
INSERT INTO galimg.imgrul VALUES
  (1, 'Administrator'), (2, 'View Only'), (3, 'Scan'), (4, 'Edit'), (5, 'Rule 5'), (6, 'Rule 6'),
  (8, 'Rule 8'), (9, 'Rule 9'), (10, 'Rule 10'), (11, 'Rule 11'), (12, 'Rule 12'),
  (13, 'Rule 13'), (14, 'Rule 14'), (15, 'Access Annotations'), (16, 'Document Queue'),
  (17, 'Rule 17'), (18, 'View Impounded'), (19, 'Rule 19'), (20, 'View Confidential'),
  (21, 'View Sealed'), (22, 'Rule 22'), (23, 'E-File'), (24, 'Rule 24');

-- Court users sign in as their own roles
GRANT USAGE ON SCHEMA galimg, galcrt, galgen, galdef TO PUBLIC;
GRANT ALL ON ALL TABLES IN SCHEMA galimg, galcrt, galgen, galdef TO PUBLIC;
GRANT ALL ON ALL SEQUENCES IN SCHEMA galimg, galcrt, galgen, galdef TO PUBLIC;
GRANT ALL ON ALL FUNCTIONS IN SCHEMA galimg, galcrt, galgen, galdef, public TO PUBLIC;

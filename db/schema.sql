-- OECUSTSMRY company database (MariaDB): the tables and columns that the component's queries
-- name, with the year tag empty.
create table if not exists adcompany (compid varchar(20), compcode varchar(20), compname varchar(100));
create table if not exists adbranches (brancode int, brandesc varchar(100), iscancel int);
create table if not exists aduserbrans (userid varchar(20), brancode int);
create table if not exists adusers (userid varchar(20), userpwd varchar(50), username varchar(100), usertype varchar(1), iscancel int, inactive int);
create table if not exists adsetup (componentpath varchar(255));
create table if not exists crmcomptypes (compcode varchar(20), compdesc varchar(100), iscancel int, ctrldetl int);
create table if not exists crmprojects (projcode varchar(20), projdesc varchar(100), iscancel int);
create table if not exists glprojects (projdesc varchar(100));
create table if not exists glaccts (acctcode varchar(20), acctdesc varchar(100), accttype varchar(50), brancode int, ctrldetl int, iscancel int, inactive int);
create table if not exists glcontrols (ctrlcode varchar(20), ctrldesc varchar(100), iscancel int, inactive int);
create table if not exists glmast (vochtype varchar(10), vochno varchar(20), vochdate date, brancode int, corrcode varchar(20), remarks varchar(255), iscancel int);
create table if not exists ictran (vochtype varchar(10), vochno varchar(20), brancode int, netamnt decimal(18,2));
create table if not exists amclasses (classcode varchar(20), classdesc varchar(100), iscancel int);
create table if not exists icdept (deptcode varchar(20), deptdesc varchar(100), brancode int, iscancel int);
create table if not exists icloca (locacode varchar(20), locadesc varchar(100), brancode int, iscancel int);
create table if not exists icitems (itemcode varchar(20), itemdesc varchar(100), brancode int, iscancel int);
create table if not exists icproducts (prodcode varchar(20), proddesc varchar(100), iscancel int);
create table if not exists icitembrands (brandcode varchar(20), branddesc varchar(100), iscancel int);
create table if not exists icitemcate (catedesc varchar(100));
create table if not exists icitemgroup (itemgroup varchar(50));
create table if not exists icitemType (itemtype varchar(50));
create table if not exists icitemctrl (ctrldesc varchar(100));

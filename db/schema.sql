-- The tables the stock ledger reads and writes, only the columns it uses.
-- sYearTag is appended to ictran, icitems and icloca; these are the tables of an empty tag.

create table adbranch (
    brancode int not null primary key,
    brandesc varchar(50)
);

create table icloca (
    brancode int not null,
    locacode int not null,
    locadesc varchar(50),
    iscancel int,
    primary key (brancode, locacode)
);

create table icitems (
    itemcode int not null primary key,
    itemdesc varchar(100),
    iscancel int
);

create table addoctype (
    vochtype varchar(10) not null primary key,
    seqno int,
    iccalc int
);

create table ictran (
    brancode int not null,
    vochtype varchar(10) not null,
    vochno varchar(20) not null,
    vochdate date not null,
    tranno int not null,
    itemcode int not null,
    locacode int,
    qty numeric(18,4),
    drcrsign int,
    costamnt numeric(18,2),
    costrate numeric(18,4),
    calccost int,
    costdate date,
    stcktran int,
    iscancel int,
    primary key (brancode, vochtype, vochno, tranno)
);

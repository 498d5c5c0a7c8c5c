-- Tables and columns that the Sales Orders Status reports read (T-SQL).
create table glaccts (
    acctcode nvarchar(15) not null primary key,
    acctdesc nvarchar(100)
);

create table glmast (
    vochtype nvarchar(3) not null,
    vochno nvarchar(20) not null,
    vochdate datetime,
    corrcode nvarchar(15),
    projcode int,
    sordno nvarchar(20),
    iscancel int,
    primary key (vochtype, vochno)
);

create table ictran (
    vochtype nvarchar(3) not null,
    vochno nvarchar(20) not null,
    vochdate datetime,
    itemcode nvarchar(20),
    qty float,
    netamnt float,
    iscancel int
);

create table icitem (
    itemcode nvarchar(20) not null primary key,
    itemdesc nvarchar(100)
);

create table glproj (
    projcode int not null primary key,
    projdesc nvarchar(100)
);

-- Tables of the DatenExport plug-in: categories, stored statements and their assignments
-- to groups and users of the host.
create table t_daten_export_kategorie (
    autoid int identity(1,1) primary key,
    kategorie nvarchar(255) not null
)
GO
create table t_daten_export (
    autoid int identity(1,1) primary key,
    kategorieid int null,
    beschreibung nvarchar(255) null,
    sqlstatement nvarchar(max) null,
    IsSelectStatement bit null,
    cruid int null,
    crdat datetime null,
    chuid int null,
    chdat datetime null
)
GO
create table t_daten_export_zuw (
    autoid int identity(1,1) primary key,
    sqlid int not null,
    grpid int null,
    userid int null
)
GO

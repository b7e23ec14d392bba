-- Stand-in for the host's user and group tables (ixuser, ixgroup, ixxtab: id1 user, id2 group),
-- with a small seed.
create table ixuser (
    id int primary key,
    name nvarchar(100) not null
)
GO
create table ixgroup (
    id int primary key,
    name nvarchar(100) not null
)
GO
create table ixxtab (
    id1 int not null,
    id2 int not null
)
GO
insert into ixuser (id, name) values (1, 'admin')
insert into ixuser (id, name) values (2, 'meier')
insert into ixuser (id, name) values (3, 'schulz')
insert into ixgroup (id, name) values (1, 'Administratoren')
insert into ixgroup (id, name) values (2, 'Vertrieb')
insert into ixgroup (id, name) values (3, 'Buchhaltung')
insert into ixxtab (id1, id2) values (1, 1)
insert into ixxtab (id1, id2) values (2, 2)
insert into ixxtab (id1, id2) values (3, 3)
GO

create table config (id integer primary key, dbhost varchar(255), dbname varchar(255), dbuser varchar(255), dbpwd varchar(255), smsmodeport integer);
insert into config (id, dbhost, dbname, dbuser, dbpwd, smsmodeport) values (1, 'localhost', 'workplan', 'sa', 'workplan', 0);
create table log (id integer primary key autoincrement, type varchar(50), otime datetime, info1 text, info2 text);

create table renrelix_system_info (id int identity(1,1) primary key, kernel nvarchar(50), webname nvarchar(100), message_kg bit, mail_kg bit, txsjh int, txsjm int, smsjg int, resmsjg int, smssx int, smsmode int, txsx int, tasktxsx int, bwltxsx int, smtphost nvarchar(100), smtpport int, smtpuser nvarchar(100), smtppwd nvarchar(100), smtpfrom nvarchar(100), auto_service_time1 datetime, auto_service_time2 datetime)
GO
insert into renrelix_system_info (kernel, webname, message_kg, mail_kg, txsjh, txsjm, smsjg, resmsjg, smssx, smsmode, txsx, tasktxsx, bwltxsx, smtphost, smtpport, smtpuser, smtppwd, smtpfrom) values ('1.0', '效能管理系统', 1, 1, 8, 30, 5000, 10000, 60, 0, 3, 3, 3, 'localhost', 1025, 'service', 'service', 'service@localhost')
GO
create table renrelix_task (id int identity(1,1) primary key, classid int, dpmid int, zt int, bt nvarchar(200), wcsx datetime, wcsj datetime, apr nvarchar(50), zrr nvarchar(50), jlfz int, zzdf int, xq ntext, ly nvarchar(200), kzqk ntext, ldyj ntext, djsj datetime, zjr nvarchar(50), sms bit, nobt bit)
GO
create table renrelix_task_reminder (id int identity(1,1) primary key, tid int, info nvarchar(500), remindtime datetime, ac nvarchar(50))
GO
create table gogo_admin (id int identity(1,1) primary key, ac nvarchar(50), pwd nvarchar(100), jurisdictions ntext, name nvarchar(50), tel nvarchar(50), mailaddress nvarchar(100), about ntext, dpmid int, qz int, zw nvarchar(50))
GO
create table gogo_behavior (id int identity(1,1) primary key, ac nvarchar(50))
GO
create table gogo_memorandum (id int identity(1,1) primary key, bt nvarchar(200), nr ntext, edittime datetime, admin nvarchar(50))
GO
create table gogo_smsplan (id int identity(1,1) primary key, type nvarchar(20), tid int, zq nvarchar(10), rq nvarchar(20), sj nvarchar(10), nr nvarchar(500), qy bit)
GO
create table renrelix_sms_send (id int identity(1,1) primary key, tel nvarchar(50), nr nvarchar(500), sender nvarchar(50), level int, addtime datetime)
GO
create table renrelix_sms_receive (id int identity(1,1) primary key, tel nvarchar(50), nr nvarchar(500), receivetime datetime)
GO

-- The mail manager's database, as Email.CheckDatabase creates it on first use, with ENGINE= for
-- servers that refuse TYPE=, and mail_id a number, as Email.vb uses it (a MySQL "long" is text).
-- Load it once: mysql < mail.sql
CREATE DATABASE IF NOT EXISTS mail;
grant all Privileges on mail.* to 'liame' identified by 'MAIL_DB_PASSWORD';
CREATE TABLE IF NOT EXISTS mail.`outbox`(mail_id bigint,mail_from char(100),mail_to char(250),mail_subject char(250),mail_message text(3000),mail_attachement char(250),mail_status int,mail_server char(100),mail_port int,mail_user char(100),mail_password char(100),project_name char(100),category char(100)) ENGINE=InnoDB;

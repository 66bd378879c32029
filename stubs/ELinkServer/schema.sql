-- Stand-in for the ELink server's data store: the schema that stubs/ELinkServer keeps its data in,
-- database `elink` on the local MariaDB. The server runs this file at its start.
-- An entity target (CONT, CY) is the table of that name in lower case; its key is the table's
-- AUTO_INCREMENT primary key. A detail link of target T to detail D is the table t_d, keyed by the
-- two entities' key columns, with one column per relationship field (e.g. kind).
CREATE DATABASE IF NOT EXISTS elink CHARACTER SET utf8mb4;
USE elink;
CREATE TABLE IF NOT EXISTS users (iduser INT AUTO_INCREMENT PRIMARY KEY, login VARCHAR(64) NOT NULL UNIQUE,
	password CHAR(64) NOT NULL);
CREATE TABLE IF NOT EXISTS aliases (alias VARCHAR(128) PRIMARY KEY);
CREATE TABLE IF NOT EXISTS cont (idcontact INT AUTO_INCREMENT PRIMARY KEY, title VARCHAR(64), firstname VARCHAR(128),
	name VARCHAR(128), phone1 VARCHAR(64), phone2 VARCHAR(64), phone3 VARCHAR(64), phone4 VARCHAR(64), fax VARCHAR(64),
	email1 VARCHAR(255), building VARCHAR(255), street VARCHAR(255), city VARCHAR(128), state VARCHAR(128),
	postcode VARCHAR(32), district VARCHAR(255), country VARCHAR(128), reference INT,
	date_mod DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP);
CREATE TABLE IF NOT EXISTS cy (idcompany INT AUTO_INCREMENT PRIMARY KEY, name VARCHAR(255), phone1 VARCHAR(64),
	phone2 VARCHAR(64), web1 VARCHAR(255), fax VARCHAR(64), email1 VARCHAR(255), email2 VARCHAR(255),
	building VARCHAR(255), street VARCHAR(255), city VARCHAR(128), state VARCHAR(128), postcode VARCHAR(32),
	country VARCHAR(128), otheraddress VARCHAR(255), reference INT,
	date_mod DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP);
CREATE TABLE IF NOT EXISTS cont_cy (idcontact INT NOT NULL, idcompany INT NOT NULL, kind VARCHAR(32),
	PRIMARY KEY (idcontact, idcompany));
CREATE TABLE IF NOT EXISTS attachments (idattachment INT AUTO_INCREMENT, target VARCHAR(32) NOT NULL,
	targetkey INT NOT NULL, path VARCHAR(255) NOT NULL, content LONGBLOB, PRIMARY KEY (idattachment));
CREATE TABLE IF NOT EXISTS entityusers (target VARCHAR(32) NOT NULL, targetkey INT NOT NULL, iduser INT NOT NULL,
	PRIMARY KEY (target, targetkey, iduser));
INSERT IGNORE INTO users (login, password) VALUES ('elink', SHA2('elink', 256));
INSERT IGNORE INTO aliases (alias) VALUES ('Sales'), ('Sales Archive'), ('Support');

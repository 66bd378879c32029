-- Tables and columns that Joomla_Connector and Joomla_Oblelix_Connector read and write (database joomla).
-- The connectors take the four table names from their constructors: users, profiles, acl, aclgroupmap.
CREATE DATABASE IF NOT EXISTS joomla;
USE joomla;
CREATE TABLE IF NOT EXISTS users (id INT AUTO_INCREMENT PRIMARY KEY, name VARCHAR(255), username VARCHAR(150) NOT NULL,
	email VARCHAR(100), password VARCHAR(100), usertype VARCHAR(25), gid INT,
	registerdate DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP);
CREATE TABLE IF NOT EXISTS profiles (id INT PRIMARY KEY, user_id INT, firstname VARCHAR(100), middlename VARCHAR(100),
	lastname VARCHAR(100), cb_telephone VARCHAR(50), cb_town VARCHAR(100), cb_postcodezip VARCHAR(20),
	cb_street VARCHAR(255), cb_companyname VARCHAR(255), cb_companysector VARCHAR(100),
	lastupdatedate DATETIME NOT NULL DEFAULT CURRENT_TIMESTAMP ON UPDATE CURRENT_TIMESTAMP);
CREATE TABLE IF NOT EXISTS acl (aro_id INT AUTO_INCREMENT PRIMARY KEY, section_value VARCHAR(240), value VARCHAR(240), name VARCHAR(255));
CREATE TABLE IF NOT EXISTS aclgroupmap (group_id INT NOT NULL, aro_id INT NOT NULL, PRIMARY KEY (group_id, aro_id));

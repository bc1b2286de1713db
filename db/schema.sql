CREATE DATABASE IF NOT EXISTS security;
CREATE USER IF NOT EXISTS 'security'@'localhost' IDENTIFIED BY 'security';
GRANT ALL ON security.* TO 'security'@'localhost';
USE security;
CREATE TABLE IF NOT EXISTS usermast (UserCode VARCHAR(20) PRIMARY KEY, UserName VARCHAR(50), UserPass VARCHAR(50), UserType VARCHAR(20));
INSERT IGNORE INTO usermast VALUES ('admin', 'Administrator', 'admin', 'Admin');

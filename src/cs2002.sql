-- The settings table that clsSetupRead reads, and the user that SuClient.ini names.
-- su_kwamok: '00' clinic-wide rows, '01' to '09' business units. su_no: the row number as text.
CREATE DATABASE IF NOT EXISTS cs2002 DEFAULT CHARACTER SET utf8mb4;
CREATE TABLE IF NOT EXISTS cs2002.setup (
    su_kwamok CHAR(2) NOT NULL,
    su_no VARCHAR(5) NOT NULL,
    su_value TEXT NOT NULL,
    PRIMARY KEY (su_kwamok, su_no)
);
CREATE USER IF NOT EXISTS 'cspsetup'@'localhost' IDENTIFIED BY 'cspsetup2002';
GRANT ALL PRIVILEGES ON cs2002.* TO 'cspsetup'@'localhost';

-- Stand-in for the CRM's database: only the tables and columns that SetupNewPOS reads and writes.
DROP DATABASE IF EXISTS sugarcrm;
CREATE DATABASE sugarcrm;
USE sugarcrm;

CREATE TABLE accounts (id VARCHAR(36) PRIMARY KEY, name VARCHAR(150));
CREATE TABLE accounts_cstm (id_c VARCHAR(36) PRIMARY KEY, reference_number_c INT);
CREATE TABLE users (id INT PRIMARY KEY, user_name VARCHAR(60), first_name VARCHAR(30), last_name VARCHAR(30), status VARCHAR(100));

INSERT INTO accounts VALUES ('a1', 'Le Petit Bistro'), ('a2', 'Chez Marcel'), ('a3', 'Head Office'), ('a4', 'Aux Trois Amis');
INSERT INTO accounts_cstm VALUES ('a1', 102), ('a2', 215), ('a3', 0), ('a4', 37);
INSERT INTO users VALUES (1, 'admin', 'Anne', 'Martin', 'Active');

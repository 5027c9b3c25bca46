-- The MariaDB test database of the database tests: two related tables.
CREATE DATABASE IF NOT EXISTS vstest;
USE vstest;
DROP TABLE IF EXISTS orders;
DROP TABLE IF EXISTS customer;
CREATE TABLE customer (
  customer_id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  name VARCHAR(50) NOT NULL,
  email VARCHAR(100) NULL,
  UNIQUE INDEX ix_customer_name (name)
) ENGINE=InnoDB;
CREATE TABLE orders (
  order_id INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  customer_id INT NOT NULL,
  ordered DATE NOT NULL,
  amount DECIMAL(10,2) NOT NULL DEFAULT 0,
  INDEX ix_orders_ordered (ordered),
  CONSTRAINT fk_orders_customer FOREIGN KEY (customer_id) REFERENCES customer (customer_id)
) ENGINE=InnoDB;
INSERT INTO customer (name, email) VALUES ('Ann', 'ann@example.org'), ('Bob', NULL);
INSERT INTO orders (customer_id, ordered, amount) VALUES (1, '2026-01-05', 12.50), (1, '2026-02-01', 3.00), (2, '2026-03-09', 99.99);
CREATE USER IF NOT EXISTS 'vstest'@'localhost' IDENTIFIED BY 'vstest';
CREATE USER IF NOT EXISTS 'vstest'@'127.0.0.1' IDENTIFIED BY 'vstest';
GRANT ALL ON vstest.* TO 'vstest'@'localhost';
GRANT ALL ON vstest.* TO 'vstest'@'127.0.0.1';
FLUSH PRIVILEGES;

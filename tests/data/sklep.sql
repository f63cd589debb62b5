-- Test data: a PrestaShop shop database with the tables and columns 005 reads (the shop's own
-- tables plus W_Optimie on ps_order_detail and the receipts table ps_paragony), and its user.
CREATE DATABASE IF NOT EXISTS sklep CHARACTER SET utf8mb4 COLLATE utf8mb4_polish_ci;
CREATE USER IF NOT EXISTS 'sklep'@'localhost' IDENTIFIED BY 'sklep';
CREATE USER IF NOT EXISTS 'sklep'@'127.0.0.1' IDENTIFIED BY 'sklep';
GRANT ALL ON sklep.* TO 'sklep'@'localhost';
GRANT ALL ON sklep.* TO 'sklep'@'127.0.0.1';
USE sklep;
CREATE TABLE IF NOT EXISTS ps_orders (id_order INT UNSIGNED AUTO_INCREMENT PRIMARY KEY, current_state INT UNSIGNED NOT NULL DEFAULT 0,
  date_add DATETIME NOT NULL);
CREATE TABLE IF NOT EXISTS ps_order_detail (id_order_detail INT UNSIGNED AUTO_INCREMENT PRIMARY KEY, id_order INT UNSIGNED NOT NULL,
  product_id INT UNSIGNED NOT NULL, product_name VARCHAR(255) NOT NULL, product_quantity INT UNSIGNED NOT NULL DEFAULT 0,
  product_quantity_refunded INT UNSIGNED NOT NULL DEFAULT 0, unit_price_tax_incl DECIMAL(20,6) NOT NULL DEFAULT 0,
  unit_price_tax_excl DECIMAL(20,6) NOT NULL DEFAULT 0, W_Optimie TINYINT NOT NULL DEFAULT 0);
CREATE TABLE IF NOT EXISTS ps_order_history (id_order_history INT UNSIGNED AUTO_INCREMENT PRIMARY KEY, id_order INT UNSIGNED NOT NULL,
  id_order_state INT UNSIGNED NOT NULL, date_add DATETIME NOT NULL);
CREATE TABLE IF NOT EXISTS ps_paragony (id_paragonu INT UNSIGNED AUTO_INCREMENT PRIMARY KEY, id_order INT UNSIGNED NOT NULL,
  nr_paragonu VARCHAR(64) NOT NULL, date_add DATETIME NOT NULL);
CREATE TABLE IF NOT EXISTS ps_product (id_product INT UNSIGNED AUTO_INCREMENT PRIMARY KEY, reference VARCHAR(64) NOT NULL DEFAULT '');

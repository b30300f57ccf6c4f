-- Part of the SQL Server stand-in (stubs/) for SQLtool2005: the sample database.
-- Run as a superuser in database sample (created from template1 with catalog.sql).
-- The key is not the first column, and a second index stands beside it.
CREATE TABLE customer (
  name varchar(50) NOT NULL,
  customer_id int PRIMARY KEY,
  rank char(3) DEFAULT 'abc',
  points int NOT NULL DEFAULT 0,
  created timestamp DEFAULT now()
);
CREATE INDEX customer_name ON customer (name);
COMMENT ON TABLE customer IS 'Customers';
COMMENT ON COLUMN customer.name IS 'Customer name';
COMMENT ON COLUMN customer.rank IS 'Rank code';
COMMENT ON COLUMN customer.points IS 'Points < 100 & over';

CREATE TABLE orders (
  order_id int PRIMARY KEY,
  customer_id int NOT NULL REFERENCES customer,
  amount numeric(10,2) NOT NULL DEFAULT 0,
  ordered_at timestamp NOT NULL DEFAULT now(),
  note varchar(200)
);
COMMENT ON TABLE orders IS 'Orders';
COMMENT ON COLUMN orders.amount IS 'Order total';

CREATE TABLE order_line (
  order_id int REFERENCES orders,
  line_no int,
  item char(10) NOT NULL,
  qty int DEFAULT 1,
  PRIMARY KEY (order_id, line_no)
);

CREATE VIEW customer_orders AS
SELECT c.customer_id, c.name, o.order_id, o.amount, o.ordered_at
FROM customer c JOIN orders o ON o.customer_id = c.customer_id;

CREATE PROCEDURE add_order(p_name varchar, p_order_id int, p_amount numeric(10,2))
LANGUAGE sql AS $$
INSERT INTO orders (order_id, customer_id, amount)
SELECT p_order_id, customer_id, p_amount FROM customer WHERE name = p_name
$$;

INSERT INTO customer (customer_id, name, points) VALUES (1, 'Alice', 10), (2, 'Bob', 0);
CALL add_order('Alice', 1, 12.50);

GRANT SELECT ON ALL TABLES IN SCHEMA public TO PUBLIC;

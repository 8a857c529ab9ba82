-- Seed for the Oracle stand-in (stubs/OracleClient): in Oracle a user is a schema, so each of the
-- users scott and tiger gets a MariaDB database of its own name holding the classic demo table emp.
DROP DATABASE IF EXISTS scott;
DROP DATABASE IF EXISTS tiger;
CREATE DATABASE scott;
CREATE DATABASE tiger;
DROP USER IF EXISTS 'scott'@'%', 'tiger'@'%';
CREATE USER 'scott'@'%' IDENTIFIED BY '<password>';
CREATE USER 'tiger'@'%' IDENTIFIED BY '<password>';
GRANT ALL ON scott.* TO 'scott'@'%';
GRANT ALL ON tiger.* TO 'tiger'@'%';

CREATE TABLE scott.emp (
  EMPNO DECIMAL(4) NOT NULL PRIMARY KEY,
  ENAME VARCHAR(10),
  JOB VARCHAR(9),
  MGR DECIMAL(4),
  HIREDATE DATE,
  SAL DECIMAL(7,2),
  COMM DECIMAL(7,2),
  DEPTNO DECIMAL(2)
);
INSERT INTO scott.emp VALUES
  (6990, 'ADAMS', 'CLERK', 7788, '1983-01-12', 1100, NULL, 20),
  (6998, 'FORD', 'ANALYST', 7566, '1981-12-03', 3000, NULL, 10),
  (7566, 'JONES', 'MANAGER', 7839, '1981-04-02', 2975, NULL, 20),
  (7782, 'CLARK', 'MANAGER', 7839, '1981-06-09', 2450, NULL, 10),
  (7839, 'KING', 'PRESIDENT', NULL, '1981-11-17', 5000, NULL, 10),
  (7844, 'TURNER', 'SALESMAN', 7698, '1981-09-08', 1500, 0, 30);
CREATE TABLE tiger.emp LIKE scott.emp;
INSERT INTO tiger.emp SELECT * FROM scott.emp WHERE EMPNO IN (6998, 7566, 7844);

DELIMITER //
-- The package procedure emputils.getemprecords: its result set stands for the cursor pcur.
CREATE PROCEDURE scott.`emputils.getemprecords`(IN indept INT, OUT perr VARCHAR(200))
BEGIN
  SELECT * FROM emp WHERE DEPTNO = indept ORDER BY EMPNO;
  SET perr = IF(FOUND_ROWS() = 0, CONCAT('No employees in department ', indept), '');
END //
DELIMITER ;

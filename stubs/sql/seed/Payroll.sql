-- Second sample database "Payroll" of the SQL Server stand-in (so the database list has two).
CREATE TABLE Staff (EmployeeID TEXT PRIMARY KEY, FirstName TEXT, LastName TEXT, Department TEXT,
  Title TEXT, Phone TEXT, Mail TEXT);
INSERT INTO Staff VALUES ('1001', 'John', 'Doe', 'Sales', 'Account Executive', '+1 555 0201', 'jdoe@payroll.test');
INSERT INTO Staff VALUES ('1002', 'Alice', 'Smith', 'Finance', 'Controller', '+1 555 0202', 'asmith@payroll.test');

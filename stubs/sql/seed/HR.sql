-- Sample database "HR" of the SQL Server stand-in; rows match stubs/directory/users.tsv by EmployeeID.
CREATE TABLE Users (EmployeeID TEXT PRIMARY KEY, FirstName TEXT, LastName TEXT, Department TEXT,
  Title TEXT, Phone TEXT, Mail TEXT);
INSERT INTO Users VALUES ('1001', 'Johnny', 'Doe', 'Marketing', 'Sales Manager', '+1 555 0101', 'john.doe@example.test');
INSERT INTO Users VALUES ('1002', 'Alice', 'Smith-Jones', 'Accounting', 'Senior Analyst', '+1 555 0102', 'alice.smith@example.test');
INSERT INTO Users VALUES ('1003', 'Benjamin', 'Wong', 'Operations', 'Lead Engineer', '+1 555 0103', 'ben.wong@example.test');

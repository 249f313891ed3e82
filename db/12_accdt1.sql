-- Which Detail1 objects an account is kept by.
DROP TABLE IF EXISTS AccDt1;
CREATE TABLE AccDt1 (
  AccountID VARCHAR(20) NOT NULL,
  Detail1ID VARCHAR(50) NOT NULL,
  PRIMARY KEY (AccountID, Detail1ID)
);

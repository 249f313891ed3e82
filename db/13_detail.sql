-- Objects: Detail1 (customers, vendors and other objects, in tbl_Detail1), Detail2, their groups
-- and the customer and vendor types. A Detail1 object with a customer type is a customer, one
-- with a vendor type a vendor. HideYear is the year from which an object is hidden (0: never).
DROP TABLE IF EXISTS tbl_Detail1;
CREATE TABLE tbl_Detail1 (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL,
  Address VARCHAR(255) NULL,
  Tel VARCHAR(50) NULL,
  TaxCode VARCHAR(50) NULL,
  ObjectGroupID INT NOT NULL DEFAULT 0,
  HideYear INT NOT NULL DEFAULT 0,
  CustomerTypeID VARCHAR(20) NULL,
  VendorTypeID VARCHAR(20) NULL
);

DROP TABLE IF EXISTS Detail2;
CREATE TABLE Detail2 (
  ID VARCHAR(50) NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL
);

DROP TABLE IF EXISTS ObjectGroup;
CREATE TABLE ObjectGroup (
  ID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  Name VARCHAR(255) NULL
);

DROP TABLE IF EXISTS CustomerType;
CREATE TABLE CustomerType (
  ID VARCHAR(20) NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL
);

DROP TABLE IF EXISTS VendorType;
CREATE TABLE VendorType (
  ID VARCHAR(20) NOT NULL PRIMARY KEY,
  Name VARCHAR(255) NULL
);

DROP PROCEDURE IF EXISTS sp_GetCustomer_Vendor;
DROP PROCEDURE IF EXISTS Detail1_GetCustomerVendorByID;
DROP PROCEDURE IF EXISTS Detail1_GetByKeyInCustomerOrVendor;
DROP PROCEDURE IF EXISTS sp_customervendor_list;
DROP PROCEDURE IF EXISTS sp_customervendor_addnew;
DROP PROCEDURE IF EXISTS sp_customervendor_update;
DROP PROCEDURE IF EXISTS sp_customervendor_save;
DROP PROCEDURE IF EXISTS sp_customervendor_delete;
DROP PROCEDURE IF EXISTS sp_accounts_objectgroup;
DROP PROCEDURE IF EXISTS sp_customer_vendor_search_by_id;
DROP PROCEDURE IF EXISTS sp_customer_vendor_search_by_name;
DROP PROCEDURE IF EXISTS sp_customer_vendor_search_by_address;
DROP PROCEDURE IF EXISTS sp_customer_vendor_search_by_tel;
DROP PROCEDURE IF EXISTS Detail1_GetListSearchByTaxCode;
DROP PROCEDURE IF EXISTS Detail1_GetListNotHidden;
DROP PROCEDURE IF EXISTS Detail1_GetListNotInAccDt1;
DROP PROCEDURE IF EXISTS Detail1_SearchByNameNotInAccDt1;
DROP PROCEDURE IF EXISTS Detail1_SearchByIDNotInAccDt1;
DROP PROCEDURE IF EXISTS Detail1_SearchByNameInAccDt1;
DROP PROCEDURE IF EXISTS Detail1_SearchByIDInAccDt1;
DROP PROCEDURE IF EXISTS Detail2_GetList;
DROP PROCEDURE IF EXISTS Detail2_ByID;
DROP PROCEDURE IF EXISTS Detail2_AddNew;
DROP PROCEDURE IF EXISTS Detail2_Update;
DROP PROCEDURE IF EXISTS Detail2_Save;
DROP PROCEDURE IF EXISTS Detail2_Delete;
DROP PROCEDURE IF EXISTS Detail2_SearchByID;
DROP PROCEDURE IF EXISTS Detail2_SearchByName;
DROP PROCEDURE IF EXISTS Detail2_ListDataNotInAccDt1;
DROP PROCEDURE IF EXISTS Detail2_SearchByNameNotInAccDt1;
DROP PROCEDURE IF EXISTS Detail2_SearchByIDNotInAccDt1;
DROP PROCEDURE IF EXISTS Detail2_SearchByNameAccDt1;
DROP PROCEDURE IF EXISTS Detail2_SearchByIDAccDt1;
DROP PROCEDURE IF EXISTS ObjectGroup_List;
DROP PROCEDURE IF EXISTS ObjectGroup_GetAction_ID;
DROP PROCEDURE IF EXISTS ObjectGroup_AddNew;
DROP PROCEDURE IF EXISTS ObjectGroup_Update;
DROP PROCEDURE IF EXISTS ObjectGroup_Save;
DROP PROCEDURE IF EXISTS ObjectGroup_Delete;
DROP PROCEDURE IF EXISTS CustomerType_GetAll;
DROP PROCEDURE IF EXISTS CustomerType_GetByKey;
DROP PROCEDURE IF EXISTS CustomerType_Insert;
DROP PROCEDURE IF EXISTS CustomerType_Update;
DROP PROCEDURE IF EXISTS CustomerType_Save;
DROP PROCEDURE IF EXISTS CustomerType_Delete;
DROP PROCEDURE IF EXISTS VendorType_SelectAll;
DROP PROCEDURE IF EXISTS VendorType_SelectByKey;
DROP PROCEDURE IF EXISTS VendorType_InsertNew;
DROP PROCEDURE IF EXISTS VendorType_UpdateByKey;
DROP PROCEDURE IF EXISTS VendorType_SaveInsertUpdate;
DROP PROCEDURE IF EXISTS VendorType_DeleteByKey;
DELIMITER //
CREATE PROCEDURE sp_GetCustomer_Vendor()
  SELECT * FROM tbl_Detail1 ORDER BY ID //
CREATE PROCEDURE Detail1_GetCustomerVendorByID(p_ID VARCHAR(50))
  SELECT * FROM tbl_Detail1 WHERE ID = p_ID //
CREATE PROCEDURE Detail1_GetByKeyInCustomerOrVendor(p_ID VARCHAR(50))
  SELECT * FROM tbl_Detail1
  WHERE ID = p_ID AND (CustomerTypeID IS NOT NULL OR VendorTypeID IS NOT NULL) //
CREATE PROCEDURE sp_customervendor_list()
  SELECT * FROM tbl_Detail1 WHERE CustomerTypeID IS NOT NULL OR VendorTypeID IS NOT NULL ORDER BY ID //
CREATE PROCEDURE sp_customervendor_addnew(p_ID VARCHAR(50), p_Name VARCHAR(255), p_Address VARCHAR(255),
    p_Tel VARCHAR(50), p_TaxCode VARCHAR(50), p_ObjectGroupID INT, p_HideYear INT,
    p_CustomerTypeID VARCHAR(20), p_VendorTypeID VARCHAR(20))
  INSERT INTO tbl_Detail1 (ID, Name, Address, Tel, TaxCode, ObjectGroupID, HideYear, CustomerTypeID, VendorTypeID)
  VALUES (p_ID, p_Name, p_Address, p_Tel, p_TaxCode, p_ObjectGroupID, p_HideYear, p_CustomerTypeID, p_VendorTypeID) //
CREATE PROCEDURE sp_customervendor_update(p_ID VARCHAR(50), p_Name VARCHAR(255), p_Address VARCHAR(255),
    p_Tel VARCHAR(50), p_TaxCode VARCHAR(50), p_ObjectGroupID INT, p_HideYear INT,
    p_CustomerTypeID VARCHAR(20), p_VendorTypeID VARCHAR(20))
  UPDATE tbl_Detail1 SET Name = p_Name, Address = p_Address, Tel = p_Tel, TaxCode = p_TaxCode,
    ObjectGroupID = p_ObjectGroupID, HideYear = p_HideYear, CustomerTypeID = p_CustomerTypeID,
    VendorTypeID = p_VendorTypeID
  WHERE ID = p_ID //
CREATE PROCEDURE sp_customervendor_save(p_ID VARCHAR(50), p_Name VARCHAR(255), p_Address VARCHAR(255),
    p_Tel VARCHAR(50), p_TaxCode VARCHAR(50), p_ObjectGroupID INT, p_HideYear INT,
    p_CustomerTypeID VARCHAR(20), p_VendorTypeID VARCHAR(20))
  INSERT INTO tbl_Detail1 (ID, Name, Address, Tel, TaxCode, ObjectGroupID, HideYear, CustomerTypeID, VendorTypeID)
  VALUES (p_ID, p_Name, p_Address, p_Tel, p_TaxCode, p_ObjectGroupID, p_HideYear, p_CustomerTypeID, p_VendorTypeID)
  ON DUPLICATE KEY UPDATE Name = p_Name, Address = p_Address, Tel = p_Tel, TaxCode = p_TaxCode,
    ObjectGroupID = p_ObjectGroupID, HideYear = p_HideYear, CustomerTypeID = p_CustomerTypeID,
    VendorTypeID = p_VendorTypeID //
CREATE PROCEDURE sp_customervendor_delete(p_ID VARCHAR(50))
  DELETE FROM tbl_Detail1 WHERE ID = p_ID //
CREATE PROCEDURE sp_accounts_objectgroup(p_ObjectGroupID INT)
  SELECT * FROM tbl_Detail1 WHERE ObjectGroupID = p_ObjectGroupID ORDER BY ID //
CREATE PROCEDURE sp_customer_vendor_search_by_id(p_ID VARCHAR(50))
  SELECT * FROM tbl_Detail1 WHERE ID LIKE CONCAT('%', p_ID, '%') ORDER BY ID //
CREATE PROCEDURE sp_customer_vendor_search_by_name(p_Name VARCHAR(255))
  SELECT * FROM tbl_Detail1 WHERE Name LIKE CONCAT('%', p_Name, '%') ORDER BY ID //
CREATE PROCEDURE sp_customer_vendor_search_by_address(p_Address VARCHAR(255))
  SELECT * FROM tbl_Detail1 WHERE Address LIKE CONCAT('%', p_Address, '%') ORDER BY ID //
CREATE PROCEDURE sp_customer_vendor_search_by_tel(p_Tel VARCHAR(50))
  SELECT * FROM tbl_Detail1 WHERE Tel LIKE CONCAT('%', p_Tel, '%') ORDER BY ID //
CREATE PROCEDURE Detail1_GetListSearchByTaxCode(p_TaxCode VARCHAR(50))
  SELECT * FROM tbl_Detail1 WHERE TaxCode LIKE CONCAT('%', p_TaxCode, '%') ORDER BY ID //
-- The objects still shown in the year: never hidden, or hidden only from a later year.
CREATE PROCEDURE Detail1_GetListNotHidden(p_HideYear INT)
  SELECT * FROM tbl_Detail1 WHERE HideYear = 0 OR HideYear > p_HideYear ORDER BY ID //
-- The objects that the account does not keep, and those it keeps (AccDt1).
CREATE PROCEDURE Detail1_GetListNotInAccDt1(p_accountID VARCHAR(20))
  SELECT * FROM tbl_Detail1 d
  WHERE NOT EXISTS (SELECT 1 FROM AccDt1 l WHERE l.AccountID = p_accountID AND l.Detail1ID = d.ID)
  ORDER BY d.ID //
CREATE PROCEDURE Detail1_SearchByNameNotInAccDt1(p_name VARCHAR(255), p_accountID VARCHAR(20))
  SELECT * FROM tbl_Detail1 d
  WHERE d.Name LIKE CONCAT('%', p_name, '%')
    AND NOT EXISTS (SELECT 1 FROM AccDt1 l WHERE l.AccountID = p_accountID AND l.Detail1ID = d.ID)
  ORDER BY d.ID //
CREATE PROCEDURE Detail1_SearchByIDNotInAccDt1(p_id VARCHAR(50), p_accountID VARCHAR(20))
  SELECT * FROM tbl_Detail1 d
  WHERE d.ID LIKE CONCAT('%', p_id, '%')
    AND NOT EXISTS (SELECT 1 FROM AccDt1 l WHERE l.AccountID = p_accountID AND l.Detail1ID = d.ID)
  ORDER BY d.ID //
CREATE PROCEDURE Detail1_SearchByNameInAccDt1(p_name VARCHAR(255), p_accountID VARCHAR(20))
  SELECT * FROM tbl_Detail1 d
  WHERE d.Name LIKE CONCAT('%', p_name, '%')
    AND EXISTS (SELECT 1 FROM AccDt1 l WHERE l.AccountID = p_accountID AND l.Detail1ID = d.ID)
  ORDER BY d.ID //
CREATE PROCEDURE Detail1_SearchByIDInAccDt1(p_id VARCHAR(50), p_accountID VARCHAR(20))
  SELECT * FROM tbl_Detail1 d
  WHERE d.ID LIKE CONCAT('%', p_id, '%')
    AND EXISTS (SELECT 1 FROM AccDt1 l WHERE l.AccountID = p_accountID AND l.Detail1ID = d.ID)
  ORDER BY d.ID //

CREATE PROCEDURE Detail2_GetList()
  SELECT * FROM Detail2 ORDER BY ID //
CREATE PROCEDURE Detail2_ByID(p_ID VARCHAR(50))
  SELECT * FROM Detail2 WHERE ID = p_ID //
CREATE PROCEDURE Detail2_AddNew(p_ID VARCHAR(50), p_Name VARCHAR(255))
  INSERT INTO Detail2 (ID, Name) VALUES (p_ID, p_Name) //
CREATE PROCEDURE Detail2_Update(p_ID VARCHAR(50), p_Name VARCHAR(255))
  UPDATE Detail2 SET Name = p_Name WHERE ID = p_ID //
CREATE PROCEDURE Detail2_Save(p_ID VARCHAR(50), p_Name VARCHAR(255))
  INSERT INTO Detail2 (ID, Name) VALUES (p_ID, p_Name) ON DUPLICATE KEY UPDATE Name = p_Name //
CREATE PROCEDURE Detail2_Delete(p_ID VARCHAR(50))
  DELETE FROM Detail2 WHERE ID = p_ID //
CREATE PROCEDURE Detail2_SearchByID(p_ID VARCHAR(50))
  SELECT * FROM Detail2 WHERE ID LIKE CONCAT('%', p_ID, '%') ORDER BY ID //
CREATE PROCEDURE Detail2_SearchByName(p_Name VARCHAR(255))
  SELECT * FROM Detail2 WHERE Name LIKE CONCAT('%', p_Name, '%') ORDER BY ID //
-- The Detail2 objects not kept, and those kept, under the account and Detail1 (AccDt1Dt2).
CREATE PROCEDURE Detail2_ListDataNotInAccDt1(p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50))
  SELECT * FROM Detail2 d
  WHERE NOT EXISTS (SELECT 1 FROM AccDt1Dt2 l
                    WHERE l.AccountID = p_AccountID AND l.Detail1ID = p_Detail1ID AND l.Detail2ID = d.ID)
  ORDER BY d.ID //
CREATE PROCEDURE Detail2_SearchByNameNotInAccDt1(p_txtSearch VARCHAR(255), p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50))
  SELECT * FROM Detail2 d
  WHERE d.Name LIKE CONCAT('%', p_txtSearch, '%')
    AND NOT EXISTS (SELECT 1 FROM AccDt1Dt2 l
                    WHERE l.AccountID = p_AccountID AND l.Detail1ID = p_Detail1ID AND l.Detail2ID = d.ID)
  ORDER BY d.ID //
CREATE PROCEDURE Detail2_SearchByIDNotInAccDt1(p_txtSearchp VARCHAR(50), p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50))
  SELECT * FROM Detail2 d
  WHERE d.ID LIKE CONCAT('%', p_txtSearchp, '%')
    AND NOT EXISTS (SELECT 1 FROM AccDt1Dt2 l
                    WHERE l.AccountID = p_AccountID AND l.Detail1ID = p_Detail1ID AND l.Detail2ID = d.ID)
  ORDER BY d.ID //
CREATE PROCEDURE Detail2_SearchByNameAccDt1(p_txtSearch VARCHAR(255), p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50))
  SELECT * FROM Detail2 d
  WHERE d.Name LIKE CONCAT('%', p_txtSearch, '%')
    AND EXISTS (SELECT 1 FROM AccDt1Dt2 l
                WHERE l.AccountID = p_AccountID AND l.Detail1ID = p_Detail1ID AND l.Detail2ID = d.ID)
  ORDER BY d.ID //
CREATE PROCEDURE Detail2_SearchByIDAccDt1(p_txtSearchp VARCHAR(50), p_AccountID VARCHAR(20), p_Detail1ID VARCHAR(50))
  SELECT * FROM Detail2 d
  WHERE d.ID LIKE CONCAT('%', p_txtSearchp, '%')
    AND EXISTS (SELECT 1 FROM AccDt1Dt2 l
                WHERE l.AccountID = p_AccountID AND l.Detail1ID = p_Detail1ID AND l.Detail2ID = d.ID)
  ORDER BY d.ID //

CREATE PROCEDURE ObjectGroup_List()
  SELECT * FROM ObjectGroup ORDER BY ID //
CREATE PROCEDURE ObjectGroup_GetAction_ID(p_ID INT)
  SELECT * FROM ObjectGroup WHERE ID = p_ID //
-- An ID of 0 takes the next number.
CREATE PROCEDURE ObjectGroup_AddNew(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO ObjectGroup (ID, Name) VALUES (p_ID, p_Name) //
CREATE PROCEDURE ObjectGroup_Update(p_ID INT, p_Name VARCHAR(255))
  UPDATE ObjectGroup SET Name = p_Name WHERE ID = p_ID //
CREATE PROCEDURE ObjectGroup_Save(p_ID INT, p_Name VARCHAR(255))
  INSERT INTO ObjectGroup (ID, Name) VALUES (p_ID, p_Name) ON DUPLICATE KEY UPDATE Name = p_Name //
CREATE PROCEDURE ObjectGroup_Delete(p_ID INT)
  DELETE FROM ObjectGroup WHERE ID = p_ID //

CREATE PROCEDURE CustomerType_GetAll()
  SELECT * FROM CustomerType ORDER BY ID //
CREATE PROCEDURE CustomerType_GetByKey(p_ID VARCHAR(20))
  SELECT * FROM CustomerType WHERE ID = p_ID //
CREATE PROCEDURE CustomerType_Insert(p_ID VARCHAR(20), p_Name VARCHAR(255))
  INSERT INTO CustomerType (ID, Name) VALUES (p_ID, p_Name) //
CREATE PROCEDURE CustomerType_Update(p_ID VARCHAR(20), p_Name VARCHAR(255))
  UPDATE CustomerType SET Name = p_Name WHERE ID = p_ID //
CREATE PROCEDURE CustomerType_Save(p_ID VARCHAR(20), p_Name VARCHAR(255))
  INSERT INTO CustomerType (ID, Name) VALUES (p_ID, p_Name) ON DUPLICATE KEY UPDATE Name = p_Name //
CREATE PROCEDURE CustomerType_Delete(p_ID VARCHAR(20))
  DELETE FROM CustomerType WHERE ID = p_ID //

CREATE PROCEDURE VendorType_SelectAll()
  SELECT * FROM VendorType ORDER BY ID //
CREATE PROCEDURE VendorType_SelectByKey(p_ID VARCHAR(20))
  SELECT * FROM VendorType WHERE ID = p_ID //
CREATE PROCEDURE VendorType_InsertNew(p_ID VARCHAR(20), p_Name VARCHAR(255))
  INSERT INTO VendorType (ID, Name) VALUES (p_ID, p_Name) //
CREATE PROCEDURE VendorType_UpdateByKey(p_ID VARCHAR(20), p_Name VARCHAR(255))
  UPDATE VendorType SET Name = p_Name WHERE ID = p_ID //
CREATE PROCEDURE VendorType_SaveInsertUpdate(p_ID VARCHAR(20), p_Name VARCHAR(255))
  INSERT INTO VendorType (ID, Name) VALUES (p_ID, p_Name) ON DUPLICATE KEY UPDATE Name = p_Name //
CREATE PROCEDURE VendorType_DeleteByKey(p_ID VARCHAR(20))
  DELETE FROM VendorType WHERE ID = p_ID //
DELIMITER ;

-- Tables that the report page and its classes read (MariaDB).
CREATE TABLE IF NOT EXISTS DocumentType (
  DocumentTypeID INT NOT NULL PRIMARY KEY,
  DocumentTypeName VARCHAR(100)
);

-- DocumentStatus: 0 = cancelled, 1 = working (not approved yet), 2 = approved.
-- A staff ID of 0 is no staff.
CREATE TABLE IF NOT EXISTS Document (
  DocumentID INT NOT NULL,
  ShopID INT NOT NULL,
  DocumentTypeID INT NOT NULL DEFAULT 0,
  DocumentNumber VARCHAR(50),
  DocumentRefNumber VARCHAR(50),
  InvoiceRef VARCHAR(50),
  DocumentDate DATETIME NOT NULL,
  DocumentStatus INT NOT NULL DEFAULT 1,
  DocumentNote VARCHAR(255),
  VendorID INT NOT NULL DEFAULT 0,
  DocumentRefShopID INT NOT NULL DEFAULT 0,
  DocumentToInventoryID INT NOT NULL DEFAULT 0,
  VendorGroupShopID INT NOT NULL DEFAULT 0,
  InsertStaffID INT NOT NULL DEFAULT 0,
  UpdateStaffID INT NOT NULL DEFAULT 0,
  ApproveDocStaffID INT NOT NULL DEFAULT 0,
  InsertDate DATETIME NOT NULL,
  UpdateDate DATETIME NOT NULL,
  ApproveDate DATETIME NULL,
  CancelDate DATETIME NULL,
  DueDate DATETIME NULL,
  PRIMARY KEY (DocumentID, ShopID)
);

CREATE TABLE IF NOT EXISTS Material (
  MaterialID INT NOT NULL PRIMARY KEY,
  MaterialCode VARCHAR(50),
  MaterialName VARCHAR(255),
  UnitName VARCHAR(50)
);

CREATE TABLE IF NOT EXISTS DocDetail (
  DocDetailID INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  DocumentID INT NOT NULL,
  ShopID INT NOT NULL,
  MaterialID INT NOT NULL,
  Amount DECIMAL(18,4) NOT NULL DEFAULT 0,
  PricePerUnit DECIMAL(18,4) NOT NULL DEFAULT 0,
  MaterialDiscount DECIMAL(18,4) NOT NULL DEFAULT 0,
  MaterialVAT DECIMAL(18,4) NOT NULL DEFAULT 0
);

-- VendorTermOfPayment: 1 = cash, else credit.
CREATE TABLE IF NOT EXISTS Vendor (
  VendorID INT NOT NULL PRIMARY KEY,
  VendorCode VARCHAR(50),
  VendorName VARCHAR(255),
  VendorAddress1 VARCHAR(255),
  VendorAddress2 VARCHAR(255),
  VendorCity VARCHAR(100),
  VendorProvinceName VARCHAR(100),
  VendorZipCode VARCHAR(20),
  VendorTelephone VARCHAR(50),
  VendorFax VARCHAR(50),
  VendorTermOfPayment INT NOT NULL DEFAULT 1,
  VendorCreditDay INT NOT NULL DEFAULT 0
);

-- Shops and inventories.
CREATE TABLE IF NOT EXISTS ProductLevel (
  ProductLevelID INT NOT NULL PRIMARY KEY,
  ProductLevelName VARCHAR(255)
);

CREATE TABLE IF NOT EXISTS StaffRoleInventory (
  StaffRoleID INT NOT NULL,
  ProductLevelID INT NOT NULL,
  PRIMARY KEY (StaffRoleID, ProductLevelID)
);

CREATE TABLE IF NOT EXISTS Staffs (
  StaffID INT NOT NULL PRIMARY KEY,
  StaffFirstName VARCHAR(100),
  StaffLastName VARCHAR(100)
);

-- The company profile of a shop.
CREATE TABLE IF NOT EXISTS Company (
  ShopID INT NOT NULL PRIMARY KEY,
  CompanyName VARCHAR(255),
  CompanyAddress1 VARCHAR(255),
  CompanyAddress2 VARCHAR(255),
  CompanyCity VARCHAR(100),
  CompanyProvinceName VARCHAR(100),
  CompanyZipCode VARCHAR(20),
  CompanyTelephone VARCHAR(50),
  CompanyFax VARCHAR(50),
  CompanyTaxID VARCHAR(50),
  DeliveryName VARCHAR(255),
  DeliveryAddress1 VARCHAR(255),
  DeliveryAddress2 VARCHAR(255),
  DeliveryCity VARCHAR(100),
  DeliveryProvince VARCHAR(100),
  DeliveryZipCode VARCHAR(20),
  DeliveryTelephone VARCHAR(50),
  DeliveryFax VARCHAR(50)
);

-- ProgramTypeID 3, PropertyID 16, KeyID 1: the company of a document, 0 = the document's shop, else its vendor group shop.
CREATE TABLE IF NOT EXISTS ProgramPropertyValue (
  ProgramTypeID INT NOT NULL,
  PropertyID INT NOT NULL,
  KeyID INT NOT NULL,
  PropertyValue INT NOT NULL DEFAULT 0,
  PRIMARY KEY (ProgramTypeID, PropertyID, KeyID)
);

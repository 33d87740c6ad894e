-- The tables that the inventory modules read. Creates only what is missing: data already there stays.
CREATE TABLE IF NOT EXISTS company (CompanyID INT PRIMARY KEY, CompanyName VARCHAR(200), CompanyAddress VARCHAR(400), CompanyTelephone VARCHAR(50), CompanyTaxID VARCHAR(30));
CREATE TABLE IF NOT EXISTS inventory (InventoryID INT PRIMARY KEY, InventoryName VARCHAR(200), CompanyID INT NOT NULL DEFAULT 0);
CREATE TABLE IF NOT EXISTS staffroleinventory (StaffRoleID INT, InventoryID INT, PRIMARY KEY (StaffRoleID, InventoryID));
CREATE TABLE IF NOT EXISTS staffs (StaffID INT PRIMARY KEY, StaffFirstName VARCHAR(100), StaffLastName VARCHAR(100));
CREATE TABLE IF NOT EXISTS province (ProvinceID INT, LangID INT, ProvinceName VARCHAR(100), PRIMARY KEY (ProvinceID, LangID));
CREATE TABLE IF NOT EXISTS vendors (VendorID INT PRIMARY KEY, VendorCode VARCHAR(50), VendorName VARCHAR(200), VendorAddress1 VARCHAR(200), VendorAddress2 VARCHAR(200), VendorCity VARCHAR(100),
  ProvinceID INT NOT NULL DEFAULT 0, VendorZipCode VARCHAR(10), VendorTelephone VARCHAR(50), VendorFax VARCHAR(50), VendorTermOfPayment INT NOT NULL DEFAULT 1, VendorCreditDay INT NOT NULL DEFAULT 0);
CREATE TABLE IF NOT EXISTS materials (MaterialID INT PRIMARY KEY, MaterialCode VARCHAR(50), MaterialName VARCHAR(200), UnitName VARCHAR(50));
-- One row a document type and language: its name, and the report form that prints it ("" for the page's own forms).
CREATE TABLE IF NOT EXISTS documenttype (DocumentTypeID INT, LangID INT, DocumentTypeName VARCHAR(100), PrintFormFileName VARCHAR(200), PRIMARY KEY (DocumentTypeID, LangID));
-- DocumentIDRef and DocIDRefShopID point at the transfer document that this one was received from.
CREATE TABLE IF NOT EXISTS document (DocumentID INT, ShopID INT, DocumentTypeID INT NOT NULL DEFAULT 0, DocumentNumber VARCHAR(50), InvoiceRef VARCHAR(50),
  DocumentDate DATETIME, DocumentNote VARCHAR(500), DocumentStatus INT NOT NULL DEFAULT 1, VendorID INT NOT NULL DEFAULT 0,
  InventoryID INT NOT NULL DEFAULT 0, ToInventoryID INT NOT NULL DEFAULT 0, DocumentIDRef INT NOT NULL DEFAULT 0, DocIDRefShopID INT NOT NULL DEFAULT 0, DueDate DATE,
  InsertStaffID INT NOT NULL DEFAULT 0, UpdateStaffID INT NOT NULL DEFAULT 0, ApproveStaffID INT NOT NULL DEFAULT 0, CancelStaffID INT NOT NULL DEFAULT 0,
  InsertDate DATETIME, UpdateDate DATETIME, ApproveDate DATETIME, CancelDate DATETIME, PRIMARY KEY (DocumentID, ShopID));
-- VATType: 0 no VAT, 1 VAT inside the price, 2 VAT added to the price.
CREATE TABLE IF NOT EXISTS docdetail (DocumentID INT, ShopID INT, DocDetailID INT, MaterialID INT NOT NULL, Amount DECIMAL(18,4) NOT NULL DEFAULT 0,
  PricePerUnit DECIMAL(18,4) NOT NULL DEFAULT 0, Discount DECIMAL(18,4) NOT NULL DEFAULT 0, VAT DECIMAL(18,4) NOT NULL DEFAULT 0, VATType INT NOT NULL DEFAULT 0,
  PRIMARY KEY (DocumentID, ShopID, DocDetailID));

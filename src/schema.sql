-- The tables that the goods-receipt report reads (MariaDB). Table names are case-sensitive.
CREATE DATABASE IF NOT EXISTS inventory CHARACTER SET utf8mb4;
USE inventory;
CREATE TABLE IF NOT EXISTS shops (ShopID INT PRIMARY KEY, ShopName VARCHAR(100) NOT NULL);
CREATE TABLE IF NOT EXISTS staffroleinventory (StaffRoleID INT, ShopID INT, PRIMARY KEY (StaffRoleID, ShopID));
CREATE TABLE IF NOT EXISTS staffs (StaffID INT PRIMARY KEY, StaffFirstName VARCHAR(50), StaffLastName VARCHAR(50));
CREATE TABLE IF NOT EXISTS companyprofile (ShopID INT PRIMARY KEY, DeliveryName VARCHAR(100), DeliveryAddress1 VARCHAR(200),
  DeliveryAddress2 VARCHAR(200), DeliveryCity VARCHAR(50), DeliveryProvince VARCHAR(50), DeliveryZipCode VARCHAR(10),
  DeliveryTelephone VARCHAR(50), DeliveryFax VARCHAR(50), CompanyTaxID VARCHAR(20));
CREATE TABLE IF NOT EXISTS provinces (ProvinceID INT, LangID INT, ProvinceName VARCHAR(50), PRIMARY KEY (ProvinceID, LangID));
-- The shop of a vendor group chooses the report's company block when ProgramPropertyValue 3/16/1 is not 0
CREATE TABLE IF NOT EXISTS vendorgroup (VendorGroupID INT PRIMARY KEY, ShopID INT NOT NULL);
CREATE TABLE IF NOT EXISTS vendors (VendorID INT PRIMARY KEY, VendorGroupID INT NOT NULL, VendorCode VARCHAR(20), VendorName VARCHAR(100),
  VendorAddress1 VARCHAR(200), VendorAddress2 VARCHAR(200), VendorCity VARCHAR(50), ProvinceID INT, VendorZipCode VARCHAR(10),
  VendorTelephone VARCHAR(50), VendorFax VARCHAR(50));
CREATE TABLE IF NOT EXISTS materials (MaterialID INT PRIMARY KEY, MaterialCode VARCHAR(20) NOT NULL, MaterialName VARCHAR(100) NOT NULL);
CREATE TABLE IF NOT EXISTS documenttype (DocumentTypeID INT PRIMARY KEY, DocumentTypeName VARCHAR(50) NOT NULL);
-- DocumentIDRef/DocIDRefShopID: the order that a goods receipt receives; issmallunit: the how-many-th receipt it is
CREATE TABLE IF NOT EXISTS document (DocumentID INT, ShopID INT, DocumentTypeID INT NOT NULL, DocumentNumber VARCHAR(30) NOT NULL,
  DocumentIDRef INT NOT NULL DEFAULT 0, DocIDRefShopID INT NOT NULL DEFAULT 0, DocumentDate DATE NOT NULL,
  DocumentStatus INT NOT NULL DEFAULT 1, DocumentNote VARCHAR(200) NOT NULL DEFAULT '', VendorID INT NOT NULL DEFAULT 0,
  TermOfPayment INT NOT NULL DEFAULT 1, CreditDay INT NOT NULL DEFAULT 0, InventoryID INT NOT NULL, ToInventoryID INT NOT NULL DEFAULT 0,
  FromInventoryID INT NOT NULL DEFAULT 0, InvoiceRef VARCHAR(30) NOT NULL DEFAULT '', InvoicePODate DATE,
  InvoicePOTotalPriceBeforeVAT DECIMAL(18,4) NOT NULL DEFAULT 0, InvoicePOTotalPriceIncludeVAT DECIMAL(18,4) NOT NULL DEFAULT 0,
  InsertStaffID INT NOT NULL DEFAULT 0, UpdateStaffID INT NOT NULL DEFAULT 0, ApproveStaffID INT NOT NULL DEFAULT 0,
  CancelStaffID INT NOT NULL DEFAULT 0, InsertDate DATETIME NOT NULL, UpdateDate DATETIME NOT NULL, ApproveDate DATETIME,
  CancelDate DATETIME, issmallunit INT NOT NULL DEFAULT 1, PRIMARY KEY (DocumentID, ShopID));
-- UnitSmallAmount: how many of the material's small unit one UnitName holds; MaterialNetPrice is before VAT
CREATE TABLE IF NOT EXISTS docdetail (DocumentID INT, ShopID INT, DocDetailID INT, MaterialID INT NOT NULL,
  Amount DECIMAL(18,4) NOT NULL, PricePerUnit DECIMAL(18,4) NOT NULL, UnitName VARCHAR(30) NOT NULL,
  UnitSmallAmount DECIMAL(18,4) NOT NULL DEFAULT 1, MaterialDiscount DECIMAL(18,4) NOT NULL DEFAULT 0,
  MaterialVAT DECIMAL(18,4) NOT NULL DEFAULT 0, MaterialVATType INT NOT NULL DEFAULT 0, MaterialNetPrice DECIMAL(18,4) NOT NULL,
  PRIMARY KEY (DocumentID, ShopID, DocDetailID));
CREATE TABLE IF NOT EXISTS ProgramPropertyValue (ProgramTypeID INT, PropertyID INT, KeyID INT, PropertyValue VARCHAR(100) NOT NULL,
  PRIMARY KEY (ProgramTypeID, PropertyID, KeyID));

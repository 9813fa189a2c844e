-- Database schema of the spa POS back office (MariaDB, lower_case_table_names=1, sql_mode=''): every table and column that the SQL in src/*.vb and stubs/*.vb names, plus PageText.
--
-- Loaded once into an empty database. No seed data here.
-- Tables beyond the 32 listed in shared/JOBS.md: PageText only (the page-caption table read by stubs/DefaultText.vb).
-- Column beyond what the SQL names: MemberComment.CommentID (AUTO_INCREMENT key; the code inserts comments without an id).
-- Dates compared with a bare 'yyyy-mm-dd' literal by "=" are DATE; columns set by NOW(), shown with a time, or
-- bounded by "<= next day" are DATETIME. Numeric flags, statuses and amounts are NOT NULL DEFAULT 0; names that the
-- SQL passes to CONCAT(first,' ',last) are NOT NULL DEFAULT '' (CONCAT with a NULL gives NULL), and so are the texts
-- that a page puts straight into a label (a NULL there fails the page); other texts are NULL.

-- ---------------------------------------------------------------- sales

CREATE TABLE OrderTransaction (
  TransactionID        INT NOT NULL,
  ComputerID           INT NOT NULL,
  ShopID               INT NOT NULL DEFAULT 0,            -- ProductLevel.ProductLevelID
  SaleDate             DATE NULL,                         -- ot.SaleDate = 'yyyy-mm-dd'
  OpenTime             DATETIME NULL,                     -- otherfood1: Order by SaleDate, OpenTime
  TransactionStatusID  INT NOT NULL DEFAULT 0,            -- 2 paid, 5/8 voided
  Deleted              TINYINT NOT NULL DEFAULT 0,
  DocType              INT NOT NULL DEFAULT 0,            -- DocumentType.DocumentTypeID
  ReceiptYear          INT NOT NULL DEFAULT 0,
  ReceiptMonth         INT NOT NULL DEFAULT 0,
  ReceiptID            INT NOT NULL DEFAULT 0,
  OtherAmountDiscount  DECIMAL(18,4) NOT NULL DEFAULT 0,
  ServiceCharge        DECIMAL(18,4) NOT NULL DEFAULT 0,
  SessionID            INT NOT NULL DEFAULT 0,            -- Session.SessionID
  CloseComputerID      INT NOT NULL DEFAULT 0,            -- Session.ComputerID
  VoidStaffID          INT NOT NULL DEFAULT 0,            -- Staffs.StaffID
  PRIMARY KEY (TransactionID, ComputerID)
);

CREATE TABLE OrderDetail (
  OrderDetailID        INT NOT NULL,
  TransactionID        INT NOT NULL,
  ComputerID           INT NOT NULL,
  ProductID            INT NOT NULL DEFAULT 0,            -- 0 = open-price item (OtherFoodName)
  ProductSetType       INT NOT NULL DEFAULT 0,            -- -1 rows are left out of receipts
  OrderStatusID        INT NOT NULL DEFAULT 0,            -- 1 ordered, 3/4 voided, 5 ...
  Amount               DECIMAL(18,4) NOT NULL DEFAULT 0,  -- quantity
  Price                DECIMAL(18,4) NOT NULL DEFAULT 0,
  TotalRetailPrice     DECIMAL(18,4) NOT NULL DEFAULT 0,
  OtherFoodName        VARCHAR(255) NULL,
  OrderStaffID         INT NOT NULL DEFAULT 0,            -- Staffs.StaffID
  VoidStaffID          INT NOT NULL DEFAULT 0,            -- Staffs.StaffID
  Deleted              TINYINT NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, OrderDetailID)
);

CREATE TABLE OrderDiscountDetail (
  TransactionID             INT NOT NULL,
  ComputerID                INT NOT NULL,
  OrderDetailID             INT NOT NULL,
  FoodID                    INT NOT NULL DEFAULT 0,       -- = OrderDetail.ProductID
  SaleDate                  DATE NULL,                    -- Void: odd.SaleDate = 'yyyy-mm-dd'
  TotalPrice                DECIMAL(18,4) NOT NULL DEFAULT 0,
  SalePrice                 DECIMAL(18,4) NOT NULL DEFAULT 0,
  MemberDiscount            DECIMAL(18,4) NOT NULL DEFAULT 0,
  StaffDiscount             DECIMAL(18,4) NOT NULL DEFAULT 0,
  CouponDiscount            DECIMAL(18,4) NOT NULL DEFAULT 0,
  OtherPercentDiscount      DECIMAL(18,4) NOT NULL DEFAULT 0,
  EachProductOtherDiscount  DECIMAL(18,4) NOT NULL DEFAULT 0,
  VoucherDiscount           DECIMAL(18,4) NOT NULL DEFAULT 0,
  PricePromotionDiscount    DECIMAL(18,4) NOT NULL DEFAULT 0,
  PRIMARY KEY (TransactionID, ComputerID, OrderDetailID)
);

-- ---------------------------------------------------------------- payments

CREATE TABLE PayDetail (
  PayDetailID          INT NOT NULL,
  TransactionID        INT NOT NULL,
  ComputerID           INT NOT NULL,
  PayTypeID            INT NOT NULL DEFAULT 0,            -- PayType.TypeID
  Amount               DECIMAL(18,4) NOT NULL DEFAULT 0,
  CreditCardNo         VARCHAR(50) NULL,
  ExpireMonth          INT NULL,
  ExpireYear           INT NULL,
  CreditCardType       INT NOT NULL DEFAULT 0,            -- CreditCardType.CCTypeID
  BankName             INT NOT NULL DEFAULT 0,            -- BankName.BankNameID
  PaidByName           VARCHAR(100) NULL,
  PRIMARY KEY (TransactionID, ComputerID, PayDetailID)
);

CREATE TABLE PayType (
  TypeID               INT NOT NULL,
  PayType              VARCHAR(100) NULL,
  Deleted              TINYINT NOT NULL DEFAULT 0,
  PRIMARY KEY (TypeID)
);

CREATE TABLE BankName (
  BankNameID           INT NOT NULL,
  BankName             VARCHAR(100) NULL,
  PRIMARY KEY (BankNameID)
);

CREATE TABLE CreditCardType (
  CCTypeID             INT NOT NULL,
  CreditCardType       VARCHAR(100) NULL,
  PRIMARY KEY (CCTypeID)
);

-- ---------------------------------------------------------------- products and shops

CREATE TABLE ProductLevel (
  ProductLevelID       INT NOT NULL,
  ProductLevelName     VARCHAR(100) NULL,
  IsShop               TINYINT NOT NULL DEFAULT 0,
  IsInv                TINYINT NOT NULL DEFAULT 0,
  Deleted              TINYINT NOT NULL DEFAULT 0,
  PRIMARY KEY (ProductLevelID)
);

CREATE TABLE ProductGroup (
  ProductGroupID       INT NOT NULL,
  ProductGroupName     VARCHAR(100) NULL,
  ProductLevelID       INT NOT NULL DEFAULT 0,
  PrintDeptForSession  TINYINT NOT NULL DEFAULT 0,
  Deleted              TINYINT NOT NULL DEFAULT 0,
  PRIMARY KEY (ProductGroupID)
);

CREATE TABLE ProductDept (
  ProductDeptID        INT NOT NULL,
  ProductDeptName      VARCHAR(100) NULL,
  ProductGroupID       INT NOT NULL DEFAULT 0,
  Deleted              TINYINT NOT NULL DEFAULT 0,
  PRIMARY KEY (ProductDeptID)
);

CREATE TABLE Products (
  ProductID            INT NOT NULL,
  ProductName          VARCHAR(200) NULL,
  ProductDeptID        INT NOT NULL DEFAULT 0,
  Deleted              TINYINT NOT NULL DEFAULT 0,
  PRIMARY KEY (ProductID)
);

-- ---------------------------------------------------------------- members and appointments

CREATE TABLE Members (
  MemberID             INT NOT NULL,
  MemberCode           VARCHAR(50) NULL,
  MemberFirstName      VARCHAR(100) NOT NULL DEFAULT '',
  MemberLastName       VARCHAR(100) NOT NULL DEFAULT '',
  MemberTelephone      VARCHAR(50) NULL,
  MemberMobile         VARCHAR(50) NULL,
  Deleted              TINYINT NOT NULL DEFAULT 0,
  PRIMARY KEY (MemberID)
);

CREATE TABLE MemberAppointment (
  AppointmentID        INT NOT NULL AUTO_INCREMENT,
  MemberID             INT NOT NULL DEFAULT 0,
  FirstName            VARCHAR(100) NOT NULL DEFAULT '',
  LastName             VARCHAR(100) NOT NULL DEFAULT '',
  Telephone            VARCHAR(50) NULL,
  AppointDate          DATETIME NULL,
  Note                 TEXT NULL,
  Status               TINYINT NOT NULL DEFAULT 0,        -- 0 pending, 1 done
  InsertDate           DATETIME NULL,                     -- set by NOW()
  InputBy              INT NOT NULL DEFAULT 0,            -- Staffs.StaffID
  PRIMARY KEY (AppointmentID)
);

CREATE TABLE MemberComment (
  CommentID            INT NOT NULL AUTO_INCREMENT,       -- not named by the code; the key of the inserted rows
  AppointmentID        INT NOT NULL DEFAULT 0,            -- MemberAppointment.AppointmentID
  Comment              TEXT NULL,
  CommentDate          DATETIME NULL,                     -- set by NOW()
  InputBy              INT NOT NULL DEFAULT 0,            -- Staffs.StaffID
  PRIMARY KEY (CommentID),
  KEY (AppointmentID)
);

-- ---------------------------------------------------------------- smart cards and prepaid cards

CREATE TABLE SmartCardInfo (
  CardID               INT NOT NULL,
  ProductLevelID       INT NOT NULL DEFAULT 0,
  MemberID             INT NOT NULL DEFAULT 0,            -- 0 or less = no member
  CurrentAmountMoney   DECIMAL(18,4) NOT NULL DEFAULT 0,
  ExpireDate           DATE NULL,
  CreateDate           DATETIME NULL,
  Deleted              TINYINT NOT NULL DEFAULT 0,
  PRIMARY KEY (CardID, ProductLevelID)
);

CREATE TABLE SmartCardHistory (
  CardID               INT NOT NULL,
  ProductLevelID       INT NOT NULL DEFAULT 0,
  InsertProductLevelID INT NOT NULL DEFAULT 0,
  Amount               DECIMAL(18,4) NOT NULL DEFAULT 0,  -- top-up > 0, deduction < 0
  HistoryDateTime      DATETIME NULL,
  TransactionID        INT NOT NULL DEFAULT 0,            -- 0 = top-up, not a sale
  ComputerID           INT NOT NULL DEFAULT 0,
  StaffID              INT NOT NULL DEFAULT 0,
  KEY (CardID, ProductLevelID)
);

CREATE TABLE PrepaidCardInfo (
  CardID               INT NOT NULL,
  CardNo               VARCHAR(50) NOT NULL DEFAULT '',
  PayTypeID            INT NOT NULL DEFAULT 0,            -- 9 = prepaid card
  ProductLevelID       INT NOT NULL DEFAULT 0,
  MemberID             INT NOT NULL DEFAULT 0,            -- 0 or less = no member
  CurrentAmountMoney   DECIMAL(18,4) NOT NULL DEFAULT 0,
  ExpireDate           DATE NULL,
  CreateDate           DATETIME NULL,
  Deleted              TINYINT NOT NULL DEFAULT 0,
  PRIMARY KEY (CardID)
);

CREATE TABLE PrepaidCardHistory (
  CardID               INT NOT NULL,
  PayTypeID            INT NOT NULL DEFAULT 0,
  ProductLevelID       INT NOT NULL DEFAULT 0,
  InsertProductLevelID INT NOT NULL DEFAULT 0,
  Amount               DECIMAL(18,4) NOT NULL DEFAULT 0,
  HistoryDateTime      DATETIME NULL,
  TransactionID        INT NOT NULL DEFAULT 0,            -- 0 = top-up, not a sale
  ComputerID           INT NOT NULL DEFAULT 0,
  StaffID              INT NOT NULL DEFAULT 0,
  KEY (CardID)
);

-- ---------------------------------------------------------------- staff, places, vendors

CREATE TABLE Staffs (
  StaffID              INT NOT NULL,
  StaffFirstName       VARCHAR(100) NOT NULL DEFAULT '',
  StaffLastName        VARCHAR(100) NOT NULL DEFAULT '',
  Deleted              TINYINT NOT NULL DEFAULT 0,
  PRIMARY KEY (StaffID)
);

CREATE TABLE Provinces (
  ProvinceID           INT NOT NULL,
  LangID               INT NOT NULL,
  ProvinceName         VARCHAR(100) NULL,
  PRIMARY KEY (ProvinceID, LangID)
);

CREATE TABLE VendorGroup (
  VendorGroupID        INT NOT NULL,
  VendorGroupName      VARCHAR(100) NULL,
  Deleted              TINYINT NOT NULL DEFAULT 0,
  PRIMARY KEY (VendorGroupID)
);

CREATE TABLE Vendors (
  VendorID             INT NOT NULL,
  VendorGroupID        INT NOT NULL DEFAULT 0,
  VendorName           VARCHAR(200) NOT NULL DEFAULT '',
  VendorFirstName      VARCHAR(100) NOT NULL DEFAULT '',
  VendorLastName       VARCHAR(100) NOT NULL DEFAULT '',
  VendorAddress1       VARCHAR(255) NULL,
  VendorAddress2       VARCHAR(255) NULL,
  VendorCity           VARCHAR(100) NULL,
  VendorZipCode        VARCHAR(20) NULL,
  VendorProvince       INT NOT NULL DEFAULT 0,            -- Provinces.ProvinceID
  VendorTelephone      VARCHAR(50) NOT NULL DEFAULT '',
  VendorMobile         VARCHAR(50) NOT NULL DEFAULT '',
  PRIMARY KEY (VendorID)
);

-- ---------------------------------------------------------------- stock documents and materials

CREATE TABLE DocumentType (
  DocumentTypeID       INT NOT NULL,
  LangID               INT NOT NULL DEFAULT 0,
  ComputerID           INT NOT NULL DEFAULT 0,
  DocumentTypeHeader   VARCHAR(20) NULL,
  PRIMARY KEY (DocumentTypeID, LangID, ComputerID)
);

CREATE TABLE Document (
  DocumentID           INT NOT NULL,
  DocumentTypeID       INT NOT NULL DEFAULT 0,            -- 1 order, 2 receipt of goods
  DocumentIDRef        INT NOT NULL DEFAULT 0,            -- Document.DocumentID it refers to
  DocumentDate         DATE NULL,
  DocumentYear         INT NOT NULL DEFAULT 0,
  DocumentMonth        INT NOT NULL DEFAULT 0,
  DocumentNumber       INT NOT NULL DEFAULT 0,
  ProductLevelID       INT NOT NULL DEFAULT 0,
  VendorID             INT NOT NULL DEFAULT 0,
  PRIMARY KEY (DocumentID)
);

CREATE TABLE DocDetail (
  DocumentID           INT NOT NULL,
  ProductID            INT NOT NULL DEFAULT 0,            -- Materials.MaterialID
  ProductAmount        DECIMAL(18,4) NOT NULL DEFAULT 0,
  ProductPricePerUnit  DECIMAL(18,4) NOT NULL DEFAULT 0,
  ProductDiscount      DECIMAL(18,4) NOT NULL DEFAULT 0,
  KEY (DocumentID)
);

CREATE TABLE Property (
  YearSetting          INT NOT NULL DEFAULT 0             -- 1 = show Buddhist-era years (+543)
);

CREATE TABLE MaterialGroup (
  MaterialGroupID      INT NOT NULL,
  MaterialGroupName    VARCHAR(100) NULL,
  Deleted              TINYINT NOT NULL DEFAULT 0,
  PRIMARY KEY (MaterialGroupID)
);

CREATE TABLE MaterialDept (
  MaterialDeptID       INT NOT NULL,
  MaterialDeptName     VARCHAR(100) NULL,
  MaterialGroupID      INT NOT NULL DEFAULT 0,
  PRIMARY KEY (MaterialDeptID)
);

CREATE TABLE Materials (
  MaterialID           INT NOT NULL,
  MaterialName         VARCHAR(200) NULL,
  MaterialDeptID       INT NOT NULL DEFAULT 0,
  PRIMARY KEY (MaterialID)
);

-- ---------------------------------------------------------------- till sessions and computers

CREATE TABLE Session (
  SessionID            INT NOT NULL,
  ComputerID           INT NOT NULL,
  SessionDate          DATE NULL,
  OpenSessionDateTime  DATETIME NULL,
  CloseSessionDateTime DATETIME NULL,
  OpenSessionAmount    DECIMAL(18,4) NOT NULL DEFAULT 0,  -- cash float
  CloseStaffID         INT NOT NULL DEFAULT 0,
  PRIMARY KEY (SessionID, ComputerID)
);

CREATE TABLE ComputerName (
  ComputerID           INT NOT NULL,
  ComputerName         VARCHAR(100) NULL,
  PRIMARY KEY (ComputerID)
);

CREATE TABLE ComputerAccess (
  ComputerID           INT NOT NULL,
  ProductLevelID       INT NOT NULL,
  PRIMARY KEY (ComputerID, ProductLevelID)
);

-- ---------------------------------------------------------------- page captions (stubs/DefaultText.vb)

CREATE TABLE PageText (PageID INT NOT NULL, LangID INT NOT NULL, TextID INT NOT NULL, TextParamValue VARCHAR(500) NOT NULL, PRIMARY KEY (PageID, LangID, TextID));

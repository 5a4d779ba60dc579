-- The tables and columns of the maintenance database that this program reads and writes.
CREATE TABLE Inventory (
    UniqueID uniqueidentifier NOT NULL PRIMARY KEY,
    PartNo nvarchar(50) NULL,
    Description nvarchar(255) NULL,
    Reference nvarchar(50) NULL,
    Manufacturer nvarchar(100) NULL,
    Vendor nvarchar(100) NULL,
    Location nvarchar(100) NULL,
    StorageLocation nvarchar(100) NULL,
    UnitPrice money NULL,
    Specs nvarchar(max) NULL,
    InStockQty float NULL,
    MinLevel float NULL,
    MaxLevel float NULL,
    ReorderQty float NULL,
    UnitType nvarchar(50) NULL,
    ItemUnit float NULL,
    OnOrder bit NULL,
    Selected bit NULL,
    Barcode image NULL
);
CREATE TABLE Parts_Move (
    MoveID uniqueidentifier NOT NULL PRIMARY KEY,
    ParentID uniqueidentifier NULL,
    ActivityType nvarchar(50) NULL,
    UserName nvarchar(50) NULL,
    Date datetime NULL,
    DocumentID uniqueidentifier NULL,
    Account nvarchar(50) NULL,
    Qty float NULL
);
CREATE TABLE Parts_Subs (
    UniqueID uniqueidentifier NOT NULL PRIMARY KEY,
    ParentID uniqueidentifier NULL,
    SubID uniqueidentifier NULL,
    Description nvarchar(255) NULL,
    Reference nvarchar(50) NULL
);
CREATE TABLE Parts_Assign (
    AssignID uniqueidentifier NOT NULL PRIMARY KEY,
    PartID uniqueidentifier NULL
);
CREATE TABLE Parts_Costs (
    CostID uniqueidentifier NOT NULL PRIMARY KEY,
    ParentID uniqueidentifier NULL,
    Date datetime NULL
);
CREATE TABLE Parts_Compare (
    CompareID uniqueidentifier NOT NULL PRIMARY KEY,
    ParentID uniqueidentifier NULL
);
CREATE TABLE Attachments (
    AttachID uniqueidentifier NOT NULL PRIMARY KEY,
    ParentID uniqueidentifier NULL
);
CREATE TABLE ModSettings (
    ModuleNo nvarchar(10) NOT NULL PRIMARY KEY,
    UserGroup nvarchar(50) NULL,
    User1 nvarchar(50) NULL,
    User2 nvarchar(50) NULL,
    User3 nvarchar(50) NULL,
    User4 nvarchar(50) NULL,
    User5 nvarchar(50) NULL,
    User6 nvarchar(50) NULL,
    User7 nvarchar(50) NULL,
    User8 nvarchar(50) NULL
);
CREATE TABLE Special (
    SpecialID uniqueidentifier NOT NULL PRIMARY KEY,
    ParentUID uniqueidentifier NULL,
    GroupName nvarchar(50) NULL,
    Title1 nvarchar(50) NULL,
    Title2 nvarchar(50) NULL,
    Title3 nvarchar(50) NULL,
    Title4 nvarchar(50) NULL,
    Title5 nvarchar(50) NULL,
    Title6 nvarchar(50) NULL,
    Title7 nvarchar(50) NULL,
    Title8 nvarchar(50) NULL,
    Field1 nvarchar(255) NULL,
    Field2 nvarchar(255) NULL,
    Field3 nvarchar(255) NULL,
    Field4 nvarchar(255) NULL,
    Field5 nvarchar(255) NULL,
    Field6 nvarchar(255) NULL,
    Field7 nvarchar(255) NULL,
    Field8 nvarchar(255) NULL
);
CREATE TABLE MainSettings (
    Company nvarchar(100) NULL,
    Address1 nvarchar(100) NULL,
    Address2 nvarchar(100) NULL,
    City nvarchar(50) NULL,
    Region nvarchar(50) NULL,
    Postal nvarchar(20) NULL
);

-- Stand-in for the RMS Store Operations database: only the host's tables and columns that the POS
-- stand-in (POS.exe) and the hooks read or write, with a little sample data. Applied by stubs/db/start.
CREATE TABLE Configuration (
    StoreName VARCHAR(50) NOT NULL,
    TaxRate DECIMAL(6,4) NOT NULL
);
CREATE TABLE Item (
    ID INT AUTO_INCREMENT PRIMARY KEY,
    ItemLookupCode VARCHAR(25) NOT NULL UNIQUE,
    Description VARCHAR(30) NOT NULL,
    Price DECIMAL(19,4) NOT NULL,
    Cost DECIMAL(19,4) NOT NULL,
    Weight DECIMAL(19,4) NOT NULL DEFAULT 0,
    Taxable BIT NOT NULL DEFAULT 1,
    Quantity DECIMAL(19,4) NOT NULL DEFAULT 0
);
-- Type: 0 = hook (Command is a ProgId), 1 = hyperlink (Command is a URL).
CREATE TABLE POSButton (
    ID INT AUTO_INCREMENT PRIMARY KEY,
    SequenceNumber INT NOT NULL,
    Caption VARCHAR(50) NOT NULL,
    Command VARCHAR(255) NOT NULL,
    Type INT NOT NULL,
    ImagePath VARCHAR(255) NULL
);
CREATE TABLE Customer (
    ID INT AUTO_INCREMENT PRIMARY KEY,
    AccountNumber VARCHAR(20) NOT NULL UNIQUE,
    FirstName VARCHAR(30) NOT NULL,
    LastName VARCHAR(50) NOT NULL,
    CustomText1 VARCHAR(30) NULL, CustomText2 VARCHAR(30) NULL, CustomText3 VARCHAR(30) NULL,
    CustomText4 VARCHAR(30) NULL, CustomText5 VARCHAR(30) NULL,
    CustomNumber1 DOUBLE NOT NULL DEFAULT 0, CustomNumber2 DOUBLE NOT NULL DEFAULT 0,
    CustomNumber3 DOUBLE NOT NULL DEFAULT 0, CustomNumber4 DOUBLE NOT NULL DEFAULT 0,
    CustomNumber5 DOUBLE NOT NULL DEFAULT 0,
    CustomDate1 DATETIME NULL, CustomDate2 DATETIME NULL, CustomDate3 DATETIME NULL,
    CustomDate4 DATETIME NULL, CustomDate5 DATETIME NULL
);
-- The saved sales (TransactionNumber is the number on the receipt), their lines and tenders.
CREATE TABLE `Transaction` (
    TransactionNumber INT AUTO_INCREMENT PRIMARY KEY,
    Time DATETIME NOT NULL,
    RegisterNumber INT NOT NULL,
    CashierNumber VARCHAR(10) NOT NULL,
    CustomerID INT NOT NULL,
    RecallID INT NOT NULL,
    RecallType INT NOT NULL,
    SalesTax DECIMAL(19,4) NOT NULL,
    Total DECIMAL(19,4) NOT NULL
);
CREATE TABLE TransactionEntry (
    ID INT AUTO_INCREMENT PRIMARY KEY,
    TransactionNumber INT NOT NULL,
    ItemID INT NOT NULL,
    Price DECIMAL(19,4) NOT NULL,
    FullPrice DECIMAL(19,4) NOT NULL,
    Quantity DECIMAL(19,4) NOT NULL,
    Taxable BIT NOT NULL,
    KEY (TransactionNumber)
);
CREATE TABLE TenderEntry (
    ID INT AUTO_INCREMENT PRIMARY KEY,
    TransactionNumber INT NOT NULL,
    Description VARCHAR(25) NOT NULL,
    Amount DECIMAL(19,4) NOT NULL,
    KEY (TransactionNumber)
);

INSERT INTO Configuration VALUES ('Main Street Store', 0.0825);
INSERT INTO Item (ItemLookupCode, Description, Price, Cost, Weight, Taxable, Quantity) VALUES
    ('100-1001', 'Coffee Mug', 8.99, 3.10, 0.8, 1, 40),
    ('100-2002', 'T-Shirt', 19.99, 7.25, 0.4, 1, 25),
    ('100-3003', 'Gift Wrap', 2.50, 0.40, 0.1, 0, 100),
    ('SHIPPING', 'Shipping', 0, 0, 0, 0, 0),
    ('SHIPPINGTAX', 'Shipping Tax', 0, 0, 0, 0, 0),
    ('GIFTCARDSALE', 'Gift Card', 0, 0, 0, 0, 100),
    ('GIFTCARDINC', 'Gift Card Reload', 0, 0, 0, 0, 0);
INSERT INTO POSButton (SequenceNumber, Caption, Command, Type, ImagePath) VALUES
    (0, 'Customer View', 'LorlaVel.RMSComHooks.POSConnectorHook', 0, NULL),
    (1, 'Calculate Discounts', 'LorlaVel.RMSComHooks.CalculateDiscountsHook', 0, NULL),
    (2, 'Shipping', 'LorlaVel.RMSComHooks.ShippingHook', 0, NULL),
    (3, 'Email Registration', 'LorlaVel.RMSComHooks.EmailRegistrationHook', 0, NULL),
    (4, 'Loyalty Tender', 'LorlaVel.RMSComHooks.LoyaltyTenderHook', 0, NULL);
INSERT INTO Customer (AccountNumber, FirstName, LastName, CustomText1, CustomNumber1, CustomDate1) VALUES
    ('C1001', 'Jane', 'Doe', 'Gold', 2, '2019-05-01'),
    ('C1002', 'John', 'Smith', NULL, 0, NULL),
    ('C1003', 'Maria', 'Garcia', NULL, 0, NULL),
    ('C1004', 'Tom', 'Lee', NULL, 0, NULL);

-- The program's own table in the RMS database: the order data kept with a saved sale
-- (HookUtils.SaveOrderData / LoadOrderData), one row per save.
CREATE TABLE b_OrderData (
    TransactionNumber INT NOT NULL,
    TransactionXml LONGTEXT NULL,
    OrderXml LONGTEXT NULL,
    InfoXml LONGTEXT NULL,
    KEY (TransactionNumber)
);

-- The tables that the programs read.
CREATE TABLE Products (
    prod_pk int PRIMARY KEY,
    prod_Name nvarchar(80) NOT NULL,
    prod_Price money NOT NULL
);

CREATE TABLE OrderItems (
    orit_pk int PRIMARY KEY,
    orit_or_pk int NOT NULL,
    orit_prod_pk int NOT NULL,
    orit_Quantity float NOT NULL,
    orit_Created datetime NOT NULL,
    orit_Version int NOT NULL DEFAULT 1
);

CREATE TABLE Sale (
    SaleId int PRIMARY KEY,
    Customer nvarchar(80) NOT NULL,
    Product nvarchar(80) NOT NULL,
    Quantity int NOT NULL,
    Amount money NOT NULL,
    SaleDate datetime NOT NULL
);

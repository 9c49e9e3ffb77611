-- The head-office database: the customer orders the stores download.
CREATE TABLE IF NOT EXISTS PO_H (
    OrderNo varchar PRIMARY KEY,
    OrderType varchar,
    StoreID varchar,
    CustName varchar,
    Tel1 varchar,
    ShipDate date,
    ShipTime varchar,
    ShipTerm varchar,
    PayedAmt numeric(15,4),
    Amt numeric(15,4),
    Status varchar,
    UpdUserID varchar,
    UpdDate timestamp
);

CREATE TABLE IF NOT EXISTS PO_I (
    RNo serial PRIMARY KEY,
    OrderNo varchar,
    OrderType varchar,
    ListNo integer,
    TypeNo integer,
    ItemName varchar,
    ItemType varchar,
    Price numeric(15,4),
    Qty numeric(15,4),
    Amt numeric(15,4),
    Remark varchar
);

-- The store database. Unquoted names, so any case the program writes finds them.
CREATE TABLE IF NOT EXISTS SysParam (
    ParamName varchar PRIMARY KEY,
    ParamValue varchar
);

CREATE TABLE IF NOT EXISTS APLog (
    RNo serial PRIMARY KEY,
    LogTime timestamp DEFAULT now(),
    AppName varchar,
    FuncName varchar,
    Msg varchar
);

CREATE TABLE IF NOT EXISTS XXCodeType (
    CodeType varchar PRIMARY KEY,
    Dscp varchar,
    Remark varchar
);

CREATE TABLE IF NOT EXISTS xxCode (
    CodeType varchar NOT NULL,
    Code varchar NOT NULL,
    Dscp varchar,
    Remark varchar,
    PRIMARY KEY (CodeType, Code)
);

CREATE TABLE IF NOT EXISTS MatList (
    MatNo varchar,
    MatName varchar,
    MatType varchar,
    MatUnit varchar,
    MatPrice numeric(15,4),
    Remark varchar
);

CREATE TABLE IF NOT EXISTS MatOrder (
    RNo serial PRIMARY KEY,
    OrderDate date,
    OrderNo varchar,
    MatNo varchar,
    MatName varchar,
    Qty numeric(15,4),
    MatPrice numeric(15,4),
    Remark varchar,
    UpdDate timestamp DEFAULT now()
);

CREATE TABLE IF NOT EXISTS MatIO (
    RNo serial PRIMARY KEY,
    OPDate date,
    MatIONo varchar,
    MatNo varchar,
    MatName varchar,
    MatType varchar,
    MatUnit varchar,
    MatPrice numeric(15,4),
    InQty numeric(15,4),
    SInQty numeric(15,4),
    SOutQty numeric(15,4),
    ScrapQty numeric(15,4),
    Remark varchar,
    StoreID varchar,
    UpdDate timestamp DEFAULT now()
);

CREATE TABLE IF NOT EXISTS MenuType (
    RNo serial PRIMARY KEY,
    TypeNo integer,
    TypeName varchar,
    CtrlFlag varchar,
    Remark varchar,
    UpdDate timestamp DEFAULT now()
);

CREATE TABLE IF NOT EXISTS MenuItem (
    RNo serial PRIMARY KEY,
    TypeNo integer,
    ItemNo integer,
    ItemName varchar,
    ItemType varchar,
    Price1 numeric(15,4),
    Price2 numeric(15,4),
    Price3 numeric(15,4),
    KPtype varchar,
    OpenCode varchar,
    ItemCode varchar,
    Remark varchar,
    CtrlFlag varchar,
    AvailTime varchar,
    ImgFile varchar,
    UpdDate timestamp DEFAULT now()
);

CREATE TABLE IF NOT EXISTS MenuNote (
    RNo serial PRIMARY KEY,
    TypeNo integer,
    NoteNo integer,
    NoteName varchar,
    Remark varchar,
    UpdDate timestamp DEFAULT now()
);

-- The report time bands.
CREATE TABLE IF NOT EXISTS RptTimeSet (
    RNo serial PRIMARY KEY,
    TimeNo integer,
    TimeB varchar,
    TimeE varchar,
    Dscp varchar,
    Remark varchar
);

CREATE TABLE IF NOT EXISTS Shift (
    ShiftID varchar PRIMARY KEY,
    ShiftName varchar,
    TimeB varchar,
    TimeE varchar,
    Remark varchar
);

CREATE TABLE IF NOT EXISTS PromoL2 (
    RNo serial PRIMARY KEY,
    PromoNo varchar,
    PDateB date,
    PDateE date,
    ItemName varchar,
    ItemCode varchar,
    Price numeric(15,4),
    Remark varchar
);

CREATE TABLE IF NOT EXISTS Cust (
    CustNo varchar PRIMARY KEY,
    CustName varchar,
    Tel varchar,
    Addr varchar,
    Remark varchar,
    UpdDate timestamp DEFAULT now()
);

-- Customer orders copied from head office.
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
    UpdDate timestamp DEFAULT now()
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

-- The store's own values, where none are set yet.
INSERT INTO SysParam (ParamName, ParamValue) VALUES ('StoreID', '001'), ('OPDATE', to_char(current_date, 'YYYY/MM/DD'))
    ON CONFLICT DO NOTHING;

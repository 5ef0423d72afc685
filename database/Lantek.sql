-- Lantek warehouse tables that AutoStoreReader's Lantek plugin reads: stock and products.

CREATE TABLE WWHH_IIVV_00000200 (
    WrhRef NVARCHAR(50),
    LocRef NVARCHAR(50),
    PrdRef NVARCHAR(50),
    StockQ INT,
    CrtDate DATETIME,
    LastDate DATETIME
);

CREATE TABLE PPRR_PPRR_00000100 (
    PrdRef NVARCHAR(50) NOT NULL,
    DIS_MatRef NVARCHAR(50),
    DIS_Length FLOAT,
    DIS_Width FLOAT,
    DIS_Thickness FLOAT
);

-- The duty view's tables, in their plainest form. Loaded by start.sh into a new (or, for the tests, fresh) database.
DROP TABLE IF EXISTS HK_DUTYPLANDETL, HK_SHIFT, EMPMASTER, USERMENU, USERMASTER;

CREATE TABLE HK_SHIFT (
    SH_CODE  varchar(10) PRIMARY KEY,
    SHC_NAME varchar(50) NOT NULL
);

CREATE TABLE EMPMASTER (
    EM_CODE   varchar(10) PRIMARY KEY,
    EMC_NAME  varchar(100) NOT NULL,
    DEPT_CODE varchar(10) NOT NULL
);

-- One row a location or room of an employee's duty in a schedule (DP_SLNO) on a date and shift.
CREATE TABLE HK_DUTYPLANDETL (
    DPD_ID         serial PRIMARY KEY,
    DP_SLNO        varchar(20) NOT NULL,
    DPD_SDATE      date NOT NULL,
    EM_CODE        varchar(10) NOT NULL REFERENCES EMPMASTER,
    SH_CODE        varchar(10) NOT NULL REFERENCES HK_SHIFT,
    HLC_LOCATION   varchar(100),
    NSC_DESC       varchar(100),
    BDC_NO         varchar(20),
    FLOOR_DESC     varchar(50),
    DPC_REMARKS    varchar(200),
    DUTYTYPE       varchar(10) NOT NULL DEFAULT 'NR',
    REMARKS        varchar(200),
    HDC_ONLEAVE    char(1) NOT NULL DEFAULT 'N',
    HDC_LEAVETYPE  varchar(10),
    HDC_LEAVEDESC  varchar(200),
    HDC_COMPLETED  char(1) NOT NULL DEFAULT 'N',
    HDC_CANCELLED  char(1) NOT NULL DEFAULT 'N'
);

CREATE TABLE USERMASTER (
    HO_CODE   varchar(10) NOT NULL,
    USER_CODE varchar(20) NOT NULL,
    USER_NAME varchar(100) NOT NULL,
    PRIMARY KEY (HO_CODE, USER_CODE)
);

-- The menus granted to each user, by module (HK) and menu type (S).
CREATE TABLE USERMENU (
    HO_CODE        varchar(10) NOT NULL,
    USER_CODE      varchar(20) NOT NULL,
    MODULE_CODE    varchar(10) NOT NULL,
    MENU_TYPE      char(1) NOT NULL,
    CMENU_UNIQUEID varchar(50) NOT NULL,
    FOREIGN KEY (HO_CODE, USER_CODE) REFERENCES USERMASTER
);

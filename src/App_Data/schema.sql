CREATE TABLE doctor (
    docode varchar(10) PRIMARY KEY,
    doname varchar(100) NOT NULL
);

CREATE TABLE patient (
    ptno varchar(10) PRIMARY KEY,
    ptname varchar(100) NOT NULL
);

-- Each Y/N mark defaults to N; refdocode holds the referring doctor of a cross consultation, else N.
CREATE TABLE op_consultation (
    slno serial PRIMARY KEY,
    outletcode varchar(10) NOT NULL,
    reqdate timestamp NOT NULL,
    docode varchar(10) NOT NULL REFERENCES doctor,
    ptno varchar(10) NOT NULL REFERENCES patient,
    ptc_desc varchar(50),
    sesion varchar(20),
    opc_token_chk char(1) NOT NULL DEFAULT 'N',
    token integer,
    tslno integer,
    bk_slno integer NOT NULL DEFAULT 0,
    refdocode varchar(10) NOT NULL DEFAULT 'N',
    mlc char(1) NOT NULL DEFAULT 'N',
    emergency char(1) NOT NULL DEFAULT 'N',
    visitcancel char(1) NOT NULL DEFAULT 'N',
    pattype char(1) NOT NULL DEFAULT 'O',
    ptc_scanned char(1) NOT NULL DEFAULT 'N'
);

-- A chart check-in for a consultation, one row for each time the chart moved.
CREATE TABLE chart_checkin (
    cmc_checkinslno varchar(20) NOT NULL,
    cmc_ptno varchar(10) NOT NULL,
    cmc_slno integer NOT NULL,
    cmc_movedate timestamp,
    cmc_location varchar(50)
);

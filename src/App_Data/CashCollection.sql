-- Schema and settings of the cash collection print page: one hospital, one registration setting.
CREATE TABLE hospital (
    hsn_id      serial PRIMARY KEY,
    hsc_name    varchar(100) NOT NULL,
    hsc_address varchar(200) NOT NULL DEFAULT '',
    hsc_phone   varchar(30) NOT NULL DEFAULT '',
    hsn_decimal integer NOT NULL DEFAULT 2
);

CREATE TABLE opconfig (
    opc_newregtype varchar(1) NOT NULL DEFAULT 'N'
);

CREATE TABLE patient (
    ptno       varchar(20) PRIMARY KEY,
    ptcname    varchar(100) NOT NULL,
    ptn_age    integer,
    ptc_sex    varchar(1),
    ptc_loadd1 varchar(100),
    ptc_loadd2 varchar(100),
    ptc_loadd3 varchar(100),
    ptc_loadd4 varchar(100)
);

CREATE TABLE receipt (
    rcn_slno      serial PRIMARY KEY,
    rcc_billno    varchar(20) NOT NULL,
    rcc_no        varchar(20) NOT NULL,
    rcd_date      date NOT NULL DEFAULT current_date,
    ptno          varchar(20) NOT NULL REFERENCES patient,
    rcn_cash      numeric(14,2) NOT NULL DEFAULT 0,
    rcn_chk       numeric(14,2) NOT NULL DEFAULT 0,
    rcn_dd        numeric(14,2) NOT NULL DEFAULT 0,
    rcn_card      numeric(14,2) NOT NULL DEFAULT 0,
    rcn_neft      numeric(14,2) NOT NULL DEFAULT 0,
    rcn_amount    numeric(14,2) NOT NULL DEFAULT 0,
    rcc_chqddno   varchar(30),
    rcd_chqdddate date,
    rcc_neftrefno varchar(30),
    rcd_neftdate  date,
    rcc_remarks   varchar(200)
);

INSERT INTO hospital (hsc_name, hsc_address, hsc_phone, hsn_decimal)
VALUES ('City General Hospital', '12 Main Road, Chennai', '044 2345 6789', 2);

INSERT INTO opconfig (opc_newregtype) VALUES ('N');

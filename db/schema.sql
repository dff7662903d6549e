-- Tables the diet pending report reads. Safe to load again.
CREATE TABLE IF NOT EXISTS hospital (
    ho_code     varchar(10) PRIMARY KEY,
    ho_name     varchar(100) NOT NULL,
    ho_address1 varchar(100) NOT NULL DEFAULT '',
    ho_address2 varchar(100) NOT NULL DEFAULT '',
    ho_address3 varchar(100) NOT NULL DEFAULT '',
    ho_address4 varchar(100) NOT NULL DEFAULT '',
    ho_decimal  integer NOT NULL DEFAULT 2
);
CREATE TABLE IF NOT EXISTS patient (
    ho_code    varchar(10) NOT NULL REFERENCES hospital,
    pt_no      varchar(20) NOT NULL,
    ptc_ptname varchar(100) NOT NULL,
    PRIMARY KEY (ho_code, pt_no)
);
CREATE TABLE IF NOT EXISTS doctor (
    doc_code varchar(10) PRIMARY KEY,
    doc_name varchar(100) NOT NULL
);
CREATE TABLE IF NOT EXISTS ip_admission (
    ip_no    varchar(20) PRIMARY KEY,
    ho_code  varchar(10) NOT NULL,
    pt_no    varchar(20) NOT NULL,
    doc_code varchar(10) NOT NULL REFERENCES doctor,
    FOREIGN KEY (ho_code, pt_no) REFERENCES patient
);
CREATE TABLE IF NOT EXISTS food_item (
    fic_code varchar(10) PRIMARY KEY,
    fic_desc varchar(100) NOT NULL
);
-- A diet bill and its lines.
CREATE TABLE IF NOT EXISTS canteen_master (
    cm_no     integer PRIMARY KEY,
    ip_no     varchar(20) NOT NULL REFERENCES ip_admission,
    cmd_date  date NOT NULL,
    cmn_gross numeric(12, 2) NOT NULL
);
CREATE TABLE IF NOT EXISTS canteen_detail (
    cdn_id   serial PRIMARY KEY,
    cm_no    integer NOT NULL REFERENCES canteen_master,
    fic_code varchar(10) NOT NULL REFERENCES food_item,
    cdn_qty  numeric NOT NULL
);

-- Store requisitions: a header and its lines. A line is pending (P) until it is issued (I).
CREATE TABLE IF NOT EXISTS sr_hdr (
    sr_no varchar(20) PRIMARY KEY,
    sr_date date NOT NULL,
    sr_type varchar(2) NOT NULL CHECK (sr_type IN ('ST', 'PH')),
    ho_code varchar(10) NOT NULL,
    outlet_code varchar(10) NOT NULL,
    user_code varchar(20) NOT NULL
);
CREATE TABLE IF NOT EXISTS sr_dtl (
    sr_no varchar(20) NOT NULL REFERENCES sr_hdr,
    srd_item varchar(100) NOT NULL,
    srd_qty numeric(12, 2) NOT NULL,
    srd_priority varchar(4) NOT NULL CHECK (srd_priority IN ('High', 'Low')),
    srd_status char(1) NOT NULL DEFAULT 'P' CHECK (srd_status IN ('P', 'I'))
);

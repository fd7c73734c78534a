-- The lab portal's tables that the dashboard reads. Loaded by start.sh; safe to load again.
CREATE TABLE IF NOT EXISTS procedures (
    pdc_code  varchar(20)  PRIMARY KEY,
    pdc_alias varchar(50)  NOT NULL,
    pdc_desc  varchar(200) NOT NULL
);

CREATE TABLE IF NOT EXISTS requests (
    req_no    varchar(30) PRIMARY KEY,
    ho_code   varchar(20) NOT NULL,
    lprh_code varchar(20) NOT NULL,
    req_date  date        NOT NULL
);

CREATE TABLE IF NOT EXISTS request_tests (
    req_no         varchar(30)   NOT NULL REFERENCES requests,
    pdc_code       varchar(20)   NOT NULL REFERENCES procedures,
    amount         numeric(12,2) NOT NULL DEFAULT 0,
    result_ready   boolean       NOT NULL DEFAULT false,
    result_printed boolean       NOT NULL DEFAULT false,
    PRIMARY KEY (req_no, pdc_code)
);

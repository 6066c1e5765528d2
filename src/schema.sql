-- The tables that the Investigation Reports page reads. 0 in a range or panic limit means not set.
CREATE TABLE IF NOT EXISTS lab_result (
    pt_no varchar(20) NOT NULL,
    ip_no varchar(20) NOT NULL DEFAULT '',
    pd_code varchar(20) NOT NULL,
    pd_desc varchar(100) NOT NULL,
    bmd_coll timestamp NOT NULL,
    result numeric NOT NULL,
    tsn_from_norm numeric NOT NULL DEFAULT 0,
    tsn_to_norm numeric NOT NULL DEFAULT 0,
    panic_from numeric NOT NULL DEFAULT 0,
    panic_to numeric NOT NULL DEFAULT 0
);
CREATE TABLE IF NOT EXISTS favourite_test (
    do_code varchar(20) NOT NULL,
    pd_code varchar(20) NOT NULL
);
CREATE TABLE IF NOT EXISTS investigation (
    pt_no varchar(20) NOT NULL,
    pd_desc varchar(100) NOT NULL,
    ordered_on timestamp NOT NULL,
    status integer NOT NULL
);

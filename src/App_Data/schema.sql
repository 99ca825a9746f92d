-- Linen stock of the Item Amendment screen, for PostgreSQL. Run again at each start: it keeps what is there.
CREATE TABLE IF NOT EXISTS ll_item (
    item_code varchar(20) PRIMARY KEY,
    item_name varchar(100) NOT NULL
);

CREATE TABLE IF NOT EXISTS ll_live_stock (
    mh_code varchar(20) NOT NULL,
    item_code varchar(20) NOT NULL REFERENCES ll_item,
    lln_stock numeric(12, 2) NOT NULL DEFAULT 0,
    PRIMARY KEY (mh_code, item_code)
);

CREATE TABLE IF NOT EXISTS ll_amendment (
    ian_slno serial PRIMARY KEY,
    mh_code varchar(20) NOT NULL,
    us_code varchar(20) NOT NULL,
    ian_date date NOT NULL DEFAULT current_date,
    ian_cancel char(1) NOT NULL DEFAULT 'N'
);

CREATE TABLE IF NOT EXISTS ll_damage_entry (
    ldn_slno serial PRIMARY KEY,
    ian_slno integer NOT NULL REFERENCES ll_amendment,
    mh_code varchar(20) NOT NULL,
    us_code varchar(20) NOT NULL,
    item_code varchar(20) NOT NULL REFERENCES ll_item,
    ldn_dqty numeric(12, 2) NOT NULL,
    ldn_remark varchar(100),
    ldc_cancel char(1) NOT NULL DEFAULT 'N',
    ldn_oldslno integer NOT NULL DEFAULT 0
);

CREATE TABLE IF NOT EXISTS ll_receipt (
    lrn_slno serial PRIMARY KEY,
    ian_slno integer NOT NULL REFERENCES ll_amendment,
    mh_code varchar(20) NOT NULL,
    us_code varchar(20) NOT NULL,
    lrn_remarks varchar(100),
    lrn_cancel char(1) NOT NULL DEFAULT 'N'
);

CREATE TABLE IF NOT EXISTS ll_receipt_item (
    lri_slno serial PRIMARY KEY,
    lrn_slno integer NOT NULL REFERENCES ll_receipt,
    mh_code varchar(20) NOT NULL,
    item_code varchar(20) NOT NULL REFERENCES ll_item,
    lri_rqty numeric(12, 2) NOT NULL
);

-- Sample linen items with opening stock at HO code HO1.
INSERT INTO ll_item VALUES
    ('BS01', 'Bed Sheet Single'), ('BS02', 'Bed Sheet Double'), ('PC01', 'Pillow Cover'),
    ('TW01', 'Bath Towel'), ('TW02', 'Hand Towel'), ('RG01', 'Cleaning Rag')
ON CONFLICT DO NOTHING;
INSERT INTO ll_live_stock VALUES
    ('HO1', 'BS01', 100), ('HO1', 'BS02', 60), ('HO1', 'PC01', 120), ('HO1', 'TW01', 80), ('HO1', 'TW02', 50)
ON CONFLICT DO NOTHING;

-- Damage Entry: schema and plain seed data (PostgreSQL)
CREATE TABLE hospital (ho_code varchar(10) PRIMARY KEY, ho_name varchar(100) NOT NULL,
    ho_decimal int NOT NULL DEFAULT 2, hon_inventorydecimal int NOT NULL DEFAULT 3);
CREATE TABLE outlet (ou_code varchar(10) PRIMARY KEY, ou_name varchar(100) NOT NULL);
CREATE TABLE users (us_code varchar(10) PRIMARY KEY, usc_name varchar(100) NOT NULL);
CREATE TABLE item (it_code varchar(10) PRIMARY KEY, itc_desc varchar(100) NOT NULL, it_alias varchar(20),
    mc_code varchar(10), mcc_desc varchar(50), tx_code varchar(10));
CREATE TABLE item_stock (itc_slno serial PRIMARY KEY, ou_code varchar(10) NOT NULL REFERENCES outlet,
    it_code varchar(10) NOT NULL REFERENCES item, batch varchar(20) NOT NULL, itd_expdate date,
    itn_qty numeric(12,2) NOT NULL, itn_loose numeric(12,2) NOT NULL DEFAULT 0, itn_prate numeric(12,4) NOT NULL,
    itn_mrp numeric(12,4) NOT NULL, itc_mrptype varchar(1), itn_strip int NOT NULL DEFAULT 1, itn_pack int NOT NULL DEFAULT 1,
    itc_breakable varchar(1), itn_breakqty numeric(12,2) NOT NULL DEFAULT 0, itc_doctype varchar(5), itc_docno varchar(20),
    itc_purtype varchar(10) NOT NULL);
CREATE TABLE damage_entry (dmc_slno serial PRIMARY KEY, dm_no varchar(6) NOT NULL, ou_code varchar(10) NOT NULL REFERENCES outlet,
    us_code varchar(10) REFERENCES users, dmd_date date NOT NULL, dmc_description varchar(40),
    totalamount numeric(14,4) NOT NULL DEFAULT 0, dmc_cancel int NOT NULL DEFAULT 0);
CREATE TABLE damage_item (dmi_slno serial PRIMARY KEY, dmc_slno int NOT NULL REFERENCES damage_entry,
    itc_slno int NOT NULL REFERENCES item_stock, it_code varchar(10) NOT NULL, batch varchar(20), qty numeric(12,2) NOT NULL,
    qoh numeric(12,2), qoh_loose numeric(12,2), doctype varchar(5), docno varchar(20), breakable varchar(1), breakqty numeric(12,2),
    mrptype varchar(1), itn_mrp numeric(12,4), itn_strip int, itn_pack int, mc_code varchar(10), tx_code varchar(10),
    amount numeric(14,4));
CREATE TABLE monthly_process (ou_code varchar(10) NOT NULL REFERENCES outlet, mp_month date NOT NULL, mp_type varchar(1) NOT NULL);

INSERT INTO hospital VALUES ('H01', 'City Hospital', 2, 3);
INSERT INTO outlet VALUES ('OP01', 'Main Pharmacy'), ('OP02', 'Ward Pharmacy');
INSERT INTO users VALUES ('U01', 'Anna Joseph'), ('U02', 'Rahul Menon');
INSERT INTO item VALUES ('IT001', 'Paracetamol 500mg Tab', 'PCM', 'MC1', 'Analgesic', 'TX5'),
    ('IT002', 'Amoxicillin 250mg Cap', 'AMX', 'MC2', 'Antibiotic', 'TX5'),
    ('IT003', 'Saline 500ml Bottle', 'NS', 'MC3', 'IV Fluid', 'TX12'),
    ('IT004', 'Children''s Cough Syrup 100ml', 'CSY', 'MC4', 'Syrup', 'TX5');
INSERT INTO item_stock (ou_code, it_code, batch, itd_expdate, itn_qty, itn_prate, itn_mrp, itc_mrptype, itn_strip, itn_pack,
    itc_breakable, itc_doctype, itc_docno, itc_purtype) VALUES
    ('OP01', 'IT001', 'P101', '2028-06-30', 100, 20.0000, 25.0000, 'S', 10, 1, 'Y', 'GRN', '000101', 'Strip'),
    ('OP01', 'IT001', 'P102', '2028-12-31', 50, 22.0000, 27.0000, 'S', 10, 1, 'Y', 'GRN', '000102', 'Strip'),
    ('OP01', 'IT002', 'A201', '2028-03-31', 40, 120.0000, 150.0000, 'B', 10, 2, 'Y', 'GRN', '000103', 'Box'),
    ('OP01', 'IT003', 'N301', '2029-01-31', 30, 35.0000, 40.0000, 'U', 1, 1, 'N', 'GRN', '000104', 'No'),
    ('OP02', 'IT001', 'P103', '2028-09-30', 60, 21.0000, 26.0000, 'S', 10, 1, 'Y', 'GRN', '000105', 'Strip'),
    ('OP01', 'IT004', 'C401', '2028-10-31', 20, 45.0000, 55.0000, 'U', 1, 1, 'N', 'GRN', '000106', 'No');
INSERT INTO monthly_process VALUES ('OP02', date_trunc('month', CURRENT_DATE)::date, 'O');

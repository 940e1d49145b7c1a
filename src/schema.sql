CREATE TABLE patients (pt_no text PRIMARY KEY, ptc_name text, ptc_loadd1 text, ptc_loadd3 text);
CREATE TABLE visits (vsn_slno integer PRIMARY KEY, vsn_serialno integer, pt_no text REFERENCES patients);
CREATE TABLE bills (rp_slno integer PRIMARY KEY, rp_no text, rpd_date timestamp, vsn_slno integer REFERENCES visits);
CREATE TABLE bill_items (rp_slno integer REFERENCES bills, pdc_desc text, rpn_groamt numeric, rpn_disamt numeric, rpn_netamt numeric);

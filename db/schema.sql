-- The tables and columns that the casualty discharge summary reads.
CREATE TABLE hospital (
    ho_code text PRIMARY KEY, ho_name text NOT NULL, ho_address text,
    chkgenericnameonly boolean NOT NULL DEFAULT false, checkmedgen boolean NOT NULL DEFAULT false);

CREATE TABLE doctor (
    docode text PRIMARY KEY, salutation text, docname text, docqualification text, speciality text,
    departmentname text, docregno text, sig bytea);

CREATE TABLE doctor_settings (
    do_code text PRIMARY KEY REFERENCES doctor, hidepreschospitalhead text, drconsulttype text, directopdnumber text,
    toothnoinvgst text, enableduplicateprescription boolean NOT NULL DEFAULT false);

CREATE TABLE patient (
    pt_no text PRIMARY KEY, ptc_ptname text NOT NULL, ptc_loadd1 text, ptc_loadd2 text, ptc_loadd3 text, ptc_loadd4 text,
    ptc_sex text, ptd_dob date, ptc_lophone text, ptc_email text, ptc_mobile text, occupation text, marritalstatus text,
    religion text, ptc_nationality text, nextofkin text, kinrelation text, sourceofinformation text, ptd_date date,
    do_code text REFERENCES doctor, refdoctor text, reffrom text);

-- Bookings; apbk_ptno is empty for a patient who is not registered.
CREATE TABLE appointment (
    apbk_slno bigint, apbk_localhospitalcode text REFERENCES hospital, apbk_ptno text REFERENCES patient,
    apbk_ptname text, apbk_ptaddress text, sex text, dob date, apbk_ptphone text, apbk_ptemail text, apbk_ptmobile text,
    apbk_doctorcode text REFERENCES doctor, apbk_date date, apbk_token text, is_desc text,
    PRIMARY KEY (apbk_slno, apbk_localhospitalcode));

CREATE TABLE insurance (ins_slno text PRIMARY KEY, insurancememberid text, policynumber text);

-- A casualty consultation; pt_no is '' for a patient known only by an appointment.
CREATE TABLE op_consultation (
    opn_key serial PRIMARY KEY, pt_no text NOT NULL DEFAULT '', visit_slno text NOT NULL, do_code text REFERENCES doctor,
    visit_date timestamp, review_date date, insurance_slno text REFERENCES insurance, other_prescription_advices text,
    complaints text, other_diagnosis text);

CREATE TABLE ca_observation (pt_no text, visit_slno text, do_code text, odc_disdate timestamp);

-- compexamtype 1: complaint, 10: examination; periodtype: 0 hours, 1 days, 2 weeks, 3 months, 4 years.
CREATE TABLE emr_comp_exam (
    opn_key integer REFERENCES op_consultation, compexamtype integer, edc_repkey text, description text,
    period integer NOT NULL DEFAULT 0, periodtype integer NOT NULL DEFAULT 1, remarks text, sort_order integer);

CREATE TABLE investigation (
    opn_key integer REFERENCES op_consultation, description text, cpt text, qty integer, tooth text, remarks text,
    isfuturerequest boolean, futuredate date, sort_order integer);

-- The vitals of the vitals table: name, unit and the range outside which a value is a panic value.
CREATE TABLE vital_item (column_name text PRIMARY KEY, vital_name text, unit text, panic_low numeric, panic_high numeric, sort_order integer);

CREATE TABLE vitals (
    pt_no text, visit_slno text, ent_date timestamp, temperature numeric, pulse numeric, respiration numeric,
    sbp numeric, dbp numeric, weight numeric, height numeric, bmi numeric, bsa numeric, hr numeric, headc numeric,
    birthweight numeric, waistc numeric, hipc numeric, midarmc numeric, headneckc numeric, spo2 numeric, crt numeric,
    bglevel numeric, painscore numeric, ews numeric);

-- icd_level 1: principal, 2: secondary; icd_type 1: provisional, 2: final.
CREATE TABLE diagnosis (
    pt_no text, opn_key integer REFERENCES op_consultation, icd_code text, icd_desc text, icd_level integer,
    icd_type integer, icc_orgicdcode text);

CREATE TABLE prescription (
    opn_key integer REFERENCES op_consultation, slno integer, itemcode text, medicinename text, genericname text,
    strength text, dosage numeric, uom text, frequency text, route text, period integer, periodtype text,
    periodtypedesc text, remarks text, externalmedicine text NOT NULL DEFAULT 'N', externalmedicinecode text,
    discmedicine text NOT NULL DEFAULT 'N', multiplefreq boolean NOT NULL DEFAULT false);

-- The parts of a medicine given at several frequencies, in the order seqno; vsnorder is its prescription slno.
CREATE TABLE multi_dosage (
    md_slno serial PRIMARY KEY, opn_key integer REFERENCES op_consultation, itemcode text, dosage numeric, period integer,
    extmedcode text, vsnorder text, frequency text, periodtype text, seqno integer, uom text,
    enteredon timestamp NOT NULL DEFAULT now(), note text);

-- Dynamic EMR forms, and what was saved in them: a row a field, edn_slno the saved entry.
CREATE TABLE emr_dynamic_form (edn_type integer PRIMARY KEY, edn_name text);

CREATE TABLE emr_dynamic_saved (
    edn_slno integer, pt_no text, visit_slno text, edn_type integer REFERENCES emr_dynamic_form, do_code text,
    form_action text, field_label text, field_value text, sort_order integer);

-- Sample data for the README's example and the tests.
INSERT INTO hospital VALUES
    ('H01', 'City General Hospital', '12 Park Road, Riverside', false, true),
    ('H02', 'Harbour Clinic', '3 Dock Street, Bayview', true, false);

INSERT INTO doctor VALUES
    ('D01', 'Dr.', 'Anita Rao', 'MBBS, MD', 'Emergency Medicine', 'EMERGENCY MEDICINE', 'REG-4521',
     '\x89504e470d0a1a0a0000000d49484452000000080000000408020000003cafe9a70000000c49444154789c6360a03d00000064000186643c350000000049454e44ae426082'),
    ('D02', 'Dr', 'Samuel Okafor', 'MBBS', 'General Practice', 'GENERAL MEDICINE', 'REG-3310', convert_to('not an image', 'UTF8'));

INSERT INTO doctor_settings VALUES
    ('D01', 'N', 'Casualty Consultation', 'OPD-7', 'Y', true),
    ('D02', 'Y', '', '', 'N', false);

INSERT INTO patient VALUES
    ('P1001', 'MARIA FERNANDES', '14 Lake View', 'Hill Road', 'Riverside', '560001', 'F', '1990-03-15', '080-2211', 'maria@example.org',
     '9800011122', 'Teacher', 'Married', 'Christian', 'Indian', 'John Fernandes', 'Husband', 'Self', '2024-06-01', 'D01', 'Dr. K. Menon', 'Lakeside Clinic');

INSERT INTO appointment VALUES
    (501, 'H01', 'P1001', 'Maria Fernandes', '14 Lake View', 'F', '1990-03-15', '080-2211', NULL, '9800011122', 'D01', '2026-12-21', '14', 'Phone'),
    (502, 'H01', NULL, 'RAVI KUMAR', '7 Mill Lane, Riverside', 'M', '1985-07-02', '080-3344', NULL, '9811122233', 'D01', '2026-12-14', '3', 'Walk-in');

INSERT INTO insurance VALUES ('INS1', 'MEM-778812', 'POL-10001'), ('INS2', '', 'POL-55501');

INSERT INTO op_consultation (pt_no, visit_slno, do_code, visit_date, review_date, insurance_slno, other_prescription_advices, complaints, other_diagnosis) VALUES
    ('P1001', 'CA1', 'D01', '2026-12-14 09:30', '2026-12-21', 'INS1', E'Plenty of oral fluids.\nReturn if the fever persists.', '', 'Mild dehydration'),
    ('P1001', 'CA2', 'D02', '2026-12-10 22:15', NULL, 'INS2', '', 'Sprained left ankle', ''),
    ('', 'CA3', 'D01', '2026-12-14 11:00', NULL, NULL, 'Ice packs twice a day.', 'Cut on the right palm', '');
-- a visit saved with a zero consultation key
INSERT INTO op_consultation (opn_key, pt_no, visit_slno, do_code, visit_date, complaints) VALUES (0, 'P1001', 'CA0', 'D01', '2026-12-13 10:00', 'Headache');

INSERT INTO ca_observation VALUES ('P1001', 'CA1', 'D01', '2026-12-14 18:45');

INSERT INTO emr_comp_exam VALUES
    (1, 1, 'cmp', 'Fever', 3, 1, 'High grade, with chills', 1),
    (1, 1, 'cmp', 'Headache', 0, 1, '', 2),
    (1, 10, 'exm', 'General Examination', 0, 1, 'Conscious, oriented, mildly dehydrated', 3);

INSERT INTO investigation VALUES
    (1, 'Complete Blood Count', '85025', 1, NULL, 'Urgent', false, NULL, 1),
    (1, 'Chest X-Ray', '71046', 1, NULL, '', true, '2026-12-20', 2),
    (1, 'Dental X-Ray', '70300', 1, '36', 'Lower left molar', false, NULL, 3),
    (2, 'X-Ray Left Ankle', '73610', 1, NULL, '', false, NULL, 1);

INSERT INTO vital_item VALUES
    ('temperature', 'Temperature', '°C', 35, 39.5, 1), ('pulse', 'Pulse', '/min', 50, 120, 2),
    ('respiration', 'Respiration', '/min', 10, 30, 3), ('sbp', 'Systolic BP', 'mmHg', 90, 180, 4),
    ('dbp', 'Diastolic BP', 'mmHg', 50, 110, 5), ('weight', 'Weight', 'kg', NULL, NULL, 6),
    ('height', 'Height', 'cm', NULL, NULL, 7), ('bmi', 'BMI', 'kg/m²', NULL, NULL, 8), ('bsa', 'BSA', 'm²', NULL, NULL, 9),
    ('hr', 'Heart Rate', '/min', 50, 120, 10), ('headc', 'Head Circumference', 'cm', NULL, NULL, 11),
    ('birthweight', 'Birth Weight', 'kg', NULL, NULL, 12), ('waistc', 'Waist Circumference', 'cm', NULL, NULL, 13),
    ('hipc', 'Hip Circumference', 'cm', NULL, NULL, 14), ('midarmc', 'Mid-arm Circumference', 'cm', NULL, NULL, 15),
    ('headneckc', 'Neck Circumference', 'cm', NULL, NULL, 16), ('spo2', 'SpO2', '%', 92, NULL, 17),
    ('crt', 'Capillary Refill Time', 's', NULL, 3, 18), ('bglevel', 'Blood Glucose', 'mg/dL', 60, 300, 19),
    ('painscore', 'Pain Score', '/10', NULL, 7, 20), ('ews', 'Early Warning Score', '', NULL, 5, 21);

INSERT INTO vitals (pt_no, visit_slno, ent_date, temperature, pulse, respiration, sbp, dbp, weight, spo2) VALUES
    ('P1001', 'CA1', '2026-12-14 09:40', 40.1, 112, 22, 118, 76, 61, 97),
    ('P1001', 'CA1', '2026-12-14 17:00', 37.2, 84, 16, 122, 80, NULL, 98);

INSERT INTO diagnosis VALUES
    ('P1001', 1, 'A90', 'Dengue fever', 1, 2, 'A90'),
    ('P1001', 1, 'R50.9', 'Fever, unspecified', 1, 1, NULL),
    ('P1001', 1, 'E86.0', 'Dehydration', 2, 2, NULL),
    ('P1001', 0, 'R51', 'Headache', 1, 2, NULL);

INSERT INTO prescription VALUES
    (1, 1, 'ITM1', 'CROCIN', 'PARACETAMOL', '500 mg', 1, 'tablet', 'Thrice daily', 'Oral', 3, 'D', 'Days', 'After food', 'N', NULL, 'Y', false),
    (1, 2, 'ITM2', 'EMESET', 'ONDANSETRON', '4 mg', 1, 'tablet', NULL, 'Oral', 3, 'D', 'Days', '', 'N', NULL, 'N', true),
    (1, 3, NULL, 'ORS SACHET', 'ORAL REHYDRATION SALTS', NULL, 1, 'sachet', 'As needed', 'Oral', 0, 'T', 'Till review', 'In 1 litre of water', 'Y', 'EXT1', 'N', false);

INSERT INTO multi_dosage (opn_key, itemcode, dosage, period, extmedcode, vsnorder, frequency, periodtype, seqno, uom, note) VALUES
    (1, 'ITM2', 1, 1, NULL, '2', 'Twice daily', 'Days', 1, 'tablet', 'before food'),
    (1, 'ITM2', 1, 2, NULL, '2', 'Once daily', 'Days', 2, 'tablet', NULL);

INSERT INTO emr_dynamic_form VALUES (5, 'Casualty Assessment');

INSERT INTO emr_dynamic_saved VALUES
    (11, 'P1001', 'CA1', 5, 'D01', 'Consultation', 'Triage Category', 'Yellow', 1),
    (11, 'P1001', 'CA1', 5, 'D01', 'Consultation', 'Pain Score', '6', 2),
    (12, 'P1001', 'CA1', 5, 'D01', 'Consultation', 'Discharge Advice', 'Oral fluids and rest at home', 1);

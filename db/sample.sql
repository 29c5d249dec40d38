-- Sample data, dated from the current date (today's calls stay today's just after midnight too).
-- Loading it again starts the sample over.
TRUNCATE display_unit, room, doctor, doctor_leave, visit, patient_call, op_token_call, tv_schedule, hospital_settings RESTART IDENTITY CASCADE;

INSERT INTO display_unit (tdn_slno, mh_code, tdc_type, tdc_ipaddress, tdc_displaytitle, tdn_notokens, tdn_msgscrollduration,
    tdn_doctorscrollduration, tdn_videowidthperc, tdn_videoheightperc, tdn_fontsizeproportion, tdc_videopos,
    tdc_pphoto, tdc_billno, tdc_doctorview, tdc_opnexttokenview, tdc_scrollnews, tdc_videodisplay) VALUES
    (1, '01', 'OP',  '127.0.0.1', 'Outpatient Calls',   5, 30, 25, 30, 40, 20, 'RHT', 'Y', 'Y', 'N', 'N', 'Y', 'Y'),
    (2, '01', 'OP',  '127.0.0.2', 'Doctor Calls',       5, 30, 25, NULL, NULL, NULL, NULL, 'N', 'N', 'Y', 'N', 'N', 'N'),
    (3, '01', 'OP',  '127.0.0.3', 'Next Patients',      5, 30, 25, NULL, NULL, NULL, NULL, 'N', 'N', 'N', 'Y', 'N', 'N'),
    (4, '01', 'LR',  '127.0.0.4', 'Lab Results',        5, 30, 25, NULL, NULL, NULL, NULL, 'Y', 'N', 'N', 'N', 'N', 'N'),
    (5, '01', 'OPR', '127.0.0.5', 'Reception Counters', 5, 30, 25, NULL, NULL, NULL, NULL, 'N', 'N', 'N', 'N', 'Y', 'N');

INSERT INTO room VALUES
    ('R1', 1, 'room 1', NULL), ('C1', 1, 'pharmacy', 'counter 1'), ('R2', 2, 'room 2', NULL),
    ('R3', 3, 'room 3', NULL), ('L1', 4, 'laboratory', NULL), ('P1', 5, 'reception 1', NULL), ('P2', 5, 'reception 2', NULL);

INSERT INTO doctor VALUES
    ('D1', 'anil kumar', 'general medicine', 'Dr. '), ('D2', 'mary thomas', 'paediatrics', 'Dr. '),
    ('D3', 'john varghese', 'orthopaedics', 'Dr. ');

INSERT INTO doctor_leave VALUES ('D3', current_date), ('D2', current_date + 1);

INSERT INTO visit (mh_code, do_code, cs_code, vsn_token, pt_no) VALUES
    ('01', 'D1', 'S3', 3, 'P3001'), ('01', 'D1', 'S3', 4, 'P3002'), ('01', 'D1', 'S3', 5, 'P3003');

INSERT INTO patient_call (mh_code, trc_code, pcc_type, vsn_token, pt_no, pcc_patientname, pcc_pgenderage, pcc_billno, do_code, cs_code, pcd_calltime) VALUES
    ('01', 'R1', 'OP', 99, 'P0999', 'yesterday patient', 'M/70', 'B400', 'D1', 'S1', now() - interval '1 day'),
    ('01', 'R1', 'OP', 12, 'P1001', 'ravi shankar',  'M/45', 'B501', 'D1', 'S1', greatest(now() - interval '5 minutes', current_date)),
    ('01', 'C1', 'PB',  5, 'P1002', 'lakshmi nair',  'F/30', 'B502', NULL, NULL, greatest(now() - interval '2 minutes', current_date)),
    ('01', 'R2', 'OP',  7, 'P2001', 'arun das',      'M/60', NULL,   'D2', 'S2', greatest(now() - interval '3 minutes', current_date)),
    ('01', 'R3', 'OP',  3, 'P3001', 'meera pillai',  'F/28', NULL,   'D1', 'S3', greatest(now() - interval '4 minutes', current_date)),
    ('01', 'L1', 'LR', 21, 'P4001', 'george mathew', 'M/52', NULL,   NULL, NULL, greatest(now() - interval '1 minutes', current_date));

INSERT INTO op_token_call (mh_code, trc_code, ttn_token, ttn_tokennumber, ttn_noofcalls, ttd_calltime) VALUES
    ('01', 'P1', 'A-001', 1, 1, greatest(now() - interval '6 minutes', current_date)),
    ('01', 'P2', 'A-102', 102, 2, greatest(now() - interval '1 minutes', current_date));

INSERT INTO tv_schedule (tsc_displaytype, tsc_textmessage, tsc_filename, tsc_filetype, tsc_displayin, tsc_schtype, tsd_starttime, tsd_endtime, mh_code, tdn_slno) VALUES
    ('TT', 'Welcome to the outpatient department', NULL, NULL, 'AC', 'P', now() - interval '1 day', now() + interval '30 days', NULL, NULL),
    ('TT', 'Pharmacy is open all day', NULL, NULL, 'SC', 'D', current_date, current_date + time '23:59', '01', NULL),
    ('TT', 'Display one notice', NULL, NULL, 'SD', 'P', now() - interval '1 day', now() + interval '30 days', '01', 1),
    ('TT', 'Display two notice', NULL, NULL, 'SD', 'P', now() - interval '1 day', now() + interval '30 days', '01', 2),
    ('TT', 'Old notice', NULL, NULL, 'AC', 'P', now() - interval '10 days', now() - interval '1 day', NULL, NULL),
    ('VD', NULL, 'welcome.mp4', 'F', 'AC', 'P', now() - interval '1 day', now() + interval '30 days', NULL, NULL);

INSERT INTO hospital_settings (hs_webimagepath) VALUES ('/Media');

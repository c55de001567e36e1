-- Lookup and settings rows: branch HO1, user ADMIN with lab technician LT01 as default.
INSERT IGNORE INTO BB_DONORTYPE VALUES ('VOL','Voluntary'),('REP','Replacement'),('FAM','Family');
INSERT IGNORE INTO BB_BLOODGROUP VALUES
 ('APOS','A','P'),('ANEG','A','N'),('BPOS','B','P'),('BNEG','B','N'),
 ('ABPOS','AB','P'),('ABNEG','AB','N'),('OPOS','O','P'),('ONEG','O','N');
INSERT IGNORE INTO BB_BACKFRONTTYPE VALUES
 ('BF01','-A'),('BF02','-AB'),('BF03','AC'),('BF04','Anti H'),('BF05','-B'),
 ('BF06','BC'),('BF07','-D'),('BF08','Lectin'),('BF09','OC'),('BF10','SC');
INSERT IGNORE INTO BB_INFECTION VALUES
 ('H003','Abnormal Hemoglobin Level'),('A001','Anti HIV'),('H001','HBsAg'),('H002','HCV'),
 ('B001','High/Low Blood Pressure'),('I001','Irregud AntiB'),('M001','MP'),('V001','VDRL'),
 ('C001','Chagas'),('H004','HTLV');
INSERT IGNORE INTO BB_COMPONENT VALUES ('Whole Blood'),('Packed Red Cells'),('Platelets'),('Fresh Frozen Plasma');
INSERT IGNORE INTO BB_PARAMSETTINGS VALUES ('HO1', 45, 12.5, 17, 'N', 350, 450, 350, 60, 100, 100, 180);
INSERT INTO BB_HEMOLIMITS SELECT 12.5, 17, 350, 450, 350 FROM DUAL WHERE NOT EXISTS (SELECT 1 FROM BB_HEMOLIMITS);
INSERT IGNORE INTO LAB_TECHNICIAN VALUES ('LT01','Anitha Kumar'),('LT02','Rahul Menon');
INSERT IGNORE INTO LAB_TECHNICIAN_DEFAULT VALUES ('ADMIN','LT01');

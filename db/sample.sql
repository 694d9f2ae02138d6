-- Sample data for trying the page.
INSERT INTO EMPLOYEE VALUES ('E01', 'Anna Berg', 'PF'), ('E02', 'Ravi Kumar', 'PF'), ('E03', 'Maria Lopez', 'PF'),
    ('E04', 'Tom Hale', 'HK');
INSERT INTO NURSINGSTATION VALUES ('NS1', 'Ward A'), ('NS2', 'Ward B');
INSERT INTO BED VALUES ('BD01', 'A-101', 'NS1'), ('BD02', 'A-102', 'NS1'), ('BD03', 'A-103', 'NS1'),
    ('BD04', 'B-201', 'NS2'), ('BD05', 'B-202', 'NS2'), ('BD06', 'B-203', 'NS2');
INSERT INTO OPDTYPE VALUES ('OP1', 'General'), ('OP2', 'Cardiology'), ('OP3', 'Pediatrics');
INSERT INTO PFGROUP VALUES ('G1', 'Doctors'), ('G2', 'Nursing'), ('G3', 'Housekeeping');
INSERT INTO PFROOMRIGHTS VALUES ('E01', 'BD01'), ('E01', 'BD04');
INSERT INTO PFOPDRIGHTS VALUES ('E01', 'OP2');
INSERT INTO PFGROUPRIGHTS VALUES ('E01', 'G2');

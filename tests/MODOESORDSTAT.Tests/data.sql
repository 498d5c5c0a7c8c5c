-- Test data, also for a try of the program (see README.md).
insert into glaccts (acctcode, acctdesc) values ('C001', 'Alpha Traders'), ('C002', 'Beta Stores'), ('C003', 'Gamma Mart');
insert into icitem (itemcode, itemdesc) values ('I01', 'Widget'), ('I02', 'Gadget');
insert into glproj (projcode, projdesc) values (1, 'North Project'), (2, 'South Project');

insert into glmast (vochtype, vochno, vochdate, corrcode, projcode, sordno, iscancel) values
('SOR', 'S001', '2026-03-02', 'C001', 1, null, 0),
('SOR', 'S002', '2026-03-10 10:30:00', 'C001', 2, null, null),
('SOR', 'S003', '2026-03-15', 'C002', 1, null, 0),
('SOR', 'S004', '2026-03-20', 'C002', 1, null, 1),
('SOR', 'S005', '2026-04-05', 'C001', 1, null, 0),
('SLS', 'V001', '2026-03-12', 'C001', 1, 'S001', 0),
('STX', 'V002', '2026-04-02', 'C002', 1, 'S003', 0),
('SLS', 'V003', '2026-03-20', 'C001', 1, 'S001', 0);

insert into ictran (vochtype, vochno, vochdate, itemcode, qty, netamnt, iscancel) values
('SOR', 'S001', '2026-03-02', 'I01', 10, 100, 0),
('SOR', 'S001', '2026-03-02', 'I02', 5, 250, 0),
('SOR', 'S002', '2026-03-10 10:30:00', 'I01', 2, 20.5, null),
('SOR', 'S003', '2026-03-15', 'I02', 4, 200, 0),
('SOR', 'S004', '2026-03-20', 'I01', 7, 70, 1),
('SOR', 'S005', '2026-04-05', 'I01', 1, 10, 0),
('SLS', 'V001', '2026-03-12', 'I01', 10, 100, 0),
('STX', 'V002', '2026-04-02', 'I02', 4, 200, 0),
('SLS', 'V003', '2026-03-20', 'I02', 5, 250, 0);

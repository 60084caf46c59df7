-- Stand-in: a few sample rows for trying the screen on PostgreSQL, dated back from today.
insert into adbranch (brancode, brandesc) values (1, 'MAIN BRANCH'), (2, 'NORTH BRANCH');
insert into icloca (brancode, locacode, locadesc) values (1, 1, 'MAIN STORE'), (1, 2, 'SHOWROOM'), (2, 3, 'NORTH STORE');
insert into icitems (itemcode, itemdesc, iscancel) values (101, 'STEEL BOLT M10', 0), (102, 'COPPER WIRE 2MM', 0), (103, 'OLD PART', 1);
insert into addoctype (vochtype, seqno, iccalc) values ('OP', 1, 0), ('GRN', 2, 0), ('ISS', 3, 1);
insert into ictran (brancode, vochtype, vochno, vochdate, tranno, itemcode, locacode, qty, drcrsign, costamnt, costrate, stcktran) values
    (1, 'OP', 'OP-1', current_date - 60, 1, 101, 1, 100, 1, 1250.00, 12.5, 1),
    (1, 'OP', 'OP-1', current_date - 60, 2, 102, 2, 40, 1, 200.00, 5, 1),
    (1, 'GRN', 'G-1', current_date - 30, 1, 101, 1, 50, 1, 700.00, 14, 1),
    (1, 'ISS', 'I-1', current_date - 20, 1, 101, 1, 30, -1, 400.00, 13.3333, 1),
    (2, 'GRN', 'G-2', current_date - 15, 1, 101, 3, 20, 1, 300.00, 15, 1),
    (1, 'ISS', 'I-2', current_date - 10, 1, 102, 2, 5, -1, 30.00, 6, 1);

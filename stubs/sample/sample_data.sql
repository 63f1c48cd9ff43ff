-- Sample rows that match the sample drawing plan.xml (Liegenschaft LG0001, floor LG0001GB01EG01).
insert into qrr_raum (rkv_id, tuersnr, nutzung, flaeche) values
    ('LG0001GB01EG01R001', '1.01', 'Büro', 30.00),
    ('LG0001GB01EG01R002', '1.02', 'Besprechung', 30.00),
    ('LG0001GB01EG01R003', '1.03', 'Flur', 24.00),
    ('LG0001GB01EG01R004', '1.04', 'Archiv', 28.00),
    ('LG0001GB01EG02R101', '2.01', 'Büro', 20.00);

insert into qrr_arbeitsplatz (rkv_id, ap_nr, nutzer) values
    ('LG0001GB01EG01R001AP01', 'AP-01', 'Meier'),
    ('LG0001GB01EG01R002AP02', 'AP-02', 'Schulz');

insert into t_items_point (x, y, rotate, layername, attributes, end_date) values
    (1.5, 4, 0, 'B_HB_RA_EINF_B', 'RAUM_ID:LG0001GB01EG01R001;NUTZUNG:Büro;', null),
    (10.5, 4, 90, 'B_HB_RA_EINF_B', 'RAUM_ID:LG0001GB01EG01R002;', null),
    (2, 6, 0, 'B_HB_RA_EINF_B', 'RAUM_ID:LG0001GB01EG01R003;', '2020-01-01');

insert into t_fm_elementposition (rkv_id, beschriftung, xwert, ywert, rotation, skalierung, hidden, cruid, crdat) values
    ('LG0001GB01EG01R002', 'Raumnummer', 10, -5, 15, 1.5, false, 1, '2024-01-01'),
    ('LG0001GB01EG01R003', 'Raumnummer', 0, 0, 0, 1, true, 1, '2024-01-01');

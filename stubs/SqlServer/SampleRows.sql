INSERT INTO RelieveRequest (RequestNo, OutletCode, RequestDate, PatientName) VALUES
    ('RR0001', 'W1', '2026-12-01 08:30', 'Tan Ah Kow'),
    ('RR0002', 'W1', '2026-12-03 14:10', 'Siti Aminah'),
    ('RR0003', 'W1', '2026-12-02 09:45', 'Mary O''Neil & Son'),
    ('RR0004', 'W2', '2026-12-04 11:00', 'Lim Mei Ling'),
    ('RR0005', 'W2', '2026-12-05 16:20', 'Rajesh Kumar');

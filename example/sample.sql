-- Sample settings for the example: clinic-wide rows ('00') and two business units.
DELETE FROM cs2002.setup;
INSERT INTO cs2002.setup (su_kwamok, su_no, su_value) VALUES
    ('00', '1', '예시의원'),
    ('00', '2', '3,Y,1'),
    ('00', '4', 'Y,N,N,N,Y,1,Y,X,Y'),
    ('00', '57', '1,6,20240301,Y'),
    ('00', '151', 'Y,A,Y,3,Y,N,Y'),
    ('01', '1', '12345678'),
    ('01', '5', '예시의원 본원'),
    ('01', '6', '홍길동'),
    ('01', '7', '123-45-67890'),
    ('02', '1', '87654321'),
    ('02', '5', '예시의원 분원'),
    ('02', '12', 'Seoul/Jongno');

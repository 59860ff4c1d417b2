-- Sample data for the database stand-in: one company, three stores, tender kinds 2-5 with codes, staff, tender sales
INSERT INTO SYSTM VALUES (1, 20260401, 31);
INSERT INTO TENPO VALUES (1, 1, '本店'), (1, 2, '駅前店'), (1, 3, '郊外店');
INSERT INTO TANTO VALUES (1, 1, '山田　太郎', 9), (1, 25, '佐藤　花子', 3);
INSERT INTO SNAME VALUES
 (1, 1, 0, 'クレジット'), (1, 1, 1, 'ＶＩＳＡ'), (1, 1, 2, 'ＪＣＢ'), (1, 1, 3, 'ＭＡＳＴＥＲ'),
 (1, 33, 0, '商品券'), (1, 33, 1, '百貨店共通券'), (1, 33, 2, '自社商品券'),
 (1, 34, 0, 'ギフトカード'), (1, 34, 1, '自社ギフト'),
 (1, 35, 0, '電子マネー'), (1, 35, 1, '交通系'), (1, 35, 2, '流通系');
INSERT INTO TENDER VALUES
 (1, 1, 20261201, 1, 0, 120, 360000),
 (1, 1, 20261201, 2, 1, 10, 50000), (1, 1, 20261201, 2, 1, 2, 8000), (1, 1, 20261201, 2, 2, 5, 21000), (1, 1, 20261201, 2, 3, 1, 3000),
 (1, 1, 20261201, 3, 1, 3, 15000), (1, 1, 20261201, 3, 9, 1, 1000),
 (1, 1, 20261201, 4, 1, 2, 6000),
 (1, 1, 20261201, 5, 1, 7, 4900), (1, 1, 20261201, 5, 2, 4, 3600),
 (1, 2, 20261201, 2, 2, 6, 30000), (1, 2, 20261201, 2, 1, 3, 9000),
 (1, 2, 20261201, 5, 1, 8, 5600),
 (1, 3, 20261202, 2, 1, 1, 1200),
 (1, 1, 20261202, 2, 1, 4, 12000),
 (1, 1, 20261203, 1, 0, 50, 150000);
-- today's sales, so that a first try with the screen's initial date shows data
INSERT INTO TENDER SELECT 1, T.TENPO, CAST(TO_CHAR(CURRENT_DATE, 'YYYYMMDD') AS INTEGER), T.DKUBN, T.DATA3, T.KOSU, T.URKEI
  FROM (VALUES (1, 2, 1, 3, 12000), (1, 5, 2, 2, 1500), (3, 2, 2, 1, 8000)) AS T (TENPO, DKUBN, DATA3, KOSU, URKEI);
